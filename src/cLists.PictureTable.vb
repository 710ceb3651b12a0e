' Writes the photo-list HTML pages for a set of property rows, with four listings to a table row
' and, when page cutting is on, a set number of listings to each file. MakePicTblHtml makes two
' passes over the rows: the first counts the listings that have a photo and may be shown, and the
' second fills a four-slot buffer per listing and hands each full buffer to MakePicTbl. MakePicTbl
' renders four table rows for the listings: type, price, thumbnail and detail link. Header and
' footer HTML come from MakeTblHeader and MakeTblFutter, or their CT variants, depending on the
' design setting. Each finished page is written in Shift_JIS, and the builder is cleared before
' the next page starts.
Option Strict Off
Option Explicit On

Imports System.Text
Partial Public Class cLists

    ''' <summary>
    ''' CS子画面の画像一覧HTMLの作成
    ''' </summary>
    ''' <param name="rows">物件データ</param>
    ''' <param name="uHpmode">HP基本設定情報</param>
    ''' <param name="intMode">物件種別</param>
    ''' <param name="pTbl">作成するHTMLのテーブル情報</param>
    ''' <remarks>一覧出力処理</remarks>
    Private Sub MakePicTblHtml(ByVal rows() As DataRow, ByRef uHpmode As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal intMode As cDefine.PIC_LIST_TYPE, ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE)

        '物件写真を取得するクラス
        Dim clsImageList As cImageObject
        ' Buffer for one table row: slots 0 to 3 hold up to four listings, indexed by intCount -
        ' 1, and are handed to MakePicTbl as a group.
        Dim uData(3) As STRUCT_STATION_DATA
        Dim oneData As cDefine.PICTURE_DATA_CLASS
        ' Number of listings that pass the photo and visibility test in the first pass; every
        ' header and footer call receives it, alongside the raw row count in arrCount.
        Dim intTotalRowCount As Integer

        '終了テーブル
        Dim strPrint As New StringBuilder

        '行数超えため、改行処理が入ったか
        Dim blnLine As Boolean
        '物件数カウント用
        Dim intCount As Integer
        'ページの合計件数カウント
        Dim intTotalCount As Integer
        '行数カウント用
        Dim intLineCount As Integer
        '行数の合計
        Dim arrCount As Integer
        Dim uRow As DataRow

        arrCount = 0
        Dim photoList As List(Of cDefine.PICTURE_DATA_CLASS)
        '物件件数を取得する
        If rows Is Nothing OrElse rows.Count < 0 Then
            arrCount = 0
        Else
            ' A row array's Count is never negative, so arrCount is 1 whenever rows exists and 0
            ' only when it is Nothing.
            arrCount = 1
        End If

        ' With Option Strict Off, And here is bitwise on an Integer and a Boolean, with True as
        ' -1: 1 And -1 gives 1 and runs the counting pass, while a False mode or missing rows
        ' gives 0 and skips it.
        If arrCount And pTbl.blnAppearMode Then
            For Each uRow In rows

                '画像ファイルなし対応
                clsImageList = New cImageObject
                clsImageList.InitProperty(CInt(uRow.Item("種別")), p_intKaiin, False)

                photoList = Nothing
                ' The counting pass passes 0 as the last GetPhoto argument, while the rendering
                ' pass passes 1.
                photoList = clsImageList.GetPhoto(uRow.Item("物件番号").ToString, intMode, 0)

                ' The counting pass counts listings that have a photo, 物件分類 0 and a 公開オプション of 0 or 2.
                ' This count, intTotalRowCount, is what the headers and footers receive.
                If photoList.Count > 0 And CInt(uRow.Item("物件分類").ToString) = 0 And (CInt(uRow.Item("公開オプション")) = 0 Or CInt(uRow.Item("公開オプション")) = 2) Then
                    intTotalRowCount += 1
                End If

            Next

            If uHpmode.intPageCutFlg = 1 Then
                ' Index of the last page, with pages numbered from 0: 10 listings with intPageCut
                ' 4 gives 10 \ 4 - 0 = 2 (pages 0 to 2), while 8 listings gives 8 \ 4 - 1 = 1
                ' because the last page is exactly full.
                pTbl.intTotalCount = (intTotalRowCount \ uHpmode.intPageCut) - CInt(IIf(intTotalRowCount Mod uHpmode.intPageCut = 0, 1, 0))

            Else
                pTbl.intTotalCount = 0
            End If
        Else
            pTbl.intTotalCount = 0
        End If

        'ページ番号を初期化
        pTbl.intPageCount = 0
        '行数をセット
        If rows IsNot Nothing Then
            ' From here arrCount is the raw number of rows, not the qualifying count, and it goes
            ' to every header and footer call next to intTotalRowCount.
            arrCount = rows.Count
        Else
            arrCount = 0

        End If

        ' intDesign 0 selects the plain header and any other value the CT variant; the footers
        ' below use the same switch, so a page's header and footer match.
        If cProperty.gHp.intDesign = 0 Then
            strPrint.AppendLine(MakeTblHeader(pTbl, intTotalRowCount, intMode, arrCount))
        Else
            strPrint.AppendLine(MakeTblHeaderCT(pTbl, intTotalRowCount, intMode, arrCount))
        End If


        ' Without blnAppearMode no listings are rendered, and the file gets only the header and
        ' the footer written after the loop.
        If pTbl.blnAppearMode Then

            If rows IsNot Nothing Then
                'レコード件数を初期化
                intTotalCount = 0
                For Each uRow In rows


                    ' intTotalCount counts every row visited, whether it qualifies or not, so the
                    ' check below can tell when the last row of rows is reached.
                    intTotalCount = intTotalCount + 1
                    ' After each four listings on the page the current table is closed and a new
                    ' one opened, so each row of four gets its own table. blnLine stops this from
                    ' repeating while non-qualifying rows pass, and it is cleared each time a row
                    ' is flushed. intLineCount returns to 0 at a page break, so a new page starts
                    ' without an extra table.
                    If intLineCount <> 0 And intLineCount < intTotalRowCount And intLineCount Mod 4 = 0 Then
                        If blnLine = False Then
                            strPrint.AppendLine("          </tbody>")
                            strPrint.AppendLine("        </table>")
                            strPrint.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""image-table"">")
                            strPrint.AppendLine("          <tbody>")
                            blnLine = True
                        End If
                    End If

                    clsImageList = New cImageObject
                    clsImageList.InitProperty(CInt(uRow.Item("種別")), p_intKaiin, False)

                    photoList = Nothing
                    photoList = clsImageList.GetPhoto(uRow.Item("物件番号"), intMode, 1)


                    ' Same test as the counting pass: at least one photo, 物件分類 0 and 公開オプション 0 or
                    ' 2. Rows that fail it add nothing and leave intLineCount and intCount
                    ' unchanged.
                    If photoList.Count > 0 And CInt(uRow.Item("物件分類").ToString) = 0 And (CInt(uRow.Item("公開オプション")) = 0 Or CInt(uRow.Item("公開オプション")) = 2) Then

                        intLineCount = intLineCount + 1
                        ' intCount is raised before the slot is written, so the current listing
                        ' goes into uData(intCount - 1).
                        intCount = intCount + 1
                        '一覧に表示させるため会員公開を参照せず表示
                        For Each oneData In photoList

                            Dim strFilePath As String
                            Dim strThuFilePath As String

                            ' When 公開オプション is not 2, the photo's intKaiin is 1 and p_intKaiin is
                            ' not 1, the thumbnail becomes option/member.gif and its size is
                            ' measured from the copy under AppPath's B_Html folder; strImageLink
                            ' below still takes the photo's own strFilePath.
                            If CInt(uRow.Item("公開オプション")) <> 2 And oneData.intKaiin = 1 And p_intKaiin <> 1 Then

                                strThuFilePath = p_strLinkTarget & "option/member.gif"
                                strFilePath = VBAddBackslash(AppPath) & "B_Html\" & "option/member.gif"
                            Else
                                strFilePath = oneData.strFilePathAbs
                                strThuFilePath = oneData.strFilePath
                            End If

                            uData(intCount - 1).strBukkenNo = uRow.Item("物件番号").ToString
                            ' With intBCodeMode 0 the label is "B", then the type symbol, then
                            ' 物件番号. Otherwise it is 物件コード, or &nbsp; when that is empty.
                            uData(intCount - 1).strBukkenNoAppear = IIf(cProperty.gHp.intBCodeMode = 0, "B" & SyubetuSymbolGet(uRow.Item("種別")) & uRow.Item("物件番号").ToString, IIf(uRow.Item("物件コード").ToString = "", "&nbsp;", uRow.Item("物件コード").ToString)).ToString
                            ' A 価格 above 0 is shown through FormatDecimalCurrency with 4 and the
                            ' suffix 万円; 0 or less shows &nbsp;.
                            uData(intCount - 1).strPrice = IIf(CInt(uRow.Item("価格").ToString) > 0, FormatDecimalCurrency(CInt(uRow.Item("価格").ToString), 4) & "万円", "&nbsp;").ToString

                            ' Station name and a full-width space, then, with intWalkMode 0, the
                            ' walk and bus minutes when each is above 0: 徒歩 5 and バス 0 gives the
                            ' name followed by 徒歩5分 and another full-width space. Any other
                            ' intWalkMode leaves only the name and the space.
                            uData(intCount - 1).strStation = uRow.Item("駅名").ToString & "　" & IIf(cProperty.gHp.intWalkMode = 0, IIf(Val(uRow.Item("徒歩").ToString) > 0, "徒歩" & CStr(Val(uRow.Item("徒歩").ToString)) & "分　", "").ToString & IIf(Val(uRow.Item("バス").ToString) > 0, "バス" & CStr(Val(uRow.Item("バス").ToString)) & "分", "").ToString, "").ToString
                            uData(intCount - 1).strImageLink = oneData.strFilePath
                            uData(intCount - 1).strSumNailImage = strThuFilePath
                            uData(intCount - 1).strImageComment = oneData.strComm
                            uData(intCount - 1).strBuilt = IIf(Trim(uRow.Item("建物構造").ToString) = "", "", "構造：" & Trim(uRow.Item("建物構造").ToString)).ToString
                            '画像はHPサイズ×HPサイズ
                            GetPicWidthHeight(strFilePath, 150,
                                              uData(intCount - 1).lngImageHeight,
                                              uData(intCount - 1).lngImageWidth,
                                              False)
                            uData(intCount - 1).intSyubetu = uRow.Item("種別").ToString
                            uData(intCount - 1).strSyumoku = IIf(uRow.Item("種目").ToString = "", "&nbsp;", uRow.Item("種目").ToString).ToString

                            ' The area text depends on 種別. Values 0, 3 and 4 show land then
                            ' building area, 1 shows building area labelled 専有面積, and 2 shows land
                            ' area only. Each part appears only when its value is above 0 and
                            ' carries a 坪 figure from ConvTuboMenseki; any other 種別 leaves the
                            ' text empty.
                            Select Case Val(uRow.Item("種別").ToString)
                                Case 0
                                    uData(intCount - 1).strMenseki = IIf(Val(uRow.Item("土地面積").ToString) > 0, "土地面積:" & uRow.Item("土地面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("土地面積").ToString) & "坪 )　", "").ToString & IIf(Val(uRow.Item("建物面積").ToString) > 0, "建物面積:" & uRow.Item("建物面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("建物面積").ToString) & "坪 )　", "").ToString
                                Case 1
                                    uData(intCount - 1).strMenseki = IIf(Val(uRow.Item("建物面積").ToString) > 0, "専有面積:" & uRow.Item("建物面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("建物面積").ToString) & "坪 )　", "").ToString
                                Case 2
                                    uData(intCount - 1).strMenseki = IIf(Val(uRow.Item("土地面積").ToString) > 0, "土地面積:" & uRow.Item("土地面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("土地面積").ToString) & "坪 )　", "").ToString
                                Case 3
                                    uData(intCount - 1).strMenseki = IIf(Val(uRow.Item("土地面積").ToString) > 0, "土地面積:" & uRow.Item("土地面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("土地面積").ToString) & "坪 )　", "").ToString & IIf(Val(uRow.Item("建物面積").ToString) > 0, "建物面積:" & uRow.Item("建物面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("建物面積").ToString) & "坪 )　", "").ToString

                                Case 4
                                    uData(intCount - 1).strMenseki = IIf(Val(uRow.Item("土地面積").ToString) > 0, "土地面積:" & uRow.Item("土地面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("土地面積").ToString) & "坪 )　", "").ToString & IIf(Val(uRow.Item("建物面積").ToString) > 0, "建物面積:" & uRow.Item("建物面積").ToString & "平米 ( " & ConvTuboMenseki(uRow.Item("建物面積").ToString) & "坪 )　", "").ToString

                            End Select

                            ' Empty area text becomes &nbsp;, so entries built here never reach
                            ' MakePicTbl with strMenseki empty.
                            uData(intCount - 1).strMenseki = IIf(uData(intCount - 1).strMenseki = "", "&nbsp;", uData(intCount - 1).strMenseki).ToString
                            uData(intCount - 1).intHpOption = Val(uRow.Item("公開オプション").ToString)

                            ' A DBNull 会員公開 counts as not set. When 会員公開 is true the flag is 1
                            ' whatever the photo says; otherwise it takes the photo's own
                            ' intKaiin. MakePicTbl passes this flag to GetDescriptionlink.
                            If Not DBNull.Value.Equals(uRow.Item("会員公開")) AndAlso CBool(uRow.Item("会員公開")) = True Then
                                uData(intCount - 1).intGazouKoukai = 1
                            Else
                                uData(intCount - 1).intGazouKoukai = oneData.intKaiin
                            End If

                            ' Only the first photo in the list is used for each listing.
                            Exit For

                        Next

                        'End param, make html 
                        If uHpmode.intPageCutFlg = 1 And intLineCount = uHpmode.intPageCut Then
                            ' The page is full, so the pending listings are flushed as a possibly
                            ' short row (intPageCut 10 gives rows of 4, 4 and 2). The footer is
                            ' then added and the page written, and a fresh header starts the next
                            ' page before intLineCount returns to 0.
                            blnLine = False
                            strPrint.AppendLine(MakePicTbl(uHpmode, intCount, uData))
                            intCount = 0
                            uData = Nothing
                            ' A fresh array of four slots, so entries from the flushed row do not
                            ' carry over.
                            ReDim uData(3)

                            'rowsがnullの場合 count=0
                            If rows IsNot Nothing Then
                                arrCount = rows.Count
                            Else
                                arrCount = 0
                            End If

                            If cProperty.gHp.intDesign = 0 Then
                                strPrint.AppendLine(MakeTblFutter(pTbl, intTotalRowCount, intMode, arrCount))
                            Else
                                strPrint.AppendLine(MakeTblFutterCT(pTbl, intTotalRowCount, intMode, arrCount))
                            End If


                            If pTbl.intPageCount > 0 Then

                                ' Page 0 is written as strFileName.html and later pages as
                                ' strFileName_1.html, strFileName_2.html and so on, all in
                                ' Shift_JIS.
                                FileWrite(pTbl.strFileName & "_" & CStr(pTbl.intPageCount) & ".html", strPrint.ToString, Encoding.GetEncoding("Shift_JIS"))


                            Else

                                FileWrite(pTbl.strFileName & ".html", strPrint.ToString, Encoding.GetEncoding("Shift_JIS"))


                            End If

                            'Clear Html Area
                            strPrint.Clear()

                            'for Next Page
                            pTbl.intPageCount = pTbl.intPageCount + 1


                            'rowsがnullの場合 count=0
                            If rows IsNot Nothing Then
                                arrCount = rows.Count
                            Else
                                arrCount = 0
                            End If

                            If cProperty.gHp.intDesign = 0 Then
                                strPrint.AppendLine(MakeTblHeader(pTbl, intTotalRowCount, intMode, arrCount))
                            Else
                                strPrint.AppendLine(MakeTblHeaderCT(pTbl, intTotalRowCount, intMode, arrCount))
                            End If

                            intLineCount = 0
                        ElseIf intLineCount <> 0 And (intLineCount Mod 4 = 0 Or (intTotalCount >= rows.Count)) Then
                            '一行目から３件物件入った場合最後終端まであると物件がないい場合
                            blnLine = False
                            ' Reached when a row of four is full or when the last row of rows
                            ' qualifies; if the last rows fail the test, the partial row is left
                            ' for the flush after the loop.
                            strPrint.AppendLine(MakePicTbl(uHpmode, intCount, uData))

                            intCount = 0
                            uData = Nothing
                            ReDim uData(3)
                        End If
                    End If
                Next
            End If

        End If

        '総件数が指定件数以下の場合の処理
        '最後表示されてない項目を出す
        If intCount <> 0 Then
            ' Flushes listings still in the buffer, such as a partial row when the final rows did
            ' not qualify.
            strPrint.AppendLine(MakePicTbl(uHpmode, intCount, uData))
        End If

        'rowsがnullの場合 count=0
        If rows IsNot Nothing Then
            arrCount = rows.Count
        Else
            arrCount = 0
        End If

        If cProperty.gHp.intDesign = 0 Then
            strPrint.AppendLine(MakeTblFutter(pTbl, intTotalRowCount, intMode, arrCount))
        Else
            strPrint.AppendLine(MakeTblFutterCT(pTbl, intTotalRowCount, intMode, arrCount))
        End If

        ' The last page follows the same naming rule, so with no page break the whole output goes
        ' to strFileName.html.
        If pTbl.intPageCount > 0 Then
            FileWrite(pTbl.strFileName & "_" & CStr(pTbl.intPageCount) & ".html", strPrint.ToString, Encoding.GetEncoding("Shift_JIS"))

        Else
            FileWrite(pTbl.strFileName & ".html", strPrint.ToString, Encoding.GetEncoding("Shift_JIS"))
        End If

        'メモリー解放
        strPrint.Clear()


    End Sub


    ''' <summary>
    ''' 一覧出力処理
    ''' </summary>
    ''' <param name="uHpmode">HP基本設定情報</param>
    ''' <param name="intArrayNo">物件件数</param>
    ''' <returns>作成するHTML[Tr]</returns>
    ''' <remarks>一覧出力処理</remarks>
    Private Function MakePicTbl(ByRef uHpmode As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal intArrayNo As Integer, ByRef uData() As STRUCT_STATION_DATA) As String

        Dim i As Integer
        Dim strdL As String
        Dim LinkUrl As String

        'イメージの一覧を作成
        Dim strPrint As New StringBuilder


        With strPrint

            ' Each of the four table rows has one cell per listing in uData(0) to uData(intArrayNo
            ' - 1), followed by padding cells so that every row has four.
            strPrint.AppendLine("            <tr>")

            '物件種目の表示
            For i = 1 To intArrayNo
                strPrint.AppendLine("              <td class=""yachin"">" & uData(i - 1).strSyumoku & "</td>")
            Next i

            ' Padding runs from intArrayNo to 3, which adds 4 - intArrayNo cells: intArrayNo 1
            ' adds three &nbsp; cells.
            If intArrayNo < 4 Then
                For i = intArrayNo To 3
                    strPrint.AppendLine("              <td class=""yachin"">&nbsp;</td>")
                Next
            End If

            strPrint.AppendLine("            </tr>")
            strPrint.AppendLine("            <tr>")

            '賃料、価格の表示
            For i = 1 To intArrayNo
                strPrint.AppendLine("              <td class=""odd"">" & uData(i - 1).strPrice & "</td>")

            Next i

            If intArrayNo < 4 Then
                For i = intArrayNo To 3
                    strPrint.AppendLine("              <td class=""odd"">&nbsp;</td>")
                Next
            End If
            strPrint.AppendLine("            </tr>")
            strPrint.AppendLine("            <tr>")

            '画像の表示をする。
            For i = 1 To intArrayNo
                strdL = ""
                ' The alt text is station, then structure, then area, and the closing of the img,
                ' a and td tags follows whichever part comes last. With strBuilt and strMenseki
                ' both empty it closes here, with only strMenseki empty it closes after strBuilt,
                ' and otherwise it closes after strMenseki.
                strdL = "              <td class=""odd-img""><a href=""" & uData(i - 1).strImageLink & """ rel=""lightbox"" title=""" & uData(i - 1).strImageComment & """ target=""_blank""><img src=""" & uData(i - 1).strSumNailImage & """ height=""" & uData(i - 1).lngImageHeight & """ width=""" & uData(i - 1).lngImageWidth & """ border=""0"" alt=""" & uData(i - 1).strStation & IIf(uData(i - 1).strBuilt = "" And uData(i - 1).strMenseki = "", """ /></a></td>", "").ToString()
                If uData(i - 1).strBuilt <> "" Then
                    strdL = strdL & uData(i - 1).strBuilt & IIf(uData(i - 1).strMenseki = "", """ /></a></td>", "").ToString()
                End If
                If uData(i - 1).strMenseki <> "" Then
                    strdL = strdL & uData(i - 1).strMenseki & """ /></a></td>"
                End If

                strPrint.AppendLine(strdL)

            Next i

            If intArrayNo < 4 Then
                For i = intArrayNo To 3
                    strPrint.AppendLine("              <td class=""odd-img"">&nbsp;</td>")
                Next
            End If

            strPrint.AppendLine("            </tr>")
            strPrint.AppendLine("            <tr>")


            'Link先を取得する。
            For i = 1 To intArrayNo


                ' GetDescriptionlink receives whether p_intKaiin is non-zero, plus the listing's
                ' 公開オプション and image flag. Its result, the DetailPageFolder for the number and a
                ' slash form the prefix of the page name, so number 123 links to that path
                ' followed by 123dat.html.
                LinkUrl = GetDescriptionlink(p_intKaiin <> 0, _
                                uData(i - 1).intHpOption, _
                                uData(i - 1).intGazouKoukai) & _
                                DetailPageFolder(uData(i - 1).strBukkenNo) & _
                                "/"
                ' The title follows the format of strBukkenNoAppear: intBCodeMode 0 labels it 物件番号
                ' and passes it through GetBukkenNoAdd, any other value labels it 物件コード, and both
                ' end with の詳細ページへ.
                strdL = IIf(cProperty.gHp.intBCodeMode = 0, _
                            "物件番号:" & GetBukkenNoAdd(uData(i - 1).strBukkenNoAppear), _
                            "物件コード:" & uData(i - 1).strBukkenNoAppear _
                            ).ToString & "の詳細ページへ"

                ' The link opens in uHpmode.strDesTarget and shows option/descript.gif under
                ' p_strLinkTarget as its image.
                strPrint.AppendLine("              <td class=""odd""><a href=""" & LinkUrl & uData(i - 1).strBukkenNo & "dat.html"" target=""" & uHpmode.strDesTarget & """ title=""" & strdL & """><img src=""" & p_strLinkTarget & "option/descript.gif""></a></td>")
            Next i

            If intArrayNo < 4 Then
                For i = intArrayNo To 3
                    strPrint.AppendLine("              <td class=""odd"">&nbsp;</td>")
                Next
            End If

            strPrint.AppendLine("            </tr>")

        End With
        MakePicTbl = strPrint.ToString

    End Function


End Class
