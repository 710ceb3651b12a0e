' Builds the plain-HTML pages of a mobile site in AppPath\B_Html\i\ and writes every file as
' Shift_JIS. phMakeSearch runs each saved search in DtSrch against the database for the visible
' property categories and leaves its link list in strPhSrchList. phMakeEkiList walks uTrain, lists
' each rail line and splits the list into bukken_N.html pages of five lines, leaving the first
' chunk in strPhEnsenEki. phMakeNewList counts recently registered properties per category in
' DtBukken and leaves its fragment in strPhNewList. phTopHtml is the only method here that creates
' the B_Html\i folder; per-item pages are delegated to phMakeTblHtml, phMakeTblSearch and
' FuncEnsenPageMake, and all methods read their switches and texts from gHp.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Text

Partial Public Class cLists

    '検索HP関連

    Private Sub phMakeSearch()

        ' drArr_k holds the saved-search rows of the residential categories (物件種別 0 to 2) and
        ' drArr_j those of the business categories (3 and 4), both ordered by category and then
        ' 並び順.
        Dim drArr_k() As DataRow = Nothing
        Dim drArr_j() As DataRow = Nothing

        Dim sData As New StringBuilder
        Dim strSQL As String = String.Empty     '検索SQLの条件部
        Dim fromSQL As String = String.Empty    '実行用SQL文
        Dim strWhere As String = String.Empty
        Dim wStartPos As Integer
        Dim strTables As String = String.Empty

        Dim IchiranObject As Boolean

        Dim intLoop As Integer
        Dim lngLoop As Integer
        Dim TmpFileName As String = String.Empty
        Dim TmpFileFullPath As String = String.Empty  '  ADD 2019/06/19
        Dim kyojuIcni As Boolean '  ADD 2019/08/01 居住用一覧
        Dim jigyoIchi As Boolean '  ADD 2019/08/01 事業用一覧

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '検索の出力===============================================================
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim TorokuListFlag_k As Boolean = False
        Dim TorokuListFlag_j As Boolean = False

        strWhere = String.Empty

        ''''''''''''''''''居住用が出力するかをチェックする
        If gHp.blnVisible_k Then
            strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "物件種別=0"
        End If

        If gHp.blnVisible_m Then
            strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "物件種別=1"
        End If

        If gHp.blnVisible_t Then
            strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "物件種別=2"
        End If

        strWhere = strWhere & IIf(strWhere = "", "", ") ")       '2011.07 変更
        drArr_k = DtSrch.Select(strWhere, "物件種別 ASC, 並び順 ASC")
        If drArr_k.Count > 0 Then
            TorokuListFlag_k = True
        End If

        strWhere = String.Empty

        ''''''''''''''''''事業用が出力するかをチェックする
        If gHp.blnVisible_z Then
            strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "物件種別=3"
        End If

        If gHp.blnVisible_i Then
            strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "物件種別=4"
        End If

        strWhere = strWhere & IIf(strWhere = "", "", ") ")
        drArr_j = DtSrch.Select(strWhere, "物件種別 ASC, 並び順 ASC")
        If drArr_j.Count > 0 Then
            TorokuListFlag_j = True
        End If

        ' With no rows in either group the method returns here, and strPhSrchList keeps whatever
        ' it held before, because it is only assigned at the end.
        If (TorokuListFlag_k = False And TorokuListFlag_j = False) Then
            Exit Sub
        End If
        sData.AppendLine("    <br>")
        sData.AppendLine("    <hr color=""#00ff00"">")
        sData.AppendLine("    <div align=""left"">" & gHp.strSearchName & "</div>")
        sData.AppendLine("    <br>")

        '  UPD 2019/08/01 居住用一覧　Start  ---------------------------------------------
        If gHp.blnVisible_k = True Or gHp.blnVisible_m = True Or gHp.blnVisible_t = True Then
            kyojuIcni = True
        End If

        If gHp.blnVisible_z = True Or gHp.blnVisible_i = True Then
            jigyoIchi = True
        End If
        ' UPD 2019/08/01 居住用一覧　End ------------------------------------------------

        '居住用・事業用の表示＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        For intLoop = 0 To 1

            If intLoop = 0 Then

                strWhere = ""  'ADD 2019/05/09

                If gHp.blnVisible_k Then
                    strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "種別=0"
                End If

                If gHp.blnVisible_m Then
                    strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "種別=1"
                End If

                If gHp.blnVisible_t Then
                    strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "種別=2"
                End If

                ' The group heading is written only when at least one of its categories is
                ' visible.
                If strWhere <> "" Then       ' 居住用 UPD 2019/05/09

                    sData.AppendLine("    <div align=""left"">■■■ " &
                                                  "居住用" &
                                                  " ■■■</div>")

                End If

                strWhere = strWhere & IIf(strWhere = "", "", ")")

            Else

                strWhere = ""  ' ADD 2019/08/01

                If gHp.blnVisible_z Then
                    strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "種別=3"
                End If

                If gHp.blnVisible_i Then
                    strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & "種別=4"
                End If

                If strWhere <> "" Then  ' 事業用 UPD 2019/05/09

                    sData.AppendLine("    <br>")
                    sData.AppendLine("    <div align=""left"">■■■ " &
                                                  "事業用" &
                                                  " ■■■</div>")
                End If

                strWhere = strWhere & IIf(strWhere = "", "", ")")

            End If

            ' ''''組合せ作成
            IchiranObject = False
            ' drArr starts as drArr_j, and the Select Case below replaces it with the array of the
            ' current pass.
            Dim drArr() As DataRow = drArr_j

            Select Case intLoop
                Case 0
                    IchiranObject = TorokuListFlag_k
                    drArr = drArr_k
                Case 1
                    IchiranObject = TorokuListFlag_j
                    drArr = drArr_j
            End Select

            ' A group is skipped when none of its categories is visible or it has no saved-search
            ' rows.
            If strWhere <> "" And IchiranObject Then   ' UPD 2019/08/01

                For lngLoop = 0 To drArr.Count - 1

                    ' The page name is the row's ファイル名 plus ".html", with line breaks removed by
                    ' DeleteCrlf. It is both the link target and the file written in B_Html\i\.
                    TmpFileName = drArr(lngLoop).Item("ファイル名") & ".html"    ' 2019/12/04 ファイル名変更
                    TmpFileName = DeleteCrlf(TmpFileName, True)
                    TmpFileFullPath = VBAddBackslash(AppPath) & "B_Html\i\" & TmpFileName

                    '  ADD 2019/11/19 検索SQLから条件部を取り出す
                    If InStr(drArr(lngLoop).Item("検索SQL"), "WHERE") > 0 Then
                        ' InStr is 1-based and case-sensitive here, so only an upper-case "WHERE"
                        ' is found. For "X WHERE a=1" (length 11), W is at 3, wStartPos is 8 (the
                        ' space), and Mid(…, 9, 3) yields "a=1". That tail is passed through
                        ' SearchSQLConv.
                        wStartPos = InStr(drArr(lngLoop).Item("検索SQL"), "WHERE") + 5
                        strSQL = SearchSQLConv(Mid(drArr(lngLoop).Item("検索SQL"), wStartPos + 1, _
                                                        Len(drArr(lngLoop).Item("検索SQL")) - wStartPos))
                    Else
                        strSQL = String.Empty
                    End If

                    ' The agent views are joined only when the condition refers to 業者名. Otherwise
                    ' the plain property table is enough.
                    If InStr(1, strSQL, "業者名") = 0 Then
                        strTables = "B_取扱物件 "
                    Else
                        '2012.05.05 元付 客付最適化
                        strTables = "((B_取扱物件 left outer join Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No) left outer join Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No)"
                        '2012.05.05 元付 客付最適化 End

                    End If

                    ' chkJoinTbl receives the condition, the sort order of the current group and
                    ' the current table expression, and its result replaces strTables.
                    strTables = chkJoinTbl(strSQL, IIf(intLoop = 0, p_SortOrderK3, p_SortOrderJ3), strTables)

                    ' Example with k and m visible: "SELECT * FROM B_取扱物件  WHERE a=1 AND (種別=0 OR
                    ' 種別=1) AND 物件分類<>3 AND 公開オプション=0 AND HP公開=True ORDER BY " plus the group's
                    ' sort order. With no saved condition, the category filter follows WHERE
                    ' directly.
                    fromSQL = "SELECT * FROM " & strTables & " WHERE " & IIf(strSQL = "", "", strSQL & " AND ") & strWhere & " AND 物件分類<>3 AND 公開オプション=0 AND HP公開=True ORDER BY " & IIf(intLoop = 0, p_SortOrderK3, p_SortOrderJ3)

                    '2011.04.16 貸店舗と貸事務所が分離表示
                    If InStr(1, drArr(lngLoop).Item("検索SQL") & "", "_取扱物件", vbTextCompare) > 0 Then
                    Else
                        ' When the saved SQL does not mention _取扱物件 (compared case-insensitively),
                        ' every occurrence in fromSQL, including the join, is switched to the
                        ' _不要物件 table.
                        fromSQL = Replace(fromSQL, "_取扱物件", "_不要物件")
                    End If

                    Dim cn As Data.OleDb.OleDbConnection = Nothing

                    ' A connection is opened for each saved search and closed right after its
                    ' query, before the rows are used.
                    cn = OpenDB(False)

                    Dim dtb As DataTable = GetDataFromSql(cn, fromSQL)
                    CloseDB(cn)

                    '--------------------------------
                    ' Recordを表示する
                    '--------------------------------
                    Dim drArrRec() As DataRow = Nothing
                    If dtb Is Nothing Then
                    Else
                        drArrRec = dtb.Select("")
                    End If

                    If dtb IsNot Nothing AndAlso drArrRec.Count > 0 Then

                        ' The link line with the hit count appears only for searches marked HP表示
                        ' when their group is visible. The result page itself is built in either
                        ' case.
                        If CBool(drArr(lngLoop).Item("HP表示")) And _
                           ((intLoop = 0 And kyojuIcni = True) Or (intLoop = 1 And jigyoIchi = True)) Then

                            sData.AppendLine("    <div align=""left"">" &
                                          "<a href=""" & TmpFileName & """ target=""_self"">" _
                                                  & drArr(lngLoop).Item("表示名") & "</a>" & "（" & _
                                                 drArrRec.Count & "件）</div>")              '2017/05/24

                        End If

                        ' The page title is 表示名 plus "情報" when the name already ends in 物件,
                        ' otherwise plus "物件情報". For example, "新築物件" becomes "新築物件情報" and "マンション"
                        ' becomes "マンション物件情報".
                        phMakeTblHtml(drArr(lngLoop).Item("表示名") & IIf(Right(drArr(lngLoop).Item("表示名"), 2) = "物件", "情報", "物件情報"),
                                                  drArrRec, CBool(drArr(lngLoop).Item("HP表示")), TmpFileName, "", True)
                    Else

                        ' With no hits or no table, phMakeTblSearch still gets a page built, from
                        ' the search's 物件種別 instead of from rows.
                        phMakeTblSearch(drArr(lngLoop).Item("表示名") & IIf(Right(drArr(lngLoop).Item("表示名"), 2) = "物件", "情報", "物件情報"), _
                                                     CInt(drArr(lngLoop).Item("物件種別")), CBool(drArr(lngLoop).Item("HP表示")), _
                                                     TmpFileName, "", True)

                    End If

                Next

            End If

        Next        'intLoop
        '検索の出力===============================================================

        '2017/06/20 page counterのための文字列 >>>
        strPhSrchList = sData.ToString()
        '2017/06/20 page counterのための文字列 <<<

    End Sub

    '=========================================================================
    '= ※　検索:沿線・駅別アドレス作成・一覧作成
    '=========================================================================
    Private Sub phMakeEkiList()

        '携帯-沿線・駅htmlファイル作成===================================================
        Dim sData As New StringBuilder
        Dim EnsenKey_k As HP_CATEGORY_COLOR_CLASS
        Dim Idx As Integer
        Dim cFile As Boolean
        Dim wFileName As String
        ' wFilePath stays empty until the first page break. After that it names the bukken_N.html
        ' page whose body is being collected in sData.
        Dim wFilePath As String = String.Empty      '一覧ページのファイルパス
        Dim wEkiFilePath As String                  '沿線ページのファイルパス
        ' regCnt counts shown lines since the last page break, and cnt counts the bukken_N pages
        ' started so far.
        Dim regCnt As Long                   ' add 2012/03/13
        Dim wCnt As Long                   ' add 2012/03/13
        Dim strBackFileName As String = String.Empty     ' ADD 2012/03/21
        Dim strNextFileName As String = String.Empty     ' ADD 2012/03/21
        Dim cnt As Long                   ' ADD 2012/03/21

        Dim lngLoop As Integer '2020/08/20

        'HPカテゴリーカラー変更関連
        EnsenKey_k = HpColor(GetHPColorIndex(0, 0))

        regCnt = 0              ' add 2012/03/13
        wCnt = 0                ' add 2012/03/13

        strBackFileName = String.Empty          ' add 2012/09/13
        strNextFileName = String.Empty          ' add 2012/09/13
        cnt = 0
        Idx = 0
        For lngLoop = 0 To uTrain.Count - 1

            With uTrain(lngLoop)

                '沿線に設定されている項目が掲載中の物件にあれば表示するチェック========
                cFile = Func_TrainChk(.lngNo)

                '駅データが１件以上の時は実行================
                If cCommon.SafeArrayGetDim(.uStation) <> 0 Then

                    ''''fileの作成========================================
                    wFileName = "e" & .lngNo & ".html"
                    wEkiFilePath = VBAddBackslash(AppPath) & "B_Html\i\" & wFileName

                    Dim strWhere As String

                    ' A property matches when any of its three line slots holds this line number
                    ' with a station number of 0 or more.
                    strWhere = "((沿線番号=" & .lngNo & " AND 駅番号>=0) OR " &
                                      "(沿線番号2=" & .lngNo & " AND 駅番号2>=0) OR " &
                                      "(沿線番号3=" & .lngNo & " AND 駅番号3>=0))"

                    Dim drArr_k() As DataRow = DtBukken.Select("公開オプション=0 AND 物件分類<>3 AND " & strWhere, "価格,物件番号")
                    '調査の結果 0件　なら、一覧には表示しない。

                    If cFile Then
                        ' regCnt grows for every shown line, including lines with no matching
                        ' property, so unlinked lines count toward the five per page.
                        regCnt = regCnt + 1     ' add 2012/03/13
                    End If

                    ''スキップのチェック==================================

                    If drArr_k.Count > 0 Then
                        ''スキップでないとき==================================
                        If cFile Then
                            'UPD 2014.11.01
                            sData.AppendLine("    <div align=""left"">" & "<a href=" & """" & _
                                                   wFileName & """" & ">" & .strName & _
                                                   "</a></div>")
                        End If
                    Else
                        wCnt = 0        ' add 2012/03/13
                        ' A line with no matching property is listed as plain text without a link.
                        If cFile Then
                            sData.AppendLine("    <div align=""left"">" &
                                              .strName & "</div>")
                        End If
                    End If

                    ' The station page e<lngNo>.html is produced for every line with stations,
                    ' with cFile passed along.
                    FuncEnsenPageMake(wEkiFilePath, uTrain(lngLoop), wFileName, UpDateDay, cFile)        ' UPD 2010.10

                    ' Every fifth counted line ends a page. strBackFileName is the following page,
                    ' labelled 次の一覧へ, and strNextFileName is the preceding one, labelled 前の一覧へ.
                    ' With cnt=2 they are bukken_3.html and bukken_1.html; with cnt=1 the
                    ' preceding page is FILE_ICHIRAN.
                    If regCnt = 5 Then        ' CHG 2012/03/13 Start
                        regCnt = 0
                        strBackFileName = "bukken_" & (cnt + 1) & ".html"
                        If (cnt - 1) = 0 Then
                            strNextFileName = FILE_ICHIRAN
                        Else
                            strNextFileName = "bukken_" & (cnt - 1) & ".html"
                        End If
                        ' No break is made after the last line, so the final page never gets a
                        ' link to a page that will not exist.
                        If (lngLoop + 1) < uTrain.Count Then
                            sData.AppendLine("    <br>")
                            ' The first chunk (cnt=0) has no preceding page, so only the top and
                            ' next links are written.
                            If cnt = 0 Then
                                sData.AppendLine("    <div align=""left"">" & "<a href=""bukken.html"">" & "物件一覧Topへ" & "</a></div>")
                                sData.AppendLine("    <div align=""left"">" & "<a href=""" & strBackFileName & """>" & "次の一覧へ" & "</a></div>")

                            ElseIf cnt >= 1 Then
                                sData.AppendLine("    <div align=""left"">" & "<a href=""bukken.html"">" & "物件一覧Topへ" & "</a></div>")
                                sData.AppendLine("    <div align=""left"">" & "<a href=""" & strBackFileName & """>" & "次の一覧へ" & "</a></div>")
                                sData.AppendLine("    <div align=""left"">" & "<a href=""" & strNextFileName & """>" & "前の一覧へ" & "</a></div>")
                            End If
                            sData.AppendLine("    <br>")

                            If String.IsNullOrEmpty(strPhEnsenEki) Then
                                strPhEnsenEki = sData.ToString
                                sData.Clear()
                            Else
                                sData.AppendLine(CompanyInfo(AddTag(-1, 0, 1, 0, 0)))
                                sData.AppendLine("    <br>")
                                sData.AppendLine("    <hr color=""#00ff00"">")
                                sData.AppendLine("    <br>")
                                sData.AppendLine(ReturnUpdateDay())
                                sData.AppendLine("</body>")
                                sData.AppendLine("</html>")

                                FileWrite(wFilePath, sData.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))

                                sData.Clear()
                            End If

                            regCnt = 0

                            '________________________
                            cnt = cnt + 1

                            ' A new page is opened with its head and heading. The lines that
                            ' follow are appended to it until the next break or the end of the
                            ' loop.
                            wFilePath = VBAddBackslash(AppPath) & "B_Html\i\bukken_" & cnt & ".html"
                            sData.AppendLine("<html>")
                            sData.AppendLine("<head>")
                            sData.AppendLine("<title>物件一覧</title>")
                            sData.AppendLine("<meta name=""keywords"" content=""" & gHp.strKeyWord & """>")
                            sData.AppendLine("<meta name=""description"" content=""" & gHp.strTitle & """>")
                            sData.AppendLine("</head>")
                            sData.AppendLine("<body>")
                            sData.AppendLine("    <br>")
                            sData.AppendLine("    <div align=""left"">物件一覧</div>")
                            sData.AppendLine("    <br>")
                            sData.AppendLine("    <div align=""left"">" & "<a href=""" & gHp.strPhTop & """>携帯トップページへ</a></div>")
                            sData.AppendLine("    <br>")
                            sData.AppendLine(AddTagMobile(0, 0, 0))
                            sData.AppendLine("    <br>")
                            sData.AppendLine("    <hr color=""#00ff00"">")
                            sData.AppendLine("    <div align=""left"">" & gHp.strTrainNm & "別物件情報" & "</div>")
                            sData.AppendLine("    <br>")

                        End If

                    End If                  ' CHG 2012/03/13 End
                End If
                Idx = Idx + 1
            End With

        Next

        ' If no break ever happened, the whole list becomes strPhEnsenEki. Otherwise, the page
        ' still open in sData is closed and written with only a top link and a preceding link.
        If String.IsNullOrEmpty(strPhEnsenEki) Then
            strPhEnsenEki = sData.ToString
        Else
            If Not String.IsNullOrEmpty(sData.ToString) Then
                If (cnt - 1) = 0 Then
                    strNextFileName = FILE_ICHIRAN
                Else
                    strNextFileName = "bukken_" & (cnt - 1) & ".html"
                End If
                sData.AppendLine("    <br>")
                sData.AppendLine("    <div align=""left"">" & "<a href=""bukken.html"">" & "物件一覧Topへ" & "</a></div>")
                sData.AppendLine("    <div align=""left"">" & "<a href=""" & strNextFileName & """>" & "前の一覧へ" & "</a></div>")

                sData.AppendLine("    <br>")
                sData.AppendLine("    <br>")

                sData.AppendLine(CompanyInfo(AddTag(-1, 0, 1, 0, 0)))
                sData.AppendLine("    <br>")
                sData.AppendLine("    <hr color=""#00ff00"">")
                sData.AppendLine("    <br>")
                sData.AppendLine(ReturnUpdateDay())
                sData.AppendLine("</body>")
                sData.AppendLine("</html>")

                FileWrite(wFilePath, sData.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))
            End If
        End If

    End Sub

    Private Sub phMakeNewList()
        Dim NewIcon As String = "new"
        Dim Kensu As Long
        Dim wFileName_k As String = String.Empty
        Dim wFilePath_k As String = String.Empty
        Dim CompName As String
        Dim bList As Boolean
        Dim wNewDay As String = String.Empty
        Dim toNewDay As String = String.Empty
        Dim FindMeisyo As String = String.Empty
        Dim sData As New StringBuilder

        CompName = "新着"

        If Func_NewBukkenChk() = True Then

            ' An en-US culture with a Gregorian calendar keeps the dates in yy/MM/dd whatever the
            ' machine's culture is.
            Dim ciEnUs As New Globalization.CultureInfo("en-US", True)
            ciEnUs.DateTimeFormat.Calendar = New Globalization.GregorianCalendar

            wNewDay = Now.ToString("yy/MM/dd", ciEnUs)
            ' The window spans intNewUpDate days including today. With intNewUpDate=7 on the 20th,
            ' it runs from the 14th to the 20th, both inclusive.
            toNewDay = Now.AddDays((gHp.intNewUpDate - 1) * -1).ToString("yy/MM/dd", ciEnUs)

            sData.AppendLine("    <hr color=""#00ff00"">")

            sData.AppendLine("    <div align=""left"">" & CompName & "物件情報" & "</div>")
            sData.AppendLine("    <br>")

            '居住用・事業用の表示＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
            Dim i As Integer     ' add 2019/11/08
            ' i is the category number used in the 種別 filter. Categories 0 to 2 take the
            ' residential sort order and 3 to 4 the business one.
            For i = 0 To 4

                bList = False
                Select Case i
                    Case 0
                        bList = gHp.blnVisible_k
                    Case 1
                        bList = gHp.blnVisible_m
                    Case 2
                        bList = gHp.blnVisible_t
                    Case 3
                        bList = gHp.blnVisible_z
                    Case 4
                        bList = gHp.blnVisible_i
                End Select

                '  ADD 2019/09/17 条件SQST記号セット（順番が、居住用・事業用）
                FindMeisyo = cCommon.SyubetuSymbolGet(i)

                'ADD 2019/08/01 新着物件ページに メニュー
                wFileName_k = NewIcon & FindMeisyo & ".html"
                ' Each category gets its own page, "new" plus the symbol from SyubetuSymbolGet, in
                ' B_Html\i\.
                wFilePath_k = VBAddBackslash(AppPath) & "B_Html\i\" & wFileName_k

                Dim sortSql_k As String         'Sort実行用SQL文
                Dim kensuSql_k As String         'Kensu実行用SQL文
                'UPD 2014.10.24

                If i < 3 Then
                    sortSql_k = p_SortOrderK2        '2011.02 変更
                Else
                    sortSql_k = p_SortOrderJ2        '2011.02 変更
                End If

                '  UPD 2019/09/11 条件式 物件分類⇒種別
                kensuSql_k = "物件分類<>3 AND 公開オプション=0 AND 種別=" & i & " AND 登録日>='" & toNewDay & "' AND 登録日<='" & wNewDay & "'"

                Dim drArr_k() As DataRow = DtBukken.Select(kensuSql_k, sortSql_k)

                If drArr_k.Count > 0 Then
                    Kensu = drArr_k.Count
                Else
                    Kensu = 0
                End If

                ' Rows are counted for every category, but a link and a page are produced only
                ' when there are hits and the category is visible.
                If Kensu > 0 And bList Then

                    sData.AppendLine("    <div align=""left"">" & "<a href=""" & wFileName_k & """>" _
                                          & strSyubetuM(i) & "</a>（" & Kensu & "件）</div>")              'UPD 2014.11.01

                    ' The title is 新着 plus the category name plus 情報 or 物件情報, by the same ending
                    ' rule as in phMakeSearch.
                    phMakeTblHtml(CompName & strSyubetuM(i) & IIf(Right(strSyubetuM(i), 2) = "物件", "情報", "物件情報"), _
                                                  drArr_k, bList, wFileName_k, "", True)

                Else
                    Kensu = 0
                End If

            Next
        End If

        ' The field is overwritten on every call, with an empty string when nothing qualified.
        strPhNewList = sData.ToString

    End Sub

    '=========================================================================
    '= ※　TOPページ作成
    '=========================================================================
    Private Sub phTopHtml()

        Dim sData As New StringBuilder
        Dim strfile As String

        '作成するフォルダの作成===============================
        If Dir(VBAddBackslash(AppPath) & "B_Html\i\", vbDirectory) = "" Then
            MkDir(VBAddBackslash(AppPath) & "B_Html\i\")
        End If

        '既存の同一htmlファイルの削除===============================
        strfile = VBAddBackslash(AppPath) & "B_Html\i\" & "top.html"
        ' Any existing top.html is deleted before the new one is written.
        If Dir(strfile, vbNormal) <> "" Then
            Kill(strfile)
        End If
        '出力データの作成とファイル出力===============================
        sData.AppendLine("<html>")
        sData.AppendLine("<head>")
        sData.AppendLine("<title>" & gHp.strCompany & "</title>")
        sData.AppendLine("<meta name=""keywords"" content=""" & gHp.strKeyWord & """>")
        sData.AppendLine("<meta name=""description"" content=""" & gHp.strTitle & """>")
        sData.AppendLine("</head>")
        sData.AppendLine("<body>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & gHp.strCompany & "</div><br>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "毎日更新" & "</div>")

        '2012.02.01 携帯TOPコメント追加 start
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "TOPICS!!" & "</div>")
        ' An empty topic comment still leaves an empty div, so the layout keeps two topic lines.
        sData.AppendLine("    <div align=""left"">" & IIf(gHp.strPhComents1 = "", "", "<font color=""#ff0000"">▼</font>" & gHp.strPhComents1) & "</div>")
        sData.AppendLine("    <div align=""left"">" & IIf(gHp.strPhComents2 = "", "", "<font color=""#ff0000"">▼</font>" & gHp.strPhComents2) & "</div>")

        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "<a href=""bukken.html"">物件一覧へ</a></div>")
        sData.AppendLine("    <br>")
        '2012.02.01 携帯TOPコメント追加 end

        sData.AppendLine("    <br>")
        sData.AppendLine("    <hr color=""#00ff00"">")
        sData.AppendLine("    <div align=""left"">" & "会社情報" & "</div>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "住所" & "</div>")
        sData.AppendLine("    <div align=""left"">" & gHp.strAddress & "</div>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "電話番号" & "</div>")
        ' The phone number is both the link text and a tel: link, so it can be dialled from the
        ' page.
        sData.AppendLine("    <div align=""left"">" & "<a href=""tel:" & gHp.strPrTel & """>" & gHp.strPrTel & "</a></div>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "ファックス" & "</div>")
        sData.AppendLine("    <div align=""left"">" & gHp.strFax & "</div>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "<a href=""mailto:" & gHp.strEMail & """>" & "お問い合わせ" & "</a></div>")
        sData.AppendLine("    <br>")
        sData.AppendLine("    <div align=""left"">" & "<a href=""" & gHp.strURL & """>" & "PC用URL" & "</a></div>")
        sData.AppendLine("    <br>")
        sData.AppendLine("</body>")
        sData.AppendLine("</html>")

        ' top.html uses Shift_JIS like the other pages of this site.
        FileWrite(strfile, sData.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))

    End Sub
End Class
