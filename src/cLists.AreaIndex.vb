' Builds the area index HTML page for the current mode pair and writes it to disk as Shift_JIS.
' Both methods read the shared fields p_intMode (0 or 1 picks one of two data types) and
' p_intKaiin (0 for normal, anything else for member). Both also set p_strLinkTarget and splice in
' the list fragments strNewList, strPriceChange, strTokuList, strSrchList and strEnsenEki exactly
' as they stand, so those fragments need to be built first. MakeAreaIchiran writes the whole page
' itself, while MakeAreaIchiranCT wraps the same lists in header and footer templates held in
' fields and fills their placeholders. Display settings come from cProperty.HpColor at the index
' that GetHPColorIndex returns for the mode pair.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Math
Imports System.ComponentModel

Partial Public Class cLists

    '****************************************
    '***** エリア一覧ファイル生成
    '****************************************
    Private Sub MakeAreaIchiran()

        ' Generates the page by appending markup in document order and writes it in a single call
        ' at the end. Because that write is the last step inside the Try, any exception is logged
        ' and no file is written.
        Dim sb As New StringBuilder(5000)

        Dim objCssFile As cCssFile

        Dim objFixedKey As cFixedKey

        Dim strCssFileName As String
        Dim strAreaCssFileName As String

        Dim strAreaFullPath As String

        Try

            ' Any non-zero p_intKaiin is passed as True, so the keyword replacer used later for
            ' the member text runs in member form.
            objFixedKey = New cFixedKey(IIf(p_intKaiin = 0, False, True), False)

            objCssFile = New cCssFile
            With objCssFile
                ' These three settings decide which stylesheet name GetCssFileName returns. The
                ' object is only needed for that name and is released right after.
                .m_MemberType = IIf(p_intKaiin = 0, cCssFile.ENUM_MEMBER_TYPE.NORMAL_MODE, cCssFile.ENUM_MEMBER_TYPE.MEMBER_MODE)
                .m_DataType = IIf(p_intMode = 0, cCssFile.ENUM_DATA_TYPE.KYOJYU_MODE, cCssFile.ENUM_DATA_TYPE.JIGYOU_MODE)
                .m_PageType = cCssFile.ENUM_PAGE_TYPE.BUKKEN_LIST_PAGE
            End With
            strCssFileName = objCssFile.GetCssFileName(False)
            objCssFile = Nothing


            ' Starts empty. Only p_intMode 0 or 1 in the branches below assigns a file name.
            strAreaFullPath = String.Empty

            ' 通常モード
            If p_intKaiin = 0 Then

                ' Normal pages sit directly in B_Html, so script and image paths under option/ get
                ' no prefix. Member pages are written to B_Html\kaiin and use "../" to climb one
                ' level.
                p_strLinkTarget = ""

                If p_intMode = 0 Then

                    ' Mode 0 writes area.html and mode 1 writes area3.html. The member branch uses
                    ' area2.html and area4.html, the same names the registration block on normal
                    ' pages links to.
                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & "area.html"

                ElseIf p_intMode = 1 Then

                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & "area3.html"

                End If


                ' 会員モード
            Else

                p_strLinkTarget = "../"

                If p_intMode = 0 Then

                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & "kaiin\" & "area2.html"

                ElseIf p_intMode = 1 Then

                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & "kaiin\" & "area4.html"

                End If

            End If

            'カスタムの場合
            strAreaCssFileName = IIf(p_intMode = 0, "k_", "j_") & IIf(p_intKaiin = 0, "", "kaiin_") & "bukken.css"

            '################
            sb.AppendLine("<?xml version=""1.0"" encoding=""Shift_JIS""?>")
            sb.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
            sb.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"" lang=""ja"" xml:lang=""ja"">")

            sb.AppendLine("<head>")
            ' The declared charset has to match the Shift_JIS encoding passed to FileWrite at the
            ' end.
            sb.AppendLine("<meta content=""text/html; charset=Shift_JIS"" http-equiv=""Content-Type"" />")
            sb.AppendLine("<meta http-equiv=""Content-Style-Type"" content=""text/css"" />")
            sb.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """ />")
            sb.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """ />")
            sb.AppendLine("<meta http-equiv=""Content-Script-Type"" content=""text/javascript"" />")
            ' Per-mode stylesheet, built from the data prefix, an optional kaiin_ and bukken.css.
            ' For example, p_intMode 1 with a member gives j_kaiin_bukken.css, and p_intMode 0
            ' without one gives k_bukken.css. It is linked before the optional sheet, so that
            ' sheet's rules win at equal specificity.
            sb.AppendLine("<link href=""" & strAreaCssFileName & """ rel=""stylesheet"" type=""text/css"" />")

            ' The sheet named by cCssFile is linked only when intAddTagCssB is 1 in this mode
            ' pair's colour settings.
            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intAddTagCssB = 1 Then
                ' CSSファイル読込
                sb.AppendLine("<link href=""" & strCssFileName & """ rel=""stylesheet"" type=""text/css"" />")
            End If

            '更新日チェック
            If String.IsNullOrEmpty(cProperty.UpDateDay) = True Then
                ' This script is included only when cProperty.UpDateDay is empty or Nothing.
                sb.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/koushinyotei.js""></script>")
            End If
            sb.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/js/jquery.js""></script>")
            sb.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/js/menu.js""></script>")
            If (cProperty.gHp.intUTM = 1) Then
                sb.AppendLine("<script src=""/__utm.js"" type=""text/javascript""></script>")

            End If
            ' The title joins the site title and the area name with a single space.
            sb.AppendLine("<title>" & cProperty.gHp.strTitle & " " & cProperty.gHp.strAreaName & "</title>")

            ' Analyticsファイル出力
            If String.IsNullOrEmpty(cProperty.gHp.strGoogleAnalyticsTracking) = False Then
                'Googleアナリティクス
                sb.AppendLine(cProperty.gHp.strGoogleAnalyticsTracking)
            End If

            sb.AppendLine("</head>")

            sb.AppendLine("<body>")

            ''################
            sb.AppendLine(cCommon.UpDateWrite(False))
            '################
            '##2014-01-31 add

            Dim strImgFileName As String
            strImgFileName = String.Empty
            ' The image prefix follows the same k_/j_ convention as the stylesheet. Any other
            ' p_intMode leaves it empty.
            If p_intMode = 0 Then
                strImgFileName = "k_"
            ElseIf p_intMode = 1 Then
                strImgFileName = "j_"
            End If

            ' The heading image name below joins the prefix, an optional kaiin_, a fixed base and
            ' strAreaExt from the colour settings, e.g. k_ + kaiin_ + pic_areaichiran +
            ' strAreaExt.
            sb.AppendLine("    <div id=""navi"">")
            '########## 2014-10-06
            sb.AppendLine("      <h1><img src=""" & p_strLinkTarget & "option/" & strImgFileName & IIf(p_intKaiin = 0, "", "kaiin_") & "pic_areaichiran" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strAreaExt & """ alt=""物件一覧表"" /></h1>")

            sb.AppendLine("      <div class=""description"">")

            ' Links to the listing page and to the top page, both taken from this mode pair's
            ' colour settings.
            With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                sb.AppendLine("        <p>ご希望の欄をクリックしてください。　　　　<a href=""" & .strIchiranFileName & """ target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>&nbsp;<a href=""" & .strGoTopFileName & """ target=""" & .strGoTopTarget & """ title=""" & .strGoTopTitle & """>" & .strGoTopTitle & "</a></p>")
            End With

            If cProperty.gHp.intCellular = 1 Then
                ' Inside the XHTML attribute the query separator has to be written as &amp;.
                sb.AppendLine("        <p><a href=""mailto:?Subject=携帯用ＨＰアドレス&amp;body=" & cProperty.gHp.strPhURL & """ title=""携帯用ＨＰアドレスを携帯に送信"">携帯用ＨＰアドレスを携帯に送信</a></p>")
            End If
            '########## 2014-10-06

            '世帯情報追加処理(20141203)
            If p_intMode = 0 Then
                ' Cross-link to the other data type. Index 1 is used here because this page is
                ' mode 0, and the link appears only when one of the related visibility flags is
                ' set. The mode 1 branch mirrors this with index 0.
                If cProperty.gHp.blnVisible_z Or cProperty.gHp.blnVisible_i Then
                    sb.AppendLine("        <p>")
                    With cProperty.HpColor(GetHPColorIndex(1, p_intKaiin))
                        sb.AppendLine("        <a href=""" & .strAreaFileName & """ target=""" & .strAreaTarget & """>" & .strAreaTitle & "</a>")
                    End With
                    sb.AppendLine("        </p>")
                End If
            ElseIf p_intMode = 1 Then
                If cProperty.gHp.blnVisible_k Or cProperty.gHp.blnVisible_m Or cProperty.gHp.blnVisible_t Then
                    sb.AppendLine("        <p>")
                    With cProperty.HpColor(GetHPColorIndex(0, p_intKaiin))
                        sb.AppendLine("        <a href=""" & .strAreaFileName & """ target=""" & .strAreaTarget & """>" & .strAreaTitle & "</a>")
                    End With
                    sb.AppendLine("        </p>")
                End If
            End If

            ' Registration prompt, shown only on normal pages when both site flags equal 1. Its
            ' already-registered links point into kaiin/, which is where the member pages are
            ' written.
            If cProperty.gHp.intATTestMode = 1 And cProperty.gHp.intRegistMode = 1 And p_intKaiin = 0 Then
                sb.AppendLine("        <br />")

                sb.AppendLine("        <p>")
                If String.IsNullOrEmpty(cProperty.gHp.strMemberText) = False Then
                    ' Member text goes through the fixed-keyword replacer before output.
                    sb.AppendLine("        " & objFixedKey.ReplaceKey(cProperty.gHp.strMemberText, False, "") & "<br />")    'CHG
                End If
                sb.AppendLine("          登録はこちらから ⇒ <a href=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strKiboFileName & """ target=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strKiboTarget & """>クリック</a><br />")

                sb.AppendLine("        <br />")

                If p_intMode = 0 Then
                    sb.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/area2.html"">クリック</a><br />")
                ElseIf p_intMode = 1 Then
                    sb.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/area4.html"">クリック</a><br />")
                End If
                sb.AppendLine("        </p>")

            End If
            '########## 2014-10-06
            sb.AppendLine("    <div class=""description"">")
            ' 最終変更日時を表示する HTML タグを追加 2009/01/07
            sb.AppendLine(cCommon.AddTag(0, p_intMode, p_intKaiin, 0, 0))
            sb.AppendLine("    </div>")
            sb.AppendLine("      </div>")
            sb.AppendLine("    </div>")
            sb.AppendLine("  </div>")


            'boxの色の幅が決まる
            sb.AppendLine("  <div id=""contents"">")
            ' The prebuilt list fragments go inside this box in a fixed order.
            sb.AppendLine("    <div id=""area-box"">")
            '物件リスト先頭文字取得
            sb.AppendLine(strNewList)
            sb.AppendLine(strPriceChange)

            ' intTokuPosition decides where the special and search lists go. With 1 they come
            ' before the line/station list, with 0 after it, and any other value leaves both out.
            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 1 Then
                sb.AppendLine(strTokuList)
                sb.AppendLine(strSrchList)
            End If
            sb.AppendLine(strEnsenEki)

            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 0 Then
                sb.AppendLine(strTokuList)
                sb.AppendLine(strSrchList)
            End If

            sb.AppendLine("    </div>")

            ' Same helper as in the header description, called with 1 instead of 0 as its fourth
            ' argument.
            sb.AppendLine("    <div class=""description"">")
            ' 最終変更日時を表示する HTML タグを追加 2009/01/07
            sb.AppendLine(cCommon.AddTag(0, p_intMode, p_intKaiin, 1, 0))
            sb.AppendLine("    </div>")

            ' Company details are added when intCompanyOn is 1 or more. Otherwise an empty footer
            ' div is written in their place.
            If cProperty.gHp.intCompanyOn >= 1 Then
                '会社情報(テキスト)
                sb.AppendLine(cCommon.MakeCompanyInfo(True, False))

            Else
                sb.AppendLine("    <div id=""footer""></div>")
            End If
            sb.AppendLine("  </div>")
            sb.AppendLine("</div>")
            sb.AppendLine("</body>")
            sb.AppendLine("</html>")


            '出力
            cCommon.FileWrite(strAreaFullPath, sb.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller carries on even when this page was
            ' not written.
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        End Try

    End Sub

    '****************************************
    '***** エリア一覧 ＣＴ表示方式ファイル生成
    '****************************************
    Private Sub MakeAreaIchiranCT()

        ' Template variant. It picks a header template for the mode pair, fills its placeholders,
        ' appends the prebuilt lists, then fills and appends a footer template before writing the
        ' file. The keyword replacer is created outside the Try, so a failure there reaches the
        ' caller instead of being logged.
        Dim sb As New StringBuilder(5000)

        ' 固定キーワード変換クラス
        Dim objFixedKey As New cFixedKey(IIf(p_intKaiin = 0, False, True), False)

        Try

            Dim strAreaFullPath As String = String.Empty

            ' 通常モード
            If p_intKaiin = 0 Then

                p_strLinkTarget = ""

                If p_intMode = 0 Then

                    ' With p_intMakeMode 1, normal pages are written as b_bukken.html or
                    ' b_bukken3.html instead of area.html or area3.html. Member page names do not
                    ' depend on it.
                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & IIf(p_intMakeMode = 1, "b_bukken.html", "area.html")

                ElseIf p_intMode = 1 Then

                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & IIf(p_intMakeMode = 1, "b_bukken3.html", "area3.html")

                End If

                '########## 2014-10-02
                ' 会員モード
            Else
                p_strLinkTarget = "../"

                If p_intMode = 0 Then

                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & "kaiin\" & "area2.html"

                ElseIf p_intMode = 1 Then

                    strAreaFullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & "kaiin\" & "area4.html"

                End If
                '########## 2014-10-02

            End If

            'カスタムの場合
            Dim strAreaCssFileName As String
            strAreaCssFileName = IIf(p_intMode = 0, "k_", "j_") & IIf(p_intKaiin = 0, "", "kaiin_") & "bukken.css"

            Dim strTmpCompTel As String


            Dim strWorkHTML As String
            strWorkHTML = String.Empty

            ' One header template per mode pair: normal mode 0 uses strTmpEstateH_KN and mode 1
            ' uses _JN, while members use _KS and _JS. Any other p_intMode leaves the text empty.
            If p_intKaiin = 0 Then
                If p_intMode = 0 Then
                    strWorkHTML = strTmpEstateH_KN
                ElseIf p_intMode = 1 Then
                    strWorkHTML = strTmpEstateH_JN
                End If
            Else
                If p_intMode = 0 Then
                    strWorkHTML = strTmpEstateH_KS
                ElseIf p_intMode = 1 Then
                    strWorkHTML = strTmpEstateH_JS
                End If
            End If

            strWorkHTML = Replace(strWorkHTML, "[[ %更新日% ]]", cCommon.UpDateNoWrite)

            ' The breadcrumb starts with the top-page placeholder so it can become a link. That
            ' link still carries the same placeholder as its href, which is filled further down.
            strTmpCompTel = "    <div id=""breadcrumb"">[[ %トップページリンク% ]]"

            With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))

                strTmpCompTel = strTmpCompTel & .strBreadcrumbAreaText

            End With

            strTmpCompTel = Replace(strTmpCompTel, "[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]"" target=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strGoTopTarget & """>" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strGoTopTitle & "</a>&nbsp;&gt;&nbsp;")

            ' Adds the listing page for this mode pair on a new breadcrumb line. The block below
            ' adds the other data type's listing under the same visibility flags used in
            ' MakeAreaIchiran.
            strTmpCompTel = strTmpCompTel & "<br>" & "&nbsp ->&nbsp" & "<a href=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strIchiranFileName & """ target=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strIchiranTarget & """ title=""" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strIchiranTitle & """>" & cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strIchiranTitle & "</a>"
            '世帯情報追加処理(20141203)
            If p_intMode = 0 Then
                If cProperty.gHp.blnVisible_z Or cProperty.gHp.blnVisible_i Then
                    strTmpCompTel = strTmpCompTel & "<br>" & "&nbsp ->&nbsp" & "<a href=""" & cProperty.HpColor(GetHPColorIndex(1, p_intKaiin)).strIchiranFileName & """ target=""" & cProperty.HpColor(GetHPColorIndex(1, p_intKaiin)).strIchiranTarget & """ title=""" & cProperty.HpColor(GetHPColorIndex(1, p_intKaiin)).strIchiranTitle & """>" & cProperty.HpColor(GetHPColorIndex(1, p_intKaiin)).strIchiranTitle & "</a>"
                End If
            ElseIf p_intMode = 1 Then
                If cProperty.gHp.blnVisible_k Or cProperty.gHp.blnVisible_m Or cProperty.gHp.blnVisible_t Then
                    strTmpCompTel = strTmpCompTel & "<br>" & "&nbsp ->&nbsp" & "<a href=""" & cProperty.HpColor(GetHPColorIndex(0, p_intKaiin)).strIchiranFileName & """ target=""" & cProperty.HpColor(GetHPColorIndex(0, p_intKaiin)).strIchiranTarget & """ title=""" & cProperty.HpColor(GetHPColorIndex(0, p_intKaiin)).strIchiranTitle & """>" & cProperty.HpColor(GetHPColorIndex(0, p_intKaiin)).strIchiranTitle & "</a>"
                End If
            End If


            ' The breadcrumb has to be inserted before the top-page replacement below. Otherwise
            ' the placeholder left in its href would remain in the output.
            strWorkHTML = Replace(strWorkHTML, "[[ %ページ履歴リンク% ]]", strTmpCompTel)


            ' When ConfirmAbsolutePath returns False, the site URL strURL fills the placeholder.
            ' Otherwise strGoTopFileName from the colour settings does.
            If cCommon.ConfirmAbsolutePath(cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strGoTopFileName) = False Then
                strWorkHTML = Replace(strWorkHTML, "[[ %トップページリンク% ]]", cProperty.gHp.strURL)
            Else
                strWorkHTML = Replace(strWorkHTML, "[[ %トップページリンク% ]]", cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strGoTopFileName)
            End If


            ' Company placeholders are filled before fixed keywords. Both steps run over the whole
            ' header, breadcrumb included.
            strWorkHTML = cCommon.ReplaceCompanyInfo(strWorkHTML)

            '''''''' 固定項目の入れ替え(詳細項目"賃料・価格"など)
            strWorkHTML = objFixedKey.ReplaceKey(strWorkHTML, False, "")

            sb.AppendLine(strWorkHTML)


            ''2014-05-13
            If cProperty.gHp.intATTestMode = 1 And cProperty.gHp.intRegistMode = 1 And p_intKaiin = 0 Then

                ' Same registration prompt as the non-template page, wrapped in its own contents
                ' div.
                sb.AppendLine("    <br />")
                sb.AppendLine("    <div id=""contents"">")
                sb.AppendLine("      <dd>")

                If String.IsNullOrEmpty(cProperty.gHp.strMemberText) = False Then
                    sb.AppendLine("      " & objFixedKey.ReplaceKey(cProperty.gHp.strMemberText, False, "") & "<br />")    'CHG
                End If

                With cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
                    sb.AppendLine("        登録はこちらから ⇒ <a href=""" & .strKiboFileName & """ target=""" & .strKiboTarget & """>クリック</a><br />")
                End With
                sb.AppendLine("      <br />")

                If p_intMode = 0 Then
                    sb.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/area2.html"">クリック</a><br />")
                ElseIf p_intMode = 1 Then
                    sb.AppendLine("        既に会員登録がお済の方はこちらから ⇒ <a href=""kaiin/area4.html"">クリック</a><br />")
                End If

                sb.AppendLine("      </dd>")
                sb.AppendLine("    </div>")
                sb.AppendLine("    <br />")

            End If


            sb.AppendLine("  <div id=""contents"">")
            '2014-08-07追加
            sb.AppendLine("    <div id=""area-box"">")

            '2014-01-31
            Dim strImgFileName As String
            strImgFileName = String.Empty
            If p_intMode = 0 Then
                strImgFileName = "k_"
            ElseIf p_intMode = 1 Then
                strImgFileName = "j_"
            End If


            ' Lists follow the same order and intTokuPosition rule as in MakeAreaIchiran.
            sb.AppendLine(strNewList)
            sb.AppendLine(strPriceChange)
            '2014-08-07追加

            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 1 Then
                sb.AppendLine(strTokuList)
                sb.AppendLine(strSrchList)
            End If
            sb.AppendLine(strEnsenEki)

            If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intTokuPosition = 0 Then
                sb.AppendLine(strTokuList)
                sb.AppendLine(strSrchList)
            End If

            sb.AppendLine("    </div>")

            '' 画面下
            ''2014-05-13
            strWorkHTML = String.Empty
            ' The footer template depends only on membership, not on p_intMode.
            If p_intKaiin = 0 Then
                strWorkHTML = strTmpEstateF_N
            Else
                strWorkHTML = strTmpEstateF_S
            End If

            strWorkHTML = Replace(strWorkHTML, "[[ %更新日% ]]", cCommon.UpDateNoWrite)
            ' The footer reuses the breadcrumb built for the header and goes through the same
            ' replacement steps in the same order, so its top-page placeholder is filled too.
            strWorkHTML = Replace(strWorkHTML, "[[ %ページ履歴リンク% ]]", strTmpCompTel)

            If cCommon.ConfirmAbsolutePath(cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strGoTopFileName) = False Then
                strWorkHTML = Replace(strWorkHTML, "[[ %トップページリンク% ]]", cProperty.gHp.strURL)
            Else
                strWorkHTML = Replace(strWorkHTML, "[[ %トップページリンク% ]]", cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strGoTopFileName)
            End If


            strWorkHTML = cCommon.ReplaceCompanyInfo(strWorkHTML)

            '''''''' 固定項目の入れ替え(詳細項目"賃料・価格"など)
            strWorkHTML = objFixedKey.ReplaceKey(strWorkHTML, False, "")

            ' The footer is appended after the list box. The file is then written as Shift_JIS,
            ' like the other method's output.
            sb.AppendLine(strWorkHTML)

            '出力
            cCommon.FileWrite(strAreaFullPath, sb.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))

        Catch ex As Exception
            ' As in MakeAreaIchiran, errors from the file build are only logged.
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        End Try

    End Sub

End Class
