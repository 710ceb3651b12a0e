' Builds one property detail page as Shift_JIS XHTML from a single DataRow and writes it to disk
' under the application's B_Html tree. MakeShosai first works out the output folder from the row's
' 公開オプション and the intkaiin argument: B_Html\syousai, B_Html\mail\syousai or B_Html\kaiin\syousai,
' then a bucket folder numbered 物件番号 \ 5000. Every relative link prefix in the page depends on
' which of these folders was chosen. It then builds keywords, description and category links, and
' appends the head, navigation, a field table driven by pDescriptionTbl, photos, video, loan, map
' and link sections into one StringBuilder. Only when all of that succeeds does it hand the text
' to WriteFile.
Imports System.Text
Imports System.Drawing.Imaging
Imports System.IO
Partial Public Class cDetail
    Implements IDisposable

    ''' <summary>
    ''' Writes the detail page for one row, replacing any file already at the target path. intkaiin
    ''' = 1 sends the page to the kaiin folder and deepens its links. The default 0, combined with
    ''' 公開オプション = 1, sends it to the mail folder. Exceptions after the log line are caught and
    ''' logged, not rethrown. The existing file is deleted before the HTML is assembled, so a later
    ''' failure leaves no page at that path.
    ''' </summary>
    Private Sub MakeShosai(ByRef uHpStruct As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal row As DataRow, Optional ByVal intkaiin As Integer = 0)
        ' The log call sits before the Try, so a missing or non-numeric 物件番号 throws to the caller
        ' instead of reaching the handler at the end.
        cLogger.LogWrite(String.Format("詳細ページ作成(通常) 物件番号:{0} 会員状態:{1}", CLng(row("物件番号")), intkaiin), cLogger.MessageType.Debug, Nothing)
        Try
            Dim CssFileString As String
            Dim SyosaiPathName As String
            Dim FileName As String
            Dim sLin As String
            Dim strKeyword As String
            Dim sLinEki() As String                                         '沿線＋駅表示用配列
            Dim strSyubetu As String                                        '物件種別文字列
            Dim stringbuilder As StringBuilder                      '文字列連結用
            Dim strDescription As String                                '説明文
            Dim dataRows() As DataRow                                         '特選Datatable取得データ
            Dim zz As Integer
            Dim fuFlag As Boolean                                             'リンク配置有り区分
            Dim strSyumoku() As String
            Dim intExtend As Long
            Dim intScount As Integer
            Dim strToiawaseFrom As String
            Dim strToiawaseNo As String
            Dim picturedata2 As cDefine.PICTURE_DATA_CLASS
            Dim sMemberLinkHeader As String
            Dim sMemberLinkList As String
            Dim datap As cDefine.PICTURE_DATA_CLASS
            Dim strDirCodeJyusyo2 As String
            Dim strDirCodeJyusyo3 As String
            Dim listS As List(Of cDefine.PICTURE_DATA_CLASS)
            Dim i As Integer
            Dim strWorkHead As String
            Dim intMenseki As Integer
            Dim strWork As String
            Dim blFlg As Boolean
            Dim blKaiinOnly As Boolean
            Dim DirNameString As String
            Dim stUrUMark As String
            Dim strInfoValue As String
            Dim sImgPicker As String
            Dim intTargetkaiin As Integer
            Dim strMovieAlt As String
            Dim strMapDirName As String
            Dim strMapLinkPath As String

            ' Replaces the shared _cFixedKey instance for this call; its FuncIndicate supplies
            ' every value cell of the field table, and the first flag is True only for intkaiin =
            ' 1.
            _cFixedKey = New cFixedKey(IIf(intkaiin = 1, True, False), False)
            ' Column span for the map cell: stays 1 unless the field table emits at least one
            ' two-item row, which raises it to 3.
            intScount = 1

            stringbuilder = New StringBuilder

            '①HTMLファイル名セット
            If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                ' Mail pages live one folder deeper (B_Html\mail\syousai\N), so category and top
                ' links need one extra "../" to climb back out.
                stUrUMark = "../"
            Else
                stUrUMark = ""
            End If
            ' 種別 of 2 or below, including negative values, counts as the k_ layout (0); anything
            ' above uses j_ (1). The same value also goes to ToiawaseForm.
            If CLng(row("種別")) <= 2 Then
                intMenseki = 0
            Else
                intMenseki = 1
            End If


            Dim cCssfileDescription As New cCssFile

            With cCssfileDescription
                ' Only 種別 0 to 2 selects KYOJYU_MODE here, so unlike intMenseki a negative 種別
                ' falls into JIGYOU_MODE.
                If CLng(row("種別")) >= 0 And CLng(row("種別")) <= 2 Then
                    .m_DataType = cCssFile.ENUM_DATA_TYPE.KYOJYU_MODE
                Else
                    .m_DataType = cCssFile.ENUM_DATA_TYPE.JIGYOU_MODE
                End If
                .m_MemberType = intkaiin
                .m_PageType = cCssFile.ENUM_PAGE_TYPE.DESCRIPTON_PAGE
                ' The stylesheet name is only emitted later if hpstruct.intAddTagCssS = 1.
                CssFileString = .GetCssFileName(False)
            End With
            cCssfileDescription = Nothing

            'パス名準備
            SyosaiPathName = cCommon.VBAddBackslash(cProperty.AppPath) + cCommon.VBAddBackslash("B_Html\")

            ' The mail test comes first, so 公開オプション 1 with intkaiin 1 still goes to kaiin through
            ' the second branch.
            If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                SyosaiPathName = SyosaiPathName & cCommon.VBAddBackslash("mail")
            ElseIf CLng(row("公開オプション")) = 2 Or intkaiin = 1 Then
                SyosaiPathName = SyosaiPathName & cCommon.VBAddBackslash("kaiin")
            End If

            SyosaiPathName = SyosaiPathName & cCommon.VBAddBackslash("syousai") & _
                cCommon.VBAddBackslash((CLng(row("物件番号")) \ 5000).ToString)

            ' Bucket folders are created on demand the first time a property number falls into
            ' them.
            If Not Directory.Exists(SyosaiPathName) Then
                Directory.CreateDirectory(SyosaiPathName)
            End If

            FileName = cCommon.VBAddBackslash(SyosaiPathName) + CLng(row("物件番号")).ToString + "dat.html"

            ' Ends up "../" exactly when a mail or kaiin folder was inserted into the path above,
            ' and "" otherwise. Every "../../" + strDirCodeJyusyo2 link therefore reaches the
            ' shared option folder from any depth.
            If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                strDirCodeJyusyo2 = "../"
            Else
                strDirCodeJyusyo2 = IIf(CLng(row("公開オプション")) = 2, "../", IIf(intkaiin = 1, "../", ""))
            End If
            ' Keywords are a comma list of 沿線, 駅名, 住所1 and the type name, with empty parts skipped
            ' so no stray commas appear; 駅名 is left out when it equals 沿線.
            strKeyword = ""
            strKeyword = strKeyword & IIf(row("沿線").ToString = "", "", IIf(strKeyword = "", "", ",") & _
                                    row("沿線").ToString)

            If row("沿線").ToString <> row("駅名").ToString Then
                strKeyword = strKeyword & IIf(row("駅名").ToString = "", "", IIf(strKeyword = "", "", ",") & _
                         row("駅名").ToString)
            End If

            strKeyword = strKeyword & IIf(row("住所1").ToString = "", "", IIf(strKeyword = "", "", ",") & _
                     row("住所1").ToString)

            ' Only 種別 0 to 4 index cProperty.strSyubetuM; other values add no type keyword.
            If CLng(row("種別")) >= 0 And CLng(row("種別")) <= 4 Then
                strKeyword = strKeyword & IIf(strKeyword = "", "", ",") & _
                cProperty.strSyubetuM(CInt(row("種別")))
            End If

            ' Example: 沿線 "A" and 駅名 "B" give "A B"; if both are "A" the result is just "A"; if
            ' both are empty it is "".
            sLin = Trim(row("沿線").ToString & IIf(row("沿線").ToString <> row("駅名").ToString, " " & row("駅名").ToString, ""))

            strDescription = sLin
            ' With an empty sLin the location phrase and its particle are dropped, leaving only
            ' the generic sentence.
            strDescription = strDescription & IIf(sLin = "", "", "の") & IIf(m_Custom = 0, "売買", "") & "物件情報をご紹介。"

            ' The 不動産 and 売買 keywords are appended only when some keyword already exists, so an
            ' empty list stays empty.
            strKeyword = strKeyword & IIf(strKeyword = "", "", ",不動産" & IIf(m_Custom = 0, ",売買", ""))
            strDescription = strDescription & IIf(sLin = "", "", sLin & "周辺の") & "不動産物件情報は" & cProperty.gHp.strCompany & "にお任せください。"

            '特選をHPに表示可能でメニュー反映フラグが真のものを選択する
            If CLng(row("種別")) <= 2 Then
                dataRows = cProperty.DtTokusen.Select("切替フラグ = 0", "表示順番")
            Else
                dataRows = cProperty.DtTokusen.Select("切替フラグ = 1", "表示順番")
            End If
            strDirCodeJyusyo3 = ""
            ' Character zz+1 of 特選コード flags the zz-th selected category. Example: "0101" against
            ' four categories links the second and fourth if their HP表示 is true. A shorter code
            ' yields "" from Mid, which switches off the remaining categories.
            If dataRows.Length >= 1 Then
                For zz = 0 To dataRows.Count - 1
                    If Mid(row("特選コード").ToString, zz + 1, 1) = "1" And _
                    CBool(dataRows(zz)("HP表示")) Then
                        ' Inserts the "｜" separator only between links, never before the first.
                        strDirCodeJyusyo3 = IIf(strDirCodeJyusyo3 = "", "", strDirCodeJyusyo3 & "｜")
                        strDirCodeJyusyo3 = strDirCodeJyusyo3 & "<a href=" & """" & "../../" & stUrUMark
                        ' Members pages get one more "../" only under the kaiin-only or
                        ' non-test-mode site settings, matching the top-page link built in the
                        ' navigation.
                        strDirCodeJyusyo3 = strDirCodeJyusyo3 & IIf(CLng(row("公開オプション")) <> 2 And _
                            intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "")
                        strDirCodeJyusyo3 = strDirCodeJyusyo3 & dataRows(zz)("ファイル名").ToString & ".html"" title="""
                        strDirCodeJyusyo3 = strDirCodeJyusyo3 & dataRows(zz)("特選名称").ToString & "で検索"">"
                        strDirCodeJyusyo3 = strDirCodeJyusyo3 & dataRows(zz)("特選名称").ToString & "</a>"
                    End If
                Next zz
            End If

            ' Deleted permanently, not sent to the recycle bin; a failure here shows only an error
            ' dialog and does not stop the build.
            If File.Exists(FileName) Then
                My.Computer.FileSystem.DeleteFile(FileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            End If

            ' Local alias of the settings object passed in; it is cleared after the page text is
            ' complete.
            Dim hpstruct = uHpStruct

            With stringbuilder
                .AppendLine("<?xml version=""1.0"" encoding=""Shift_JIS""?>")
                .AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
                .AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"" lang=""ja"" xml:lang=""ja"">")
                .AppendLine("<head>")
                .AppendLine("<meta content=""text/html; charset=Shift_JIS"" http-equiv=""Content-Type"" />")
                .AppendLine("<meta http-equiv=""Content-Style-Type"" content=""text/css"" />")
                'Keyword分割セット
                .AppendLine("<meta name=""keywords"" content=""" & strKeyword & """ />")
                .AppendLine("<meta name=""description"" content=""" & strDescription & """ />")
                .AppendLine("<meta http-equiv=""Content-Script-Type"" content=""text/javascript"" />")
                ' The plain litebox-1.0_s.js is used only when neither the mail case (公開オプション 1,
                ' intkaiin 0) nor the kaiin case (公開オプション 2 or intkaiin 1) holds. Every other page
                ' loads the -kaiin variant.
                If CLng(row("公開オプション")) <> 2 And intkaiin <> 1 Then
                    .AppendLine("<link rel=""stylesheet"" href=""../../" & strDirCodeJyusyo2 & "option/css/lightbox.css"" type=""text/css"" media=""screen"" />")
                    .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/prototype.lite.js"" type=""text/javascript""></script>")
                    .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/moo.fx.js"" type=""text/javascript""></script>")
                    If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                        .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/litebox-1.0_s-kaiin.js"" type=""text/javascript""></script>")
                    Else
                        .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/litebox-1.0_s.js"" type=""text/javascript""></script>")
                    End If
                Else
                    .AppendLine("<link rel=""stylesheet"" href=""../../" & strDirCodeJyusyo2 & "option/css/lightbox.css"" type=""text/css"" media=""screen"" />")
                    .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/prototype.lite.js"" type=""text/javascript""></script>")
                    .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/moo.fx.js"" type=""text/javascript""></script>")
                    .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/litebox-1.0_s-kaiin.js"" type=""text/javascript""></script>")
                End If
                'ローン概算書追加分
                If LoanSyubetuGet(CLng(row("種別"))) = True Then
                    .AppendLine("<script src=""../../" & strDirCodeJyusyo2 & "option/js/loanSim.js"" type=""text/javascript""></script>")
                End If

                If intMenseki = 0 Then
                    strWorkHead = "k_"
                Else
                    strWorkHead = "j_"
                End If

                ' Mail pages resolve "../../../syousai/" back to B_Html\syousai and so share the
                ' public stylesheet. The inner test always yields "" in this branch.
                If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                    strWork = "../" & strDirCodeJyusyo2 & "syousai/"
                    .AppendLine("<link href=""../" & strWork & strWorkHead & IIf(CLng(row("公開オプション")) <= 1 And intkaiin = 0, "", "kaiin_") & "description.css"" rel=""stylesheet"" type=""text/css"" />")
                Else
                    ' From B_Html\syousai\N or B_Html\kaiin\syousai\N, "../" reaches the syousai
                    ' folder one level up. Kaiin pages get the kaiin_ variant, for example
                    ' k_kaiin_description.css.
                    .AppendLine("<link href=""../" & strWorkHead & IIf(CLng(row("公開オプション")) <= 1 And intkaiin = 0, "", "kaiin_") & "description.css"" rel=""stylesheet"" type=""text/css"" />")
                End If

                If hpstruct.intAddTagCssS = 1 Then
                    .AppendLine("<link href=""" & CssFileString & """ rel=""stylesheet"" type=""text/css"" />")
                End If

                ' The update-schedule script is linked only when no update day is configured.
                If cProperty.UpDateDay = "" Then
                    .AppendLine("<script type=""text/javascript"" src=""../../" & strDirCodeJyusyo2 & "option/koushinyotei.js""></script>")
                End If
                'Google Analytics用
                If cProperty.gHp.intUTM = 1 Then
                    .AppendLine("<script src=""/__utm.js"" type=""text/javascript""></script>")
                End If
                strSyubetu = cCommon.SyubetuSymbolGet(CLng(row("種別")))
                ' Site setting intBCodeMode picks the title identifier: 0 uses "No." plus the
                ' formatted B + type symbol + 物件番号; anything else uses 物件コード followed by the
                ' location text.
                .AppendLine("<title>" & IIf(m_Custom = 0, "売買", "") & "物件詳細情報｜" & IIf(cProperty.gHp.intBCodeMode = 0, "No." & cCommon.GetBukkenNoAdd("B" & _
                                        strSyubetu & CLng(row("物件番号"))), ("物件コード." & row("物件コード").ToString & " " & sLin)) & "</title>")

                ' The configured tracking snippet is inserted verbatim into the head.
                If cProperty.gHp.strGoogleAnalyticsTracking <> "" Then
                    .AppendLine(cProperty.gHp.strGoogleAnalyticsTracking)
                End If
                .AppendLine("</head>")

                'GoogleMap付き　Ver2.03.00
                If m_GoogleMapType >= 1 And cProperty.gHp.intShowDetailsMap > 0 And Not (row.IsNull("緯度")) And Not (row.IsNull("経度")) Then
                    If CBool(row("会員公開")) = True And intkaiin = 0 Then
                        .AppendLine("<body onload=""initLightbox();"">")
                    Else
                        .AppendLine("<body onload=""initialize();initLightbox();"" onunload=""GUnload()"">")
                    End If
                Else
                    .AppendLine("<body onload=""initLightbox();"">")
                End If

                .AppendLine("<script type=""text/javascript"" src=""../../" & strDirCodeJyusyo2 & "option/popup.js""></script>")

                .AppendLine(cCommon.UpDateWrite(False))

                .AppendLine("    <div id=""navi""> <a name=""Top"" id=""Top""></a>")
                .AppendLine("      <h1>" & sLin & IIf(sLin = "", "", "の") & " " & IIf(m_Custom = 0, "売買", "") & "物件詳細情報</h1>")
                .AppendLine("      <div class=""description"">")

                ' The same call is repeated in the footer with 1 instead of 0 as the fourth
                ' argument. Its third argument is 1 for kaiin-folder pages.
                .AppendLine(cCommon.AddTag(2, IIf(CLng(row("種別")) >= 3, 1, 0), IIf(CLng(row("公開オプション")) = 2, 1, IIf(intkaiin = 1, 1, 0)), 0, row("物件番号")))

                'HPの設定によって分岐表示(.NET簡易版を参考)
                If cProperty.gHp.intTopPageLink = 0 Then                                          'GOTOPページ
                    ' Relative top-page paths are prefixed to climb out of the page's folder,
                    ' while absolute paths are used exactly as stored.
                    If Not cCommon.ConfirmAbsolutePath(hpstruct.strGoTopFileName) Then
                        .AppendLine("        <div class=""syousai-menu""><a href=" & """../../" & stUrUMark & IIf(CLng(row("公開オプション")) <> 2 And intkaiin = 1 And (cProperty.gHp.intKaiinOnly = 1 Or cProperty.gHp.intATTestMode = 0), "../", "") & ConfirmFirstSrush(hpstruct.strGoTopFileName) & """ target=""" & hpstruct.strGoTopTarget & """ title=""" & hpstruct.strGoTopTarget & """>" & hpstruct.strGoTopTitle & "</a><br />")
                    Else
                        .AppendLine("        <div class=""syousai-menu""><a href=""" & hpstruct.strGoTopFileName & """ target=""" & hpstruct.strGoTopTarget & """ title=""" & hpstruct.strGoTopTitle & """>" & hpstruct.strGoTopTitle & "</a><br />")
                    End If
                End If

                ' A close-window link is offered only when the detail page is not opened into the
                ' same, top or parent frame.
                If hpstruct.strDesTarget <> "_top" And hpstruct.strDesTarget <> "_self" And hpstruct.strDesTarget <> "_parent" Then
                    .AppendLine("        <a href=""javascript:window.close()"" title=""ページを閉じます"">閉じる</a><br />")
                End If

                ' Passed to both SetRelationLink calls; true only when a map type is set and the
                ' row has a 物件ID.
                fuFlag = False
                If m_GoogleMapType >= 1 And Not (row.IsNull("物件ID")) Then
                    fuFlag = True
                End If

                ' Mail pages skip the menu-side relation links entirely. The second
                ' SetRelationLink call, with False, is made for every page and receives the
                ' builder itself.
                If CLng(row("公開オプション")) <> 1 Then
                    '２次広告リンク等セット
                    sImgPicker = SetRelationLink(uHpStruct, stringbuilder, row, strSyubetu, fuFlag, True, intkaiin)
                    If sImgPicker <> "" Then
                        .AppendLine("          " & sImgPicker)
                    End If
                End If

                If cProperty.gHp.intTopPageLink = 0 Then
                    .AppendLine("        </div>")
                End If

                ' Link modes 0 and 3 fill the inquiry form. With intToiawaseFrom = 1 the label
                ' follows intBCodeMode and is URL-encoded unless intEncodeEmail is 0, while the
                ' number follows intToiawaseNo. Otherwise the label is empty and the number
                ' follows intBCodeMode. Other modes pass two empty strings, but ToiawaseForm is
                ' still called.
                If cProperty.gHp.intToiawaseLink = 0 Or cProperty.gHp.intToiawaseLink = 3 Then
                    If cProperty.gHp.intToiawaseFrom = 1 Then
                        strToiawaseFrom = IIf(cProperty.gHp.intEncodeEmail = 0, _
                            IIf(cProperty.gHp.intBCodeMode = 0, "物件番号", "物件コード"), _
                            cCommon.URLEncode(IIf(cProperty.gHp.intBCodeMode = 0, "物件番号", "物件コード")))
                        strToiawaseNo = IIf(cProperty.gHp.intToiawaseNo = 0, cCommon.GetBukkenNoAdd("B" & strSyubetu _
                                & CLng(row("物件番号"))), row("物件コード").ToString)
                    Else
                        strToiawaseFrom = ""
                        strToiawaseNo = IIf(cProperty.gHp.intBCodeMode = 0, cCommon.GetBukkenNoAdd("B" & strSyubetu & CLng(row("物件番号"))), row("物件コード").ToString)
                    End If

                Else
                    strToiawaseFrom = ""
                    strToiawaseNo = ""
                End If
                .AppendLine(cCommon.ToiawaseForm(strToiawaseFrom, strToiawaseNo, _
                                         hpstruct.strInquiryTitle, intMenseki, intkaiin, CInt(row("公開オプション"))))

                .AppendLine("      </div>")
                .AppendLine("    </div>")
                .AppendLine("  </div>")
                ' pDescriptionTbl has slots for 種別 0 to 4; any other value falls back to slot 0
                ' instead of indexing out of range.
                intExtend = CLng(row("種別"))
                If intExtend < 0 Or intExtend >= 5 Then
                    intExtend = 0
                End If
                ' strField holds field keys and strAppear their labels as parallel comma lists.
                ' strSyumoku is indexed with every position of sLinEki, so both lists need the
                ' same count.
                sLinEki = Split(pDescriptionTbl(intExtend).strField, ",")
                strSyumoku = Split(pDescriptionTbl(intExtend).strAppear, ",")

                ' 物件分類 1 shows the configured notice banner above the table; 物件分類 0 is the case
                ' that later gets the photo row.
                If CLng(row("物件分類")) = 1 Then
                    .AppendLine("  <div>")
                    .AppendLine("    <span class=""yachin"">" & cProperty.gHp.strSyodanAlt & "</span>")
                    .AppendLine("  </div>")
                End If

                .AppendLine("  <div id=""contents"">")
                .AppendLine("    <div id=""syuosai-box"">")
                .AppendLine("      <div class=""syuosai-block"">")

                .AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""syuosai-table"">")
                .AppendLine("        <tbody>")

                .AppendLine("          <tr>")
                ' Element 0 of the field list is always a full-width row on its own.
                .AppendLine("            <td class=""shotitle"">" & strSyumoku(0) & "</td>")
                .AppendLine("            <td colspan=""3"" class=""shocont"">" & _cFixedKey.FuncIndicate(row, sLinEki(0), False, "", False, intkaiin) & "</td>")
                .AppendLine("          </tr>")
                ' Each row holds item i and, when it exists with a non-empty key, item i+1 beside
                ' it. An empty key at i+1 makes item i span three columns, and that empty slot is
                ' never rendered. Example: "a,b,,c" gives rows a, b (wide) and c (wide, since i+1
                ' is past the end).
                For i = 1 To UBound(sLinEki) Step 2
                    .AppendLine("          <tr>")
                    strInfoValue = _cFixedKey.FuncIndicate(row, sLinEki(i), False, "", False, intkaiin)
                    ' Labels containing the square-metre sign go through ChangeMenseki before
                    ' display.
                    If InStr(strSyumoku(i), "㎡") Then
                        strSyumoku(i) = cCommon.ChangeMenseki(strSyumoku(i))
                    End If
                    ' Empty labels and values become &nbsp; so the table cells keep their borders.
                    strSyumoku(i) = IIf(strSyumoku(i) = "", "&nbsp;", strSyumoku(i))
                    strInfoValue = IIf(strInfoValue = "", "&nbsp;", strInfoValue)
                    ' The generic bus-stop label is replaced by the row's own バス停種別 whenever that
                    ' column is not blank.
                    If strSyumoku(i) = "バス停最寄施設" And Trim(row("バス停種別").ToString) <> "" Then
                        .AppendLine("            <td class=""shotitle"">" & row("バス停種別").ToString & "</td>")
                    Else
                        .AppendLine("            <td class=""shotitle"">" & strSyumoku(i) & "</td>")
                    End If
                    If i + 1 <= UBound(sLinEki) Then
                        If sLinEki(i + 1) <> "" Then
                            .AppendLine("            <td class=""shocont"">" & strInfoValue & "</td>")
                        Else
                            .AppendLine("            <td colspan=""3"" class=""shocont"">" & strInfoValue & "</td>")
                            .AppendLine("          </tr>")
                        End If
                        ' Set as soon as any pair slot exists, even an empty one, widening the
                        ' later map cell to three columns.
                        intScount = 3
                    Else
                        .AppendLine("            <td colspan=""3"" class=""shocont"">" & strInfoValue & "</td>")
                        .AppendLine("          </tr>")
                    End If

                    ' Renders the right-hand item and closes the row opened at the top of this
                    ' iteration.
                    If i + 1 <= UBound(sLinEki) AndAlso sLinEki(i + 1) <> "" Then
                        strInfoValue = _cFixedKey.FuncIndicate(row, sLinEki(i + 1), False, "", False, intkaiin)
                        If InStr(strSyumoku(i + 1), "㎡") Then
                            strSyumoku(i + 1) = cCommon.ChangeMenseki(strSyumoku(i + 1))
                        End If
                        strSyumoku(i + 1) = IIf(strSyumoku(i + 1) = "", "&nbsp;", strSyumoku(i + 1))
                        strInfoValue = IIf(strInfoValue = "", "&nbsp;", strInfoValue)
                        If strSyumoku(i + 1) = "バス停最寄施設" And Trim(row("バス停種別").ToString) <> "" Then
                            .AppendLine("            <td class=""shotitle"">" & row("バス停種別").ToString & "</td>")
                        Else
                            .AppendLine("            <td class=""shotitle"">" & strSyumoku(i + 1) & "</td>")
                        End If
                        .AppendLine("            <td class=""shocont"">" & strInfoValue & "</td>")
                        .AppendLine("          </tr>")

                    End If

                Next

                ' A fresh image object per page. intTargetkaiin is 1 for kaiin builds, 2 for mail
                ' builds and 0 otherwise, and InitProperty must run before GetPhoto and
                ' ChkKaiinImg.
                _cImageObject = New cImageObject
                If intkaiin = 1 Then
                    intTargetkaiin = 1
                ElseIf intkaiin = 0 And CLng(row("公開オプション")) = 1 Then
                    intTargetkaiin = 2
                Else
                    intTargetkaiin = 0
                End If

                _cImageObject.InitProperty(CInt(row("種別")), intTargetkaiin, True)

                If CLng(row("物件分類")) = 0 Then
                    listS = _cImageObject.GetPhoto(CLng(row("物件番号")), cDefine.PIC_KIND.Pict_All, 0)
                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""shotitle"">詳細</td>")
                    .AppendLine("            <td colspan=""3"" class=""shopics"">")

                    If cProperty.gHp.strDescription <> "" Then
                        .AppendLine("            " & cProperty.gHp.strDescription)
                    End If

                    picturedata2 = Nothing

                    ' Kinds 1 and 2 become lightbox thumbnails grouped by 物件番号, so the viewer
                    ' pages through one property's photos. Kind 5 is kept as the movie, the last
                    ' one winning, and all other kinds are ignored.
                    For Each datap In listS
                        If datap.intKind = 1 OrElse datap.intKind = 2 Then

                            ' Thumbnails are fixed at 155 pixels high; the caption div appears
                            ' only when intVisiblePhotoComment is 0.
                            .AppendLine("              <a href=""" & datap.strFilePath & """ rel=""lightbox[" & CLng(row("物件番号")).ToString & "]"" title=""" & datap.strComm & """ target=""_blank"" style=""text-decoration: none;""><div style=""display: inline-block;""><img src=""" & datap.strFilePath & """ height=""155"" border=""0"" alt=""拡大してご覧になれます"" />" & IIf(cProperty.gHp.intVisiblePhotoComment = 0, "<div style=""color: black;"">&nbsp;" & datap.strSimComm & "</div>", "") & "</div></a>")

                        ElseIf datap.intKind = 5 Then

                            picturedata2 = datap

                        End If
                    Next datap

                    sMemberLinkHeader = ""
                    sMemberLinkList = ""
                    If CLng(row("公開オプション")) <= 1 And intkaiin = 0 Then
                        sMemberLinkHeader = ""
                        sMemberLinkList = ""
                    ElseIf CLng(row("公開オプション")) = 2 Or intkaiin = 1 Then
                        sMemberLinkHeader = "../"
                        sMemberLinkList = "../"
                    End If
                    ' sMemberLinkList becomes "../../" for public and mail pages and "../../../"
                    ' for kaiin pages.
                    sMemberLinkHeader = "../../" & sMemberLinkHeader
                    sMemberLinkList = "../../" & sMemberLinkList

                    blKaiinOnly = False
                    ' The member teaser needs both members-only images for this property and an
                    ' 画像公開方式 of 2 or 3.
                    If _cImageObject.ChkKaiinImg(CLng(row("物件番号"))) And (CInt(row("画像公開方式")) = 2 Or CInt(row("画像公開方式")) = 3) Then
                        blKaiinOnly = True
                    End If

                    ' Only non-member builds of a property not already members-only link across to
                    ' its kaiin copy.
                    If CLng(row("公開オプション")) <> 2 And blKaiinOnly = True And intkaiin = 0 Then
                        DirNameString = (CLng(row("物件番号")) \ 5000).ToString
                        If CLng(row("公開オプション")) = 1 And intkaiin = 0 Then
                            ' Mail pages sit one folder deeper, so both the kaiin link and the
                            ' "../../" + "../option" image path climb three levels. From
                            ' B_Html\mail\syousai\2 this reaches B_Html\kaiin\syousai\2.
                            .AppendLine("              <a href=""../../../kaiin/syousai/" & DirNameString & "/" & CLng(row("物件番号")) & "dat.html"" title="""" target=""_top""><img src=""" & sMemberLinkList & "../option/toKaiin.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory) & """ /></a>")
                        Else
                            .AppendLine("              <a href=""../../kaiin/syousai/" & DirNameString & "/" & CLng(row("物件番号")) & "dat.html"" title="""" target=""_top""><img src=""" & sMemberLinkList & "option/toKaiin.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory) & """ /></a>")
                        End If
                    End If

                    .AppendLine("            </td>")
                    .AppendLine("          </tr>")

                    If Not picturedata2 Is Nothing Then

                        .AppendLine("          <tr>")
                        .AppendLine("            <td class=""shotitle"">動画</td>")

                        .AppendLine("            <td class=""shopics"" colspan=""3"">")
                        ' Thumbnails whose path contains "360" get the panorama text and keep
                        ' their natural height; others are shown at 60 pixels.
                        If picturedata2.strFilePath.IndexOf("360") >= 0 Then
                            strMovieAlt = """ border=""0"" alt=""360°パノラマムービーをご覧になれます"" />"
                        Else
                            strMovieAlt = """ height=""60"" border=""0"" alt=""動画をご覧になれます"" />"
                        End If
                        .AppendLine("              <a href=""" & picturedata2.strMovieFilePath & """ target=""_blank""><img src=""" & picturedata2.strFilePath & strMovieAlt & "</a>")
                        .AppendLine("            </td>")

                        .AppendLine("          </tr>")

                    End If

                End If

                'YouTube
                If Not (row("YoutubeID").ToString & "" = "") _
                        And cProperty.gHp.intYoutubeUse = 1 Then

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""shotitle"">動画</td>")
                    .AppendLine("            <td colspan=""3"" class=""shopics"">")

                    .AppendLine("              " & CreateYoutubeCode(row("YoutubeID").ToString, False))

                    .AppendLine("            </td>")
                    .AppendLine("         </tr>")
                End If

                If LoanSyubetuGet(CLng(row("種別"))) = True Then
                    .AppendLine("         <tr>")
                    .AppendLine("             <td  class=""shocont"" colspan=""4"">")
                    .AppendLine(MakeLoanCalcHTML(row, uHpStruct, CLng(row("種別"))))
                    .AppendLine("             </td>")
                    .AppendLine("         </tr>")
                End If

                ' Same map precondition as the body onload choice in the head.
                If m_GoogleMapType >= 1 AndAlso cProperty.gHp.intShowDetailsMap > 0 AndAlso Not (row.IsNull("緯度")) And Not (row.IsNull("経度")) Then
                    ' Members, and any property not flagged 会員公開, get the live map; otherwise a
                    ' placeholder links to the kaiin page.
                    If (intkaiin = 1) Or (CBool(row("会員公開")) = False) Then

                        ' intShowStreetView and intShowRoute pick one of four builders: both set
                        ' uses SVRT, street view only uses SV, route only uses RT, neither uses
                        ' the plain map. The fourth argument is True exactly when the page sits in
                        ' a mail or kaiin folder.
                        If cProperty.gHp.intShowStreetView > 0 Then
                            If cProperty.gHp.intShowRoute > 0 Then
                                .AppendLine(MakeSsiGoogleMapV3SVRT(CDbl(row("緯度")), CDbl(row("経度")), intScount, IIf((CLng(row("公開オプション")) = 2 Or intkaiin = 1) Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), True, False), False))
                            Else
                                .AppendLine(MakeSsiGoogleMapV3SV(CDbl(row("緯度")), CDbl(row("経度")), intScount, IIf((CLng(row("公開オプション")) = 2 Or intkaiin = 1) Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), True, False), False))
                            End If
                        Else
                            If cProperty.gHp.intShowRoute > 0 Then
                                .AppendLine(MakeSsiGoogleMapV3RT(CDbl(row("緯度")), CDbl(row("経度")), intScount, IIf((CLng(row("公開オプション")) = 2 Or intkaiin = 1) Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), True, False), False))
                            Else
                                .AppendLine(MakeSsiGoogleMapV3(CDbl(row("緯度")), CDbl(row("経度")), intScount, IIf((CLng(row("公開オプション")) = 2 Or intkaiin = 1) Or (CLng(row("公開オプション")) = 1 And intkaiin = 0), True, False), False))
                            End If
                        End If

                    Else

                        ' Mirrors sMemberLinkList: "../../" normally, "../../../" for kaiin-folder
                        ' pages.
                        strMapLinkPath = ""
                        If (CLng(row("公開オプション")) <= 1 And intkaiin = 0) Then
                            strMapLinkPath = ""
                        ElseIf (CLng(row("公開オプション")) = 2 Or intkaiin = 1) Then
                            strMapLinkPath = "../"
                        End If
                        strMapLinkPath = "../../" & strMapLinkPath
                        strMapDirName = (CLng(row("物件番号")) \ 5000).ToString

                        .AppendLine("         <tr>")
                        .AppendLine("             <td class=""shotitle"">地図</td>")
                        ' Spans 1 column when the table had only wide rows, or 3 when paired rows
                        ' made it four columns wide.
                        .AppendLine("             <td class=""shopics"" align=""center"" colspan=""" & intScount & """>")
                        If (CLng(row("公開オプション")) = 1 And intkaiin = 0) Then
                            .AppendLine("              <a href=""../../../kaiin/syousai/" & strMapDirName & "/" & CLng(row("物件番号")) & "dat.html"" title="""" target=""_top""><img src=""" & strMapLinkPath & "../option/toKaiin.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory) & """ /></a>")
                        Else
                            .AppendLine("              <a href=""../../kaiin/syousai/" & strMapDirName & "/" & CLng(row("物件番号")) & "dat.html"" title="""" target=""_top""><img src=""" & strMapLinkPath & "option/toKaiin.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory) & """ /></a>")

                        End If
                        .AppendLine("             </td>")
                        .AppendLine("         </tr>")

                    End If

                End If

                .AppendLine("          <tr>")
                .AppendLine("            <td colspan=""4"" class=""notice"">")
                .AppendLine("              掲載されている物件データが現況と異なる場合は現況を優先します。")
                ' Types above 2 add the site's yield note under the standard notice.
                If CLng(row("種別")) > 2 Then
                    .AppendLine("              <br>")
                    .AppendLine(cProperty.gHp.strRimawari)
                End If
                .AppendLine("            </td>")
                .AppendLine("          </tr>")
                .AppendLine("        </tbody>")
                .AppendLine("        </table>")

                .AppendLine("      </div>")

                .AppendLine("    </div>")
                .AppendLine("  </div>")

                ' blFlg records whether link-list was opened here; VB starts it as False.
                If strSyubetu <> "" Or (hpstruct.strLinkTitle1 <> "" And hpstruct.strLinkAddress1 <> "") _
                                                            Or (hpstruct.strLinkTitle2 <> "" And hpstruct.strLinkAddress2 <> "") Then
                    .AppendLine("  <div id=""link-list"">")
                    blFlg = True
                End If

                SetRelationLink(uHpStruct, stringbuilder, row, strSyubetu, fuFlag, False, intkaiin)

                ' Each custom link is shown only when both its title and its address are set.
                If hpstruct.strLinkTitle1 <> "" And hpstruct.strLinkAddress1 <> "" Then
                    .AppendLine("    <ul class=""select-link"">")
                    .AppendLine("      <li><a href=""" & hpstruct.strLinkAddress1 & """ target=""" & GetTarget(hpstruct.intLinkTarget1) & _
                                             """ title=""" & hpstruct.strLinkTitle1 & """>" & hpstruct.strLinkTitle1 & "</a></li>")
                    .AppendLine("      <li>" & hpstruct.strLinkComents1 & "</li>")
                    .AppendLine("    </ul>")
                End If

                If hpstruct.strLinkTitle2 <> "" And hpstruct.strLinkAddress2 <> "" Then
                    .AppendLine("    <ul class=""select-link"">")
                    .AppendLine("      <li><a href=""" & hpstruct.strLinkAddress2 & """ target=""" & GetTarget(hpstruct.intLinkTarget2) & _
                                             """ title=""" & hpstruct.strLinkTitle2 & """>" & hpstruct.strLinkTitle2 & "</a></li>")
                    .AppendLine("      <li>" & hpstruct.strLinkComents2 & "</li>")
                    .AppendLine("    </ul>")
                End If

                '特選項目出力
                If strDirCodeJyusyo3 <> "" Then
                    If blFlg = False Then
                        .AppendLine("  <div id=""link-list"">")
                    Else
                        .AppendLine("    <hr />")
                    End If
                    .AppendLine("    ■カテゴリから検索■<br />")
                    .AppendLine("    " & strDirCodeJyusyo3)
                End If

                ' Because blFlg already covers a non-empty strSyubetu, this closes the div exactly
                ' when one of the two places above opened it.
                If strSyubetu <> "" Or strDirCodeJyusyo3 <> "" Or blFlg = True Then
                    .AppendLine("  </div>")
                End If

                .AppendLine("  <div class=""description"">")
                .AppendLine(cCommon.AddTag(2, IIf(CLng(row("種別")) >= 3, 1, 0), IIf(CLng(row("公開オプション")) = 2, 1, IIf(intkaiin = 1, 1, 0)), 1, row("物件番号")))
                .AppendLine("  </div>")
                ' Company details are appended when intCompanyOn is 1 or more.
                If cProperty.gHp.intCompanyOn >= 1 Then
                    .AppendLine(cCommon.MakeCompanyInfo(False, True))
                End If

                .AppendLine("</div>")
                .AppendLine("</body>")
                .AppendLine("</html>")

            End With
            hpstruct = Nothing

            ' Reached only if nothing above threw; the whole page is written in one call.
            WriteFile(FileName, stringbuilder.ToString)

        Catch ex As Exception
            ' The exception is swallowed after logging, so the caller cannot tell that the page
            ' was not written.
            cLogger.LogWrite("【MakeShosai】" & ex.Message, cLogger.MessageType.Err, ex)

        End Try

    End Sub

End Class
