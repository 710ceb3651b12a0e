' Expands the building-level (棟) placeholders in a text template. CustomReplaceTou extracts the
' "[[ %name% ]]" tokens and calls GetBukkenMinMaxData once per call, which aggregates the
' building's units from both B_取扱物件 and B_不要物件. It stores the result in the class member [struct]
' and resolves each token that names a row column or a fixed building item through
' FuncIndicateTou. Any text left over is then passed to ReplaceKeyTou. GetBukkenMinMaxData runs
' three queries in order: min/max ranges, the most common price band, and the count of units on
' sale.
Option Strict Off
Option Explicit On

Imports System.Text
Imports OutputHP.cProperty

Partial Public Class cFixedKey

    '---2016/03/04 メインから移動 group

    Private Function GetTouFieldData(strText As String, TouNo As Long) As String
        ' 棟項目の場合、１件の時にコメント１～３、その他項目などの置換を対応

        Dim strTmp As String = strText
        Dim drArray() As DataRow = Nothing

        Dim i As Integer

        ' The filter string takes the form "棟番号=12" for building 12; DataTable.Select compares the
        ' numeric column directly.
        cProperty.DtTou.Select("棟番号=" & TouNo)

        If drArray IsNot Nothing Then
            Dim strOrg As String
            For Each dr As DataRow In drArray
                ' Each _matchKey entry is mapped to a column name by GetFixedKeyToName, and every
                ' occurrence of that key is replaced with the row's value. With several rows,
                ' later rows find the keys already replaced, so the first row's values win.
                For i = 0 To UBound(_matchKey)
                    Dim key As String = GetFixedKeyToName(_matchKey(i))
                    strOrg = dr(key).ToString
                    strTmp = Replace(strTmp, _matchKey(i), strOrg)
                Next
            Next
        End If

        Return strTmp


    End Function
    ''' <summary>
    ''' Resolves building tokens against the columns of dr, plus a fixed set of building-level names
    ''' that need no column. intKosuu is ByRef and receives the sales-unit count from the aggregate
    ''' query, or 0 when that count comes back empty.
    ''' </summary>
    Public Function CustomReplaceTou(replaceStr As String, ByRef dr As DataRow, Cn As OleDb.OleDbConnection, Optional ByRef intKosuu As Integer = 0) As String

        Dim RtnText() As String
        Dim col As DataColumn
        Dim clsFixedkey As New cFixedKey(False, True)
        Dim strTemp As String
        Dim i As Integer
        Dim c As Integer
        Dim replaceText As String = replaceStr

        ' An empty template skips token extraction and the database queries, but it still goes
        ' through ReplaceKeyTou below.
        If replaceText <> "" Then

            RtnText = cCommon.GetFixedKeyFromText(replaceText)
            ' The aggregate lookup runs before any token is resolved, and its result is kept in
            ' the shared member [struct]. dr("棟番号") and dr("種別") are converted implicitly to Long
            ' and Integer because Option Strict is Off.
            [struct] = GetBukkenMinMaxData(dr("棟番号"), dr("種別"), Cn)
            intKosuu = Val([struct].HanbaiKosu)

            ' A zero dimension count means GetFixedKeyFromText found no tokens, so only
            ' ReplaceKeyTou applies.
            If cCommon.SafeArrayGetDim(RtnText) <> 0 Then

                For i = 0 To UBound(RtnText)
                    strTemp = RtnText(i)

                    ' Stripping the markers yields the bare name used for matching, e.g. "[[
                    ' %価格(棟)% ]]" becomes "価格(棟)"; RtnText(i) keeps the full token for the
                    ' replacement.
                    strTemp = Replace(strTemp, "[[ %", "")
                    strTemp = Replace(strTemp, "% ]]", "")

                    ' The loop exits early, leaving c below the column count, when the name equals
                    ' a column name or is one of the listed building-level names. Any other name
                    ' runs through every column and leaves c equal to Count. The special names are
                    ' only checked while at least one column remains, so a table with no columns
                    ' resolves nothing here.
                    For c = 0 To dr.Table.Columns.Count - 1
                        col = dr.Table.Columns(c)
                        If strTemp <> col.ColumnName Then
                            If strTemp = gHp.strTrainNm Then Exit For
                            If strTemp = gHp.strTrainNm & "2" Then Exit For
                            If strTemp = gHp.strTrainNm & "3" Then Exit For
                            If strTemp = gHp.strStationNm Then Exit For
                            If strTemp = gHp.strStationNm & "2" Then Exit For
                            If strTemp = gHp.strStationNm & "3" Then Exit For
                            '2019/04/01 標準化
                            If strTemp = "バス停最寄施設" Then Exit For
                            If strTemp = "Webコメント(棟)" Then Exit For
                            If strTemp = "Webコメント2(棟)" Then Exit For
                            If strTemp = "交通" Then Exit For
                            If strTemp = "経路" Then Exit For
                            '2016/02/08 追加
                            If strTemp = "土地面積(棟)" Then Exit For
                            If strTemp = "建物面積(棟)" Then Exit For
                            If strTemp = "間取(棟)" Then Exit For
                            If strTemp = "バルコニ面積(棟)" Then Exit For
                            '2019/04/01 標準化
                            If strTemp = "価格(棟)" Then Exit For

                            If strTemp = "容積率1(棟)" Then Exit For
                            If strTemp = "容積率2(棟)" Then Exit For
                            If strTemp = "建ぺい率1(棟)" Then Exit For
                            If strTemp = "建ぺい率2(棟)" Then Exit For
                            If strTemp = "販売戸数" Then Exit For
                            If strTemp = "最多価格帯" Then Exit For
                            If strTemp = "土地面積(坪)(棟)" Then Exit For
                            If strTemp = "建物面積(坪)(棟)" Then Exit For
                            If strTemp = "バルコニ面積(坪)(棟)" Then Exit For
                            Continue For
                        End If
                        Exit For
                    Next

                    ' Example: "販売戸数" is not a column but hits Exit For at c = 0, so 0 < Count and
                    ' it is resolved. An unknown name ends with c = Count and stays in the text
                    ' for ReplaceKeyTou.
                    If c < dr.Table.Columns.Count Then
                        ' String.Replace swaps every occurrence of the full token at once, so a
                        ' repeated token in RtnText finds nothing left on its second pass.
                        replaceText = replaceText.Replace(RtnText(i), FuncIndicateTou(dr, strTemp))
                    End If

                Next
            End If
        End If

        ' This runs whether or not any tokens were found, using the building number from the same
        ' row.
        replaceText = ReplaceKeyTou(replaceText, False, dr("棟番号"))

        CustomReplaceTou = replaceText

    End Function
    ''' <summary>
    ''' Builds a STRUCT_BUKKENMAXMIN for one building by combining results from B_取扱物件 and B_不要物件
    ''' with UNION ALL. Empty strings stand for missing or non-positive values. Cn is ByRef, so a
    ''' connection opened here is also assigned back to the caller's variable.
    ''' </summary>
    Private Function GetBukkenMinMaxData(ByVal TouNo As Long, ByVal intShubetsu As Integer, Optional ByRef Cn As OleDb.OleDbConnection = Nothing) As cDefine.STRUCT_BUKKENMAXMIN

        Dim CnFlag As Boolean = False

        Dim sb As New Text.StringBuilder
        Dim tmpStructData As New cDefine.STRUCT_BUKKENMAXMIN
        Dim dt As DataTable
        Dim index As Integer

        Try
            '2019/04/01 標準化
            If Cn Is Nothing Then
                Cn = cDBAccess.OpenDB(True)
                CnFlag = True
            End If

            Dim strKoukaiOpt As String = String.Empty
            Dim strブツカク As String = String.Empty
            Dim strHpKokai As String = ""
            ' 種別 0 to 2 read HpColor(0) and 3 and above read HpColor(1). The Select below maps
            ' 0/3, 1/4 and 2 to three setting groups.
            If intShubetsu < 3 Then
                index = 0
            Else
                index = 1
            End If

            Dim mail As Integer
            Dim kaiin As Integer
            Dim seiyaku As Integer
            Dim urimawari As Integer
            Dim hpDef As Integer
            With cProperty.HpColor(index)

                ' A 種別 outside 0 to 4 leaves all five settings at 0. That requires HP公開, 公開オプション =
                ' 0 and 物件分類 0 or 1.
                Select Case intShubetsu
                    Case 0, 3
                        mail = .intTouPageAddMail_kz
                        kaiin = .intTouPageAddkaiin_kz
                        seiyaku = .intTouPageAddSeiyaku_kz
                        urimawari = (.intTouPageAddUridome_kz)
                        hpDef = (.intTouPageAddHpUnPublic_kz)

                    Case 1, 4
                        mail = .intTouPageAddMail_mi
                        kaiin = (.intTouPageAddkaiin_mi)
                        seiyaku = (.intTouPageAddSeiyaku_mi)
                        urimawari = (.intTouPageAddUridome_mi)
                        hpDef = (.intTouPageAddHpUnPublic_mi)

                    Case 2
                        mail = .intTouPageAddMail_t
                        kaiin = (.intTouPageAddkaiin_t)
                        seiyaku = (.intTouPageAddSeiyaku_t)
                        urimawari = (.intTouPageAddUridome_t)
                        hpDef = (.intTouPageAddHpUnPublic_t)
                End Select

                ' A zero hpDef setting limits the query to units flagged HP公開; any other value
                ' adds no condition.
                If hpDef = 0 Then
                    strHpKokai = " AND B_取扱物件.HP公開=True"
                Else
                    strHpKokai = ""
                End If
            End With

            ' mail=1 and kaiin=1 only excludes option 3. Otherwise a non-zero kaiin overrides
            ' mail, e.g. mail=1, kaiin=0 allows options 0 and 1; mail=0, kaiin=2 allows 0 and 2;
            ' both 0 allows only 0.
            If mail = 1 And kaiin = 1 Then
                strKoukaiOpt = " AND B_取扱物件.公開オプション <> 3"
            Else
                If mail <> 0 Then
                    strKoukaiOpt = " AND (B_取扱物件.公開オプション = 0 OR B_取扱物件.公開オプション = 1)"
                End If
                If kaiin <> 0 Then
                    strKoukaiOpt = " AND (B_取扱物件.公開オプション = 0 OR B_取扱物件.公開オプション = 2)"
                End If
                If strKoukaiOpt = "" Then
                    strKoukaiOpt = " AND B_取扱物件.公開オプション = 0"
                End If
            End If

            ' Both flags at 1 add no 物件分類 filter. A non-zero urimawari overrides seiyaku and
            ' excludes 2, seiyaku alone excludes 3, and neither keeps only 0 and 1.
            If seiyaku = 1 And urimawari = 1 Then
                strブツカク = ""
            Else
                If seiyaku <> 0 Then
                    strブツカク = " AND B_取扱物件.物件分類 <> 3"
                End If
                If urimawari <> 0 Then
                    strブツカク = " AND B_取扱物件.物件分類 <> 2"
                End If
                If strブツカク = "" Then
                    strブツカク = " AND (B_取扱物件.物件分類 = 0 OR B_取扱物件.物件分類 = 1)"
                End If
            End If

            ' The first query returns one row of MAX/MIN pairs over the building's units from both
            ' tables, filtered by the conditions built above.
            With sb
            .AppendLine("SELECT")
            .AppendLine(" MAX(価格) AS MAX価格, MIN(価格) AS MIN価格,")
            .AppendLine(" MAX(間取番号) AS MAX間取番号, MIN(間取番号) AS MIN間取番号,")
            .AppendLine(" MAX(土地面積) AS MAX土地面積, MIN(土地面積) AS MIN土地面積,")
            .AppendLine(" MAX(建物面積) AS MAX建物面積, MIN(建物面積) AS MIN建物面積,")
            .AppendLine(" MAX(建ぺい率1) AS MAX建ぺい率1, MIN(建ぺい率1) AS MIN建ぺい率1,")
            .AppendLine(" MAX(建ぺい率2) AS MAX建ぺい率2, MIN(建ぺい率2) AS MIN建ぺい率2,")
            .AppendLine(" MAX(容積率1) AS MAX容積率1, MIN(容積率1) AS MIN容積率1,")
            .AppendLine(" MAX(容積率2) AS MAX容積率2, MIN(容積率2) AS MIN容積率2,")
            .AppendLine(" MAX(バルコニ面積) AS MAXバルコニ面積, MIN(バルコニ面積) AS MINバルコニ面積")
            .AppendLine(" FROM (")
            .AppendLine(" SELECT B_取扱物件.物件番号,価格,間取番号,土地面積,建物面積,建ぺい率1,建ぺい率2,容積率1,容積率2,バルコニ面積 FROM B_取扱物件")
            .AppendLine(" LEFT JOIN 棟物件 ON B_取扱物件.物件番号 = 棟物件.物件番号 WHERE 棟物件.棟番号 = " & TouNo & strHpKokai & strKoukaiOpt & strブツカク)
            .AppendLine(" UNION ALL ")
            Replace(strHpKokai, "_取扱物件", "_不要物件")
            Replace(strKoukaiOpt, "_取扱物件", "_不要物件")
            Replace(strブツカク, "_取扱物件", "_不要物件")
            .AppendLine(" SELECT B_不要物件.物件番号,価格,間取番号,土地面積,建物面積,建ぺい率1,建ぺい率2,容積率1,容積率2,バルコニ面積 FROM B_不要物件")
            ' The same condition strings are rewritten to the B_不要物件 table name, so both halves of
            ' the UNION filter alike.
            .AppendLine(" LEFT JOIN 棟物件 ON B_不要物件.物件番号 = 棟物件.物件番号 WHERE 棟物件.棟番号 = " & TouNo & Replace(strHpKokai, "_取扱物件", "_不要物件") & Replace(strKoukaiOpt, "_取扱物件", "_不要物件") & Replace(strブツカク, "_取扱物件", "_不要物件"))
            .AppendLine(") AS 物件TBL")
            End With
            dt = cDBAccess.GetDataFromSql(Cn, sb.ToString)

            ' MAX/MIN over no matching rows still returns one row of nulls. Their ToString is "",
            ' Val gives 0, and every field becomes "".
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow
                dr = dt.Rows.Item(0)
                tmpStructData.MaxKakaku = If(Val(dr("MAX価格").ToString) > 0, cCommon.FormatDecimalCurrency(dr("MAX価格"), 4), "")
                tmpStructData.MinKakaku = If(Val(dr("MIN価格").ToString) > 0, cCommon.FormatDecimalCurrency(dr("MIN価格"), 4), "")
                ' Floor-plan numbers are turned into display text by cCommon.MadoriGet only when
                ' positive.
                tmpStructData.MaxMadori = If(Val(dr("MAX間取番号").ToString) > 0, cCommon.MadoriGet(CLng(dr("MAX間取番号"))), "")
                tmpStructData.MinMadori = If(Val(dr("MIN間取番号").ToString) > 0, cCommon.MadoriGet(CLng(dr("MIN間取番号"))), "")
                tmpStructData.MaxTochiMen = If(Val(dr("MAX土地面積").ToString) > 0, CStr(dr("MAX土地面積")), "")
                tmpStructData.MinTochiMen = If(Val(dr("MIN土地面積").ToString) > 0, CStr(dr("MIN土地面積")), "")
                tmpStructData.MaxTateMen = If(Val(dr("MAX建物面積").ToString) > 0, CStr(dr("MAX建物面積")), "")
                tmpStructData.MinTateMen = If(Val(dr("MIN建物面積").ToString) > 0, CStr(dr("MIN建物面積")), "")
                tmpStructData.MaxKenpei1 = If(Val(dr("MAX建ぺい率1").ToString) > 0, CStr(dr("MAX建ぺい率1")), "")
                tmpStructData.MinKenpei1 = If(Val(dr("MIN建ぺい率1").ToString) > 0, CStr(dr("MIN建ぺい率1")), "")
                tmpStructData.MaxKenpei2 = If(Val(dr("MAX建ぺい率2").ToString) > 0, CStr(dr("MAX建ぺい率2")), "")
                tmpStructData.MinKenpei2 = If(Val(dr("MIN建ぺい率2").ToString) > 0, CStr(dr("MIN建ぺい率2")), "")
                tmpStructData.MaxYouseki1 = If(Val(dr("MAX容積率1").ToString) > 0, CStr(dr("MAX容積率1")), "")
                tmpStructData.MinYouseki1 = If(Val(dr("MIN容積率1").ToString) > 0, CStr(dr("MIN容積率1")), "")
                tmpStructData.MaxYouseki2 = If(Val(dr("MAX容積率2").ToString) > 0, CStr(dr("MAX容積率2")), "")
                tmpStructData.MinYouseki2 = If(Val(dr("MIN容積率2").ToString) > 0, CStr(dr("MIN容積率2")), "")
                tmpStructData.MaxBalcony = If(Val(dr("MAXバルコニ面積").ToString) > 0, CStr(dr("MAXバルコニ面積")), "")
                tmpStructData.MinBalcony = If(Val(dr("MINバルコニ面積").ToString) > 0, CStr(dr("MINバルコニ面積")), "")
                dr = Nothing
            End If

            Dim strKaokuSQL As String
            strKaokuSQL = ""
            ' The last two queries filter publication on the global gHp.intKaiinAdd rather than
            ' the per-type settings above.
            If gHp.intKaiinAdd = 1 Then
                strKaokuSQL = " AND (B_取扱物件.公開オプション = 0 OR B_取扱物件.公開オプション = 2)"
            Else
                strKaokuSQL = " AND B_取扱物件.公開オプション = 0"
            End If

            sb.Length = 0
            With sb
                .Length = 0
                .AppendLine("SELECT")
                .AppendLine(" 最多価格,SUM(件数) AS 合計 FROM ")
                .AppendLine("(")
                .AppendLine("SELECT")
                ' Prices are cut to bands of 100 units, e.g. 3480: 3480/1000*10 = 34.8, FIX gives
                ' 34, /10 gives 3.4, and *1000 gives 3400. Prices below 100 land in band 0 and are
                ' filtered out.
                .AppendLine(" FIX(価格/10^3*10)/10 AS 最多価格帯,10^3 AS 文字数,COUNT(*) AS 件数,FIX(価格/10^3*10)/10 * 10^3 AS 最多価格")
                .AppendLine(" FROM B_取扱物件")
                .AppendLine(" LEFT JOIN 棟物件 ON B_取扱物件.物件番号 = 棟物件.物件番号 Where 棟物件.棟番号 = " & TouNo & strKaokuSQL)
                .AppendLine(" AND FIX(価格/10^3*10)/10 > 0")
                .AppendLine(" GROUP BY FIX(価格/10^3*10)/10")
                .AppendLine(" UNION ALL ")
                .AppendLine(" SELECT")
            .AppendLine(" FIX(価格/10^3*10)/10 AS 最多価格帯,10^3 AS 文字数,COUNT(*) AS 件数,FIX(価格/10^3*10)/10 * 10^3 AS 最多価格")
                .AppendLine(" FROM B_不要物件")
                .AppendLine(" LEFT JOIN 棟物件 ON B_不要物件.物件番号 = 棟物件.物件番号 Where 棟物件.棟番号 = " & TouNo & Replace(strKaokuSQL, "_取扱物件", "_不要物件"))
                .AppendLine(" AND FIX(価格/10^3*10)/10 > 0")
                .AppendLine(" GROUP BY FIX(価格/10^3*10)/10")
                .AppendLine(")")
                .AppendLine(" GROUP BY 最多価格")
                ' Counts from both tables are summed per band. The first row is the most frequent
                ' band, and ties go to the higher price.
                .AppendLine(" ORDER BY SUM(件数) DESC,最多価格 DESC")
            End With
            dt = cDBAccess.GetDataFromSql(Cn, sb.ToString)

            If dt.Rows.Count > 0 Then
                Dim dr As DataRow
                dr = dt.Rows.Item(0)
                tmpStructData.MostPriceRange = If(Val(dr("最多価格").ToString) > 0, cCommon.FormatDecimalCurrency(Val(dr("最多価格").ToString), 4), "")
                ' MostpriceCount is the summed number of units in the winning band.
                tmpStructData.MostpriceCount = CStr(Val(dr("合計")))
                dr = Nothing
            End If

            sb.Length = 0
            With sb
                .AppendLine("SELECT")
                .AppendLine(" COUNT(物件TBL.物件番号) AS 販売戸数")
                .AppendLine(" FROM (")
                .AppendLine(" SELECT B_取扱物件.物件番号 FROM B_取扱物件")
                ' Sales counting always requires 物件分類 0 or 1 and HP公開 = TRUE, plus strKaokuSQL,
                ' applied the same way to both tables.
                .AppendLine(" LEFT JOIN 棟物件 ON B_取扱物件.物件番号 = 棟物件.物件番号 WHERE 棟物件.棟番号 = " & TouNo & " AND (B_取扱物件.物件分類 = 0 OR B_取扱物件.物件分類 = 1)")
                .AppendLine(strKaokuSQL & " AND B_取扱物件.HP公開 = TRUE ")
                .AppendLine(" UNION ALL ")
            .AppendLine(" SELECT B_不要物件.物件番号 FROM B_不要物件")
            .AppendLine(" LEFT JOIN 棟物件 ON B_不要物件.物件番号 = 棟物件.物件番号 WHERE 棟物件.棟番号 = " & TouNo & " AND (B_不要物件.物件分類 = 0 OR B_不要物件.物件分類 = 1)")
                .AppendLine(strKaokuSQL.Replace("_取扱物件", "_不要物件") & " AND B_不要物件.HP公開 = TRUE ")
                .AppendLine(") AS 物件TBL")
            End With
            dt = cDBAccess.GetDataFromSql(Cn, sb.ToString)

            If dt.Rows.Count > 0 Then
                Dim dr As DataRow
                dr = dt.Rows.Item(0)
                ' A count of zero is stored as "", which CustomReplaceTou's Val turns into 0 for
                ' intKosuu.
                tmpStructData.HanbaiKosu = If(Val(dr("販売戸数").ToString) > 0, CStr(Val(dr("販売戸数"))), "")
                dr = Nothing
            End If

            sb = Nothing
            GetBukkenMinMaxData = tmpStructData
        Catch ex As Exception
            ' On any failure the warning is logged, and the struct is returned with whatever
            ' fields were filled before the error; the rest keep their defaults.
            cLogger.LogWrite("[FidexKey][GetBukkenMinMaxData->Catch]", cLogger.MessageType.Warn, ex)
            GetBukkenMinMaxData = tmpStructData
        Finally
            ' Runs after success or failure, and only for a connection opened by this method.
            If CnFlag Then
                cDBAccess.CloseDB(Cn)
            End If

        End Try


    End Function


End Class
