' Renders property rows as one or more paged HTML tables and writes each page as a Shift_JIS file;
' also drives the separate layout and picture lists built by MakePicTblHtml. MakeTblHtml counts
' the usable rows and stores the last page index on pTbl. It then writes a header, one table row
' per property, an optional summary row for the rows whose 公開オプション is 1 or 3, and a footer. A file
' is flushed whenever the per-page row limit is reached. The column layout, link targets and
' rough-type handling all come from the colour settings chosen by p_intMode and p_intKaiin.
' PicLayoutMake temporarily rewrites the file and HTML names on the shared pTbl for each enabled
' list, then puts them back.
Imports System.Text

Partial Public Class cLists
    '******************************************************************
    '機能：画像リスト表作成
    '
    '戻値：なし
    '******************************************************************
    Private Sub MakeTblHtml(ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE, ByVal dr() As DataRow)

        ' Holds the HTML of the current page only; it is cleared after every file write, so each
        ' file gets its own header, rows and footer.
        Dim s As New System.Text.StringBuilder()
        Dim obj As New cImageObject
        ' Total column count of the table, set from the item list below; colspan values for
        ' summary and comment rows are derived from it.
        Dim dim_now As Integer = 0
        ' Alternates between 1 and 0 through Xor 1 to pick the "odd" or "even" row class; starting
        ' at 1 makes the first row "odd".
        Dim fg_cnt As Long = 0
        ' Rows written on the current page, summary rows included; compared with intPageCut to
        ' decide when to flush a page.
        Dim tCnt As Integer = 0
        ' CSS class written on every cell of the current row.
        Dim kubun As String = "odd"

        Dim sPicData() As String                                '物件データ
        Dim sPicTitle() As String                               'タイトル

        Dim SyousaiLink As String = String.Empty                '詳細ページリンク
        Dim okiniLink As String = String.Empty
        Dim sAreaName As String = String.Empty
        Dim lngBukkenCount As Long = 0        '物件カウント

        ' Becomes True once a contact form has been written through the ToiawasePHPForm branches,
        ' is passed back into ToiawasePHPForm, and is reset to False on each new page.
        Dim blnSyogaku As Boolean = False

        ' 非表示項目
        Dim rph As New cFixedKey(CBool(IIf(p_intKaiin = 0, False, True)), False)

        Dim strHpColor As cDefine.HP_CATEGORY_COLOR_CLASS 'プロパティのCSSカラーデータ

        ' Every layout switch below (intRough, intRoughSet, intDetailPos, intPicField,
        ' intLinkOrMail, intPageCut and so on) is read from this one settings object.
        strHpColor = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))

        Dim sImageFolder As String = String.Empty
        ' The folder prefix goes in front of the pic_bukken_closed image name. For example,
        ' p_intMode 0 with p_intKaiin 1 gives "k_kaiin_", and p_intMode 1 with p_intKaiin 0 gives
        ' "j_".
        If p_intMode = 0 Then
            sImageFolder = "k_" & CStr(IIf(p_intKaiin = 0, "", "kaiin_"))
        Else
            sImageFolder = "j_" & CStr(IIf(p_intKaiin = 0, "", "kaiin_"))
        End If

        ' Number of live rows whose 公開オプション is 1 or 3; these rows are either collapsed into one
        ' summary row or listed with the closed image.
        Dim _cnt As Integer = 0
        ' Any exception ends generation and is only logged by the Catch. Files written by earlier
        ' FileWrite calls are not undone, and the page still in s is never written.
        Try

            ' Deleted rows are skipped because reading fields from a deleted DataRow throws.
            If Not dr Is Nothing Then
                For Each row As DataRow In dr
                    If row.RowState <> DataRowState.Deleted Then
                        lngBukkenCount += 1
                        If CType(row("公開オプション"), Integer) = 3 Or CType(row("公開オプション"), Integer) = 1 Then
                            _cnt += 1
                        End If
                    End If
                Next
            End If
            ' intTotalCount is the zero-based index of the last page: rows \ intPageCut, minus one
            ' when the division is exact. For example, 25 rows with intPageCut 10 give 2 (three
            ' pages), 20 rows give 1, and no rows give -1. An intPageCut of 0 throws here, and the
            ' Catch logs it.
            If _cnt = 0 Then
                pTbl.intTotalCount = lngBukkenCount \ strHpColor.intPageCut - CLng(IIf(lngBukkenCount Mod strHpColor.intPageCut = 0, 1, 0))
            Else
                If strHpColor.intRough = 1 Then
                    If strHpColor.intRoughSet = 0 Then      'ラフ設定0
                        ' With setting 0 all closed rows become one summary row at the top, so
                        ' they count as one. For example, 30 rows with 5 closed and intPageCut 10
                        ' give 26 \ 10 = 2.
                        pTbl.intTotalCount = ((lngBukkenCount - _cnt + 1) \ strHpColor.intPageCut) - CInt(IIf(((lngBukkenCount - _cnt + 1) Mod strHpColor.intPageCut = 0), 1, 0))
                    ElseIf strHpColor.intRoughSet = 1 Then  'ラフ設定1
                        ' With setting 1 the closed rows are left out of the count, and the
                        ' summary row appended after the loop is not counted either.
                        pTbl.intTotalCount = ((lngBukkenCount - _cnt) \ strHpColor.intPageCut) - CInt(IIf(((lngBukkenCount - _cnt) Mod strHpColor.intPageCut = 0), 1, 0))
                    Else
                        ' Other settings list closed rows one by one, so every live row counts.
                        pTbl.intTotalCount = lngBukkenCount \ strHpColor.intPageCut - CInt(IIf(lngBukkenCount Mod strHpColor.intPageCut = 0, 1, 0))
                    End If
                Else
                    ' dr.Count counts every array entry, deleted rows included, unlike
                    ' lngBukkenCount.
                    pTbl.intTotalCount = (dr.Count \ strHpColor.intPageCut) - CInt(IIf(dr.Count Mod strHpColor.intPageCut = 0, 1, 0))
                End If
            End If
            ' Page numbering starts at 0; page 0 is written without a numeric file suffix.
            pTbl.intPageCount = 0

            Dim sHpMoji As String = String.Empty

            ' intDesign 0 selects the plain header and footer builders and any other value the CT
            ' variants; the same choice is repeated at every page break and at the end.
            If cProperty.gHp.intDesign = 0 Then
                s.AppendLine(MakeTblHeader(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
            Else
                s.AppendLine(MakeTblHeaderCT(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
            End If

            Dim sTitle As String = String.Empty
            Dim sItem As String = String.Empty

            '物件項目の取得
            If pTbl.intSyuIndex > 4 Then
                ' Values above 4 are passed as an offset of intSyuIndex - 5 in the second argument
                ' with 0 as the first, while smaller values go in the first argument with -1.
                ' GetPreviewItem supplies sTitle and sItem as comma-separated lists.
                GetPreviewItem(sTitle, sItem, 0, pTbl.intSyuIndex - 5)
            Else
                GetPreviewItem(sTitle, sItem, pTbl.intSyuIndex, -1)
            End If

            ' Each entry names one item column; an entry containing "/" puts two items stacked in
            ' one cell.
            sPicData = Split(sTitle, ",")                'データの分割
            sPicTitle = Split(sItem, ",")                'データ項目の分割

            ' Gives the item count plus 1 when intPicField is 1, or plus 2 otherwise: the detail
            ' column and, for intPicField 0, the SyosaiTD column. For example, 4 items give UBound
            ' 3, so dim_now is 5 or 6.
            dim_now = UBound(sPicData) + CInt(IIf(strHpColor.intPicField = 1, 2, 3))          'カラム数の挿入

            fg_cnt = 1

            '沿線名
            If pTbl.lngAppearTrain >= 0 And pTbl.lngStation >= 0 Then
                ' The station name is looked up only when both the line and station indices are
                ' non-negative; it is passed to every FuncIndicate call.
                sAreaName = cProperty.uTrain(CInt(pTbl.lngAppearTrain)).uStation(CInt(pTbl.lngStation)).strName
            Else
                sAreaName = ""
            End If

            ' With no rows, or with blnAppearMode False, the code skips straight to the footer, so
            ' the single file holds only header and footer.
            If ((dr Is Nothing) = False AndAlso dr.Count > 0) And pTbl.blnAppearMode = True Then    'データが有ればｈｔｍｌ書き込み

                ' Rough setting 0 writes one summary row before any property row. That row counts
                ' toward tCnt and toggles the stripe like a property row.
                If strHpColor.intRough = 1 And strHpColor.intRoughSet = 0 And _cnt > 0 Then                         'ラフタイプで全項目

                    dim_now = UBound(sPicData) + CInt(IIf(strHpColor.intPicField = 1, 2, 3))

                    ' intDetailPos 1 puts the contact cell on the left, and the message spans the
                    ' remaining dim_now - 1 columns.
                    If strHpColor.intDetailPos = 1 Then
                        s.AppendLine("        <tr>")
                        s.AppendLine("          <td class=""" + kubun + """>")
                        ' The contact cell has three forms. intLinkOrMail 1 writes a link whose
                        ' target follows intTarget (0 _blank, 1 _parent, 2 _self, anything else
                        ' _top). intLinkOrMail 0 writes a mailto link. Any other value writes
                        ' markup from cCommon.ToiawasePHPForm.
                        If strHpColor.intLinkOrMail = 1 Then
                            If strHpColor.intTarget = 0 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_blank""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 1 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_parent""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 2 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_self""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            Else
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_top""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            End If
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                        ElseIf strHpColor.intLinkOrMail = 0 Then
                            ' The subject is URL-encoded. The & between parameters is written as
                            ' &amp; because it sits inside an HTML attribute.
                            s.AppendLine("            <a href=""mailto:" & Trim(strHpColor.strLinkOrMail) & "?Subject=" & cCommon.URLEncode(pTbl.strTitle & "からのお問い合わせ") & "&amp;body=""title=" & Trim(strHpColor.strHyojiMoji) & ">")
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                        Else
                            ' ToiawasePHPForm returns the whole contact markup for the cell; the
                            ' flag is set after it so later calls on this page receive True.
                            s.AppendLine(cCommon.ToiawasePHPForm(pTbl.strTitle, "<img src=""" & p_strLinkTarget & "option/reference.gif"">", blnSyogaku))
                            blnSyogaku = True
                        End If
                        s.AppendLine("          </td>")
                        s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(dim_now - 1) & ">")
                        s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CStr(_cnt) & "件の非公開物件があります。お問い合わせください。")
                        s.AppendLine("          </td>")
                        s.AppendLine("        </tr>")

                        ' The stripe is flipped here because the summary row does not pass through
                        ' the toggle at the end of the property loop.
                        fg_cnt = fg_cnt Xor 1
                        If fg_cnt = 0 Then
                            kubun = "even"
                        Else
                            kubun = "odd"
                        End If
                        tCnt += 1
                    Else
                        s.AppendLine("        <tr>")

                        ' With intPicField 0 the message spans dim_now - 2 so the contact cell and
                        ' the trailing empty cell complete the row; for example dim_now 6 gives 4
                        ' + 1 + 1. With intPicField 1 it is 4 + 1 for dim_now 5.
                        s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(IIf(strHpColor.intPicField = 0, CStr(dim_now - 2), CStr(dim_now - 1))) & ">")
                        s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CStr(_cnt) & "件の非公開物件があります。お問い合わせください。")
                        s.AppendLine("          </td>")

                        s.AppendLine("          <td class=""" + kubun + """>")

                        If strHpColor.intLinkOrMail = 0 Then
                            s.AppendLine("            <a href=""mailto:" & Trim(strHpColor.strLinkOrMail) & "?Subject=" & cCommon.URLEncode(pTbl.strTitle & "からのお問い合わせ") & "&amp;body=""title=" & Trim(strHpColor.strHyojiMoji) & ">")
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                        ElseIf strHpColor.intLinkOrMail = 1 Then
                            If strHpColor.intTarget = 0 Then
                                s.AppendLine("            <a href=""" & Trim(strHpColor.strLinkOrMail) & """ target=""_blank""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 1 Then
                                s.AppendLine("            <a href=""" & Trim(strHpColor.strLinkOrMail) & """ target=""_parent""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 2 Then
                                s.AppendLine("            <a href=""" & Trim(strHpColor.strLinkOrMail) & """ target=""_self""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            Else
                                s.AppendLine("            <a href=""" & Trim(strHpColor.strLinkOrMail) & """ target=""_top""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            End If
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                        Else
                            s.AppendLine(cCommon.ToiawasePHPForm(pTbl.strTitle, "<img src=""" & p_strLinkTarget & "option/reference.gif"">", blnSyogaku))
                            blnSyogaku = True
                        End If
                        s.AppendLine("          </td>")

                        ' The empty cell keeps the SyosaiTD column aligned with property rows.
                        If strHpColor.intPicField = 0 Then
                            s.AppendLine("          <td class=""" + kubun + """>")
                            s.AppendLine("          </td>")
                        End If

                        s.AppendLine("        </tr>")

                        fg_cnt = fg_cnt Xor 1
                        If fg_cnt = 0 Then
                            kubun = "even"
                        Else
                            kubun = "odd"
                        End If
                        tCnt += 1
                    End If
                End If

                '物件ループ
                For Each row As DataRow In dr
                    ' Reset per row; set below from member-only pictures or the 会員公開 column and
                    ' passed as 1 or 0 to GetDescriptionlink.
                    Dim SyogakuFlg As Boolean = False           '賃貸フラグ
                    SyousaiLink = String.Empty
                    okiniLink = String.Empty
                    If row.RowState <> DataRowState.Deleted Then ' 削除レコードは飛ばす
                        ' In rough mode, setting 0 or 1 skips closed rows here because the summary
                        ' row stands for them; setting 2, or rough mode off, renders each closed
                        ' row individually below.
                        If strHpColor.intRough = 1 And Not strHpColor.intRoughSet = 2 And (CType(row("公開オプション"), Integer) = 1 Or CType(row("公開オプション"), Integer) = 3) Then
                            Continue For
                        End If

                        '改ページ処理
                        If strHpColor.intPageCutFlg = 1 Then
                            ' The check runs before the next row is added, so a page is flushed
                            ' only when another row needs room and no empty trailing page is
                            ' written. For example, intPageCut 10 with exactly 10 rows writes one
                            ' file at the end.
                            If tCnt = strHpColor.intPageCut Then
                                If cProperty.gHp.intDesign = 0 Then
                                    s.AppendLine(MakeTblFutter(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
                                Else
                                    s.AppendLine(MakeTblFutterCT(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
                                End If

                                If pTbl.intPageCount > 0 Then
                                    ' Page files are named strFileName.html for page 0, then
                                    ' strFileName_1.html, strFileName_2.html and so on.
                                    cCommon.FileWrite(pTbl.strFileName & "_" & CStr(pTbl.intPageCount) & ".html", s.ToString, Encoding.GetEncoding("Shift_JIS"))
                                Else
                                    cCommon.FileWrite(pTbl.strFileName & ".html", s.ToString, Encoding.GetEncoding("Shift_JIS"))
                                End If
                                s.Clear()

                                ' The counter is incremented before the next header is built, so
                                ' that header receives the new page number on pTbl.
                                pTbl.intPageCount += 1
                                If cProperty.gHp.intDesign = 0 Then
                                    s.AppendLine(MakeTblHeader(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
                                Else
                                    s.AppendLine(MakeTblHeaderCT(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
                                End If

                                tCnt = 0
                                ' A new page starts without a contact form, so the flag is cleared
                                ' along with the row count.
                                blnSyogaku = False
                            End If
                        End If

                        s.AppendLine("        <tr>")
                        ' Counted as soon as the row opens, including closed rows rendered
                        ' individually.
                        tCnt += 1
                        '背景色および印刷設定の取得
                        If fg_cnt = 0 Then
                            kubun = "even"
                        Else
                            kubun = "odd"
                        End If
                        '要望で詳細ページへのリンクをタイトル内にタグ分のぶっこんだ
                        Dim hypText As String = CStr(IIf(cProperty.gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd("B" & cCommon.SyubetuSymbolGet(CInt(row("種別"))) & CInt(row("物件番号"))), "物件コード:" & CStr(row("物件コード")))) & "の詳細ページへ"

                        ' The kind is set before GetPhoto is called.
                        obj.intBknKind = CInt(row("種別"))
                        Dim lstPicture As List(Of cDefine.PICTURE_DATA_CLASS) = obj.GetPhoto(CLng(row("物件番号")), cDefine.PIC_KIND.Pict_All, 0)


                        ' One picture flagged intKaiin = 1 is enough to treat the property as
                        ' member-only.
                        For Each p As cDefine.PICTURE_DATA_CLASS In lstPicture
                            If p.intKaiin = 1 Then
                                SyogakuFlg = True
                                Exit For
                            End If
                        Next

                        ' The DBNull test comes first because CBool on DBNull throws.
                        If DBNull.Value.Equals(row("会員公開")) = False Then
                            If CBool(row("会員公開")) = True Then
                                SyogakuFlg = True
                            End If
                        End If
                        ' The link is the base from GetDescriptionlink plus the detail folder and
                        ' "/"; the anchors below append "<物件番号>dat.html".
                        SyousaiLink = GetDescriptionlink(CBool(IIf(p_intKaiin = 0, False, True)), CType(row("公開オプション"), Integer), CType(IIf(SyogakuFlg = True, 1, 0), Integer)) & cCommon.DetailPageFolder(CLng(row("物件番号"))) & "/"
                        okiniLink = cCommon.GetOptionItemlink(CBool(IIf(p_intKaiin = 0, False, True)), CInt(row("種別")))

                        ' intDetailPos 1 writes the detail or contact cell before the item
                        ' columns; intDetailPos 0 writes it after them, further down.
                        If strHpColor.intDetailPos = 1 Then
                            ' A closed row is completed here as a contact cell plus a message
                            ' spanning dim_now - 1 columns, including its </tr>. The item block
                            ' and the normal-row block below both skip 公開オプション 1 and 3.
                            If CInt(row("公開オプション")) = 1 Or CInt(row("公開オプション")) = 3 Then
                                s.AppendLine("          <td class=""" + kubun + """>")
                                If strHpColor.intLinkOrMail = 1 Then
                                    If strHpColor.intTarget = 0 Then
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_blank""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    ElseIf strHpColor.intTarget = 1 Then
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_parent""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    ElseIf strHpColor.intTarget = 2 Then
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_self""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    Else
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_top""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    End If
                                    s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                                    s.AppendLine("            </a>")
                                ElseIf strHpColor.intLinkOrMail = 0 Then
                                    ' The subject is built from URL-encoded fragments with the
                                    ' property number placed between them as plain digits.
                                    s.AppendLine("            <a href=""mailto:" & Trim(strHpColor.strLinkOrMail) & "?Subject=" & cCommon.URLEncode("物件番号") & CInt(row("物件番号")) & cCommon.URLEncode("の問い合わせ") & "&amp;body=""title=" & Trim(strHpColor.strHyojiMoji) & ">")
                                    s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                                    s.AppendLine("            </a>")
                                Else
                                    ' intToiawaseNo 0 identifies the property by its formatted
                                    ' number ("B", kind symbol and number through GetBukkenNoAdd);
                                    ' other values use 物件コード.
                                    s.AppendLine(cCommon.ToiawasePHPFormGet(CStr(IIf(cProperty.gHp.intToiawaseNo = 0, cCommon.GetBukkenNoAdd("B" & cCommon.SyubetuSymbolGet(CInt(row("種別"))) & CInt(row("物件番号"))), CStr(row("物件コード")) & "")), "<img src=""" & p_strLinkTarget & "option/reference.gif"">"))
                                    blnSyogaku = True
                                End If
                                s.AppendLine("          </td>")
                                s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(dim_now - 1) & ">")
                                ' The message text is strRoughMongon passed through CustomReplace
                                ' with this row and the member flag.
                                s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CustomReplace(strHpColor.strRoughMongon, row, p_intKaiin))
                                s.AppendLine("          </td>")
                                s.AppendLine("        </tr>")
                            Else
                                'Webコメント分岐
                                If strHpColor.intWebComent = 0 And Not String.IsNullOrEmpty(cCommon.DeleteCrlf(Trim(row("Webコメント").ToString), True)) Then
                                    ' rowspan 2 is used when the web comment will be written in a
                                    ' second row beneath. The test uses the row's Webコメント after
                                    ' trimming and removing line breaks.
                                    s.AppendLine("          <td class=""" + kubun + """ rowspan=""2"">")
                                Else
                                    s.AppendLine("          <td class=""" + kubun + """>")
                                End If

                                '詳細ページが無い場合
                                Select Case CInt(row("物件分類"))
                                    ' 物件分類 0 writes the detail link, 1 writes the syodan badge
                                    ' plus the link, and 2 writes only the reach badge with no
                                    ' link. Any other value leaves the cell empty.
                                    Case 0 'NORMAL
                                        s.AppendLine("            <a href=""" & SyousaiLink & Format(CInt(row("物件番号")), "") & "dat.html"" target=""" & strHpColor.strDesTarget & """ title=""" & hypText & """><img src=""" & p_strLinkTarget & "option/descript.gif""></a>")
                                    Case 1 'SYODAN
                                        s.AppendLine("            <img src=""" & p_strLinkTarget & "option/" & okiniLink & "syodan" & strHpColor.strSyodanExt & """ border=""0"" alt=""" & cProperty.gHp.strSyodanAlt & """ /><br>")
                                        s.AppendLine("            <a href=""" & SyousaiLink & Format(CInt(row("物件番号")), "") & "dat.html"" target=""" & strHpColor.strDesTarget & """ title=""" & hypText & """><img src=""" & p_strLinkTarget & "option/descript.gif""></a>")
                                    Case 2 'REACH
                                        s.AppendLine("            <img src=""" & p_strLinkTarget & "option/" & okiniLink & "reach" & strHpColor.strReachExt & """ border=""0"" alt=""" & cProperty.gHp.strReachAlt & """ />")
                                End Select

                                s.AppendLine("          </td>")
                            End If
                        End If

                        ' Item columns are written only for open rows; closed rows already fill
                        ' the row with their spanning message.
                        If CInt(row("公開オプション")) <> 3 And CInt(row("公開オプション")) <> 1 Then
                            '項目の表示
                            For intCol As Integer = 0 To UBound(sPicData) Step 1

                                ' Splitting at the first "/" turns "A/BC" into ky1 2, Left "A" and
                                ' Mid from position 3 for 2 characters, "BC".
                                Dim ky1 As Integer = InStr(1, sPicData(intCol), "/")
                                Dim kydata1 As String = String.Empty
                                Dim kydata2 As String = String.Empty
                                Dim strOut As String = String.Empty
                                If ky1 <> 0 Then
                                    kydata1 = Left(sPicData(intCol), ky1 - 1)
                                    kydata2 = Mid(sPicData(intCol), ky1 + 1, Len(sPicData(intCol)) - ky1)
                                    ' Walk mode 1 blanks the bus, walk and car keys (including the
                                    ' 2 and 3 variants), so FuncIndicate receives an empty key for
                                    ' them.
                                    If cProperty.gHp.intWalkMode = 1 Then
                                        If kydata1 = "バス" Or kydata1 = "徒歩" Or kydata1 = "車" Or kydata1 = "バス2" Or kydata1 = "徒歩2" Or kydata1 = "車2" Or kydata1 = "バス3" Or kydata1 = "徒歩3" Or kydata1 = "車3" Then
                                            kydata1 = ""
                                        End If
                                        If kydata2 = "バス" Or kydata2 = "徒歩" Or kydata2 = "車" Or kydata2 = "バス2" Or kydata2 = "徒歩2" Or kydata2 = "車2" Or kydata2 = "バス3" Or kydata2 = "徒歩3" Or kydata2 = "車3" Then
                                            kydata2 = ""
                                        End If
                                        kydata1 = rph.FuncIndicate(row, kydata1, True, sAreaName, CBool(IIf(pTbl.strAreaName <> "", True, False)), p_intKaiin)
                                        kydata2 = rph.FuncIndicate(row, kydata2, True, sAreaName, CBool(IIf(pTbl.strAreaName <> "", True, False)), p_intKaiin)
                                    Else
                                        kydata1 = rph.FuncIndicate(row, kydata1, True, sAreaName, CBool(IIf(pTbl.strAreaName <> "", True, False)), p_intKaiin)
                                        kydata2 = rph.FuncIndicate(row, kydata2, True, sAreaName, CBool(IIf(pTbl.strAreaName <> "", True, False)), p_intKaiin)
                                    End If
                                    ' The two resolved values share one cell, separated by a line
                                    ' break.
                                    strOut = kydata1 & "<br />" & kydata2

                                Else
                                    ' An entry without "/" is resolved as one key.
                                    strOut = rph.FuncIndicate(row, sPicData(intCol), True, sAreaName, CBool(IIf(pTbl.strAreaName <> "", True, False)), p_intKaiin)
                                End If

                                ' The CT design gives <sup> tags the row class so superscripts
                                ' follow the stripe colour.
                                If cProperty.gHp.intDesign = 1 Then
                                    strOut = Replace(strOut, "<sup>", "<sup class=""" + kubun + """>")
                                End If

                                ' "left" is joined directly to the row class, giving "leftodd" or
                                ' "lefteven", for 住所1 and 特色 columns; other columns get the plain
                                ' class.
                                s.AppendLine("          <td class=""" + CStr(IIf(InStr(1, sPicData(intCol), "住所1") <> 0 Or InStr(1, sPicData(intCol), "特色") <> 0, "left", "")) + kubun + """>" + strOut + "</td>")

                            Next
                        End If

                        ''''''''''''''''''''''''''''''''''''''''''''''''''
                        'ラフタイプの分岐---------------------------------
                        ''''''''''''''''''''''''''''''''''''''''''''''''''
                        If strHpColor.intDetailPos = 0 Then
                            ' With intDetailPos 0 a closed row is written as the message first,
                            ' then the contact cell, then the empty SyosaiTD cell when intPicField
                            ' is 0, and its </tr> is written here.
                            If CInt(row("公開オプション")) = 1 Or CInt(row("公開オプション")) = 3 Then
                                s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(IIf(strHpColor.intPicField = 0, CStr(dim_now - 2), CStr(dim_now - 1))) & ">")
                                s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CustomReplace(strHpColor.strRoughMongon, row, p_intKaiin))
                                s.AppendLine("          </td>")

                                s.AppendLine("          <td class=""" + kubun + """>")

                                If strHpColor.intLinkOrMail = 0 Then
                                    s.AppendLine("            <a href=""mailto:" & Trim(strHpColor.strLinkOrMail) & "?Subject=" & cCommon.URLEncode("物件番号") & CStr(row("物件番号")) & cCommon.URLEncode("の問い合わせ") & "&amp;body=""title=" & Trim(strHpColor.strHyojiMoji) & ">")
                                    s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                                    s.AppendLine("            </a>")
                                ElseIf strHpColor.intLinkOrMail = 1 Then
                                    If strHpColor.intTarget = 0 Then
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_blank""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    ElseIf strHpColor.intTarget = 1 Then
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_parent""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    ElseIf strHpColor.intTarget = 2 Then
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_self""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    Else
                                        s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_top""title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                                    End If
                                    s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                                    s.AppendLine("            </a>")
                                Else
                                    ' Same identifier choice as the left-side form, with the
                                    ' number concatenated as text.
                                    s.AppendLine(cCommon.ToiawasePHPFormGet(CStr(IIf(cProperty.gHp.intToiawaseNo = 0, cCommon.GetBukkenNoAdd("B" & cCommon.SyubetuSymbolGet(CInt(row("種別"))) & CStr(row("物件番号"))), CStr(row("物件コード")) & "")), "<img src=""" & p_strLinkTarget & "option/reference.gif"">"))
                                    blnSyogaku = True
                                End If
                                s.AppendLine("          </td>")

                                If strHpColor.intPicField = 0 Then
                                    s.AppendLine("          <td class=""" + kubun + """>")
                                    s.AppendLine("          </td>")
                                End If

                                s.AppendLine("        </tr>")
                            Else
                                'Webコメント分岐
                                If strHpColor.intWebComent = 0 And Not String.IsNullOrEmpty(cCommon.DeleteCrlf(Trim(row("Webコメント").ToString), True)) Then
                                    s.AppendLine("          <td class=""" + kubun + """ rowspan=""2"">")
                                Else
                                    s.AppendLine("          <td class=""" + kubun + """>")
                                End If

                                '詳細ページが無い場合
                                Select Case CInt(row("物件分類"))
                                    Case 0 'NORMAL
                                        s.AppendLine("            <a href=""" & SyousaiLink & Format(CInt(row("物件番号")), "") & "dat.html"" target=""" & strHpColor.strDesTarget & """ title=""" & hypText & """><img src=""" & p_strLinkTarget & "option/descript.gif""></a>")
                                    Case 1 'SYODAN
                                        s.AppendLine("            <img src=""" & p_strLinkTarget & "option/" & okiniLink & "syodan" & strHpColor.strSyodanExt & """ border=""0"" alt=""" & cProperty.gHp.strSyodanAlt & """ /><br>")
                                        s.AppendLine("            <a href=""" & SyousaiLink & Format(CInt(row("物件番号")), "") & "dat.html"" target=""" & strHpColor.strDesTarget & """ title=""" & hypText & """><img src=""" & p_strLinkTarget & "option/descript.gif""></a>")
                                    Case 2 'REACH
                                        s.AppendLine("            <img src=""" & p_strLinkTarget & "option/" & okiniLink & "reach" & strHpColor.strReachExt & """ border=""0"" alt=""" & cProperty.gHp.strReachAlt & """ />")
                                End Select

                                s.AppendLine("          </td>")
                            End If
                        End If

                        ''''''''''''''''''''''''''''''''''''''''''''''''''
                        '通常物件の場合-----------------------------------
                        ''''''''''''''''''''''''''''''''''''''''''''''''''
                        If CType(row("公開オプション"), Integer) = 0 Or CType(row("公開オプション"), Integer) = 2 Then
                            '写真ラフタイプの場合現在の列を書き込む
                            '写真ラフ0
                            If strHpColor.intPicField = 0 Then
                                ' The SyosaiTD column exists only for intPicField 0. It spans two
                                ' rows only when it sits at the row end (intDetailPos 0) and a web
                                ' comment follows, which is what s_col assumes.
                                If strHpColor.intDetailPos = 0 And strHpColor.intWebComent = 0 And Not String.IsNullOrEmpty(cCommon.DeleteCrlf(Trim(row("Webコメント").ToString), True)) Then
                                    s.AppendLine("          <td class=""" + kubun + """ rowspan=""2"">")
                                Else
                                    s.AppendLine("          <td class=""" + kubun + """>")
                                End If
                                s.AppendLine(SyosaiTD(row, strHpColor))

                                s.AppendLine("          </td>")
                            End If

                            If strHpColor.intWebComent = 0 Then
                                ' The comment row spans the columns not covered by rowspan cells.
                                ' For example, 4 items with intPicField 0 give dim_now 6:
                                ' intDetailPos 0 gives s_col 4 (items only), and intDetailPos 1
                                ' gives 5 (items plus SyosaiTD).
                                Dim s_col As Integer = dim_now - 1 - CInt((IIf(strHpColor.intDetailPos = 0 And strHpColor.intPicField = 0, 1, 0)))
                                Dim web As String = String.Empty
                                ' p_intMakeMode 1 reads the comment from the row; other modes
                                ' fetch it with GetWebComment by property number.
                                If p_intMakeMode = 1 Then
                                    web = row("Webコメント").ToString
                                Else
                                    web = GetWebComment(CLng(row("物件番号")))
                                End If
                                If Not String.IsNullOrEmpty(web) Then
                                    ' Keys inside the comment are expanded through the same
                                    ' cFixedKey used for item cells.
                                    web = rph.ReplaceKey(web, True, CStr(row("物件番号")))
                                    ' The property row is closed and a second row is opened for
                                    ' the comment; the common </tr> below closes it.
                                    s.AppendLine("        </tr>")
                                    s.AppendLine("        <tr>")

                                    If strHpColor.intWebCommentLeft = 1 Then
                                        s.AppendLine("          <td colspan=""" & CStr(s_col) & """ class=""left" & kubun & """>" & web & "</td>")
                                    Else
                                        s.AppendLine("          <td colspan=""" & CStr(s_col) & """ class=""" & kubun & """>" & web & "</td>")
                                    End If

                                End If
                            End If
                            '行終わり
                            s.AppendLine("        </tr>")
                        End If


                        ' The stripe flips once per rendered row; rows skipped by Continue For do
                        ' not flip it.
                        fg_cnt = fg_cnt Xor 1
                    End If
                Next
                'ラフタイプ対応2010.1.22-------------------------------------
                'ラフ設定1
                If (strHpColor.intRough = 1 And strHpColor.intRoughSet = 1 And _cnt > 0) Then
                    ' Rough setting 1 appends the summary row after all property rows. It runs
                    ' with no page-break check, so it always lands on the last page written.
                    If fg_cnt = 0 Then
                        kubun = "even"
                    Else
                        kubun = "odd"
                    End If
                    s.AppendLine("        <tr>")
                    If strHpColor.intDetailPos = 0 Then
                        s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(IIf(strHpColor.intPicField = 0, CStr(dim_now - 2), CStr(dim_now - 1))) & ">")
                        s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CStr(_cnt) & "件の非公開物件があります。お問い合わせください。")
                        s.AppendLine("          </td>")

                        s.AppendLine("          <td class=""" + kubun + """>")

                        If strHpColor.intLinkOrMail = 0 Then
                            s.AppendLine("            <a href=""mailto:" & Trim(strHpColor.strLinkOrMail) & "?Subject=" & cCommon.URLEncode(pTbl.strTitle + "からのお問い合わせ") & "&amp;body=""title=" & Trim(strHpColor.strHyojiMoji) & ">")
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                            s.AppendLine("          </td>")
                        ElseIf strHpColor.intLinkOrMail = 1 Then
                            If strHpColor.intTarget = 0 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_blank"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 1 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_parent"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 2 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_self"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            Else
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_top"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            End If
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                        Else
                            ' False is passed here instead of blnSyogaku.
                            s.AppendLine(cCommon.ToiawasePHPForm(pTbl.strTitle, "<img src=""" & p_strLinkTarget & "option/reference.gif"">", False))
                        End If

                        If strHpColor.intPicField = 0 Then
                            s.AppendLine("          <td class=""" + kubun + """>")
                            s.AppendLine("          </td>")
                        End If
                        s.AppendLine("        </tr>")
                    ElseIf strHpColor.intDetailPos = 1 Then
                        s.AppendLine("          <td class=""" + kubun + """>")
                        If strHpColor.intLinkOrMail = 0 Then
                            s.AppendLine("            <a href=""mailto:" & Trim(strHpColor.strLinkOrMail) & "?Subject=" & cCommon.URLEncode(pTbl.strTitle + "からのお問い合わせ") & "&amp;body="""" title=" & Trim(strHpColor.strHyojiMoji) & ">")
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                            s.AppendLine("          </td>")
                            s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(dim_now - 1) & ">")
                            s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CStr(_cnt) & "件の非公開物件があります。お問い合わせください。")
                            s.AppendLine("          </td>")
                            s.AppendLine("        </tr>")
                        ElseIf strHpColor.intLinkOrMail = 1 Then
                            If strHpColor.intTarget = 0 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_blank"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 1 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_parent"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            ElseIf strHpColor.intTarget = 2 Then
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_self"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            Else
                                s.AppendLine("            <a href=""" & strHpColor.strLinkOrMail & """ target=""_top"" title=""" & Trim(strHpColor.strHyojiMoji) & """>")
                            End If
                            s.AppendLine("              <img src=""" & p_strLinkTarget & "option/reference.gif"">")
                            s.AppendLine("            </a>")
                            s.AppendLine("          </td>")
                            s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(dim_now - 1) & ">")
                            s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CStr(_cnt) & "件の非公開物件があります。お問い合わせください。")
                            s.AppendLine("          </td>")
                            s.AppendLine("        </tr>")
                        Else
                            s.AppendLine(cCommon.ToiawasePHPForm(pTbl.strTitle, "<img src=""" & p_strLinkTarget & "option/reference.gif"">", False))
                            s.AppendLine("          </td>")

                            s.AppendLine("          <td class=""" + kubun + """ colspan=" & CStr(dim_now - 1) & ">")
                            s.AppendLine("            <img src=""" + p_strLinkTarget + "option/" + sImageFolder + "pic_bukken_closed" + Trim(strHpColor.strRoughExt) + """>" & CStr(_cnt) & "件の非公開物件があります。お問い合わせください。")
                            s.AppendLine("          </td>")
                            s.AppendLine("        </tr>")
                        End If
                    End If
                    ' The summary row is counted, but nothing reads tCnt after this point.
                    tCnt += 1
                End If
            End If
            ' The final page is always closed and written, including the single empty-body page
            ' when no rows were rendered.
            If cProperty.gHp.intDesign = 0 Then
                s.AppendLine(MakeTblFutter(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
            Else
                s.AppendLine(MakeTblFutterCT(pTbl, -1, cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, lngBukkenCount))
            End If

            ' A run that never broke a page writes strFileName.html; otherwise the last page gets
            ' the current page number as its suffix.
            If pTbl.intPageCount > 0 Then
                cCommon.FileWrite(pTbl.strFileName & "_" & CStr(pTbl.intPageCount) & ".html", s.ToString, Encoding.GetEncoding("Shift_JIS"))
            Else
                cCommon.FileWrite(pTbl.strFileName & ".html", s.ToString, Encoding.GetEncoding("Shift_JIS"))
            End If

        Catch ex As Exception
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        End Try
    End Sub

    '******************************************************************
    '機能：間取一覧（～l.html）・写真一覧（～p.html）の作成
    '
    '引数：rows        物件データ
    '      strBaseName ファイル名
    '      strSyubetu  種別記号（ファイル名の後に付ける）
    '      uHpmode     HP基本設定情報（intPicMakeで作成する一覧を判定）
    '      pTbl        一覧表と同じテーブル情報
    '戻値：なし
    '******************************************************************
    Private Sub PicLayoutMake(ByVal rows() As DataRow, ByVal strBaseName As String, ByVal strSyubetu As String, _
                              ByVal uHpmode As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE)

        ' The two arrays are paired by index: MODE_LAYOUT uses the suffix "l" and MODE_PICTURE
        ' uses "p".
        Dim enmPicList() As cDefine.PIC_LIST_TYPE = {cDefine.PIC_LIST_TYPE.MODE_LAYOUT, cDefine.PIC_LIST_TYPE.MODE_PICTURE}
        Dim strSymbol() As String = {"l", "p"}
        ' pTblは呼出し元で地図作成にも使うため、ファイル名は戻す
        Dim strFileName As String = pTbl.strFileName
        ' The HTML name is saved alongside the file name so both can be restored after the loop.
        Dim strHtmlName As String = pTbl.strHtmlName

        For i As Integer = 0 To UBound(enmPicList)
            ' ConfirmPicMake decides from intPicMake whether this list type is built; disabled
            ' types leave pTbl untouched.
            If cCommon.ConfirmPicMake(uHpmode.intPicMake, enmPicList(i)) Then
                pTbl.strFileName = strFileName & strSymbol(i)
                ' Both names get the one-letter suffix. For example, strBaseName "list" with
                ' strSyubetu "A" gives "listAl" for the layout list and "listAp" for the picture
                ' list.
                pTbl.strHtmlName = strBaseName & strSyubetu & strSymbol(i)
                MakePicTblHtml(rows, uHpmode, enmPicList(i), pTbl)
            End If
        Next

        ' Restored even when neither list was built, so the names always match what the caller
        ' passed in.
        pTbl.strFileName = strFileName
        pTbl.strHtmlName = strHtmlName

    End Sub

End Class
