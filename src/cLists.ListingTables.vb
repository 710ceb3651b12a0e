' Builds the property-listing HTML pages and writes each one to disk in Shift_JIS.
' MakeBukkenIchiran writes the whole page inline, while MakeBukkenIchiranCT places the same body
' sections between a header template and a footer template whose [[ % % ]] placeholders it fills
' in. Both read shared class state that must be set before they are called: p_intMode (0 or 1) and
' p_intKaiin (0 for the normal page, nonzero for the member page) pick the output file, stylesheet
' and HpColor settings entry. Both also need strNewList, strPriceChange, strTokuList, strSrchList
' and strEnsenEki filled in beforehand. MakeEnsenEkiLink supplies an index of anchor links to the
' station-list headings, but only for lines that pass Func_TrainHpUpChk.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.ComponentModel

Partial Public Class cLists

#Region "クラス変数定義"
#End Region

#Region " 物件一覧表（物件ごと）のHTMLを作成 "
    '*****************************************************************************************************
    '　機能　：物件一覧表（物件ごと）のHTMLを作成
    '　引数　：なし
    '　備考　：
    '*****************************************************************************************************
    Private Sub MakeBukkenIchiran()

        ' The whole page is collected here and written to disk only at the end, so an exception
        ' before FileWrite means no file is written.
        Dim strSource As New StringBuilder()
        ' ptn6 is created with True for member pages and False otherwise. Its ReplaceKey is
        ' applied to the member-registration text further down.
        Dim ptn6 As New cFixedKey(CBool(IIf(p_intKaiin = 0, False, True)), False)
        Try

            'ＨＴＭファイル名指定
            Dim strHtmFileName As String = String.Empty
            ' Member pages go into the kaiin subfolder, so p_strLinkTarget becomes "../" and every
            ' option/ script and image path below climbs back to B_Html. A file name is set only
            ' for modes 0 and 1.
            If p_intKaiin = 0 Then
                ' p_strLinkTarget is class state, not a local variable, and later lines in this
                ' method read it.
                p_strLinkTarget = ""
                If p_intMode = 0 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\b_bukken.html"
                ElseIf p_intMode = 1 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\b_bukken3.html"
                End If
            Else
                p_strLinkTarget = "../"
                If p_intMode = 0 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\b_bukken2.html"
                ElseIf p_intMode = 1 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\b_bukken4.html"
                End If
            End If

            Dim strOfficeCss As String = String.Empty
            ' The office stylesheet name comes from cCssFile once its member type, data type and
            ' page type are set. It is linked only when the page's HpColor entry has intAddTagCssB
            ' = 1.
            Dim objCss As New cCssFile
            With objCss
                .m_MemberType = CType(IIf(p_intKaiin = 0, cCssFile.ENUM_MEMBER_TYPE.NORMAL_MODE, cCssFile.ENUM_MEMBER_TYPE.MEMBER_MODE), cCssFile.ENUM_MEMBER_TYPE)
                .m_DataType = CType(IIf(p_intMode = 0, cCssFile.ENUM_DATA_TYPE.KYOJYU_MODE, cCssFile.ENUM_DATA_TYPE.JIGYOU_MODE), cCssFile.ENUM_DATA_TYPE)
                .m_PageType = cCssFile.ENUM_PAGE_TYPE.BUKKEN_LIST_PAGE
                strOfficeCss = .GetCssFileName(False)
            End With
            objCss = Nothing
            ' The prefix is chosen from the mode and the member flag. Example: mode 1 on a member
            ' page gives "j_kaiin_bukken.css", and mode 0 on a normal page gives "k_bukken.css".
            ' Any mode other than 0 gets the j_ prefix.
            Dim strCssFileName As String = CType(IIf(p_intMode = 0, "k_", "j_"), String) & CType(IIf(p_intKaiin = 0, "", "kaiin_"), String) & "bukken.css"

            '一覧表
            'HTMLの開始部分を作成
            strSource.AppendLine("<?xml version=""1.0"" encoding=""Shift_JIS""?>")
            strSource.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
            strSource.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"" lang=""ja"" xml:lang=""ja"">")
            strSource.AppendLine("<head>")
            strSource.AppendLine("<meta content=""text/html; charset=Shift_JIS"" http-equiv=""Content-Type"" />")
            strSource.AppendLine("<meta http-equiv=""Content-Style-Type"" content=""text/css"" />")
            ' The site keywords and title come from cProperty.gHp, and the title is reused as the
            ' description meta.
            strSource.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """ />")
            strSource.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """ />")
            strSource.AppendLine("<meta http-equiv=""Content-Script-Type"" content=""text/javascript"" />")

            strSource.AppendLine("<link href=""" & strCssFileName & """ rel=""stylesheet"" type=""text/css"" />")
            ' GetHPColorIndex(p_intMode, p_intKaiin) selects the per-page settings entry. It is
            ' evaluated again each time it appears in this method.
            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intAddTagCssB = 1 Then
                strSource.AppendLine("<link href=""" & strOfficeCss & """ rel=""stylesheet"" type=""text/css"" />")
            End If
            ' The update-schedule script is included only when UpDateDay is Nothing or empty.
            If String.IsNullOrEmpty(cProperty.UpDateDay) Then
                strSource.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/koushinyotei.js""></script>")
            End If
            strSource.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/js/jquery.js""></script>")
            strSource.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/js/menu.js""></script>")
            ' The /__utm.js path is root-relative, so p_strLinkTarget does not change it on member
            ' pages.
            If (cProperty.gHp.intUTM = 1) Then
                strSource.AppendLine("<script src=""/__utm.js"" type=""text/javascript""></script>")
            End If

            strSource.AppendLine("<title>" & cProperty.gHp.strTitle & " 物件一覧表</title>")
            ' The tracking snippet is inserted as-is into the head.
            If cProperty.gHp.strGoogleAnalyticsTracking <> "" Then
                strSource.AppendLine(cProperty.gHp.strGoogleAnalyticsTracking)
            End If


            strSource.AppendLine("</head>")
            strSource.AppendLine("<body>")
            ' The output of UpDateWrite(False) is the first content inside the body.
            strSource.AppendLine(cCommon.UpDateWrite(False))

            Dim ptn2 As String = String.Empty
            If p_intMode = 0 Then
                ptn2 = "k_"
            ElseIf p_intMode = 1 Then
                ptn2 = "j_"
            End If
            strSource.AppendLine("    <div id=""navi"">")
            ' The heading image path is built from the link prefix, the mode prefix, an optional
            ' kaiin_ and a fixed stem, followed by strBukkenExt. Example: mode 0 on a member page
            ' gives "../option/k_kaiin_pic_bukenichiran" plus the extension.
            strSource.AppendLine("      <h1><img src=""" & p_strLinkTarget & "option/" & ptn2 & CType(IIf(p_intKaiin = 0, "", "kaiin_"), String) & "pic_bukenichiran" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strBukkenExt & """ alt=""物件一覧表"" /></h1>")
            strSource.AppendLine("      <div class=""description"">")
            With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                ' The area-list link is added only when intAreaList = 1. The go-to-top link is
                ' always written.
                strSource.AppendLine("        <p>ご希望の欄をクリックしてください。　　　　" & CType(IIf(cProperty.gHp.intAreaList = 1, _
                                    "<a href=""" & .strAreaFileName & """ target=""" & .strAreaTarget & """ title=""" & .strAreaTitle & """>" & .strAreaTitle & "</a>", ""), String) & _
                                    "&nbsp;<a href=""" & .strGoTopFileName & """ target=""" & .strGoTopTarget & """ title=""" & .strGoTopTitle & """>" & .strGoTopTitle & "</a></p>")
            End With
            If cProperty.gHp.intCellular = 1 Then
                ' This adds a mailto link whose body carries strPhURL, so visitors can send the
                ' mobile address to themselves.
                strSource.AppendLine("        <p><a href=""mailto:?Subject=携帯用ＨＰアドレス&amp;body=" & cProperty.gHp.strPhURL & """ title=""携帯用ＨＰアドレスを携帯に送信"">携帯用ＨＰアドレスを携帯に送信</a></p>")
            End If

            '賃貸ページの場合──
            If p_intMode = 0 Then
                ' This cross-links to the other mode's listing. Mode 0 borrows the mode-1 HpColor
                ' entry and shows the link when z or i is visible. Mode 1 borrows the mode-0 entry
                ' and needs k, m or t.
                If cProperty.gHp.blnVisible_z Or cProperty.gHp.blnVisible_i Then
                    strSource.AppendLine("        <p>")
                    With cProperty.HpColor(GetHPColorIndex(1, p_intKaiin)) 'Modeは売買リンクを使用
                        strSource.AppendLine("        <a href=""" & .strIchiranFileName & """ target=""" & .strIchiranTarget & """>" & .strIchiranTitle & "</a>")
                    End With
                    strSource.AppendLine("        </p>")
                End If

            Else
                '売買ページの場合　[K][M][T]がアクティブならリンクボタンを表示する
                If p_intMode = 1 Then
                    If cProperty.gHp.blnVisible_k Or cProperty.gHp.blnVisible_m Or cProperty.gHp.blnVisible_t Then
                        strSource.AppendLine("        <p>")
                        With cProperty.HpColor(GetHPColorIndex(0, p_intKaiin)) 'Modeは賃貸リンクを使用
                            strSource.AppendLine("        <a href=""" & .strIchiranFileName & """ target=""" & .strIchiranTarget & """>" & .strIchiranTitle & "</a>")
                        End With
                        strSource.AppendLine("        </p>")
                    End If

                End If
            End If

            ' The registration prompt appears only on the normal page, and only when intATTestMode
            ' and intRegistMode are both 1. The And operator evaluates all three conditions, which
            ' has no side effects here.
            If cProperty.gHp.intATTestMode = 1 And cProperty.gHp.intRegistMode = 1 And p_intKaiin = 0 Then
                strSource.AppendLine("        <br />")
                strSource.AppendLine("        <p>")
                If Not String.IsNullOrEmpty(cProperty.gHp.strMemberText) Then
                    strSource.AppendLine("        " & ptn6.ReplaceKey(cProperty.gHp.strMemberText, False, "") & "<br />")
                End If
                strSource.AppendLine("          登録はこちらから ⇒ <a href=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strKiboFileName & _
                                        """ target=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strKiboTarget & _
                                        """>クリック</a><br />")
                strSource.AppendLine("        <br />")
                If p_intMode = 0 Then
                    ' These are relative links from B_Html into the kaiin folder. They point at
                    ' the same b_bukken2 and b_bukken4 files that member pages are written to.
                    strSource.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/b_bukken2.html"">クリック</a><br />")
                ElseIf p_intMode = 1 Then
                    strSource.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/b_bukken4.html"">クリック</a><br />")
                End If
                strSource.AppendLine("        </p>")
            End If

            ' 追加タグ
            strSource.AppendLine(cCommon.AddTag(0, p_intMode, p_intKaiin, 0, 0))
            ' The closing tags must stay in step with the opening tags written above, because the
            ' navigation block ends here.
            strSource.AppendLine("      </div>")
            strSource.AppendLine("    </div>")
            strSource.AppendLine("  </div>")
            strSource.AppendLine("  <div id=""contents"">")
            strSource.AppendLine("    <div id=""area-box"">")

            '沿線駅リスト
            If cProperty.gHp.intEnsenList = 1 Then
                ' The False argument makes the links in-page "#TrainN" anchors. When no line
                ' qualifies, an empty string comes back and only a blank line is appended.
                strSource.AppendLine(MakeEnsenEkiLink(False))
            End If

            '新着物件リストを書く
            strSource.AppendLine(strNewList)

            '価格変更物件リストを書く
            strSource.AppendLine(strPriceChange)

            ' intTokuPosition 1 puts the featured list and the search block before strEnsenEki,
            ' and 0 puts them after it. Any other value leaves both out of the page.
            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 1 Then
                '特選物件リストを書く
                strSource.AppendLine(strTokuList)

                '物件検索を作成
                strSource.AppendLine(strSrchList)
            End If

            ' strEnsenEki must hold the "TrainN" heading anchors that MakeEnsenEkiLink targets.
            strSource.AppendLine(strEnsenEki)

            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 0 Then
                strSource.AppendLine(strTokuList)
                strSource.AppendLine(strSrchList)
            End If

            strSource.AppendLine("    </div>")
            strSource.AppendLine("    <div class=""description"">")
            ' This second AddTag call differs from the one in the navigation area only in its
            ' fourth argument, 1 instead of 0.
            strSource.AppendLine(cCommon.AddTag(0, p_intMode, p_intKaiin, 1, 0))
            strSource.AppendLine("    </div>")

            ' Any intCompanyOn of 1 or more writes the company block. Otherwise an empty footer
            ' div is written.
            If cProperty.gHp.intCompanyOn >= 1 Then
                strSource.AppendLine(cCommon.MakeCompanyInfo(True, False))
            Else
                strSource.AppendLine("    <div id=""footer""></div>")
            End If

            strSource.AppendLine("  </div>")
            strSource.AppendLine("</div>")

            strSource.AppendLine("</body>")
            strSource.AppendLine("</html>")

            'ファイルに書き込み
            cCommon.FileWrite(strHtmFileName, strSource.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))


        Catch ex As Exception
            ' Exceptions are logged and swallowed, so the caller gets no failure signal and goes
            ' on to the next page.
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)

        End Try

    End Sub

#End Region
#Region " 物件一覧表（市区郡ごと）のHTMLを作成 "
    '*****************************************************************************************************
    '　機能　：物件一覧表（市区郡ごと）のHTMLを作成
    '　引数　：なし
    '　備考　：
    '*****************************************************************************************************
    Private Sub MakeBukkenIchiranCT()
        ' This method uses the same accumulate-then-write pattern as MakeBukkenIchiran, and ptn6
        ' is built the same way.
        Dim strSource As New StringBuilder()
        Dim ptn6 As New cFixedKey(CBool(IIf(p_intKaiin = 0, False, True)), False)
        Try

            'ＨＴＭファイル名指定
            Dim strHtmFileName As String = String.Empty
            ' On the normal page p_intMakeMode = 1 writes to b_bukken.html or b_bukken3.html, the
            ' same paths MakeBukkenIchiran uses, and any other value writes area.html or
            ' area3.html. Member pages always use the b_bukken2 and b_bukken4 paths.
            If p_intKaiin = 0 Then '非会員（通常）用----------------------------------------
                p_strLinkTarget = ""
                If p_intMode = 0 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & CType(IIf(p_intMakeMode = 1, "b_bukken.html", _
                                                                                                        "area.html"), String)
                ElseIf p_intMode = 1 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & CType(IIf(p_intMakeMode = 1, "b_bukken3.html", _
                                                                                                        "area3.html"), String)
                End If
            Else '会員用----------------------------------------------------------------------
                p_strLinkTarget = "../"
                If p_intMode = 0 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\b_bukken2.html"
                ElseIf p_intMode = 1 Then
                    strHtmFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\b_bukken4.html"
                End If
            End If

            Dim strCssFileName As String = CType(IIf(p_intMode = 0, "k_", "j_"), String) & CType(IIf(p_intKaiin = 0, "", "kaiin_"), String) & "bukken.css"

            '一覧表テンプレートHTMLを読み込み
            Dim strPage As String = String.Empty
            ' One of four header templates is chosen by member flag and mode. For a mode other
            ' than 0 or 1, strPage stays empty.
            If p_intKaiin = 0 Then
                If p_intMode = 0 Then
                    strPage = strTmpEstateH_KN
                ElseIf p_intMode = 1 Then
                    strPage = strTmpEstateH_JN
                End If
            Else
                If p_intMode = 0 Then
                    strPage = strTmpEstateH_KS
                ElseIf p_intMode = 1 Then
                    strPage = strTmpEstateH_JS
                End If
            End If
            ' Replace swaps every occurrence of the update-date placeholder with UpDateNoWrite().
            strPage = Replace(strPage, "[[ %更新日% ]]", cCommon.UpDateNoWrite())

            'ページ履歴リンクの作成
            Dim strBreadCrumb As String = "    <div id=""breadcrumb"">[[ %トップページリンク% ]]"
            ' The breadcrumb starts with the top-link placeholder, and then
            ' strBreadcrumbBukkenText is appended. Replace wraps each occurrence in an anchor
            ' whose href is that same placeholder again. That href is filled in only by the
            ' top-link replacement that runs after the breadcrumb is inserted into the page.
            With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                strBreadCrumb += .strBreadcrumbBukkenText
                strBreadCrumb = Replace(strBreadCrumb, "[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]""" & _
                                                                "" & " target=""" & .strGoTopTarget & _
                                                                """>" & .strGoTopTitle & _
                                                                "</a>&nbsp;&gt;&nbsp;")
                ' Each extra breadcrumb link starts on a new line with an arrow. The area link is
                ' added only when intAreaList = 1.
                If cProperty.gHp.intAreaList = 1 Then
                    strBreadCrumb &= "<br>&nbsp ->&nbsp<a href=""" & .strAreaFileName & _
                                                        """ target=""" & .strAreaTarget & _
                                                        """ title=""" & .strAreaTitle & _
                                                        """>" & .strAreaTitle & "</a>"
                End If
            End With

            ' This uses the same cross-mode rule as the navigation block in MakeBukkenIchiran:
            ' mode 0 uses the mode-1 entry when z or i is visible, and mode 1 uses the mode-0
            ' entry when k, m or t is visible.
            If p_intMode = 0 Then
                If cProperty.gHp.blnVisible_z Or cProperty.gHp.blnVisible_i Then
                    With cProperty.HpColor(GetHPColorIndex(1, p_intKaiin)) 'Modeは売買リンクを使用
                        strBreadCrumb &= "<br>&nbsp ->&nbsp<a href=""" & .strIchiranFileName & _
                                                            """ target=""" & .strIchiranTarget & _
                                                            """ title=""" & .strIchiranTitle & _
                                                            """>" & .strIchiranTitle & "</a>"
                    End With
                End If

            Else
                '売買ページの場合　[K][M][T]がアクティブならリンクボタンを表示する
                If p_intMode = 1 Then
                    If cProperty.gHp.blnVisible_k Or cProperty.gHp.blnVisible_m Or cProperty.gHp.blnVisible_t Then
                        With cProperty.HpColor(GetHPColorIndex(0, p_intKaiin)) 'Modeは賃貸リンクを使用
                            strBreadCrumb &= "<br>&nbsp ->&nbsp<a href=""" & .strIchiranFileName & _
                                                                    """ target=""" & .strIchiranTarget & _
                                                                    """ title=""" & .strIchiranTitle & _
                                                                    """>" & .strIchiranTitle & "</a>"
                        End With
                    End If

                End If
            End If

            ' This step must come before the top-link replacement. If the order were reversed, the
            ' placeholder href inside the breadcrumb would stay unresolved in the output.
            strPage = Replace(strPage, "[[ %ページ履歴リンク% ]]", strBreadCrumb)
            'トップリンクの置き換え
            With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                ' When ConfirmAbsolutePath returns False for strGoTopFileName, the site's strURL
                ' is used as the top link instead.
                If cCommon.ConfirmAbsolutePath(.strGoTopFileName) = False Then
                    strPage = Replace(strPage, "[[ %トップページリンク% ]]", cProperty.gHp.strURL)
                Else
                    strPage = Replace(strPage, "[[ %トップページリンク% ]]", .strGoTopFileName)
                End If
            End With

            ' Company details are filled in first, and then ptn6 replaces its keys across the
            ' whole header template.
            strPage = cCommon.ReplaceCompanyInfo(strPage)
            strPage = ptn6.ReplaceKey(strPage, False, "")

            'HPヘッダー書込
            strSource.AppendLine(strPage)

            ' This is the same registration-prompt condition and the same links as in
            ' MakeBukkenIchiran, wrapped here in its own contents div.
            If cProperty.gHp.intATTestMode = 1 And cProperty.gHp.intRegistMode = 1 And p_intKaiin = 0 Then
                strSource.AppendLine("    <br />")
                strSource.AppendLine("    <div id=""contents"">")
                strSource.AppendLine("      <dd>")
                If Not String.IsNullOrEmpty(cProperty.gHp.strMemberText) Then
                    strSource.AppendLine("      " & ptn6.ReplaceKey(cProperty.gHp.strMemberText, False, "") & "<br />")
                End If
                With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                    strSource.AppendLine("        登録はこちらから ⇒ <a href=""" & .strKiboFileName & _
                                            """ target=""" & .strKiboTarget & _
                                            """>クリック</a><br />")
                End With

                strSource.AppendLine("      <br />")
                If p_intMode = 0 Then
                    strSource.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/b_bukken2.html"">クリック</a><br />")
                ElseIf p_intMode = 1 Then
                    strSource.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/b_bukken4.html"">クリック</a><br />")
                End If
                strSource.AppendLine("      </dd>")
                strSource.AppendLine("    </div>")
                strSource.AppendLine("    <br />")
            End If


            ' The body sections follow the same order and the same intTokuPosition rule as in
            ' MakeBukkenIchiran.
            strSource.AppendLine("  <div id=""contents"">")
            strSource.AppendLine("    <div id=""area-box"">")

            Dim ptn2 As String = String.Empty
            If p_intMode = 0 Then
                ptn2 = "k_"
            ElseIf p_intMode = 1 Then
                ptn2 = "j_"
            End If

            '沿線駅リスト
            If cProperty.gHp.intEnsenList = 1 Then
                strSource.AppendLine(MakeEnsenEkiLink(False))
            End If

            '新着物件リストを書く
            strSource.AppendLine(strNewList)

            '価格変更物件リストを書く
            strSource.AppendLine(strPriceChange)

            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 1 Then
                '特選物件リストを書く
                strSource.AppendLine(strTokuList)

                '物件検索を作成
                strSource.AppendLine(strSrchList)
            End If

            strSource.AppendLine(strEnsenEki)

            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 0 Then
                strSource.AppendLine(strTokuList)
                strSource.AppendLine(strSrchList)
            End If

            strSource.AppendLine("    </div>")

            '物件一覧部重要事項を書く
            Dim strFooter As String = String.Empty
            ' The footer template depends only on the member flag, not on the mode.
            If p_intKaiin = 0 Then
                strFooter = strTmpEstateF_N
            Else
                strFooter = strTmpEstateF_S
            End If
            ' The footer gets the same breadcrumb string, and its placeholders are replaced in the
            ' same order: breadcrumb first, then top link, so the nested href resolves.
            strFooter = Replace(strFooter, "[[ %更新日% ]]", cCommon.UpDateNoWrite())
            strFooter = Replace(strFooter, "[[ %ページ履歴リンク% ]]", strBreadCrumb)

            With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                If cCommon.ConfirmAbsolutePath(.strGoTopFileName) = False Then
                    strFooter = Replace(strFooter, "[[ %トップページリンク% ]]", cProperty.gHp.strURL)
                Else
                    strFooter = Replace(strFooter, "[[ %トップページリンク% ]]", .strGoTopFileName)
                End If
            End With


            ' Company details and ptn6 keys are filled into the footer just as they were into the
            ' header.
            strFooter = cCommon.ReplaceCompanyInfo(strFooter)
            strFooter = ptn6.ReplaceKey(strFooter, False, "")

            ' The footer follows the closing area-box tag.
            strSource.AppendLine(strFooter)

            'ファイルに書き込み
            cCommon.FileWrite(strHtmFileName, strSource.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))

        Catch ex As Exception
            ' The error is logged and not rethrown, so a page that fails is simply not written.
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)

        End Try

    End Sub

#End Region
#Region " 沿線リンクのHTMLを作成 "
    '*****************************************************************************************************
    '　機能　：沿線駅一覧（MakeEkiList）の各沿線見出し（#Train沿線番号）へのリンクを作成
    '　引数　：blnOtherPage　True:物件一覧ページ外から（物件一覧ファイル名を付ける）、False:同じページ内
    '　備考　：MakeEkiListと同じく、掲載駅のある沿線だけ
    '*****************************************************************************************************
    Private Function MakeEnsenEkiLink(ByVal blnOtherPage As Boolean) As String
        Dim sbHtml As New StringBuilder()
        Dim strLink As String = String.Empty
        Dim blnExist As Boolean = False

        ' The OrElse keeps Count from being read when uTrain is Nothing. An empty list returns an
        ' empty string straight away.
        If cProperty.uTrain Is Nothing OrElse cProperty.uTrain.Count = 0 Then Return String.Empty

        ' When the links come from another page, each href is prefixed with the listing file name.
        ' Example: lngNo 12 gives "#Train12" in-page, or the file name followed by "#Train12" from
        ' elsewhere.
        If blnOtherPage Then strLink = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strIchiranFileName

        sbHtml.AppendLine("      <div class=""area-block"">")
        ' Member pages get a suffix on the heading.
        sbHtml.AppendLine("        <h2>沿線一覧" & CType(IIf(p_intKaiin = 0, "", "（会員用）"), String) & "</h2>")
        sbHtml.AppendLine("        <p>")
        For i As Integer = 0 To cProperty.uTrain.Count - 1
            ' Each line is filtered by its index through Func_TrainHpUpChk. blnExist records
            ' whether any line passed.
            If Func_TrainHpUpChk(i) Then
                blnExist = True
                With cProperty.uTrain(i)
                    sbHtml.AppendLine("          <a href=""" & strLink & "#Train" & CStr(.lngNo) & """ target=""_self"" title=""" & .strName & """>" & .strName & "</a>　")
                End With
            End If
        Next
        sbHtml.AppendLine("        </p>")
        ' Append is used instead of AppendLine, so the block has no trailing newline; the callers
        ' add one with AppendLine.
        sbHtml.Append("      </div>")

        '掲載する沿線がなければ出力しない
        If Not blnExist Then Return String.Empty

        ' This point is reached only when at least one line qualified. Otherwise the markup built
        ' above is thrown away.
        Return sbHtml.ToString

    End Function

#End Region
End Class
