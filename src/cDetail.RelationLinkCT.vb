' Builds the HTML block of related links for a property detail page from one data row. In map-only
' mode it instead returns a single dd that links to a map page. The row supplies up to three line
' and station pairs, a publish option, a kind and a property number. uHpStruct's intRelationLink
' chooses the station section, the area section, or both. Each published station pair and each
' matching area gets its own dd, with list, page, layout, picture, map and local links chosen by
' intPicMake. Relative hrefs take their leading "../" parts from folderDepth and from the member
' flag intkaiin.
Imports System.Data.OleDb

Partial Public Class cDetail
    Implements IDisposable

#Region "関連プロパティ設定"

    ''' <summary>関連リンクプロパティ文字列を設定するファンクション</summary>
    ''' <param name="uHpStruct">HP作成用構造体</param>
    ''' <param name="row">情報を取得する対象レコード</param>
    ''' <param name="strID">情報を取得するテーブル情報</param>
    ''' <param name="blnGoogleMap">Googleマップを作成するかどうか</param>
    ''' <param name="blnGetMapLinkOnly">リンク文字列だけ取得するかどうか</param>
    ''' <param name="intkaiin">会員物件かどうか(0:一般物件,1:会員物件)</param>
    ''' <returns>関連リンクプロパティ文字列</returns>
    Private Function SetRelationLinkCT(ByVal uHpStruct As cDefine.HP_CATEGORY_COLOR_CLASS, _
                                   ByVal row As DataRow, _
                                   ByVal strID As String, _
                                   ByVal blnGoogleMap As Boolean, Optional ByVal blnGetMapLinkOnly As Boolean = False, Optional ByVal intkaiin As Integer = 0) As String

        '***** 変数宣言 *****
        Dim intSType As Integer

        ' Holds the single dd returned in map-only mode; it stays empty when the map page is not
        ' enabled, and the method then returns "".
        Dim strPropertyInfoGoogleMap As String
        Dim strInfo As String
        Dim strPropLink As String
        Dim strLink As String
        Dim strTrainLink As String
        Dim strStationLink As String
        Dim strStation As String
        Dim strAreaNm As String

        ' Extra "../" put in front of every relative href built below; it is set from the publish
        ' option and intkaiin.
        Dim folderDepth As String
        ' Becomes True once the station section's dl and dt heading are written. The second and
        ' third pairs then do not repeat the heading, and the closing dl is added only when one
        ' was opened.
        Dim blnTitleSet As Boolean

        '*** 変数初期化 ***
        strInfo = ""
        ' Starts empty so that, when nothing qualifies, the method returns "" rather than Nothing.
        strPropertyInfoGoogleMap = ""

        ' A publish option of 1 on a non-member build adds one folder level. Example: option 1
        ' with intkaiin 0 gives "../". A member build (intkaiin 1) gets "" here. It takes its
        ' extra "../" from the IIf in each href instead, when the option is not 2 and intKaiinOnly
        ' is 1 or intATTestMode is 0.
        If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
            folderDepth = "../"
        Else
            folderDepth = ""
        End If

        ' Kinds up to 2 give type 0 and all others give 1. This type is what the line and station
        ' publish checks are asked about; for example, kind 3 gives intSType 1.
        If CLng(row("種別")) <= 2 Then
            intSType = 0
        Else
            intSType = 1
        End If

        ' Unqualified members below, such as .intPicMake, .strIchiranFileName and the link names,
        ' are read from uHpStruct.
        With uHpStruct

            ' The station section runs for relation mode 0 or 2, and always in map-only mode so a
            ' station map link can be found; mode 1 goes straight to the area section. Inside, it
            ' also needs a nonempty strID and at least one pair whose line and station numbers are
            ' both zero or more.
            If blnGetMapLinkOnly = True Or .intRelationLink = 0 Or .intRelationLink = 2 Then

                '一覧及び詳細名前セット
                If strID <> "" And ((CLng(row("沿線番号")) >= 0 And CLng(row("駅番号")) >= 0) Or (CLng(row("沿線番号2")) >= 0 And CLng(row("駅番号2")) >= 0) Or (CLng(row("沿線番号3")) >= 0 And CLng(row("駅番号3")) >= 0)) Then
                    ' 沿線情報名称セット

                    If cCommon.ConfirmAbsolutePath(.strIchiranFileName) = False Then
                        ' A relative list file name is made relative to the detail page by
                        ' climbing two folders, plus the member "../" and folderDepth. This
                        ' strPropLink is shared by all three station entries, each adding its own
                        ' #Train anchor.
                        strLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & .strIchiranFileName
                        strPropLink = folderDepth & strLink
                    Else
                        ' A name that ConfirmAbsolutePath accepts as absolute is used unchanged,
                        ' with no "../" added.
                        strPropLink = .strIchiranFileName
                    End If

                    '沿線別リンク
                    If (CLng(row("沿線番号")) >= 0 And CLng(row("駅番号")) >= 0) Then
                        ' A pair is shown only when both its line and its station pass the publish
                        ' checks for intSType. A failing pair adds nothing, and the later pairs
                        ' are still tried.
                        If cCommon.Func_TrainHpUpChk(CLng(row("沿線番号")), intSType) = True And cCommon.Func_StationHpUpChk(CLng(row("沿線番号")), CLng(row("駅番号")), intSType) = True Then

                            ' In map-only mode no dd markup is produced; only strStation is
                            ' needed, for the map link.
                            If blnGetMapLinkOnly = False Then
                                ' Assigned rather than appended, because this is the first text
                                ' the method can produce.
                                strInfo = "        <dl>" & vbCrLf
                                strInfo &= "          <dt>&gt;&gt;関連の" & cProperty.gHp.strTrainNm & "・" & cProperty.gHp.strStationNm & "から検索</dt>" & vbCrLf
                                blnTitleSet = True

                                strInfo &= "          <dd>"

                                ' Both branches build the same href. intStationLinkMode only
                                ' chooses the title suffix: either the station word plus "別一覧へ" or
                                ' .strStationLinkName.
                                If uHpStruct.intStationLinkMode = 0 Then
                                    strTrainLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号")) & "-" & CLng(row("駅番号")) & strID & ".html"
                                    strTrainLink = folderDepth & strTrainLink
                                    strStationLink = cProperty.gHp.strStationNm & "別一覧へ"
                                Else
                                    strTrainLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号")) & "-" & CLng(row("駅番号")) & strID & ".html"
                                    strTrainLink = folderDepth & strTrainLink
                                    strStationLink = .strStationLinkName
                                End If

                                ' The entry links first to this line's anchor in the list page,
                                ' then to the station page. The row's line and station names fill
                                ' both the titles and the visible text.
                                strInfo &= "<a href=""" & strPropLink & "#Train" & CLng(row("沿線番号")) & """ title=""物件一覧 -- （" & row("沿線").ToString & "）へ"">物件一覧</a> <strong> -- </strong> <a href=""" & strTrainLink & """ title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & strStationLink & """>" & row("沿線").ToString & " " & row("駅名").ToString & "</a>"

                            End If

                            ' Base path without extension, shared by the extra links, which append
                            ' "l.html", "p.html", "-gl.html" or "-lc.html". For example,
                            ' "../../12-3k" becomes "../../12-3kl.html".
                            strStation = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号")) & "-" & CLng(row("駅番号")) & strID
                            strStation = folderDepth & strStation
                            '間取図リンク
                            If blnGetMapLinkOnly = False And (cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT)) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strStation & "l.html"" title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strLayoutName & """>" & .strLayoutName & "</a>"
                            End If

                            '写真リンク
                            If blnGetMapLinkOnly = False And (cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE)) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strStation & "p.html"" title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strPictureName & """>" & .strPictureName & "</a>"
                            End If


                            ' Map and local links need blnGoogleMap. Without it, map-only mode
                            ' finds nothing in this section and moves on.
                            If blnGoogleMap = True Then
                                '地図リンク

                                If blnGetMapLinkOnly = False Then
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        ' The property number is the fragment of the map URL, e.g.
                                        ' "../../12-3k-gl.html#57" for property 57.
                                        strInfo &= "<strong> -- </strong><a href=""" & strStation & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strMapName & """>" & .strMapName & "</a>"
                                    End If

                                    '周辺施設リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then
                                        ' The local link takes no fragment; it points at the page
                                        ' for this station as a whole.
                                        strInfo &= "<strong> -- </strong><a href=""" & strStation & "-lc.html"" title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strLocalName & """>" & .strLocalName & "</a>"
                                    End If
                                Else
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        ' In map-only mode the result is a bare dd whose visible
                                        ' text is strMapBackLink and whose title still names the
                                        ' station and map.
                                        strPropertyInfoGoogleMap = "          <dd><a href=""" & strStation & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a></dd>"
                                    End If
                                    ' Returns at once, even when the map page is off and the value
                                    ' is "". So in map-only mode only the first eligible pair is
                                    ' considered, and the area section is never reached.
                                    Return strPropertyInfoGoogleMap
                                End If

                            End If

                            ' Closes the dd opened for this pair, after all of its optional links.
                            If blnGetMapLinkOnly = False Then
                                strInfo &= "</dd>" & vbCrLf
                            End If

                        End If
                    End If

                    ' The second pair follows the same steps as the first, reading the columns
                    ' with suffix 2.
                    If (CLng(row("沿線番号2")) >= 0 And CLng(row("駅番号2")) >= 0) Then
                        If cCommon.Func_TrainHpUpChk(CLng(row("沿線番号2")), intSType) = True And cCommon.Func_StationHpUpChk(CLng(row("沿線番号2")), CLng(row("駅番号2")), intSType) = True Then

                            If blnGetMapLinkOnly = False Then
                                ' The heading is written here only when the first pair did not
                                ' qualify. strInfo is then still empty, so assigning it loses
                                ' nothing.
                                If blnGetMapLinkOnly = False And blnTitleSet = False Then
                                    strInfo = "        <dl>" & vbCrLf
                                    strInfo &= "          <dt>&gt;&gt;関連の" & cProperty.gHp.strTrainNm & "・" & cProperty.gHp.strStationNm & "から検索</dt>" & vbCrLf
                                    blnTitleSet = True
                                End If

                                strInfo &= "          <dd>"

                                If uHpStruct.intStationLinkMode = 0 Then

                                    strTrainLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号2")) & "-" & CLng(row("駅番号2")) & strID & ".html"
                                    strTrainLink = folderDepth & strTrainLink

                                    strStationLink = cProperty.gHp.strStationNm & "別一覧へ"
                                Else

                                    strTrainLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号2")) & "-" & CLng(row("駅番号2")) & strID & ".html"
                                    strTrainLink = folderDepth & strTrainLink

                                    strStationLink = .strStationLinkName
                                End If

                                ' The #Train anchor uses this pair's line number, so each entry
                                ' jumps to its own line in the shared list page.
                                strInfo &= "<a href=""" & strPropLink & "#Train" & CLng(row("沿線番号2")) & """ title=""物件一覧 -- （" & row("沿線2").ToString & "）へ"">物件一覧</a> <strong> -- </strong> <a href=""" & strTrainLink & """ title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & strStationLink & """>" & row("沿線2").ToString & " " & row("駅名2").ToString & "</a>"
                            End If

                            ' Same base path rule as for the first pair, built from the second
                            ' pair's numbers.
                            strStation = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号2")) & "-" & CLng(row("駅番号2")) & strID
                            strStation = folderDepth & strStation

                            '間取図リンク
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strStation & "l.html"" title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strLayoutName & """>" & .strLayoutName & "</a>"
                            End If

                            '写真リンク
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strStation & "p.html"" title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strPictureName & """>" & .strPictureName & "</a>"
                            End If

                            If blnGoogleMap = True Then

                                If blnGetMapLinkOnly = False Then
                                    '地図リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        strInfo &= "<strong> -- </strong><a href=""" & strStation & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strMapName & """>" & .strMapName & "</a>"
                                    End If

                                    '周辺施設リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then
                                        strInfo &= "<strong> -- </strong><a href=""" & strStation & "-lc.html"" title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strLocalName & """>" & .strLocalName & "</a>"
                                    End If
                                Else
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        ' Built only if the first pair was unset or unpublished;
                                        ' otherwise the first pair has already returned.
                                        strPropertyInfoGoogleMap = "          <dd><a href=""" & strStation & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a></dd>"
                                    End If
                                    ' Same early return as for the first pair.
                                    Return strPropertyInfoGoogleMap
                                End If

                            End If

                            If blnGetMapLinkOnly = False Then
                                strInfo &= "</dd>" & vbCrLf
                            End If
                        End If
                    End If

                    ' The third pair follows the same steps again, using the columns with suffix
                    ' 3.
                    If (CLng(row("沿線番号3")) >= 0 And CLng(row("駅番号3")) >= 0) Then
                        If cCommon.Func_TrainHpUpChk(CLng(row("沿線番号3")), intSType) = True And cCommon.Func_StationHpUpChk(CLng(row("沿線番号3")), CLng(row("駅番号3")), intSType) = True Then

                            If blnGetMapLinkOnly = False Then

                                ' Opens the dl only when neither earlier pair qualified.
                                If blnGetMapLinkOnly = False And blnTitleSet = False Then
                                    strInfo = "        <dl>" & vbCrLf
                                    strInfo &= "          <dt>&gt;&gt;関連の" & cProperty.gHp.strTrainNm & "・" & cProperty.gHp.strStationNm & "から検索</dt>" & vbCrLf
                                    blnTitleSet = True
                                End If

                                strInfo &= "          <dd>"


                                If uHpStruct.intStationLinkMode = 0 Then
                                    strTrainLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号3")) & "-" & CLng(row("駅番号3")) & strID & ".html"
                                    strTrainLink = folderDepth & strTrainLink

                                    strStationLink = cProperty.gHp.strStationNm & "別一覧へ"
                                Else
                                    strTrainLink = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号3")) & "-" & CLng(row("駅番号3")) & strID & ".html"
                                    strTrainLink = folderDepth & strTrainLink

                                    strStationLink = .strStationLinkName
                                End If

                                strInfo &= "<a href=""" & strPropLink & "#Train" & CLng(row("沿線番号3")) & """ title=""物件一覧 -- （" & row("沿線3").ToString & "）へ"">物件一覧</a> <strong> -- </strong> <a href=""" & strTrainLink & """ title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & strStationLink & """>" & row("沿線3").ToString & " " & row("駅名3").ToString & "</a>"

                            End If

                            ' Base path for the third pair's layout, picture, map and local links.
                            strStation = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号3")) & "-" & CLng(row("駅番号3")) & strID
                            strStation = folderDepth & strStation

                            '間取図リンク
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strStation & "l.html"" title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strLayoutName & """>" & .strLayoutName & "</a>"
                            End If

                            '写真リンク
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strStation & "p.html"" title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strPictureName & """>" & .strPictureName & "</a>"
                            End If

                            If blnGoogleMap = True Then

                                If blnGetMapLinkOnly = False Then
                                    '地図リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        strInfo &= "<strong> -- </strong><a href=""" & strStation & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strMapName & """>" & .strMapName & "</a>"
                                    End If

                                    '周辺施設リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then
                                        strInfo &= "<strong> -- </strong><a href=""" & strStation & "-lc.html"" title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strLocalName & """>" & .strLocalName & "</a>"
                                    End If
                                Else
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        strPropertyInfoGoogleMap = "          <dd><a href=""" & strStation & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a></dd>"
                                    End If
                                    ' Last station chance for the map link in map-only mode; if no
                                    ' pair returns, control goes on to the area section.
                                    Return strPropertyInfoGoogleMap
                                End If

                            End If
                            ' Closes this pair's dd, as for the earlier pairs.
                            If blnGetMapLinkOnly = False Then
                                strInfo &= "</dd>" & vbCrLf
                            End If

                        End If
                    End If

                    '情報出力
                    If blnTitleSet = True Then
                        ' Closes the station dl only when one of the pairs opened it.
                        strInfo &= "        </dl>" & vbCrLf
                    End If

                End If
            End If

            'エリアリスト
            'エリアリンク用に沿線ＩＤ分岐
            If strID <> "" And (.intRelationLink = 1 Or .intRelationLink = 2) And cProperty.gHp.intAreaList = 1 Then

                ' Reached for relation mode 1 or 2 with a nonempty strID and the site's area list
                ' switched on. In map-only mode it runs only when no station pair returned early.
                Dim strArea As String
                Dim cmdrArea As OleDbCommand
                Dim SQLSentence As String
                Dim objRead As OleDb.OleDbDataReader
                Dim strPic As String
                Dim lngSType As Long

                strPic = ""

                ' strID chooses the visibility column the query filters on. "k", "m" and "t" use
                ' HP表示, "z" and "i" use HP表示J, and any other value also leaves the suffix empty.
                Select Case strID
                    Case "k", "m", "t"
                        strPic = ""
                    Case "z", "i"
                        strPic = "J"
                End Select

                ' All three pairs go into one query, unset ones included, and every value passes
                ' through CLng so only numbers enter the SQL text. DISTINCT lists an area only
                ' once even when it holds several of the property's stations.
                SQLSentence = "SELECT DISTINCT エリアマスタ.* " & _
                              "FROM エリアマスタ INNER JOIN エリア駅 ON エリアマスタ.エリア番号 = エリア駅.エリア番号 " & _
                              "WHERE エリアマスタ.HP表示" & strPic & " = True  " & _
                              "AND ((エリア駅.沿線番号 = " & CLng(row("沿線番号")) & " AND エリア駅.駅番号 = " & CLng(row("駅番号")) & ")  " & _
                              "OR (エリア駅.沿線番号 = " & CLng(row("沿線番号2")) & " AND エリア駅.駅番号 = " & CLng(row("駅番号2")) & ")  " & _
                              "OR (エリア駅.沿線番号 = " & CLng(row("沿線番号3")) & " AND エリア駅.駅番号 = " & CLng(row("駅番号3")) & "))"

                ' Runs on the class's _conn, which must already be open, because ExecuteReader
                ' does not open it.
                cmdrArea = New OleDbCommand(SQLSentence, _conn)

                ' Using disposes the command at the end; the reader is closed separately, both
                ' below and before the early return.
                Using cmdrArea

                    objRead = cmdrArea.ExecuteReader

                    ' With no rows nothing is written, not even the area heading.
                    If objRead.HasRows Then

                        If blnGetMapLinkOnly = False Then
                            ' The area section opens its own dl, separate from the station one.
                            strInfo &= "        <dl>" & vbCrLf
                            '●エリア表示項目追加 2015.02.09
                            strInfo &= "          <dt>&gt;&gt;関連の" & cProperty.gHp.strAreaName & "から検索</dt>" & vbCrLf
                        End If

                        ' Writes one dd per matching area, in the order the reader returns them.
                        Do While objRead.Read
                            If blnGetMapLinkOnly = False Then
                                strInfo &= "          <dd>"
                            End If

                            strAreaNm = objRead.Item("エリア名").ToString

                            If blnGetMapLinkOnly = False Then

                                ' Same absolute or relative rule as for the list file, here
                                ' applied to the area list file. strPropLink is reassigned for
                                ' each area.
                                If cCommon.ConfirmAbsolutePath(.strAreaFileName) = False Then
                                    strArea = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & .strAreaFileName
                                    strPropLink = folderDepth & strArea
                                Else
                                    strPropLink = .strAreaFileName
                                End If

                                ' Area page href: for example, area 5 with strID "k" and no
                                ' prefixes gives "../../area-5k.html". The member "../" comes
                                ' before "../../" here, which yields the same path as the station
                                ' links' order.
                                strLink = CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & "../../area-" & CLng(objRead.Item("エリア番号")) & strID & ".html"
                                strLink = folderDepth & strLink
                                lngSType = SyubetsuNoGet(strID)

                                ' The visible text is the area name followed by the kind label
                                ' taken from cProperty.strSyubetuM at this row's kind.
                                strInfo &= "<a href=""" & strPropLink & """ title=""" & cProperty.gHp.strAreaName & """>" & cProperty.gHp.strAreaName & "</a> <strong> -- </strong> <a href=""" & strLink & """ title=""" & strAreaNm & """>" & strAreaNm & " " & cProperty.strSyubetuM(CInt(row("種別"))) & "</a>"

                            End If

                            ' Base path without extension, built in map-only mode too because the
                            ' map link needs it. For example, "../../area-5k" then gets "l.html",
                            ' "p.html", "-gl.html" or "-lc.html".
                            strLink = CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & "../../area-" & objRead.Item("エリア番号").ToString & strID
                            strLink = folderDepth & strLink

                            '間取図リンク
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT) Then
                                ' Same layout page suffix as for stations, here on the area base
                                ' path.
                                strInfo &= "<strong> -- </strong><a href=""" & strLink & "l.html"" title=""" & strAreaNm & " " & .strLayoutName & """>" & .strLayoutName & "</a>"

                            End If

                            '写真リンク
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE) Then
                                strInfo &= "<strong> -- </strong><a href=""" & strLink & "p.html"" title=""" & strAreaNm & " " & .strPictureName & """>" & .strPictureName & "</a>"
                            End If

                            If blnGoogleMap = True Then
                                If blnGetMapLinkOnly = False Then
                                    '地図リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
                                        ' The map link carries the property number as its
                                        ' fragment, as in the station entries.
                                        strInfo &= "        <strong> -- </strong><a href=""" & strLink & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & strAreaNm & " " & .strMapName & """>" & .strMapName & "</a>"
                                    End If

                                    '周辺施設リンク
                                    If cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then
                                        strInfo &= "<strong> -- </strong><a href=""" & strLink & "-lc.html"" title=""" & strAreaNm & " " & .strLocalName & """>" & .strLocalName & "</a>"
                                    End If
                                Else
                                    ' Unlike the station branches, the map-only area link is built
                                    ' without a ConfirmPicMake check, and it comes from the first
                                    ' area the reader returns.
                                    strPropertyInfoGoogleMap = "          <dd><a href=""" & strLink & "-gl.html#" & CLng(row("物件番号")) & """ title=""" & strAreaNm & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a></dd>"
                                    ' The reader is closed by hand because this return skips the
                                    ' Close below; Using only disposes the command.
                                    objRead.Close()
                                    Return strPropertyInfoGoogleMap
                                End If
                            End If

                            ' Closes this area's dd before the next row is read.
                            If blnGetMapLinkOnly = False Then
                                strInfo &= "</dd>" & vbCrLf
                            End If

                        Loop
                    End If

                    ' This runs only when the reader had rows, so that the area heading opened a
                    ' <dl>.
                    If blnGetMapLinkOnly = False And objRead.HasRows Then
                        strInfo &= "        </dl>" & vbCrLf
                    End If

                    ' Closes the reader on the normal path, whether or not it had rows.
                    If objRead IsNot Nothing Then objRead.Close()

                End Using '(cmdrArea)

            End If

        End With

        ' Returns the station and area markup joined together. It returns "" when no pair or area
        ' qualified, or in map-only mode when no map link was found.
        Return (strInfo)

    End Function

#End Region

End Class
