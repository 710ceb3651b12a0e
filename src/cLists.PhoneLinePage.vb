' Builds the mobile "物件情報" HTML pages for one train line and writes them under AppPath and
' PhfilePath as Shift_JIS files. For each station it queries cProperty.DtBukken once per property
' type 0 to 4. It lists each displayed station with a link and row count for every visible,
' non-empty type, and hands the rows to phMakeTblHtml. Pages hold five displayed stations each and
' chain by file name: page 1 is strHtmlName itself and page k is stored with the suffix "_(k-1)".
' CompanyInfo supplies the shared footer block that closes every page.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Text
Partial Public Class cLists

    ''' <summary>
    ''' Streams the HTML into one StringBuilder, which is flushed to disk and cleared each time five
    ''' displayed stations have been written. It returns the text of the last page built.
    ''' strHtmlName must contain ".html": every derived page name cuts at InStr of ".html" minus
    ''' one, and Left throws when that length is negative.
    ''' </summary>
    Private Function FuncEnsenPageMake(ByVal strFname As String, _
                                       ByVal uTrain As cDefine.TRAIN_CLASS, _
                                       ByVal strHtmlName As String, _
                                       ByVal strUpDate As String, _
                                       Optional ByVal blnAppear As Boolean = False) As String
        Dim lngUcou As Long
        ' Number of displayed stations on the page currently being built; reset to 0 when it
        ' reaches 5.
        Dim lngHPage As Long
        Dim strBknListName As String
        Dim strBknListBackName As String
        Dim strFileName As String
        Dim strFilePath As String
        Dim strBKukenSyu As String
        Dim intCol As Integer
        Dim lngRefCount As Integer
        Dim blnDispBknList As Boolean
        Dim strWhere As String
        ' Number of full pages completed so far, so the page under construction is page lngPage+1,
        ' stored as "_lngPage" or as strHtmlName when lngPage is 0.
        Dim lngPage As Long
        Dim intRow As Integer
        Dim strOrder As String
        ' Set when the last full page ended exactly on the final station; its footer is then
        ' already in the buffer, and the closing write must use its name.
        Dim blnFile As Boolean
        Dim strBuf As New StringBuilder()
        Dim blnDispData As Boolean
        ' Station count the paging tests compare against; it stays 0 when blnAppear is False.
        Dim lngAllBknCnt As Long
        Dim lngBknCnt As Long
        Dim lngStationChk As Long
        Dim blnNoTbl As Boolean

        strBknListName = String.Empty
        strBuf.AppendLine("<html><head><title>" & uTrain.strName & " 物件情報</title>")
        strBuf.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")
        strBuf.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")
        strBuf.AppendLine("</head>")
        strBuf.AppendLine("<body>")
        strBuf.AppendLine("    <br>")
        strBuf.AppendLine("    <div align=""left"">" & uTrain.strName & " 物件情報</div>")
        strBuf.AppendLine("    <br>")
        strBuf.AppendLine(cCommon.AddTagMobile(1, 0, 0))

        strBuf.AppendLine("    <br>")
        strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")

        With uTrain
            ' When blnAppear is False no stations are listed: the page gets only the header and
            ' footer and is written to strHtmlName.
            If blnAppear Then
                lngStationChk = Func_AllStationChk(.lngNo)
                ' Ceiling division for the page total shown as "ページn/lngUcou". For example, 12
                ' counted stations give 12\5 = 2 with remainder 2, so 3 pages.
                lngUcou = (.uStation.Count - lngStationChk) \ 5
                intCol = (.uStation.Count - lngStationChk) Mod 5
                If intCol <> 0 Then lngUcou = lngUcou + 1
                If lngUcou >= 2 Then
                    strBknListBackName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_1.html"
                    strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListBackName & """>次の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                End If
                strBuf.AppendLine("    <br>")
                strBuf.AppendLine("    <div align=""left"">ページ1/" & lngUcou & "</div>")
                strBuf.AppendLine("    <hr color=""#00ff00"">")
                'line標準対応
                For lngRefCount = 0 To .uStation.Count - 1
                    ' Only stations for which this returns True produce a heading, type links and
                    ' a slot on the page. phMakeTblHtml is called for every station.
                    blnDispBknList = Func_StationChk(.lngNo, .uStation(lngRefCount).lngNo) '駅名が一致したらTrue 2007/02/16

                    '物件分類<>3 は造成地除く
                    lngAllBknCnt = .uStation.Count - Func_AllStationChk(.lngNo)

                    For intRow = 0 To 4
                        strBKukenSyu = cCommon.SyubetuSymbolGet(intRow)
                        ' One detail page per station and type, named line number, hyphen, station
                        ' number, then the type symbol. This name is also the target of the link
                        ' written below.
                        strBknListName = VB.Format(.lngNo, "") & "-" & VB.Format(.uStation(lngRefCount).lngNo, "") & strBKukenSyu & ".html"
                        strFilePath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\i\" & strBknListName

                        ' Per-type visibility switches from the site settings; a hidden type gets
                        ' no link here, but its table is still generated with the flag passed
                        ' through.
                        blnDispData = False
                        Select Case intRow
                        Case 0
                            blnDispData = cProperty.gHp.blnVisible_k
                        Case 1
                            blnDispData = cProperty.gHp.blnVisible_m
                        Case 2
                            blnDispData = cProperty.gHp.blnVisible_t
                        Case 3
                            blnDispData = cProperty.gHp.blnVisible_z
                        Case 4
                            blnDispData = cProperty.gHp.blnVisible_i
                        End Select

                        ' Row 0 is the first pass for a station, so the station name heading is
                        ' written exactly once, above its type links.
                        If intRow = 0 And blnDispBknList Then
                            strBuf.AppendLine("    <div align=""left"">" & .uStation(lngRefCount).strName & "</div>")
                        End If

                        '10等の場合は 10等 若松区   のようにならない。
                        '10等の場合は 10等 若松区   のようにならない。 逆に 原市 も含む場合は同じ駅名が混じるので取得データに重複がでる
                        strWhere = "(駅名='" & Replace(.uStation(lngRefCount).strName, "'", "''") & "'" & _
                                   " OR 駅名2='" & Replace(.uStation(lngRefCount).strName, "'", "''") & "'" & _
                                   " OR 駅名3='" & Replace(.uStation(lngRefCount).strName, "'", "''") & "')"

                        ' Types 0 to 2 are sorted with p_SortOrderK and types 3 and 4 with
                        ' p_SortOrderJ.
                        strOrder = IIf(intRow <= 2, p_SortOrderK, p_SortOrderJ)
                        strWhere = strWhere & " AND 物件分類<>3 AND 種別=" & intRow & _
                                   " AND 公開オプション=0"

                        ' DataTable.Select returns an empty array when nothing matches, so
                        ' selectedRows is never Nothing and can be handed straight to
                        ' phMakeTblHtml.
                        Dim selectedRows As DataRow() = cProperty.DtBukken.Select(strWhere, strOrder)
                        If selectedRows.Count > 0 Then
                            lngBknCnt = selectedRows.Count
                            If blnDispBknList And blnDispData Then
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>" & cProperty.strSyubetuM(intRow) & "</a>（" & lngBknCnt & "件)</div>")
                            End If
                        Else
                            lngBknCnt = 0
                        End If

                        ' The table page is generated even for zero matching rows and for hidden
                        ' types; visibility is decided inside phMakeTblHtml from blnDispData.
                        If Not blnNoTbl Then
                            phMakeTblHtml(cProperty.strSyubetuM(intRow) & "・" & .uStation(lngRefCount).strName & "物件情報", selectedRows, blnDispData, strBknListName, .uStation(lngRefCount).strName, False)
                        End If
                    Next
                    ' Only displayed stations close with a rule and count toward the five per
                    ' page.
                    If blnDispBknList Then
                        lngHPage = lngHPage + 1
                        strBuf.AppendLine("    <hr color=""#00ff00"">")
                        strBuf.AppendLine("    <br>")
                    End If

                    ' The fifth displayed station closes the page. The next link targets
                    ' "_lngPage", which holds page lngPage+1. The previous link targets page
                    ' lngPage-1: strHtmlName when lngPage is 2, otherwise "_(lngPage-2)".
                    If lngHPage = 5 Then
                        lngHPage = 0
                        lngPage = lngPage + 1
                        strBknListBackName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage & ".html"
                        If lngPage - 2 = 0 Then
                            strBknListName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & ".html"
                        Else
                            strBknListName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage - 2 & ".html"
                        End If
                        strBuf.AppendLine("    <br>")
                        ' True while stations remain beyond the pages completed so far, so a next
                        ' link is still needed.
                        If lngPage * 5 < lngAllBknCnt Then
                            If lngPage = 1 Then
                                strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListBackName & """>次の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                            ElseIf lngPage >= 1 Then
                                strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListBackName & """>次の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>前の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                            End If
                        Else
                            If lngPage = 1 Then
                                strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                            ElseIf lngPage >= 1 Then
                                strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>前の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                            End If
                        End If
                        strBuf.AppendLine("    <br>")
                        strBuf.AppendLine(CompanyInfo(cCommon.AddTagMobile(1, 1, 0)))
                        strBuf.AppendLine("    <br>")
                        strBuf.AppendLine(cCommon.ReturnUpdateDay())
                        strBuf.AppendLine("</body>")
                        strBuf.AppendLine("</html>")
                        ' Writes the finished page only if another follows: page 1 goes to
                        ' strHtmlName and page k to "_(k-1)". Otherwise blnFile is set and the
                        ' write waits until after the loop.
                        If lngPage * 5 < lngAllBknCnt Then
                            cCommon.FileWrite(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash(PhfilePath) & IIf(lngPage = 1, strHtmlName, Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage - 1 & ".html"), strBuf.ToString(), System.Text.Encoding.GetEncoding("Shift_JIS"))
                            ' The buffer is emptied only after the write, then refilled with a
                            ' fresh header for page lngPage+1. Its previous link is strHtmlName
                            ' when lngPage is 1.
                            strBuf.Clear()
                            strBknListName = "e" & VB.Format(.lngNo, "") & "_" & lngPage & ".html" '2007/02/16
                            strFilePath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\i\" & strBknListName
                            strBknListBackName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage + 1 & ".html"
                            If lngPage - 1 = 0 Then
                                strBknListName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & ".html"
                            Else
                                strBknListName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage - 1 & ".html"
                            End If
                            strBuf.AppendLine("<html><head><title>" & .strName & " 物件情報</title>")
                            strBuf.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")
                            strBuf.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")
                            strBuf.AppendLine("</head>")
                            strBuf.AppendLine("<body>")
                            strBuf.AppendLine("    <br>")
                            strBuf.AppendLine("    <div align=""left"">" & .strName & " 物件情報</div>")
                            strBuf.AppendLine("    <br>")
                            strBuf.AppendLine("    <br>")
                            ' A next link is shown only when the counted stations exceed the five
                            ' this new page can hold. For example, with 12 stations and lngPage 2,
                            ' 15 < 12 fails and only the list and previous links appear.
                            If lngPage >= 1 And (lngPage * 5) + 5 < lngAllBknCnt Then
                                strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListBackName & """>次の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>前の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                            Else
                                strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                                strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>前の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                            End If
                            strBuf.AppendLine("    <br>")
                            strBuf.AppendLine("    <div align=""left"">ページ" & lngPage + 1 & "/" & lngUcou)
                            strBuf.AppendLine("    <hr color=""#00ff00"">")
                        Else
                            blnFile = True
                        End If
                    End If
                Next lngRefCount
            End If
            ' Closes a page left partly filled, or the only page when blnAppear is False. The
            ' previous page, lngPage, is strHtmlName when lngPage is 1, otherwise "_(lngPage-1)".
            If Not blnFile Then

                strBknListBackName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage + 1 & ".html"
                If lngPage = 0 Then
                    strBknListBackName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & ".html"
                Else
                    strBknListBackName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage + 1 & ".html"
                End If
                If lngPage - 1 = 0 Then
                    strBknListName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & ".html"
                Else
                    strBknListName = Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & lngPage - 1 & ".html"
                End If

                strBuf.AppendLine("    <br>")
                ' With lngPage 0 this is page 1, so only the list link is shown.
                If lngPage = 0 Then
                    strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                ElseIf lngPage >= 1 And (lngPage * 5) + 5 < lngAllBknCnt Then
                    strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                    strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListBackName & """>次の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                    strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>前の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                Else
                    strBuf.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                    strBuf.AppendLine("    <div align=""left""><a href=""" & strBknListName & """>前の" & cProperty.gHp.strTrainNm & "ページへ</a></div>")
                End If
                strBuf.AppendLine("    <br>")

                strBuf.AppendLine(CompanyInfo(cCommon.AddTagMobile(1, 1, 0)))
                strBuf.AppendLine("    <br>")
                strBuf.AppendLine(cCommon.ReturnUpdateDay())
                strBuf.AppendLine("</body>")
                strBuf.AppendLine("</html>")
            End If
        End With

        ' And binds tighter than Or here. strHtmlName is used when no page was completed, or when
        ' exactly five counted stations filled page 1 and set blnFile.
        If lngPage = 0 Or (lngAllBknCnt = 5) And (lngPage > 0) Then
            cCommon.FileWrite(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash(PhfilePath) & strHtmlName, strBuf.ToString(), System.Text.Encoding.GetEncoding("Shift_JIS"))
        Else
            ' When blnFile is set, the buffer holds completed page lngPage, stored as
            ' "_(lngPage-1)"; otherwise it holds partial page lngPage+1, stored as "_lngPage". For
            ' 12 stations the final two go to "_2".
            cCommon.FileWrite(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash(PhfilePath) & Left(strHtmlName, InStr(1, strHtmlName, ".html") - 1) & "_" & IIf(blnFile, lngPage - 1, lngPage) & ".html", strBuf.ToString(), System.Text.Encoding.GetEncoding("Shift_JIS"))
        End If

        ' Pages already written are not part of this string.
        Return strBuf.ToString()
    End Function

    ''' <summary>
    ''' Footer block placed before the update date on every page: a rule, an optional extra block,
    ''' then company name, mailto and tel links and fax number. Apart from CRLFs after the extra
    ''' block, the pieces are joined without line breaks.
    ''' </summary>
    Private Function CompanyInfo(Optional ByVal strAddTag As String = "") As String
        Dim strBuf As String
        strBuf = "    <hr color=""#00ff00"">"
        strBuf = strBuf & "    <br>"
        ' An empty tag adds nothing, so the company heading follows the opening rule directly.
        If strAddTag <> "" Then
            strBuf = strBuf & strAddTag & vbCrLf
            strBuf = strBuf & "    <br>" & vbCrLf
        End If
        strBuf = strBuf & "    <div align=""left"">★★★会社情報★★★</div>"
        strBuf = strBuf & "    <div align=""left"">" & cProperty.gHp.strCompany & "</div>"
        strBuf = strBuf & "    <div align=""left""><a href=""mailto:" & cProperty.gHp.strEMail & """>メール問い合わせ</a></div>"
        strBuf = strBuf & "    <div align=""left""><a href=tel:" & cProperty.gHp.strPrTel & ">電話問い合わせ</a></div>"
        strBuf = strBuf & "    <div align=""left"">FAX番号：" & cProperty.gHp.strFax & "</div>"
        Return strBuf
    End Function

End Class
