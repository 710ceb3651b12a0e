' Builds one property detail HTML page from a template and writes it to a file. MakeShosaiCT takes
' one property row and the site's display settings. The row's type and publish option, together
' with the member flag, decide which template is used, which folder the page goes in, and how many
' "../" steps each relative link needs. The template's [[ %...% ]] placeholders are then filled
' one by one: meta text, breadcrumb, inquiry form, map, photos, related links, loan and YouTube
' blocks. Last come the company-info and custom replacements, and the page is written over the old
' file.
Imports System.IO
Imports System.Text

Partial Public Class cDetail
    Implements IDisposable

    ''' <summary>
    ''' 詳細ページ作成(自由編集)
    ''' </summary>
    ''' <param name="uHpStruct">HP構造体</param>
    ''' <param name="row">データ行</param>
    ''' <param name="intkaiin">会員状態</param>
    ''' <remarks></remarks>
    Private Sub MakeShosaiCT(ByRef uHpStruct As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal row As DataRow, Optional ByVal intkaiin As Integer = 0)
        ' Holds the template text; every later step rewrites this string in place until WriteFile
        ' saves it.
        Dim strFileCss As String        'テンプレート内容
        Dim oCss As cCssFile
        Dim strSrcFileName As String    '作成フォルダー
        Dim strFileName As String       'ファイル名
        Dim intTest As Integer
        Dim strKeyWords As String
        Dim strDescription As String
        Dim strTitle As String
        Dim strPanKuzuka As String
        Dim strPankuzukaIchiran As String
        Dim strPankuzukaChihouKensaku As String
        Dim strPankuzukaTop As String
        Dim strCssFileName As String
        Dim strKarituKekka As String
        Dim strGoogleMapCode As String
        ' Set to True only when the map tier allows it and the row has a 物件ID; it is passed on to
        ' both relation-link builders.
        Dim blnMap As Boolean
        ' True once a line or station link, or a featured-category link, has been found; decides
        ' whether the list and station breadcrumb pieces are kept or blanked.
        Dim blnLink As Boolean
        ' Featured-category rows for this property's type group, in display order; their positions
        ' line up with the characters of the row's 特選コード.
        Dim dtTokusen() As DataRow
        Dim strToiawase As String
        ' 0 for types up to SYUBETU_TOCHI and 1 above it; picks the featured-category set and is
        ' passed to the line and station page checks.
        Dim intTrainHp As Integer
        Dim bt As StringBuilder
        Dim sbKensaku As StringBuilder
        Dim lngImgHeight As Long                'リサイズ後高さ
        Dim lngImgWidth As Long                 'リサイズ後横幅
        ' Extra "../" added to relative links when the page is written one folder deeper, under
        ' the mail folder.
        Dim strPath As String
        ' Prefix for the update-schedule script path: strPath plus one more "../" for member-only
        ' or member pages.
        Dim strtestFlg As String
        Dim strUpdateDay As String
        Dim strStype As String             '種別
        Dim strStation As String
        Dim strRelation As String
        Dim lngInt As Integer
        Dim intKaiinChk As Integer


        ' Logs the property number and member flag at debug level before any work, so a failed
        ' page can be traced to its row.
        cLogger.LogWrite(String.Format("詳細ページ作成(自由編集) 物件番号:{0} 会員状態:{1}", CLng(row("物件番号")), intkaiin), cLogger.MessageType.Debug, Nothing)
        Try
            ' The fixed-key helper is rebuilt on each call with the member flag; intkaiin = 1
            ' passes True.
            _cFixedKey = New cFixedKey(IIf(intkaiin = 1, True, False), False)
            strFileCss = ""
            'テンプレート選択
            If CLng(row("種別")) <= cDefine.ENM_SYUBETU_MAX.SYUBETU_TOCHI Then
                ' Residential types (up to SYUBETU_TOCHI) use set 0.
                intTrainHp = 0
            Else
                intTrainHp = 1
            End If
            ' Publish option 1 seen by a non-member is the mail-access case. Its page lives in an
            ' extra mail subfolder, so relative links need one more "../".
            If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                strPath = "../"
            Else
                strPath = ""
            End If
            '会員限定 
            If CLng(row("公開オプション")) = 1 OrElse CLng(row("公開オプション")) = 2 OrElse _
                                      (CLng(row("公開オプション")) <> 2 And intkaiin = 1) Then
                ' A 種別 value outside the five listed cases matches no Case, so strFileCss stays ""
                ' and an empty page is written.
                Select Case CLng(row("種別"))
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_KODATE
                        strFileCss = m_TemplateSyousai_KS
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_MANSYON
                        strFileCss = m_TemplateSyousai_MS
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_TOCHI
                        strFileCss = m_TemplateSyousai_TS
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_ZAIGOU
                        strFileCss = m_TemplateSyousai_ZS
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_MAX
                        strFileCss = m_TemplateSyousai_IS
                End Select
            Else '通常(HP公開、送客可)
                ' Normal templates use the same type-to-template mapping with the …N suffix.
                Select Case CLng(row("種別"))
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_KODATE
                        strFileCss = m_TemplateSyousai_KN
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_MANSYON
                        strFileCss = m_TemplateSyousai_MN
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_TOCHI
                        strFileCss = m_TemplateSyousai_TN
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_ZAIGOU
                        strFileCss = m_TemplateSyousai_ZN
                    Case cDefine.ENM_SYUBETU_MAX.SYUBETU_MAX
                        strFileCss = m_TemplateSyousai_IN
                End Select
            End If
            ' The CSS helper is told the data mode, member type and page type, and then asked for
            ' a file name; residential types from KODATE to TOCHI use KYOJYU_MODE and the rest use
            ' JIGYOU_MODE.
            oCss = New cCssFile
            With oCss
                If CLng(row("種別")) >= cDefine.ENM_SYUBETU_MAX.SYUBETU_KODATE And CLng(row("種別")) <= cDefine.ENM_SYUBETU_MAX.SYUBETU_TOCHI Then
                    .m_DataType = cCssFile.ENUM_DATA_TYPE.KYOJYU_MODE
                Else
                    .m_DataType = cCssFile.ENUM_DATA_TYPE.JIGYOU_MODE
                End If

                .m_MemberType = intkaiin
                .m_PageType = cCssFile.ENUM_PAGE_TYPE.DESCRIPTON_PAGE
                strCssFileName = .GetCssFileName(False)
            End With
            oCss = Nothing
            ' テンプレート地のフォルダー作成
            strSrcFileName = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\")

            ' The output folder follows the same publish rules as strPath. Option 1 for a
            ' non-member goes to mail. Option 2, or any member page, goes to kaiin. Everything
            ' else stays directly under B_Html.
            If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then 'メールからのアクセスの場合
                strSrcFileName = strSrcFileName & cCommon.VBAddBackslash("mail")
            ElseIf CLng(row("公開オプション")) = 2 Or intkaiin = 1 Then
                strSrcFileName = strSrcFileName & cCommon.VBAddBackslash("kaiin")
            End If

            ' Pages are bucketed by property number integer-divided by 5000. For example, 12345 \
            ' 5000 = 2, giving …\syousai\2\; the member-page links built further down use the same
            ' bucket.
            strSrcFileName = strSrcFileName & cCommon.VBAddBackslash("syousai") & cCommon.VBAddBackslash((CLng(row("物件番号")) \ 5000).ToString)
            ' Creates the bucket folder on first use so the write at the end does not fail on a
            ' missing path.
            If Directory.Exists(strSrcFileName) = False Then
                Directory.CreateDirectory(strSrcFileName)
            End If
            ' The file name is the property number plus "dat.html", for example 12345dat.html.
            strFileName = strSrcFileName & CLng(row("物件番号")).ToString & "dat.html"
            ' One extra "../" for option 2 or member pages, which sit one folder deeper under
            ' kaiin.
            strtestFlg = IIf(CLng(row("公開オプション")) = 2, "../", IIf(intkaiin = 1, "../", ""))
            strtestFlg = strPath + strtestFlg
            '沿線・駅設定ファイルの更新処理
            strKeyWords = ""
            ' Builds a comma-separated keyword list, adding a comma only when the list is already
            ' non-empty. The line name goes in first, and the station name is added only when it
            ' differs. With line "L", station "S" and address "A", the list becomes "L,S,A",
            ' followed by the type name from strSyubetuM.
            strKeyWords = IIf(row("沿線").ToString = "", "", IIf(strKeyWords = "", "", ",") & row("沿線").ToString)
            If row("沿線").ToString <> row("駅名").ToString Then
                strKeyWords = strKeyWords & IIf(row("駅名").ToString = "", "", IIf(strKeyWords = "", "", ",") & row("駅名").ToString)
            End If
            strKeyWords = strKeyWords & IIf(row("住所1").ToString = "", "", IIf(strKeyWords = "", "", ",") & row("住所1").ToString)
            ' The type name is added only when 種別 lies between SYUBETU_KODATE and SYUBETU_MAX,
            ' which keeps the strSyubetuM index in that range.
            If CLng(row("種別")) >= cDefine.ENM_SYUBETU_MAX.SYUBETU_KODATE And CLng(row("種別")) <= cDefine.ENM_SYUBETU_MAX.SYUBETU_MAX Then
                strKeyWords = strKeyWords & IIf(strKeyWords = "", "", ",") & cProperty.strSyubetuM(CInt(row("種別")))
            End If

            'diskriptionh
            strTitle = Trim(row("沿線").ToString & IIf(row("沿線").ToString <> row("駅名").ToString, " " & row("駅名").ToString, ""))

            ' The title is the trimmed line name plus " station" when it differs, for example "L
            ' S"; it is reused in the description, the page title and the breadcrumb.
            strDescription = strTitle

            ' With title "L S" and m_Custom = 0 this gives "L Sの売買物件情報をご紹介。"; with an empty title,
            ' the "の" is dropped.
            strDescription = strDescription & IIf(strTitle = "", "", "の") & IIf(m_Custom = 0, "売買", "") & "物件情報をご紹介。"

            ' ",不動産" (and ",売買" when m_Custom = 0) is appended only if some keyword already
            ' exists, so an empty list stays empty.
            strKeyWords = strKeyWords & IIf(strKeyWords = "", "", ",不動産" & IIf(m_Custom = 0, ",売買", ""))


            ' The second sentence repeats the title with "周辺の" only when the title is non-empty,
            ' and always ends with the company name from gHp.
            strDescription = strDescription & IIf(strTitle = "", "", strTitle & "周辺の") & "不動産物件情報は" & cProperty.gHp.strCompany & "にお任せください。"

            ' The meta keywords and description are replaced first, before any other placeholder.
            strFileCss = Replace(strFileCss, "[[ %KeyWords% ]]", strKeyWords)
            strFileCss = Replace(strFileCss, "[[ %Description% ]]", strDescription)


            '特選項目表示
            If CLng(row("種別")) <= cDefine.ENM_SYUBETU_MAX.SYUBETU_TOCHI Then
                ' Residential types take rows with 切替フラグ = 0 and the others take rows with 切替フラグ =
                ' 1; both are sorted by 表示順番.
                dtTokusen = cProperty.DtTokusen.Select("切替フラグ = 0", "表示順番")
            Else
                dtTokusen = cProperty.DtTokusen.Select("切替フラグ = 1", "表示順番")
            End If
            strToiawase = ""
            ' DataTable.Select returns an empty array when nothing matches, and its UBound is -1,
            ' so the loop is skipped.
            If UBound(dtTokusen) >= 0 Then

                ' Each featured row i is checked against character i+1 of 特選コード. For example, with
                ' code "0101", rows 1 and 3 (zero-based) are linked, provided their HP表示 is True.
                For intTest = 0 To UBound(dtTokusen)
                    ' 特選表示
                    If Mid(row("特選コード").ToString, intTest + 1, 1) = "1" And CBool(dtTokusen(intTest).Item("HP表示")) = True Then
                        ' Separates the links with "｜": an empty list stays empty and a non-empty
                        ' one gets the separator before the next link.
                        strToiawase = IIf(strToiawase = "", "", strToiawase & "｜")
                        ' The link climbs out of the syousai bucket folders with "../../", plus
                        ' strPath. One more "../" is added for member pages that are not option 2
                        ' when the site is member-only or the test mode is 0.
                        strToiawase = strToiawase & "<a href=""../../" + strPath
                        strToiawase = strToiawase & IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")
                        strToiawase = strToiawase & dtTokusen(intTest).Item("ファイル名").ToString & _
                            ".html"" title=""" & dtTokusen(intTest).Item("特選名称").ToString & "で検索"">" & _
                            dtTokusen(intTest).Item("特選名称").ToString & "</a>"
                    End If

                Next
            End If
            '旧ファイルを削除
            If File.Exists(strFileName) = True Then
                'ファイルを削除する
                My.Computer.FileSystem.DeleteFile(strFileName, _
                                              Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                                                Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently,
                        Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
            End If
            ' Fields of uHpStruct used below (inquiry title, link titles and addresses) are read
            ' through this With block.
            With uHpStruct
                ' The next-update script tag is inserted only when cProperty.UpDateDay is empty;
                ' otherwise the placeholder is cleared.
                If cProperty.UpDateDay = "" Then

                    ' strUpdateDay is reused here as a scratch string for several unrelated values
                    ' below.
                    strUpdateDay = "<script type=""text/javascript"" src=""../../" + strtestFlg + "option/koushinyotei.js""></script>"
                    strFileCss = Replace(strFileCss, "[[ %次回更新予定日javafile% ]]", strUpdateDay)

                Else
                    strFileCss = Replace(strFileCss, "[[ %次回更新予定日javafile% ]]", "")
                End If

                ' The tracking script is inserted only when intUTM = 1.
                If cProperty.gHp.intUTM = 1 Then
                    strUpdateDay = "<script src=""/__utm.js"" type=""text/javascript""></script>"
                    strFileCss = Replace(strFileCss, "[[ %MivivioUTM% ]]", strUpdateDay)

                Else
                    strFileCss = Replace(strFileCss, "[[ %MivivioUTM% ]]", "")
                End If

                ' The type symbol feeds the property number, the station page file names, and the
                ' check that decides whether breadcrumb links are built.
                strStype = cCommon.SyubetuSymbolGet(CLng(row("種別")))

                ' The page title is "物件詳細情報｜", prefixed with "売買" when m_Custom = 0. It then shows
                ' either "No." with the number from GetBukkenNoAdd (intBCodeMode = 0) or "物件コード."
                ' with the row's code, followed by the title.
                strPanKuzuka = IIf(m_Custom = 0, "売買", "") & "物件詳細情報｜" & IIf(cProperty.gHp.intBCodeMode = 0, "No." & cCommon.GetBukkenNoAdd("B" & strStype & CLng(row("物件番号"))), "物件コード." & row("物件コード").ToString) & _
                    " " & strTitle
                strFileCss = Replace(strFileCss, "[[ %Title% ]]", strPanKuzuka)

                ' With the PHP form option, the reference is either the generated number or the
                ' property code, depending on intToiawaseNo.
                If cProperty.gHp.intToiawaseFrom = 1 Then
                    strUpdateDay = IIf(cProperty.gHp.intToiawaseNo = 0, _
                        cCommon.GetBukkenNoAdd("B" & strStype & CLng(row("物件番号"))), row("物件コード").ToString)
                    ' The Count argument of 1 replaces only the first inquiry placeholder with the
                    ' False variant of the form. The next Replace then fills every remaining
                    ' occurrence with the True variant, so the order of these two calls matters.
                    strFileCss = Replace(strFileCss, "[[ %問い合わせ% ]]", _
                        cCommon.ToiawasePHPForm(strUpdateDay, .strInquiryTitle, False), , 1)
                    strFileCss = Replace(strFileCss, "[[ %問い合わせ% ]]", _
                        cCommon.ToiawasePHPForm(strUpdateDay, .strInquiryTitle, True))
                Else
                    ' Without the PHP form, every inquiry placeholder gets the normal template.
                    strFileCss = Replace(strFileCss, "[[ %問い合わせ% ]]", cCommon.ToiawaseNormalTemplate())
                End If

                '沿線リンク先を確認する
                strFileCss = Replace(strFileCss, "[[ %希望条件URL% ]]", _
                                      KiboJoken(uHpStruct, intkaiin, CLng(row("公開オプション"))))

                ' The update date is read once from cCommon and written into every 更新日
                ' placeholder.
                strUpdateDay = cCommon.UpDateNoWrite()
                strFileCss = Replace(strFileCss, "[[ %更新日% ]]", strUpdateDay)
                'google Map編集
                If m_GoogleMapType >= cProperty.ENUM_SYSTEM_TYPE.ENUM_FREE_USER_TYPE And Not row.IsNull("物件ID") Then
                    blnMap = True
                End If

                ' The breadcrumb shell keeps the three link placeholders unfilled. It is put into
                ' the page before those placeholders are replaced, so the later Replace calls fill
                ' both the page's own placeholders and the ones inside this shell.
                strStation = "    <div id=""breadcrumb"">" & "[[ %トップページリンク% ]]" & "[[ %物件一覧リンク% ]]" & "[[ %駅別一覧リンク% ]]"
                ' The last breadcrumb item is the custom text when the description mode is
                ' NON_DISPLAY, and the page title otherwise.
                strStation = strStation & IIf(uHpStruct.intBreadcrumbDescription = cDefine.DISPLAY_MODE_BUKKEN_INFO.NON_DISPLAY, uHpStruct.strBreadcrumbDescriptionText, strPanKuzuka)

                ' The top link anchor keeps its href as a placeholder until the top URL is known
                ' just below.
                strPankuzukaTop = "<a href=""" & "[[ %トップページリンク% ]]" & """ title=""" & uHpStruct.strGoTopTitle & _
                                    """ target=""" & uHpStruct.strGoTopTarget & _
                                    """>" & uHpStruct.strGoTopTitle & "</a>&nbsp;&gt;&nbsp;"

                ' A relative top file name gets the same "../../", member "../" and strPath prefix
                ' as the other links; an absolute one is used as it is.
                If cCommon.ConfirmAbsolutePath(uHpStruct.strGoTopFileName) = False Then
                    strKarituKekka = "../../" & IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & uHpStruct.strGoTopFileName
                    strKarituKekka = strPath & strKarituKekka
                    strPankuzukaTop = Replace(strPankuzukaTop, "[[ %トップページリンク% ]]", strKarituKekka)
                    ' This fills the template's bare top-link placeholders with the URL before the
                    ' breadcrumb shell is inserted, so those later get the full anchor instead.
                    strFileCss = Replace(strFileCss, "[[ %トップページリンク% ]]", strKarituKekka)
                Else
                    strKarituKekka = uHpStruct.strGoTopFileName
                    strPankuzukaTop = Replace(strPankuzukaTop, "[[ %トップページリンク% ]]", strKarituKekka)
                    strFileCss = Replace(strFileCss, "[[ %トップページリンク% ]]", strKarituKekka)
                End If

                strPankuzukaIchiran = "<a href=""" & "[[ %物件一覧リンク% ]]" & """ title=""" & uHpStruct.strIchiranTitle & _
                        """ target=""" & uHpStruct.strIchiranTarget & _
                        """>" & uHpStruct.strIchiranTitle & "</a>&nbsp;&gt;&nbsp;"

                ' Mode 0 labels the station link with the site's station word plus "別一覧"; any
                ' other mode uses the custom link name.
                If uHpStruct.intStationLinkMode = 0 Then
                    strPankuzukaChihouKensaku = "<a href=""" & "[[ %駅別一覧リンク% ]]" & """>" & cProperty.gHp.strStationNm & "別一覧</a>&nbsp;&gt;&nbsp;"
                Else
                    strPankuzukaChihouKensaku = "<a href=""" & "[[ %駅別一覧リンク% ]]" & """>" & uHpStruct.strStationLinkName & "</a>&nbsp;&gt;&nbsp;"
                End If

                ' Breadcrumb list and station links are tried only when a type symbol exists and
                ' at least one line/station pair has both numbers at 0 or above; a negative number
                ' leaves that pair unused.
                If strStype <> "" And _
                                 ((CLng(row("沿線番号")) >= 0 And CLng(row("駅番号")) >= 0) Or _
                                 (CLng(row("沿線番号2")) >= 0 And CLng(row("駅番号2")) >= 0) Or _
                                 (CLng(row("沿線番号3")) >= 0 And CLng(row("駅番号3")) >= 0)) Then
                    If cCommon.ConfirmAbsolutePath(uHpStruct.strIchiranFileName) = False Then
                        strKarituKekka = "../../" & IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & uHpStruct.strIchiranFileName
                        strKarituKekka = strPath & strKarituKekka
                    Else
                        strKarituKekka = uHpStruct.strIchiranFileName
                    End If
                    blnLink = False
                    ' Pairs are tried in order 1, 2, 3. The first pair whose two cCommon page
                    ' checks both return True wins, and blnLink stops later pairs from overwriting
                    ' it.
                    If (CLng(row("沿線番号")) >= 0 And CLng(row("駅番号")) >= 0) _
                        AndAlso (cCommon.Func_TrainHpUpChk(CLng(row("沿線番号")), intTrainHp) _
                        And cCommon.Func_StationHpUpChk(CLng(row("沿線番号")), CLng(row("駅番号")), intTrainHp)) Then
                        strPankuzukaIchiran = Replace(strPankuzukaIchiran, "[[ %物件一覧リンク% ]]", strKarituKekka & "#Train" & CLng(row("沿線番号")))
                        strPankuzukaChihouKensaku = Replace(strPankuzukaChihouKensaku, "[[ %駅別一覧リンク% ]]", "../../" & strPath & _
                                                IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & CLng(row("沿線番号")) & "-" & _
                                                    CLng(row("駅番号")) & strStype & ".html")
                        blnLink = True
                    End If
                    If blnLink = False Then
                        If (CLng(row("沿線番号2")) >= 0 And CLng(row("駅番号2")) >= 0) _
                            AndAlso (cCommon.Func_TrainHpUpChk(CLng(row("沿線番号2")), intTrainHp) _
                            And cCommon.Func_StationHpUpChk(CLng(row("沿線番号2")), CLng(row("駅番号2")), intTrainHp)) Then
                            strPankuzukaIchiran = Replace(strPankuzukaIchiran, "[[ %物件一覧リンク% ]]", strKarituKekka & "#Train" & CLng(row("沿線番号2")))
                            strPankuzukaChihouKensaku = Replace(strPankuzukaChihouKensaku, "[[ %駅別一覧リンク% ]]", "../../" & strPath & _
                                                IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & CLng(row("沿線番号2")) & "-" & _
                                                 CLng(row("駅番号2")) & strStype & ".html")
                            blnLink = True
                        End If
                    End If
                    If blnLink = False Then
                        If (CLng(row("沿線番号3")) >= 0 And CLng(row("駅番号3")) >= 0) _
                                 AndAlso (cCommon.Func_TrainHpUpChk(CLng(row("沿線番号3")), intTrainHp) _
                                 And cCommon.Func_StationHpUpChk(CLng(row("沿線番号3")), CLng(row("駅番号3")), intTrainHp)) Then
                            strPankuzukaIchiran = Replace(strPankuzukaIchiran, "[[ %物件一覧リンク% ]]", strKarituKekka & "#Train" & CLng(row("沿線番号3")))
                            strPankuzukaChihouKensaku = Replace(strPankuzukaChihouKensaku, "[[ %駅別一覧リンク% ]]", "../../" & strPath & _
                                                IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & CLng(row("沿線番号3")) & "-" & _
                                                        CLng(row("駅番号3")) & strStype & ".html")
                            blnLink = True
                        End If
                    End If
                End If

                ' When no station pair produced a link, the breadcrumb falls back to the first
                ' featured category that this property is flagged for.
                If blnLink = False Then

                    If cCommon.ConfirmAbsolutePath(uHpStruct.strIchiranFileName) = False Then
                        strKarituKekka = "../../" & IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & uHpStruct.strIchiranFileName
                        strKarituKekka = strPath & strKarituKekka
                    Else
                        strKarituKekka = uHpStruct.strIchiranFileName
                    End If

                    ' Used only for HP公開 properties when the featured master for this type group
                    ' has a non-zero dimension count; the loop reads 特選コード character by character
                    ' as above.
                    If CBool(row("HP公開")) And cCommon.SafeArrayGetDim(cProperty.uTokusen(intTrainHp).uTokusenM) <> 0 Then
                        For intTest = 0 To cProperty.uTokusen(intTrainHp).uTokusenM.Count - 1
                            If Mid(row("特選コード").ToString, intTest + 1, 1) = "1" And cProperty.uTokusen(intTrainHp).uTokusenM(intTest).blnAppear Then
                                ' The list link then targets the featured anchor gHp.strTokuID,
                                ' and the station slot links to that category's own page.
                                strPankuzukaIchiran = Replace(strPankuzukaIchiran, "[[ %物件一覧リンク% ]]", strKarituKekka & "#" & cProperty.gHp.strTokuID)
                                strPankuzukaChihouKensaku = Replace(strPankuzukaChihouKensaku, "[[ %駅別一覧リンク% ]]", "../../" & strPath & _
                                    IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & cProperty.uTokusen(intTrainHp).uTokusenM(intTest).strFileName & ".html")
                                blnLink = True
                                ' Stops at the first matching category, so only one breadcrumb
                                ' target is used.
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' The shell must go in before the three replacements that follow, because it
                ' carries the placeholders they fill.
                strFileCss = Replace(strFileCss, "[[ %ページ履歴リンク% ]]", strStation)
                strFileCss = Replace(strFileCss, "[[ %トップページリンク% ]]", strPankuzukaTop)
                ' Without a found link, the list and station breadcrumb pieces are removed
                ' completely instead of being left as empty anchors.
                If blnLink = True Then
                    strFileCss = Replace(strFileCss, "[[ %物件一覧リンク% ]]", strPankuzukaIchiran)
                    strFileCss = Replace(strFileCss, "[[ %駅別一覧リンク% ]]", strPankuzukaChihouKensaku)
                Else
                    strFileCss = Replace(strFileCss, "[[ %物件一覧リンク% ]]", "")
                    strFileCss = Replace(strFileCss, "[[ %駅別一覧リンク% ]]", "")
                End If


                strFileCss = Replace(strFileCss, "[[ %Email% ]]", cProperty.gHp.strEMail)
                ' The inquiry subject is one of two fixed percent-encoded strings, chosen by
                ' intBCodeMode to match the number or code used on the next line.
                strFileCss = Replace(strFileCss, "[[ %問合せ件名% ]]", IIf(cProperty.gHp.intBCodeMode = 0, "%95%a8%8c%8f%94%d4%8d%86 ", "%95%a8%8c%8f%83%52%81%5b%83%68"))
                ' The same number-or-code choice as the title, passed through EncodeFullsizeString
                ' before it goes into the mail link.
                strFileCss = Replace(strFileCss, "[[ %問合せ物件番号% ]]", cCommon.EncodeFullsizeString(IIf(cProperty.gHp.intBCodeMode = 0, cCommon.GetBukkenNoAdd("B" & strStype & CLng(row("物件番号"))), row("物件コード").ToString)))

                strGoogleMapCode = ""
                ' Default map code that defines empty initialize and GUnload functions; it stays
                ' in place when none of the map conditions below hold.
                strGoogleMapCode = "        <script type=""text/javascript"">" & Chr(13) & Chr(10) & _
                                   "        //<![CDATA[" & Chr(13) & Chr(10) & _
                                   "        function initialize() { }" & Chr(13) & Chr(10) & _
                                   "        function GUnload() { }" & Chr(13) & Chr(10) & _
                                   "        //]]>" & Chr(13) & Chr(10) & _
                                   "        </script>"

                ' A map is built only when the map tier allows it, gHp.intShowDetailsMap > 0, and
                ' both 緯度 and 経度 are non-null.
                If m_GoogleMapType >= cProperty.ENUM_SYSTEM_TYPE.ENUM_FREE_USER_TYPE AndAlso cProperty.gHp.intShowDetailsMap > 0 AndAlso _
                                               (Not row.IsNull("緯度") And Not row.IsNull("経度")) Then

                    ' Members, and properties not set to 会員公開, get the real map. Other pages get a
                    ' table linking to the member page instead.
                    If intkaiin = 1 Or Not CBool(row("会員公開")) Then
                        lngInt = 1
                        ' The four map builders cover the street-view and route settings in pairs:
                        ' both on, street view only, route only, or neither.
                        If cProperty.gHp.intShowStreetView > 0 Then
                            If cProperty.gHp.intShowRoute > 0 Then
                                ' The fourth argument is True for option 2, for member pages, or
                                ' for option 1 viewed by a non-member; only option-0 pages for
                                ' non-members pass False.
                                strGoogleMapCode = MakeSsiGoogleMapV3SVRT(CDbl(row("緯度")), CDbl(row("経度")), lngInt, _
                                                           IIf(CLng(row("公開オプション")) = 2 Or intkaiin = 1 Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), _
                                                           True, False), True)
                            Else
                                strGoogleMapCode = MakeSsiGoogleMapV3SV(CDbl(row("緯度")), CDbl(row("経度")), lngInt, _
                                                   IIf(CLng(row("公開オプション")) = 2 Or intkaiin = 1 Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), _
                                                   True, False), True)
                            End If
                        Else
                            If cProperty.gHp.intShowRoute > 0 Then
                                strGoogleMapCode = MakeSsiGoogleMapV3RT(CDbl(row("緯度")), CDbl(row("経度")), lngInt, _
                                                            IIf(CLng(row("公開オプション")) = 2 Or intkaiin = 1 Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), _
                                                            True, False), True)
                            Else
                                strGoogleMapCode = MakeSsiGoogleMapV3(CDbl(row("緯度")), CDbl(row("経度")), lngInt, _
                                                   IIf(CLng(row("公開オプション")) = 2 Or intkaiin = 1 Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), _
                                                   True, False), True)
                            End If
                        End If
                    Else
                        Dim strSB As New System.Text.StringBuilder
                        Dim strNum As String
                        Dim lngImgCount As Integer
                        ' Uses the same \ 5000 bucket as the page folder, so the link reaches the
                        ' member copy at kaiin/syousai/<bucket>/<number>dat.html.
                        strNum = CType((CLng(row("物件番号")) \ 5000), String)
                        lngImgCount = 1

                        strSB.AppendLine("        <pre>地図</pre>")
                        strSB.AppendLine(Chr(13) & Chr(10) & "        <table class=""im"">")
                        strSB.AppendLine("          <tr>")
                        strSB.AppendLine("            <td class=""maps_l""></td>")
                        strSB.AppendLine("            <td align=""center"" colspan=""" & lngImgCount & """ class=""maps_c"">")
                        ' The link goes out of this page's folders with "../../" plus strPath and
                        ' then into the kaiin tree.
                        strSB.AppendLine("              <a href=""../../" + strPath + "kaiin/syousai/" & strNum & "/" & CStr(CLng(row("物件番号"))) & "dat.html"" title="""" target=""_top"">会員ページへ</a>")
                        strSB.AppendLine("            </td>")
                        strSB.AppendLine("            <td class=""maps_r""></td>")
                        strSB.AppendLine("         </tr>")
                        strSB.AppendLine("        </table>")
                        ' gHp.strMapAttension is shown below the member link.
                        strSB.AppendLine("          <pre>" & cProperty.gHp.strMapAttension & "</pre>")
                        strGoogleMapCode = strSB.ToString
                    End If
                End If

                strFileCss = Replace(strFileCss, "[[ %GoogleMap% ]]", strGoogleMapCode)

                ' A new image object is created for each page and set up below with the property
                ' type and an access code.
                _cImageObject = New cImageObject

                ' The access code is 1 for a member page, 2 for a non-member page with option 1,
                ' and 0 otherwise.
                If intkaiin = 1 Then
                    intKaiinChk = 1
                ElseIf intkaiin = 0 And CLng(row("公開オプション")) = 1 Then
                    intKaiinChk = 2
                Else
                    intKaiinChk = 0
                End If
                _cImageObject.InitProperty(CInt(row("種別")), intKaiinChk, True)

                ' Photo blocks are built only when 物件分類 = 0; any other value clears the image
                ' placeholder.
                If CLng(row("物件分類")) = 0 Then

                    ' Fetches every picture kind for the property; the loop below sorts them into
                    ' floor plans, exteriors and video.
                    Dim dataList1 As List(Of cDefine.PICTURE_DATA_CLASS) = _cImageObject.GetPhoto(CLng(row("物件番号")), cDefine.PIC_KIND.Pict_All, 0)
                    Dim row1 As cDefine.PICTURE_DATA_CLASS

                    Dim tableText As String
                    Dim DivColumnText As String
                    Dim rowtext1 As String = ""
                    Dim rowtext2 As String = ""
                    Dim MadoriComm As String = ""
                    Dim MadoriPhoto As String = ""
                    Dim MadoriSimComm As String = ""
                    Dim MadoriImgAbs As String = ""
                    Dim ShashinComm As String = ""
                    Dim ShashinPhoto As String = ""
                    Dim ShashinSimComm As String = ""
                    Dim ShashinImgAbs As String = ""
                    Dim Douga As String = ""
                    Dim strImgPath As String
                    Dim strAlt As String
                    Dim lngImgInpHeight As Long        '差し込み高さ
                    Dim lngImgMargin As Long           '上余白
                    Dim lngFirst As Long

                    'table
                    If cProperty.gHp.intVisiblePhotoComment = 0 Then
                        DivColumnText = "<div style=""height: 120px; width: 140px; text-align: center; border: 0 none; padding: 0px; font-size:13px;"">"
                        lngImgInpHeight = 120
                    Else
                        DivColumnText = "<div style=""height: 74px; width: 98px; text-align: center; border: 0 none; padding: 0px;"">"
                        lngImgInpHeight = 74
                    End If
                    ' Closing tag for the cell div opened by DivColumnText.
                    tableText = "</div>"
                    'Divの中の列を作る
                    For Each row1 In dataList1
                        Select Case row1.intKind
                            Case cDefine.PIC_KIND.Pict_Madori
                                ' The first floor plan becomes the large image. Each later one is
                                ' added as a thumbnail in rowtext1.
                                If MadoriPhoto = "" Then
                                    MadoriPhoto = row1.strFilePath
                                    MadoriImgAbs = row1.strFilePathAbs
                                    If cProperty.gHp.intVisiblePhotoComment = 0 Then
                                        MadoriComm = row1.strComm
                                        ' The short comment is stored as "&nbsp;" plus its text,
                                        ' so a missing short comment leaves exactly "&nbsp;"; the
                                        ' large-image size check later relies on that.
                                        MadoriSimComm = "&nbsp;" & row1.strSimComm
                                    Else
                                        MadoriComm = ""
                                        MadoriSimComm = ""
                                    End If
                                Else
                                    strImgPath = row1.strFilePathAbs
                                    ' Passes the image file with 74 and 98 as limits; lngImgHeight
                                    ' and lngImgWidth come back through the ByRef arguments.
                                    cCommon.GetPicHeightWidthFromRatio(strImgPath, 74, 98, lngImgHeight, lngImgWidth)
                                    ' Centers the thumbnail vertically. With a 120 px cell and a
                                    ' 50 px image, the gap 70 becomes 35; a gap below 2 gives 0.
                                    ' CLng rounds halves to even, so 25 / 2 gives 12.
                                    lngFirst = lngImgInpHeight - lngImgHeight
                                    If lngFirst >= 2 Then
                                        lngFirst = CLng(lngFirst / 2)
                                    Else
                                        lngFirst = 0
                                    End If
                                    ' The space below the image is 100 minus the image height and
                                    ' the top offset. For example, 100 - (50 + 35) = 15; the
                                    ' result can be negative when the image is taller.
                                    lngImgMargin = 100 - (lngImgHeight + lngFirst)    '画像の下余白を計算(100%)

                                    ' Each thumbnail is a list item inside a lightbox group named
                                    ' after the property number, so the viewer can page through
                                    ' all its photos.
                                    rowtext1 = rowtext1 & "            <li>" & DivColumnText & "<a href=""" & row1.strFilePath
                                    rowtext1 = rowtext1 & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title=""" & row1.strComm
                                    rowtext1 = rowtext1 & """ target=""_blank""><img src=""" & row1.strFilePath & """ style=""margin-top: "
                                    rowtext1 = rowtext1 & CStr(lngFirst) & "px; height: " & CStr(lngImgHeight) & "px; width: " & CStr(lngImgWidth) & "px;"" /></a>"
                                    rowtext1 = rowtext1 & IIf(cProperty.gHp.intVisiblePhotoComment = 0, "<div style=""margin-top: " & CStr(lngImgMargin) & "px; text-align: center;"">" & _
                                                               row1.strSimComm & "</div>", "")
                                    ' Every entry ends with CRLF; the Split further down counts
                                    ' entries by this.
                                    rowtext1 = rowtext1 & tableText & "</li>" & Chr(13) & Chr(10)
                                End If
                            Case cDefine.PIC_KIND.Pict_Exterior
                                ' Exterior photos follow the same rule: the first becomes the
                                ' large image and the rest go to rowtext2.
                                If ShashinPhoto = "" Then
                                    ShashinPhoto = row1.strFilePath
                                    ShashinImgAbs = row1.strFilePathAbs
                                    If cProperty.gHp.intVisiblePhotoComment = 0 Then
                                        ShashinComm = row1.strComm
                                        ShashinSimComm = "&nbsp;" & row1.strSimComm
                                    Else
                                        ShashinComm = ""
                                        ShashinSimComm = ""
                                    End If
                                Else
                                    strImgPath = row1.strFilePathAbs
                                    cCommon.GetPicHeightWidthFromRatio(strImgPath, 74, 98, lngImgHeight, lngImgWidth)
                                    lngFirst = lngImgInpHeight - lngImgHeight
                                    If lngFirst >= 2 Then
                                        lngFirst = CLng(lngFirst / 2)
                                    Else
                                        lngFirst = 0
                                    End If
                                    lngImgMargin = 100 - (lngImgHeight + lngFirst)    '画像の下余白を計算(100%)

                                    rowtext2 = rowtext2 & "            <li>" & DivColumnText
                                    rowtext2 = rowtext2 & "<a href=""" & row1.strFilePath & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title=""" & row1.strComm & """ target=""_blank"">"
                                    rowtext2 = rowtext2 & "<img src=""" & row1.strFilePath & """ style=""margin-top: " & CStr(lngFirst) & "px; height: " & CStr(lngImgHeight) & "px; width: " & CStr(lngImgWidth) & "px;"" />"
                                    rowtext2 = rowtext2 & "</a>"
                                    rowtext2 = rowtext2 & IIf(cProperty.gHp.intVisiblePhotoComment = 0, "<div style=""margin-top: " & CStr(lngImgMargin) & "px; text-align: center;"">" & _
                                                              row1.strSimComm & "</div>", "")
                                    rowtext2 = rowtext2 & tableText & "</li>" & Chr(13) & Chr(10)
                                End If
                            ' Douga is reassigned rather than appended, so only the last video in
                            ' the list appears.
                            Case cDefine.PIC_KIND.Pict_Douga
                                '画像無しの場合インライン
                                If row1.strFilePath.IndexOf("360") >= 0 Then
                                    strAlt = "360°パノラマムービーをご覧になれます"
                                Else
                                    strAlt = "動画をご覧になれます"
                                End If

                                strImgPath = row1.strFilePathAbs
                                cCommon.GetPicHeightWidthFromRatio(strImgPath, 74, 98, lngImgHeight, lngImgWidth)
                                lngFirst = lngImgInpHeight - lngImgHeight
                                If lngFirst >= 2 Then
                                    lngFirst = CLng(lngFirst / 2)
                                Else
                                    lngFirst = 0
                                End If

                                Douga = "            <li>" & DivColumnText
                                ' The thumbnail links to strMovieFilePath in a new window, not to
                                ' the image itself.
                                Douga = Douga & "<a href=""" & row1.strMovieFilePath & """ target=""_blank"">"
                                Douga = Douga & "<img src=""" & row1.strFilePath & """ style=""margin-top: " & CStr(lngFirst) & "px; height: " & CStr(lngImgHeight) & "px; width: " & CStr(lngImgWidth) & "px;"" alt=""" & strAlt & """ />"
                                Douga = Douga & "</a>" & tableText
                                Douga = Douga & "</li>" & Chr(13) & Chr(10)
                        End Select
                    Next

                    bt = New StringBuilder
                    ' The image block is built only when at least one large image, thumbnail or
                    ' video exists; otherwise bt holds only the member link and the clearing div.
                    If MadoriPhoto <> "" OrElse ShashinPhoto <> "" OrElse rowtext1 <> "" OrElse rowtext2 <> "" OrElse Douga <> "" Then
                        If MadoriPhoto <> "" OrElse ShashinPhoto <> "" Then
                            bt.AppendLine("        <div class=""exterior_image"">")
                            bt.AppendLine("          <ul class=""exterior clearfix"">")
                            If MadoriPhoto <> "" Then
                                ' MadoriSimComm is "&nbsp;" plus the short comment, so exactly
                                ' "&nbsp;" means an empty short comment and leaves room for a
                                ' 280px image. When comments are hidden the value is "", which
                                ' also takes the 255px branch.
                                If MadoriSimComm <> "&nbsp;" Then
                                    lngImgInpHeight = 255
                                Else
                                    lngImgInpHeight = 280
                                End If
                                ' Large images are fitted to 370 px wide and 255 or 280 px high,
                                ' depending on the short-comment check above.
                                cCommon.GetPicHeightWidthFromRatio(MadoriImgAbs, lngImgInpHeight, 370, lngImgHeight, lngImgWidth)

                                lngFirst = lngImgInpHeight - lngImgHeight
                                If lngFirst >= 2 Then
                                    lngFirst = CLng(lngFirst / 2)
                                Else
                                    lngFirst = 0
                                End If
                                lngImgMargin = 100 - (lngImgHeight + lngFirst)    '画像の下余白を計算(100%)

                                ' There are three forms. With a short comment, the image and text
                                ' are wrapped in an inline-block div. With only a long comment, it
                                ' goes in the link title. Otherwise the title is empty.
                                If cProperty.gHp.intVisiblePhotoComment = 0 And MadoriSimComm <> "&nbsp;" Then
                                    bt.AppendLine("            <li class=""layout"" Style=""padding-bottom: 5px;""><a href=""" & MadoriPhoto & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title=""" & MadoriComm & """ target=""_blank"" Style=""text-decoration: none;""><div Style=""display: inline-block;""><img src=""" & MadoriPhoto & _
                                                  """ alt=""間取"" id=""ex01_1"" title=""間取"" style=""margin-top: " & CType(lngFirst, String) & "px; height: " & CType(lngImgHeight, String) & "px; width: " & CType(lngImgWidth, String) & "px;"" /></a><div style=""color: black;""></div>" & MadoriSimComm & "</div></li>")
                                ElseIf cProperty.gHp.intVisiblePhotoComment = 0 And MadoriComm <> "" Then
                                    bt.AppendLine("            <li class=""layout"" Style=""padding-bottom: 5px;""><a href=""" & MadoriPhoto & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title=""" & MadoriComm & """ target=""_blank""><img src=""" & MadoriPhoto & _
                                                  """ alt=""間取"" id=""ex01_1"" title=""間取"" style=""margin-top: " & CType(lngFirst, String) & "px; height: " & CType(lngImgHeight, String) & "px; width: " & CType(lngImgWidth, String) & "px;"" /></a></li>")
                                Else
                                    bt.AppendLine("            <li class=""layout"" Style=""padding-bottom: 5px;""><a href=""" & MadoriPhoto & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title="""" target=""_blank""><img src=""" & MadoriPhoto & _
                                                  """ alt=""間取"" id=""ex01_1"" title=""間取"" style=""margin-top: " & CType(lngFirst, String) & "px; height: " & CType(lngImgHeight, String) & "px; width: " & CType(lngImgWidth, String) & "px;"" /></a></li>")
                                End If
                            End If
                            If ShashinPhoto <> "" Then
                                ' Same 255/280 rule as the floor plan, based on the exterior's
                                ' short comment.
                                If ShashinSimComm <> "&nbsp;" Then
                                    lngImgInpHeight = 255
                                Else
                                    lngImgInpHeight = 280
                                End If
                                cCommon.GetPicHeightWidthFromRatio(ShashinImgAbs, lngImgInpHeight, 370, lngImgHeight, lngImgWidth)

                                lngFirst = lngImgInpHeight - lngImgHeight
                                If lngFirst >= 2 Then
                                    lngFirst = CLng(lngFirst / 2)
                                Else
                                    lngFirst = 0
                                End If
                                lngImgMargin = 100 - (lngImgHeight + lngFirst)    '画像の下余白を計算(100%)

                                ' Same three forms as the floor plan, with the exterior's alt text
                                ' and id.
                                If cProperty.gHp.intVisiblePhotoComment = 0 And ShashinSimComm <> "&nbsp;" Then
                                    bt.AppendLine("            <li class=""exterior"" Style=""padding-bottom: 5px;""><a href=""" & ShashinPhoto & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title=""" & ShashinComm & """ target=""_blank"" Style=""text-decoration: none;""><div Style=""display: inline-block;""><img src=""" & ShashinPhoto & _
                                                  """ alt=""写真"" id=""ex01_2"" title=""写真"" style=""margin-top: " & CType(lngFirst, String) & "px; height: " & CType(lngImgHeight, String) & "px; width: " & CType(lngImgWidth, String) & "px;"" /></a><div style=""color: black;""></div>" & ShashinSimComm & "</div></li>")
                                ElseIf cProperty.gHp.intVisiblePhotoComment = 0 And ShashinComm <> "" Then
                                    bt.AppendLine("            <li class=""exterior"" Style=""padding-bottom: 5px;""><a href=""" & ShashinPhoto & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title=""" & ShashinComm & """ target=""_blank""><img src=""" & ShashinPhoto & _
                                                  """ alt=""写真"" id=""ex01_2"" title=""写真"" style=""margin-top: " & CType(lngFirst, String) & "px; height: " & CType(lngImgHeight, String) & "px; width: " & CType(lngImgWidth, String) & "px;"" /></a></li>")
                                Else
                                    bt.AppendLine("            <li class=""exterior"" Style=""padding-bottom: 5px;""><a href=""" & ShashinPhoto & """ rel=""lightbox[" & CStr(CLng(row("物件番号"))) & "]"" title="""" target=""_blank""><img src=""" & ShashinPhoto & _
                                                  """ alt=""写真"" id=""ex01_2"" title=""写真"" style=""margin-top: " & CType(lngFirst, String) & "px; height: " & CType(lngImgHeight, String) & "px; width: " & CType(lngImgWidth, String) & "px;"" /></a></li>")
                                End If
                            End If

                            bt.AppendLine("          </ul>")
                            bt.AppendLine("          <!-- exterior_image -->")
                            bt.AppendLine("        </div>")
                        End If

                        If rowtext1 <> "" Or rowtext2 <> "" Then
                            ' Each thumbnail entry ends with CRLF, so a non-empty list splits into
                            ' at least two parts and its UBound is above zero.
                            Dim MadoriPhoto1 As String() = Split(rowtext1, Chr(13) & Chr(10))
                            Dim ShashinPhoto1 As String() = Split(rowtext2, Chr(13) & Chr(10))

                            If UBound(MadoriPhoto1) > 0 Or UBound(ShashinPhoto1) > 0 Then
                                If cProperty.gHp.intVisiblePhotoComment = 0 Then
                                    ' With comments shown, the thumbnail area gets a 50 px top
                                    ' margin.
                                    bt.AppendLine("        <div class=""interior_image"" style=""margin-top: 50px; padding-top: 5px;"">")
                                Else
                                    bt.AppendLine("        <div class=""interior_image"">")
                                End If

                                bt.AppendLine("          <ul class=""clearfix"">")
                                ' Thumbnails are written in a fixed order: floor plans, then
                                ' exteriors, then the video last.
                                bt.Append(rowtext1 & rowtext2 & Douga)
                                bt.AppendLine("          </ul>")
                                bt.AppendLine("          <!-- interior_image -->")
                                bt.AppendLine("        </div>")
                            Else
                                If Douga <> "" Then
                                    bt.AppendLine("        <div class=""interior_image"">")
                                    bt.AppendLine("          <ul class=""clearfix"">")
                                    bt.Append(Douga)
                                    bt.AppendLine("          </ul>")
                                    bt.AppendLine("          <!-- interior_image -->")
                                    bt.AppendLine("        </div>")
                                End If
                            End If
                        Else
                            ' A video with no other thumbnails goes into the interior_image_nobk
                            ' class instead of interior_image.
                            If Douga <> "" Then
                                bt.AppendLine("        <div class=""interior_image_nobk"">")
                                bt.AppendLine("          <ul class=""clearfix"">")
                                bt.Append(Douga)
                                bt.AppendLine("          </ul>")
                                bt.AppendLine("          <!-- interior_image -->")
                                bt.AppendLine("        </div>")
                            End If
                        End If
                    End If
                    'image start 
                    Dim blnChk As Boolean

                    blnChk = False
                    ' The member-image link needs member images for this property and an image
                    ' publish mode of KAIIN_OR_OPEN_TYPE or KAIIN_AND_OPEN_TYPE.
                    If _cImageObject.ChkKaiinImg(CLng(row("物件番号"))) = True And _
                                            (CInt(row("画像公開方式")) = cDefine.HP_PUBLIC_TYPE.KAIIN_OR_OPEN_TYPE Or _
                                             CInt(row("画像公開方式")) = cDefine.HP_PUBLIC_TYPE.KAIIN_AND_OPEN_TYPE) Then
                        blnChk = True
                    End If

                    ' The link to the member page is added only on non-member pages whose publish
                    ' option is not 2.
                    If CLng(row("公開オプション")) <> 2 And _
                            blnChk = True And _
                            intkaiin = 0 Then
                        Dim num1 As String
                        num1 = CType(CLng(row("物件番号")) \ 5000, String)
                        bt.AppendLine(Chr(13) & Chr(10) & "        <table class=""im"">")
                        bt.AppendLine("          <tr>")
                        bt.AppendLine("            <td class=""im_l""></td>")
                        bt.AppendLine("            <td class=""im_c"">")
                        bt.AppendLine("              <a href=""../../" + strPath + "kaiin/syousai/" & num1 & "/" & CStr(CLng(row("物件番号"))) & "dat.html"" title="""" target=""_top"">会員ページへ</a>")
                        bt.AppendLine("            </td>")
                        bt.AppendLine("            <td class=""im_r""></td>")
                        bt.AppendLine("          </tr>")
                        bt.AppendLine("        </table>")
                    End If
                    ' A clearing div always ends the image block, even when nothing else was
                    ' added.
                    bt.Append("<div style=""clear:both;""></div>")
                    strFileCss = Replace(strFileCss, "[[ %画像% ]]", bt.ToString)

                Else
                    strFileCss = Replace(strFileCss, "[[ %画像% ]]", "")
                End If


                strRelation = ""
                ' SetRelationLinkCT supplies the first links; the two custom links and the
                ' category list are appended after it in that order.
                strRelation = SetRelationLinkCT(uHpStruct, row, strStype, blnMap, False, intkaiin)

                ' Each custom link is added only when both its title and its address are
                ' non-empty.
                If .strLinkTitle1 <> "" AndAlso .strLinkAddress1 <> "" Then
                    strRelation = strRelation & "        <dl>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "          <dt><a href=""" & .strLinkAddress1 & """ target=""" & GetTarget(.intLinkTarget1) & """ title=""" & .strLinkTitle1 & """>" & .strLinkTitle1 & "</a><br>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "          <dd>" & .strLinkComents1 & "</dd></dt>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "        </dl>" & Chr(13) & Chr(10)
                End If
                If .strLinkTitle2 <> "" AndAlso .strLinkAddress2 <> "" Then
                    strRelation = strRelation & "        <dl>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "          <dt><a href=""" & .strLinkAddress2 & """ target=""" & GetTarget(.intLinkTarget2) & """ title=""" & .strLinkTitle2 & """>" & .strLinkTitle2 & "</a><br>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "          <dd>" & .strLinkComents2 & "</dd></dt>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "        </dl>" & Chr(13) & Chr(10)
                End If

                ' The featured-category links built near the start appear here under a "カテゴリから検索"
                ' heading.
                If strToiawase <> "" Then
                    strRelation = strRelation & "        <dl>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "          <dt>&gt;&gt;カテゴリから検索</dt>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "          <dd>" & strToiawase & "</dd>" & Chr(13) & Chr(10)
                    strRelation = strRelation & "        </dl>" & Chr(13) & Chr(10)
                End If
                ' The other_search wrapper is added only when at least one link exists, so an
                ' empty result leaves the placeholder blank.
                If strRelation <> "" Then
                    strRelation = "      <div id=""other_search"">" & Chr(13) & Chr(10) & _
                                        strRelation & "      </div>"
                End If
                strFileCss = Replace(strFileCss, "[[ %関連リンク% ]]", strRelation)

                ' 物件分類 = 1 shows gHp.strSyodanAlt; any other value clears the placeholder.
                If CLng(row("物件分類")) = 1 Then
                    strFileCss = Replace(strFileCss, "[[ %商談中% ]]", cProperty.gHp.strSyodanAlt)
                Else
                    strFileCss = Replace(strFileCss, "[[ %商談中% ]]", "")
                End If
                ' MakeLoanCalcHTML receives the row, the settings and the type, and its HTML
                ' replaces the loan placeholder.
                strFileCss = Replace(strFileCss, "[[ %ローン計算表示% ]]", MakeLoanCalcHTML(row, uHpStruct, CLng(row("種別"))))

                sbKensaku = New System.Text.StringBuilder

                ' A fresh StringBuilder is passed to SetRelationLink here with the True flag, and
                ' the returned text fills the map-list link placeholder.
                strFileCss = Replace(strFileCss, "[[ %地図一覧リンク% ]]", SetRelationLink(uHpStruct, sbKensaku, row, strStype, blnMap, True, intkaiin))

                ' Types below SYUBETU_ZAIGOU get no yield explanation; SYUBETU_ZAIGOU and above
                ' get gHp.strRimawari.
                If CLng(row("種別")) < cDefine.ENM_SYUBETU_MAX.SYUBETU_ZAIGOU Then
                    strFileCss = Replace(strFileCss, "[[ %利回り説明% ]]", "")
                Else
                    strFileCss = Replace(strFileCss, "[[ %利回り説明% ]]", cProperty.gHp.strRimawari)
                End If

                ' An empty YoutubeID gives an empty URL; otherwise the standard watch URL is built
                ' from the ID.
                strFileCss = Replace(strFileCss, "[[ %YoutubeURL% ]]", IIf(row("YoutubeID").ToString <> "", "https://www.youtube.com/watch?v=" & row("YoutubeID").ToString, ""))
                ' The same ID is turned into embed code twice: the False variant for the embed
                ' placeholder and the True variant for the plain one.
                strFileCss = Replace(strFileCss, "[[ %Youtube埋込コード% ]]", CreateYoutubeCode(row("YoutubeID").ToString, False))
                strFileCss = Replace(strFileCss, "[[ %Youtube% ]]", CreateYoutubeCode(row("YoutubeID").ToString, True))

                ' Company info and the custom replacement run last, after every placeholder above,
                ' so they work on the nearly finished page text.
                strFileCss = cCommon.ReplaceCompanyInfo(strFileCss)

                strFileCss = CustomReplace(strFileCss, row, intkaiin)
            End With

            ' The finished page text is written to the bucket file path built near the start.
            WriteFile(strFileName, strFileCss)

        Catch ex As Exception
            ' Any exception is logged and not rethrown. Because the old file was deleted earlier,
            ' a failure before WriteFile leaves no page at strFileName.
            cLogger.LogWrite("【MakeShosaiCT】" & ex.Message, cLogger.MessageType.Err, ex)
        End Try

    End Sub

End Class
