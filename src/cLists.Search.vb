' Builds the HTML for the search-list section. Rows of DtSrch are filtered by the category clause
' from WhereBunrui. Each row's stored 検索SQL is reduced to a WHERE condition, and the matching rows
' are fetched either with DataTable.Select on DtBukken or, when the SQL holds one of the listed
' substrings or Select throws, with an OLE DB query. Rows shown on the page become two-column
' table cells or group entries and get their own listing page and optional map pages, built from
' shared state (strLabelGrm, lstSrchGr, intGrmi). ConfirmField separately reports whether a column
' name exists in DtBukken.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class cLists

    Private Sub MakeSrchList()
        Dim sbContents As New StringBuilder
        Dim strBunruiWhere As String
        Dim lngCount As Long
        ' Grouped entries (グループ番号 nonzero) collect here. After the loop MakeSrchGr renders them as
        ' one block instead of as table cells.
        Dim lstSrchGr As List(Of CLASS_SEARCH_GROUP)   'SEARCH_GROUP_WORD
        ' Counts only ungrouped HP表示 rows that had matches. Its parity decides whether a cell is
        ' tokuodd or tokueven and when a <tr> is opened or closed.
        Dim intGrmi As Integer
        ' Becomes True once any search row has at least one match. Both the table block and the
        ' final assignment to strSrchList depend on it.
        Dim blnGrmFlg As Boolean
        Dim strLabelGrm As String
        Dim outputFileName As String
        ' Reset for each row. When True, no listing page or map page is generated for that row.
        Dim blnZero As Boolean
        ' When True, the current row is fetched with a SQL query instead of DataTable.Select. It
        ' is set by the substring test or by a failed Select, and cleared again after the query.
        Dim blnSelRet As Boolean

        ' The same category clause filters DtSrch below. An empty result ends the method at the
        ' check that follows.
        strBunruiWhere = WhereBunrui(p_intMode, True)

        lngCount = 0
        lstSrchGr = New List(Of CLASS_SEARCH_GROUP)
        intGrmi = 0
        blnSelRet = False
        outputFileName = String.Empty
        blnGrmFlg = False

        ' The early exits clear strSrchList so nothing from an earlier call is left behind.
        If DtSrch Is Nothing Then
            strSrchList = String.Empty
            Exit Sub
        End If

        If String.IsNullOrEmpty(strBunruiWhere) Then
            strSrchList = String.Empty
            Exit Sub
        End If

        Try

            '2012/4/27 ADD START
            Dim rowsSrch As DataRow()
            Dim rowsBukken As DataRow()
            Dim dtNoBukken As DataTable
            '2012/4/27 ADD END

            '物件検索テーブルより現在表示中の物件に応じたカラムのレコードを取得
            rowsSrch = DtSrch.Select(strBunruiWhere, "物件種別 ASC, 並び順 ASC")

            If rowsSrch.Count < 0 Then
                strSrchList = String.Empty
                Exit Sub
            End If

            strLabelGrm = String.Empty

            '検索文字列一覧の内容を作成するループ**************************************************************************************************
            For Each row As DataRow In rowsSrch

                Dim strField As String = String.Empty
                Dim strFieldHP As String = String.Empty
                Dim strHtmlName As String
                Dim strSrchSQLSPLIT As String  'SRCH_SQL推拡 2012/12/14
                Dim blnFudosanFlg As Boolean

                'エクセルファイルに書き込みを行う文字列作成処理
                GetPreviewItem(strField, strFieldHP, CInt(row("物件種別")), -1)

                'カラム文字列の最初に項目数を追加
                strField = FuncChangeFields(strField)

                'HP用ファイル名処理
                strHtmlName = DeleteCrlf(CStr(row("ファイル名")), True)
                ' Example: with p_intMakeMode 0 and ファイル名 "foo", the page becomes area_foo.html.
                If (p_intMakeMode = 0) Then strHtmlName = "area_" & strHtmlName

                'SQL文の作成
                strSrchSQLSPLIT = CStr(row("検索SQL"))
                dtNoBukken = Nothing
                rowsBukken = Nothing
                'SQL文の変換処理
                blnFudosanFlg = False
                Dim strSql As String = String.Empty
                Dim strWhereOnly As String = String.Empty
                '2012/3/28 ADD OLD START
                If InStr(strSrchSQLSPLIT, "WHERE") > 0 Then
                    ' InStr is 1-based, so i is the position just after "WHERE". Example: for
                    ' "SELECT * FROM T WHERE A=1", "WHERE" starts at 17, so i is 22 and Mid(s, 23,
                    ' 3) gives "A=1". Only the first "WHERE" is used, and if none is found
                    ' strWhereOnly stays empty.
                    Dim i As Integer = InStr(strSrchSQLSPLIT, "WHERE") + 5
                    strWhereOnly = SearchSQLConv(Mid(strSrchSQLSPLIT, i + 1, Len(strSrchSQLSPLIT) - i))       'SearchSQLConv Change 2015/07/07
                End If
                If InStr(strWhereOnly, "UNION") > 0 Then
                    ' Only the condition of the first SELECT is kept. Example: "A=1 UNION SELECT
                    ' ..." becomes "A=1 ".
                    Dim i As Integer = InStr(strWhereOnly, "UNION")
                    strWhereOnly = Mid(strWhereOnly, 1, i - 1)
                End If
                ' The category condition for this row's 分類 is always ANDed on, so even an empty
                ' extracted condition yields a clause starting with " AND ".
                strWhereOnly = strWhereOnly & " AND " & SrchBunruiConv(CInt(row("分類")), blnFudosanFlg)
                '2012/3/28 ADD OLD END
                outputFileName = VBAddBackslash(AppPath) & "B_Html\" & CStr(IIf(p_intKaiin = 1, VBAddBackslash("kaiin"), "")) & strHtmlName
                ' Any one of these substrings in the stored SQL sends the row to the OLE DB query
                ' path, and the DataTable.Select attempt is skipped.
                If strSrchSQLSPLIT.IndexOf("DATEDIFF") <> -1 Or strSrchSQLSPLIT.IndexOf("特選コード") <> -1 Or strSrchSQLSPLIT.IndexOf("特色コード") <> -1 Or strSrchSQLSPLIT.IndexOf("価格履歴") <> -1 Or strSrchSQLSPLIT.IndexOf("EXIST") <> -1 Or strSrchSQLSPLIT.IndexOf("&") <> -1 Then
                    blnSelRet = True
                Else

                    Dim strOrderBy As String = String.Empty
                    ' The Select filter always excludes 物件分類 3. For public pages it keeps
                    ' 公開オプション=0. For member pages with gHp.intKaiinOnly 1 it keeps only 公開オプション=2,
                    ' otherwise 0 or 2. p_intMode picks the K3 or J3 sort order.
                    If p_intKaiin = 0 Then
                        If p_intMode = 0 Then
                            strSql = "物件分類<>3" & " AND " & "公開オプション=0" & " AND " & strWhereOnly
                            strOrderBy = p_SortOrderK3
                        Else
                            strSql = "物件分類<>3" & " AND " & "公開オプション=0" & " " & " AND " & strWhereOnly
                            strOrderBy = p_SortOrderJ3
                        End If
                    Else
                        If p_intMode = 0 Then
                            strSql = "物件分類<>3" & " AND " _
                                & CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)")) & " AND " & strWhereOnly
                            strOrderBy = p_SortOrderK3
                        Else
                            strSql = "物件分類<>3" & " AND " _
                                & CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 or 公開オプション=2)")) & " AND " & strWhereOnly
                            strOrderBy = p_SortOrderJ3
                        End If
                    End If

                    ' If the filter cannot be evaluated, the error is logged and the same row is
                    ' retried through the SQL query path, not dropped.
                    Try
                        '物件テーブルより検索
                        rowsBukken = DtBukken.Select(strSql, strOrderBy)

                    Catch ex As Exception
                        LogWrite("システムエラー", MessageType.Err, ex)
                        blnSelRet = True
                    End Try

                End If

                '---2013.11.20 added
                If blnSelRet Then
                    ' Unlike the Select path, every query built here also requires HP公開=True. The
                    ' public and member branches repeat the same 公開オプション rules as the filter
                    ' above.
                    Dim strTableJoin As String = String.Empty
                    Dim strFieldJoin As String = String.Empty

                    If p_intKaiin = 0 Then
                        If p_intMode = 0 Then
                            strFieldJoin = "SELECT * FROM " & _
                            "(B_取扱物件 LEFT  JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT  JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No " & _
                            "WHERE 物件分類<>3" & " AND " & "公開オプション=0" & " AND HP公開=True AND " & strBunruiWhere & " AND " & strWhereOnly

                            ' Every query joins 緯度経度マスタ on 物件番号 so that 緯度経度マスタ.* can be selected.
                            ' chkJoinTbl then receives the field list and sort order along with
                            ' this join.
                            strTableJoin = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "
                            strTableJoin = chkJoinTbl(strField, p_SortOrderK3, strTableJoin)
                            ' The two vendor LEFT JOINs are added only when the condition mentions
                            ' 業者名. Each join wraps the previous one in parentheses.
                            If InStr(1, strWhereOnly, "業者名") = 0 Then
                                strTableJoin = strTableJoin & " "
                            Else
                                '---条件に業者の項目を含んでいる場合
                                strTableJoin = "((" & strTableJoin & ") LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No "
                            End If

                            ' Example: strField "A,B" with sort item "C" gives "SELECT
                            ' A,B,C,緯度経度マスタ.* FROM ...". With an empty sort item it gives "SELECT
                            ' A,B,緯度経度マスタ.* FROM ...".
                            strSql = "SELECT " _
                                & strField & CStr(IIf(HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem = "", "", ",")) & HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem & ",緯度経度マスタ.* FROM " _
                                & strTableJoin _
                                & "WHERE 物件分類<>3 AND 公開オプション=0 AND HP公開=True AND " _
                                & strWhereOnly & " ORDER BY " & p_SortOrderK3
                        Else

                            strFieldJoin = "SELECT * FROM " & _
                                "(B_取扱物件 LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No " & _
                                "WHERE 物件分類<>3" & " AND " & "公開オプション=0" & " AND HP公開=True  AND " & strWhereOnly

                            strTableJoin = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "
                            strTableJoin = chkJoinTbl(strField, p_SortOrderJ3, strTableJoin)
                            If InStr(1, strWhereOnly, "業者名") = 0 Then
                                strTableJoin = strTableJoin & " "
                            Else
                                '---条件に業者の項目を含んでいる場合
                                strTableJoin = "((" & strTableJoin & ") LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No "
                            End If

                            strSql = "SELECT " _
                                & strField & CStr(IIf(HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem = "", "", "," & HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem)) & ",緯度経度マスタ.* FROM " _
                                & strTableJoin _
                                & "WHERE 物件分類<>3 AND 公開オプション=0 AND HP公開=True AND " _
                                & strWhereOnly & " ORDER BY " & p_SortOrderJ3
                        End If
                    Else
                        If p_intMode = 0 Then
                            strFieldJoin = "SELECT * FROM " & _
                                "(B_取扱物件 LEFT JOIN Q_元付業者 ON Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 ON Q_客付業者.客付業者番号 = B_取扱物件.客付業者No " & _
                                "WHERE 物件分類<>3" & " AND " & CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)")) & "AND HP公開=True AND " & strWhereOnly

                            strTableJoin = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "
                            strTableJoin = chkJoinTbl(strField, p_SortOrderK3, strTableJoin)
                            If InStr(1, strWhereOnly, "業者名") = 0 Then
                                strTableJoin = strTableJoin & " "
                            Else
                                '---条件に業者の項目を含んでいる場合
                                strTableJoin = "((" & strTableJoin & ") LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No "
                            End If

                            strSql = "SELECT " _
                                & strField & CStr(IIf(HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem = "", "", "," & HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem)) & ",緯度経度マスタ.* FROM " _
                                & strTableJoin _
                                & "WHERE 物件分類<>3 AND " _
                                & CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 or 公開オプション=2)")) & "AND HP公開=True AND " _
                                & strWhereOnly & " ORDER BY " & p_SortOrderK3
                        Else

                            strFieldJoin = "SELECT * FROM " & _
                                "(B_取扱物件 LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No " & _
                                "WHERE 物件分類<>3" & " AND " & CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 or 公開オプション=2)")) & "AND HP公開=True AND " & strWhereOnly

                            strTableJoin = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "
                            strTableJoin = chkJoinTbl(strField, p_SortOrderJ3, strTableJoin)
                            If InStr(1, strWhereOnly, "業者名") = 0 Then
                                strTableJoin = strTableJoin & " "
                            Else
                                '---条件に業者の項目を含んでいる場合
                                strTableJoin = "((" & strTableJoin & ") LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No "
                            End If

                            strSql = "SELECT " _
                                & strField & CStr(IIf(HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem = "", "", "," & HpColor(GetHPColorIndex(CInt(p_intMode), CInt(p_intKaiin))).strSrchSortItem)) & ",緯度経度マスタ.* FROM " _
                                & strTableJoin _
                                & "WHERE 物件分類<>3 AND " _
                                & CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 or 公開オプション=2)")) & "AND HP公開=True AND " _
                                & strWhereOnly & " ORDER BY " & p_SortOrderJ3
                        End If
                    End If

                    '2012.02.06 不要物件混入のため
                    '2014/02/13-------------------------------------------------↓
                    If blnFudosanFlg = True Then
                        ' The query is split at its last " ORDER BY ". The body is repeated with
                        ' every B_取扱物件 replaced by B_不要物件, and one ORDER BY is kept at the end.
                        ' Example: "S FROM B_取扱物件 W ORDER BY k" becomes "S FROM B_取扱物件 W UNION ALL
                        ' S FROM B_不要物件 W ORDER BY k". This happens only on the SQL query path.
                        Dim intOrderPos As Integer = InStrRev(strSql, " ORDER BY ")
                        Dim strSqlBody As String = Left(strSql, intOrderPos - 1)
                        strSql = strSqlBody & " UNION ALL " & Replace(strSqlBody, "B_取扱物件", "B_不要物件") & Mid(strSql, intOrderPos)
                    End If

                    Dim dbPubCon As System.Data.OleDb.OleDbConnection = Nothing

                    ' A connection is opened just for this row's query and closed right after the
                    ' table is filled.
                    dbPubCon = OpenDB(False)

                    '物件テーブルより検索結果を取得
                    dtNoBukken = GetDataFromSql(dbPubCon, strSql)
                    Call CloseDB(dbPubCon)
                    '2014/02/13-------------------------------------------------↑

                    rowsBukken = dtNoBukken.Select("")

                    ' Cleared so that the next search row starts on the Select path again.
                    blnSelRet = False
                End If

                Dim blnHTMLZeroReg As Boolean = False
                blnZero = False
                '物件0件の場合、何もしない
                If rowsBukken.Count > 0 Then

                    ' This count is shown in the link text, for example "(12件)".
                    lngCount = rowsBukken.Count
                    blnGrmFlg = True

                    Dim drGroup As CLASS_SEARCH_GROUP

                    ' Only rows with HP表示 True appear in the list. intGrmi grows only for
                    ' ungrouped rows. Example: three ungrouped rows give intGrmi 1, 2, 3. Row 1
                    ' opens <tr> with a tokuodd cell, row 2 adds a tokueven cell and closes </tr>,
                    ' and row 3 opens a new <tr>.
                    If CBool(row("HP表示")) Then
                        intGrmi = CInt(IIf(CInt(row("グループ番号")) = 0, intGrmi + 1, intGrmi))

                        drGroup = New CLASS_SEARCH_GROUP

                        ' A grouped row leaves intGrmi unchanged and falls in whichever branch the
                        ' current parity picks. It only adds a lstSrchGr entry and never opens or
                        ' closes a <tr>.
                        Select Case intGrmi Mod 2
                            Case 0
                                'ulでループしている000

                                If CInt(row("グループ番号")) <> 0 Then
                                    'グループに追加
                                    drGroup.lngSrchGrNo = CInt(row("グループ番号"))
                                    drGroup.lngSrchNo = CInt(row("番号"))
                                    drGroup.strPreview = CStr(row("表示名"))
                                    drGroup.strFileName = strHtmlName & ".html"
                                    lstSrchGr.Add(drGroup)
                                Else
                                    strLabelGrm = strLabelGrm & "            " _
                                            & "<td class=""tokueven"" colspan=""1"">" & _
                                            "<a href=""" & strHtmlName & ".html" & """ target=""_self" & """ title=""" & CStr(row("表示名")) & """>" & CStr(row("表示名")) & "</a> " & "(" & CStr(lngCount) & "件)" & "</td>" & vbCrLf
                                End If
                                '----2013.08.12 updated-----start----------------

                                If CInt(row("グループ番号")) <> 0 Then
                                    ' A grouped entry must not close the row, so the </tr> below
                                    ' is skipped.
                                    GoTo LabelLine_End_SrchList_Loop_0
                                End If
                                strLabelGrm = strLabelGrm & "          " & "</tr>" & vbCrLf
                            Case 1
                                'ulでループしている001

                                If CInt(row("グループ番号")) = 0 Then
                                    strLabelGrm = strLabelGrm & "          " & "<tr>" & vbCrLf
                                End If

                                If CInt(row("グループ番号")) <> 0 Then
                                    'グループに追加
                                    drGroup.lngSrchGrNo = CInt(row("グループ番号"))
                                    drGroup.lngSrchNo = CInt(row("番号"))
                                    drGroup.strPreview = CStr(row("表示名"))
                                    drGroup.strFileName = strHtmlName & ".html"
                                    lstSrchGr.Add(drGroup)
                                Else
                                    strLabelGrm = strLabelGrm & "            " _
                                            & "<td class=""tokuodd"" colspan=""1"">" & _
                                            "<a href=""" & strHtmlName & ".html" & """ target=""_self" & """ title=""" & CStr(row("表示名")) & """>" & CStr(row("表示名")) & "</a> " & "(" & CStr(lngCount) & "件)" & "</td>" & vbCrLf
                                End If
                                '----2013.08.12 updated-----end----------------
                        End Select

                        ' Jumping past the reset keeps blnZero False, so every listed row with
                        ' matches gets its pages.
                        GoTo LabelLine_End_SrchList_Loop_0
                    End If

                    'Str64の検索要素から件数カウント項目外
                    lngCount = 0
                    ' blnZero is reset for each row. Once it is set, page generation
                    ' below is skipped for this row.
                    If gHp.intListNoMake = 1 Then
                        'TEST用　ファイル出力ok
                        blnZero = True
                    End If
                Else
                    ' A row with no matches still gets an empty listing page unless
                    ' gHp.intListNoMake is 1 and the row has HP表示 False.
                    lngCount = 0
                    If gHp.intListNoMake = 1 And Not CBool(row("HP表示")) Then
                        'TEST用　ファイル出力ok
                        blnZero = True
                    End If
                End If
