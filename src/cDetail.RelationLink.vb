' Builds the related-links block of a property detail page from one DataRow. For up to three
' line/station pairs it appends a list that links to the listing-page anchor, the station page and
' optional layout, picture, map and local pages. It then queries the area master joined to area
' stations on _conn and appends a second list of area pages. intRelationLink decides which
' sections run: 0 or 2 runs the station section, and 1 or 2 runs the area section. With
' blnGetMapLinkOnly set, nothing is written to sbHtml and the method returns one map back-link
' anchor instead. Every relative href shares one depth rule, and every page name ends with strID.
Imports System.Data.SqlClient

Imports System.Data.OleDb
Imports System.Net.Mail

Partial Public Class cDetail
    Implements IDisposable

#Region "リレーションリンク生成(内部処理)"
    '関連リンクの表示
    '-250910 標準仕様に伴う修正
    Private Function SetRelationLink(uHpStruct As cDefine.HP_CATEGORY_COLOR_CLASS, ByRef sbHtml As System.Text.StringBuilder, row As DataRow, _
                                     strID As String, blnGoogleMap As Boolean, Optional blnGetMapLinkOnly As Boolean = False, _
                                     Optional intkaiin As Integer = 0) As String
        ' Records whether the station-list header and opening ul have been written, so that only
        ' one header is emitted across the three slots.
        Dim blnHit As Boolean
        ' 0 when 種別 is 2 or less, otherwise 1. It is passed to both the line and station publish
        ' checks, so the same pair can pass for one 種別 group and fail for the other.
        Dim intTokubetsuflg As Integer
        Dim lngSyubetsu As Long
        Dim strSQL As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        Dim strAreaName As String
        Dim strLinkName As String
        Dim strThisPage As String
        Dim strLinkBlank As String
        Dim strMapAreaNm As String
        ' Starts empty, and every assignment to it sits in a map-only branch, so every call
        ' without blnGetMapLinkOnly returns "".
        Dim strMapBackLink As String = ""

        Dim KaiinFlg As String

        ' The extra "../" applies only when 公開オプション is 1 and the caller passes intkaiin 0. The
        ' inline IIf prefix used in each href needs intkaiin = 1, so the two never stack and at
        ' most one level is added on top of "../../". Example: 公開オプション 1 with intkaiin 0 gives
        ' "../../../12-5k.html". 公開オプション 2 with intkaiin 1 gives "../../12-5k.html". CLng throws
        ' on a DBNull here, so the row must hold numbers in these columns.
        If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
            KaiinFlg = "../"
        Else
            KaiinFlg = ""
        End If

        If CLng(row("種別")) <= 2 Then
            intTokubetsuflg = 0
        Else
            intTokubetsuflg = 1
        End If

        With uHpStruct

            ' Map-only calls enter this section whatever intRelationLink is; full calls enter it
            ' only for 0 or 2.
            If blnGetMapLinkOnly = True Or .intRelationLink = 0 Or .intRelationLink = 2 Then
                ' An empty strID skips the whole section. A slot counts only when both its line
                ' and station numbers are zero or more. VB And/Or do not short-circuit, so all six
                ' columns are converted and must be numeric even when only slot 1 is filled.
                If strID <> "" And ((CLng(row("沿線番号")) >= 0 And CLng(row("駅番号")) >= 0) Or (CLng(row("沿線番号2")) >= 0 And CLng(row("駅番号2")) >= 0) Or (CLng(row("沿線番号3")) >= 0 And CLng(row("駅番号3")) >= 0)) Then

                    ' Computed once and reused for every slot's "#Train" anchor. A path that
                    ' ConfirmAbsolutePath accepts is used unchanged; a relative one gets the same
                    ' depth prefix as the station pages.
                    If cCommon.ConfirmAbsolutePath(.strIchiranFileName) = False Then
                        strLinkBlank = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & .strIchiranFileName
                        strLinkBlank = KaiinFlg & strLinkBlank
                    Else
                        strLinkBlank = .strIchiranFileName
                    End If

                    '物価番号から沿線情報を作るとき
                    If CLng(row("沿線番号")) >= 0 And CLng(row("駅番号")) >= 0 Then

                        ' The slot is skipped unless both publish checks pass. A skipped slot
                        ' writes no li and, in map-only mode, does not return, so the next slot
                        ' gets its turn.
                        If cCommon.Func_TrainHpUpChk(CLng(row("沿線番号")), intTokubetsuflg) = True And cCommon.Func_StationHpUpChk(CLng(row("沿線番号")), CLng(row("駅番号")), intTokubetsuflg) = True Then

                            If blnGetMapLinkOnly = False Then

                                ' Slot 1 opens the list without testing blnHit because nothing
                                ' earlier can have set it.
                                sbHtml.AppendLine("    <ul class=""station-list"">")
                                sbHtml.AppendLine("      <li>" & "■関連の" & cProperty.gHp.strTrainNm & "・" & cProperty.gHp.strStationNm & "から検索■" & "</li>")
                                blnHit = True
                                strLinkName = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号")) & "-" & CLng(row("駅番号")) & strID & ".html"
                                strLinkName = KaiinFlg & strLinkName
                                If uHpStruct.intStationLinkMode = 0 Then
                                    strThisPage = cProperty.gHp.strStationNm & "別一覧へ"
                                Else
                                    strThisPage = uHpStruct.strStationLinkName
                                End If
                                ' The li is left open so that the optional sub-links below land
                                ' inside it. It is closed after them.
                                sbHtml.AppendLine("      <li>" & "<a href=""" & strLinkBlank & "#Train" & CLng(row("沿線番号")) & """" & " title=""物件一覧 -- （" & row("沿線").ToString & "）へ" & """>物件一覧</a>" & " <strong> -- </strong> " & "<a href=""" & strLinkName & """" & " title=""" & row("沿線").ToString & " " & row("駅名").ToString() & " " & strThisPage & """>" & row("沿線").ToString & " " & row("駅名").ToString & "</a>")
                            End If

                            ' Base without ".html" so that suffixes can be added, for example
                            ' "../../12-5k" becomes "../../12-5kl.html", "…p.html",
                            ' "…-gl.html#<物件番号>" or "…-lc.html". It is built outside the map-only
                            ' test because the map-only branch needs it as well.
                            strLinkName = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号")) & "-" & CLng(row("駅番号")) & strID
                            strLinkName = KaiinFlg & strLinkName
                            ' Each sub-link appears only when ConfirmPicMake reports its mode as
                            ' enabled in .intPicMake.
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LAYOUT) = True Then
                                sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "l.html" & """" & " title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strLayoutName & """>" & .strLayoutName & "</a>")
                            End If

                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_PICTURE) = True Then
                                sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "p.html" & """" & " title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strPictureName & """>" & .strPictureName & "</a>")
                            End If

                            ' Map and local links depend on blnGoogleMap. When it is False in
                            ' map-only mode, this slot returns nothing and control continues to
                            ' the later slots and possibly the area section.
                            If blnGoogleMap = True Then
                                If blnGetMapLinkOnly = False Then
                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                        sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strMapName & """>" & .strMapName & "</a>")
                                    End If

                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LOCAL) = True Then
                                        sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "-lc.html" & """" & " title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strLocalName & """>" & .strLocalName & "</a>")
                                    End If
                                Else
                                    ' Same -gl.html#物件番号 href as the full-mode map link, but the
                                    ' anchor text is the global strMapBackLink label.
                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                        strMapBackLink = "<a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & row("沿線").ToString & " " & row("駅名").ToString & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a>"
                                    End If
                                    ' Returns from the first slot that passes the publish checks.
                                    ' It returns even when map mode is off, giving "", so later
                                    ' slots and the area section are never reached.
                                    Return strMapBackLink
                                End If
                            End If

                            If blnGetMapLinkOnly = False Then
                                sbHtml.AppendLine("      </li>")
                            End If
                        End If
                    End If

                    '物価番号2から沿線情報を2つめの作るとき  SelectDetailDetailで振り替えている
                    If CLng(row("沿線番号2")) >= 0 And CLng(row("駅番号2")) >= 0 Then
                        ' Slot 2 repeats slot 1 with the 2-suffixed columns. The map anchor still
                        ' uses the row's single 物件番号.
                        If cCommon.Func_TrainHpUpChk(CLng(row("沿線番号2")), intTokubetsuflg) = True And cCommon.Func_StationHpUpChk(CLng(row("沿線番号2")), CLng(row("駅番号2")), intTokubetsuflg) = True Then
                            ' Opens the list only if slot 1 did not, so a row whose first pair is
                            ' unpublished still gets exactly one header.
                            If blnGetMapLinkOnly = False And blnHit = False Then
                                sbHtml.AppendLine("    <ul class=""station-list"">")
                                sbHtml.AppendLine("      <li>" & "■関連の" & cProperty.gHp.strTrainNm & "・" & cProperty.gHp.strStationNm & "から検索■" & "</li>")
                                blnHit = True
                            End If

                            If blnGetMapLinkOnly = False Then
                                ' Example: 沿線番号2 30 and 駅番号2 4 with strID "m" give
                                ' "../../30-4m.html" at the base depth.
                                strLinkName = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号2")) & "-" & CLng(row("駅番号2")) & strID & ".html"
                                strLinkName = KaiinFlg & strLinkName
                                If uHpStruct.intStationLinkMode = 0 Then
                                    strThisPage = cProperty.gHp.strStationNm & "別一覧へ"
                                Else
                                    strThisPage = uHpStruct.strStationLinkName
                                End If
                                sbHtml.AppendLine("      <li>" & "<a href=""" & strLinkBlank & "#Train" & CLng(row("沿線番号2")) & """" & " title=""物件一覧 -- （" & row("沿線2").ToString & "）へ" & """>物件一覧</a>" & " <strong> -- </strong> " & "<a href=""" & strLinkName & """" & " title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & strThisPage & """>" & row("沿線2").ToString & " " & row("駅名2").ToString & "</a>")
                            End If

                            ' Suffix base for slot 2, built the same way as slot 1's.
                            strLinkName = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号2")) & "-" & CLng(row("駅番号2")) & strID
                            strLinkName = KaiinFlg & strLinkName
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LAYOUT) = True Then
                                sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "l.html" & """" & " title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strLayoutName & """>" & .strLayoutName & "</a>")
                            End If

                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_PICTURE) = True Then
                                sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "p.html" & """" & " title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strPictureName & """>" & .strPictureName & "</a>")
                            End If

                            If blnGoogleMap = True Then
                                If blnGetMapLinkOnly = False Then
                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                        sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strMapName & """>" & .strMapName & "</a>")
                                    End If

                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LOCAL) = True Then
                                        sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "-lc.html" & """" & " title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strLocalName & """>" & .strLocalName & "</a>")
                                    End If
                                Else
                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                        strMapBackLink = "<a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & row("沿線2").ToString & " " & row("駅名2").ToString & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a>"
                                    End If
                                    ' In map-only mode, slot 2 is reached only when slot 1 did not
                                    ' qualify, so its anchor is returned instead.
                                    Return strMapBackLink
                                End If
                            End If

                            If blnGetMapLinkOnly = False Then
                                sbHtml.AppendLine("      </li>")
                            End If
                        End If
                    End If

                    '物価番号3から沿線情報を3つめの作るとき  SelectDetailDetailで振り替えている
                    If CLng(row("沿線番号3")) >= 0 And CLng(row("駅番号3")) >= 0 Then
                        ' Slot 3 follows the same steps with the 3-suffixed columns.
                        If cCommon.Func_TrainHpUpChk(CLng(row("沿線番号3")), intTokubetsuflg) = True And cCommon.Func_StationHpUpChk(CLng(row("沿線番号3")), CLng(row("駅番号3")), intTokubetsuflg) = True Then
                            ' This is the last slot. blnHit is still set here, because the closing
                            ' list tag below reads the flag.
                            If blnGetMapLinkOnly = False And blnHit = False Then
                                sbHtml.AppendLine("    <ul class=""station-list"">")
                                sbHtml.AppendLine("      <li>" & "■関連の" & cProperty.gHp.strTrainNm & "・" & cProperty.gHp.strStationNm & "から検索■" & "</li>")
                                blnHit = True
                            End If

                            If blnGetMapLinkOnly = False Then
                                strLinkName = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号3")) & "-" & CLng(row("駅番号3")) & strID & ".html"
                                strLinkName = KaiinFlg & strLinkName
                                If uHpStruct.intStationLinkMode = 0 Then
                                    strThisPage = cProperty.gHp.strStationNm & "別一覧へ"
                                Else
                                    strThisPage = uHpStruct.strStationLinkName
                                End If
                                sbHtml.AppendLine("      <li>" & "<a href=""" & strLinkBlank & "#Train" & CLng(row("沿線番号3")) & """" & " title=""物件一覧 -- （" & row("沿線3").ToString & "）へ" & """>物件一覧</a>" & " <strong> -- </strong> " & "<a href=""" & strLinkName & """" & " title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & strThisPage & """>" & row("沿線3").ToString & " " & row("駅名3").ToString & "</a>")
                            End If

                            strLinkName = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & CLng(row("沿線番号3")) & "-" & CLng(row("駅番号3")) & strID
                            strLinkName = KaiinFlg & strLinkName
                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LAYOUT) = True Then
                                sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "l.html" & """" & " title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strLayoutName & """>" & .strLayoutName & "</a>")
                            End If

                            If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_PICTURE) = True Then
                                sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "p.html" & """" & " title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strPictureName & """>" & .strPictureName & "</a>")
                            End If

                            If blnGoogleMap = True Then
                                If blnGetMapLinkOnly = False Then
                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                        sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strMapName & """>" & .strMapName & "</a>")
                                    End If

                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LOCAL) = True Then
                                        sbHtml.AppendLine("        <strong> -- </strong><a href=""" & strLinkName & "-lc.html" & """" & " title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strLocalName & """>" & .strLocalName & "</a>")
                                    End If
                                Else
                                    If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                        strMapBackLink = "<a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & row("沿線3").ToString & " " & row("駅名3").ToString & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a>"
                                    End If
                                    Return strMapBackLink
                                End If
                            End If

                            If blnGetMapLinkOnly = False Then
                                sbHtml.AppendLine("      </li>")
                            End If

                        End If

                    End If

                    ' Closes the station list only when some slot opened it; map-only calls never
                    ' write it.
                    If blnGetMapLinkOnly = False And blnHit = True Then sbHtml.AppendLine("    </ul>")

                End If

            End If

            '関連リンク
            If strID <> "" And (.intRelationLink = 1 Or .intRelationLink = 2) Then
                ' Area links need the global intAreaList to be 1. This section is also reached in
                ' map-only mode when intRelationLink is 1 or 2 and no station slot returned
                ' earlier.
                If cProperty.gHp.intAreaList = 1 Then
                    strMapAreaNm = ""
                    ' Picks the display-flag column. "k", "m" and "t" keep HP表示, "z" and "i" use
                    ' HP表示J, and any other strID also keeps HP表示.
                    Select Case strID
                        Case "k", "m", "t"
                            strMapAreaNm = ""
                        Case "z", "i"
                            strMapAreaNm = "J"
                    End Select

                    ' DISTINCT lists an area once even when several of the row's pairs belong to
                    ' it. Only CLng results are spliced into the text, so the inserted parts are
                    ' plain integers. All three pairs are always in the OR list, including slots
                    ' with negative numbers.
                    strSQL = "SELECT DISTINCT エリアマスタ.* FROM " _
                      & "エリアマスタ INNER JOIN エリア駅 ON エリアマスタ.エリア番号 = エリア駅.エリア番号 " _
                      & "WHERE エリアマスタ.HP表示" & strMapAreaNm & " = True  " _
                      & "AND ((エリア駅.沿線番号 = " & CLng(row("沿線番号")) & " AND エリア駅.駅番号 = " & CLng(row("駅番号")) & ") " _
                      & " OR (エリア駅.沿線番号 = " & CLng(row("沿線番号2")) & " AND エリア駅.駅番号 = " & CLng(row("駅番号2")) & ") " _
                      & " OR (エリア駅.沿線番号 = " & CLng(row("沿線番号3")) & " AND エリア駅.駅番号 = " & CLng(row("駅番号3")) & "))"

                    ' The command runs on the class connection _conn and is disposed in Finally,
                    ' whether reading succeeds or throws.
                    cmd = New OleDbCommand(strSQL, _conn)
                    Try

                        rdr = cmd.ExecuteReader()

                        ' With no matching areas, no area list is written and strMapBackLink keeps
                        ' its current value.
                        If rdr.HasRows Then
                            If blnGetMapLinkOnly = False Then
                                sbHtml.AppendLine("    <ul class=""station-list"">")
                                sbHtml.AppendLine("      <li>" & "■関連の" & cProperty.gHp.strAreaName & "から検索■" & "</li>")
                            End If
                            ' One entry per area row. The header above is written once before the
                            ' loop.
                            Do Until rdr.Read() = False
                                strAreaName = rdr("エリア名").ToString

                                If blnGetMapLinkOnly = False Then
                                    ' Area index href, under the same absolute-path rule as the
                                    ' listing page.
                                    If cCommon.ConfirmAbsolutePath(.strAreaFileName) = False Then
                                        strLinkBlank = "../../" & CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & .strAreaFileName
                                        strLinkBlank = KaiinFlg & strLinkBlank
                                    Else
                                        strLinkBlank = .strAreaFileName
                                    End If
                                    ' Example: エリア番号 7 with strID "z" gives "../../area-7z.html".
                                    ' Here the IIf "../" comes before "../../", which yields the
                                    ' same string as the station order. The link text appends
                                    ' strSyubetuM at CInt(種別), so 種別 must be a valid index into
                                    ' it.
                                    strLinkName = CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & "../../" & "area-" & CStr(CLng(rdr("エリア番号"))) & strID & ".html"
                                    strLinkName = KaiinFlg & strLinkName
                                    lngSyubetsu = SyubetsuNoGet(strID)
                                    sbHtml.AppendLine("      <li>" & "<a href=""" & _
                                                      strLinkBlank & """" & " title=""" & cProperty.gHp.strAreaName & """>" & _
                                                      cProperty.gHp.strAreaName & "</a>" & " <strong> -- </strong> " & _
                                                      "<a href=""" & _
                                                      strLinkName & """" & " title=""" & strAreaName & """>" & strAreaName & " " & cProperty.strSyubetuM(CInt(row("種別"))) & "</a>")
                                End If

                                ' Suffix base without ".html", built from the reader value's text,
                                ' so it matches the page href for integer area numbers.
                                strLinkName = CStr(IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")) & "../../" & "area-" & rdr("エリア番号").ToString & strID

                                strLinkName = KaiinFlg & strLinkName

                                ' Same ConfirmPicMake gating as the station slots, applied per
                                ' area.
                                If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LAYOUT) = True Then
                                    sbHtml.AppendLine("        <strong> -- </strong>" & "<a href=""" & strLinkName & "l.html" & """" & " title=""" & strAreaName & " " & .strLayoutName & """>" & .strLayoutName & "</a>")
                                End If

                                If blnGetMapLinkOnly = False And cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_PICTURE) = True Then
                                    sbHtml.AppendLine("        <strong> -- </strong>" & "<a href=""" & strLinkName & "p.html" & """" & " title=""" & strAreaName & " " & .strPictureName & """>" & .strPictureName & "</a>")
                                End If

                                If blnGoogleMap = True Then
                                    If blnGetMapLinkOnly = False Then
                                        If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_MAP) = True Then
                                            sbHtml.AppendLine("        <strong> -- </strong>" & "<a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & strAreaName & " " & .strMapName & """>" & .strMapName & "</a>")
                                        End If
                                        If cCommon.ConfirmPicMake(CType(.intPicMake, cDefine.PIC_LIST_TYPE), cDefine.PIC_LIST_TYPE.MODE_LOCAL) = True Then
                                            sbHtml.AppendLine("        <strong> -- </strong>" & "<a href=""" & strLinkName & "-lc.html" & """" & " title=""" & strAreaName & " " & .strLocalName & """>" & .strLocalName & "</a>")
                                        End If
                                    Else
                                        ' Overwritten on every area row with no MODE_MAP test and
                                        ' no early return, so the last area read supplies the
                                        ' returned link.
                                        strMapBackLink = "<a href=""" & strLinkName & "-gl.html#" & CLng(row("物件番号")) & """" & " title=""" & strAreaName & " " & .strMapName & """>" & cProperty.gHp.strMapBackLink & "</a>"
                                    End If
                                End If
                            Loop

                            ' After the loop, one closing li and the closing ul are written for
                            ' the whole area list.
                            If blnGetMapLinkOnly = False Then
                                sbHtml.AppendLine("      </li>")
                                sbHtml.AppendLine("    </ul>")
                            End If

                        End If

                        '最後にクローズ
                        If rdr IsNot Nothing Then
                            ' Closes the reader on the normal path before the command is disposed.
                            rdr.Close()
                        End If

                    Finally
                        ' Runs on success and on exception, so the command never outlives this
                        ' call.
                        If cmd IsNot Nothing Then
                            CType(cmd, IDisposable).Dispose()
                        End If
                    End Try
                End If

            End If

        End With
        ' Reached in full mode, where the result is always "". It is also reached in map-only mode
        ' when no station slot returned, giving the last area's back link or "".
        Return strMapBackLink
    End Function

#End Region

End Class