' Every search row arrives here, matched or not. blnZero alone decides whether its pages are
' built.
LabelLine_End_SrchList_Loop_0:

                '物件一覧作成をのぞくためのコピー構造体*********************************************************************************
                Dim udt As New CLASS_MAKE_HP_TABLE

                'セル結合の上HTML変換を行う作成処理を行います*******************************************
                If blnZero = False Then

                    'title作成***********
                    Dim tstr As String = String.Empty

                    ' Title falls back to 表示名 plus a suffix. Example: "新着物件" becomes "新着物件情報"
                    ' because it already ends in "物件", and "駅近" becomes "駅近物件情報".
                    If Not IsDBNull(row("Title")) AndAlso Not String.IsNullOrEmpty(CStr(row("Title"))) Then
                        tstr = CStr(row("Title"))

                    Else
                        tstr = CStr(row("表示名")) & CStr(IIf(Right(CStr(row("表示名")), 2) = "物件", "情報", "物件情報"))
                    End If


                    '構造体に新規に項目をセット**********************************************************************
                    With udt
                        ' blnSearchMode is always True here, and blnSearchGrMode is True exactly
                        ' when グループ番号 is nonzero.
                        .strFileName = outputFileName       'B_Html\****.html
                        .strTitle = tstr                    'タイトル…今回はジャンル名
                        .strAreaName = ""                   '表示において必要となるエリア名を取得
                        .intSyuIndex = CInt(row("物件種別"))              '物件種別インデックス
                        .blnAppearMode = CBool(row("HP表示"))               'NAME-ILIST-ITEM-APPEARの取得()
                        .intMakeMode = p_intMakeMode        'MakeModeを指定…地キチ以外は常に0(画像サイズ固定)
                        .strHtmlName = strHtmlName          '地キチにおいてHTMLファイル名は一括で指定される
                        .strHtmlName2 = strHtmlName         '候補作成時のレイアウトペインです。今回は該当項目なしのため
                        .lngStation = CLng(-1)              '駅検索候補において駅を指定…今回は該当項目なしのため
                        .lngTrain = CLng(-1)                '路線検索候補において路線を指定…今回は該当項目なしのため
                        .lngAppearTrain = CLng(-1)          '最寄駅候補検索においてアピール路線を指定…今回は該当項目なしのため
                        .blnNewMode = CBool(False)          '新築候補作成の場合、または建築条反転あり…今回は該当項目なしのため
                        .blnKakakuMode = CBool(False)       '価格別コードを作成する場合、または会員のみ価格表示あり
                        .blnSearchMode = CBool(True)        '検索作成の場合、または会員のみ価格表示ありの場合
                        .blnSearchGrMode = CBool(IIf(CInt(row("グループ番号")) <> 0 = True, True, False))     'グループ番号ありの場合
                        '2014.01.08 デフォルト値をブランクとする
                        If IsDBNull(row("Description")) = True Then
                            .strDescription = ""
                        Else
                            .strDescription = CStr(row("Description"))
                        End If
                        If IsDBNull(row("Keywords")) = True Then
                            .strKeywords = ""
                        Else
                            .strKeywords = CStr(row("Keywords"))
                        End If

                    End With

                    ' MakeTblHtml and then PicLayoutMake produce the listing page from the same
                    ' rowsBukken and udt. Any rows appended by the UNION ALL step are passed too.
                    If Not blnHTMLZeroReg Then

                        'テーブル要素文字列作成************************************************************************
                        MakeTblHtml(udt, rowsBukken)

                        'レイアウト作成********************************************************************************
                        PicLayoutMake(rowsBukken, strHtmlName, "", HpColor(GetHPColorIndex(p_intMode, p_intKaiin)), udt)

                    End If

                    ' Example: strHtmlName "area_foo" for members gives
                    ' AppPath\B_Html\kaiin\area_foo-gl.html. The "-lc" variant passes True and is
                    ' written only when ConfirmPicMake accepts the colour setting's intPicMake for
                    ' MODE_LOCAL.
                    If gHp.intUseGoogleMap = 1 Then
                        'グーグル地図、地図に見る周辺も作成

                        If p_intKaiin = 0 Then
                            MakeGoogleMap(rowsBukken, VBAddBackslash(AppPath) & "B_Html\" & strHtmlName & "-gl.html", strHtmlName, udt, False, 4)
                        Else
                            MakeGoogleMap(rowsBukken, VBAddBackslash(AppPath) & "B_Html\kaiin\" & strHtmlName & "-gl.html", strHtmlName, udt, False, 4)
                        End If

                        If ConfirmPicMake(CInt(HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPicMake), PIC_LIST_TYPE.MODE_LOCAL) Then
                            If p_intKaiin = 0 Then
                                MakeGoogleMap(rowsBukken, VBAddBackslash(AppPath) & "B_Html\" & strHtmlName & "-lc.html", strHtmlName, udt, True, 4)
                            Else
                                MakeGoogleMap(rowsBukken, VBAddBackslash(AppPath) & "B_Html\kaiin\" & strHtmlName & "-lc.html", strHtmlName, udt, True, 4)
                            End If
                        End If
                    End If

                End If

                ' The query table is released only after the pages are generated, because
                ' rowsBukken points into it. It is non-Nothing only when the SQL path ran.
                If Not dtNoBukken Is Nothing Then
                    dtNoBukken.Clear()
                    dtNoBukken.Dispose()
                    dtNoBukken = Nothing
                End If

            Next
            '***********************************************************************************************************************************

            Dim strGr As String
            strGr = String.Empty
            ' Grouped entries are rendered once, after all rows. Their HTML is appended at the end
            ' even when no table block is emitted.
            If lstSrchGr.Count > 0 Then
                strGr = MakeSrchGr(lstSrchGr)
            End If

            ' The table is emitted only when at least one ungrouped HP表示 row had matches.
            If blnGrmFlg = True And strLabelGrm <> "" Then
                sbContents.AppendLine("      <div class=""area-block"">")
                sbContents.AppendLine("        <h3><a name=""Search"" id=""Search"">" & gHp.strSearchName & CStr(IIf(p_intKaiin = 0, "", "（会員用）")) & "</a></h3>")
                sbContents.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""toku-table"" summary=""" & gHp.strSearchName & """>")
                sbContents.AppendLine("          <tbody>")
                sbContents.AppendLine(strLabelGrm)
                ' An odd count leaves the last <tr> open. A blank tokueven cell pads it and the
                ' row is closed. Example: intGrmi 3 gets one filler cell.
                Select Case intGrmi Mod 2
                    Case 1
                        sbContents.AppendLine("            " & "<td colspan=""1"" class=""tokueven"">　</td>")
                        sbContents.AppendLine("          " & "</tr>")
                End Select
                sbContents.AppendLine("          " & "</tbody>")
                sbContents.AppendLine("        " & "</table>")
                sbContents.AppendLine("      " & "</div>")
                sbContents.AppendLine("      <div class=""area-block-footer"">" & "<a href=""#IchiTop"">▲ページトップ</a></div>")
            End If

            sbContents.AppendLine(strGr)

        Catch ex As Exception
            LogWrite("システムエラー", MessageType.Err, ex)
        End Try

        ' When no row matched, strSrchList is not assigned and keeps whatever value it held before
        ' this call.
        If blnGrmFlg = True Then
            strSrchList = sbContents.ToString
        End If

    End Sub

    '--------------------------------------------------------------------------------
    '機能：フィールド名の存在チェック
    '
    '引数：strFieldName     : 物件テーブルのフィールド名
    '
    '戻値：True             : 存在する
    '　　：False            : 存在しない
    '--------------------------------------------------------------------------------
    Private Function ConfirmField(ByVal strFieldName As String) As Boolean
        ' An empty name returns False without scanning the columns.
        If strFieldName = "" Then
            ConfirmField = False
        Else
            ConfirmField = False
            ' Linear scan over DtBukken's columns that stops at the first exact ColumnName match.
            For i As Integer = 0 To DtBukken.Columns.Count - 1
                If strFieldName = DtBukken.Columns(i).ColumnName Then
                    ConfirmField = True
                    Exit For
                End If
            Next
        End If
    End Function

End Class
