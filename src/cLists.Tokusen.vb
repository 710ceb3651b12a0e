' Builds the featured (特選) list block of the listing HTML and, for each featured entry, its
' property table page, picture layout and map pages. MakeTokuList first calls TokuBukCnt, which
' runs a lighter query under the same visibility and category conditions, to decide whether a
' heading and table are written at all. It then walks the entries of cProperty.DtTokusen for the
' current mode in 表示順番 order and queries both B_取扱物件 and B_不要物件 for each entry. It writes link
' cells two per row into a StringBuilder whose text ends up in strTokuList. Both methods pass each
' entry's one-based position to GetFindTokusenSQL, so their entry order must match.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Text

Partial Public Class cLists

    '特選リストタグを作る
    Private Sub MakeTokuList()

        ' Featured entries for the current 切替フラグ mode; each row supplies ファイル名, 特選名称 and HP表示.
        Dim dRow() As DataRow

        Dim strFolder As String = String.Empty
        Dim strEvery As String = String.Empty
        Dim strWhere As String = String.Empty
        Dim strIch As String = String.Empty '町名からの住所
        Dim typ As cDefine.HP_CATEGORY_COLOR_CLASS
        Dim haichi As String = String.Empty '表示場所

        Dim fWhere As String = String.Empty
        ' Counts only entries whose link cell is written, so odd/even column placement skips
        ' hidden or empty entries.
        Dim intCount As Integer '連番初期化
        Dim strOrder As String = String.Empty

        Dim lngIchi As Integer
        Dim i As System.Text.StringBuilder
        Dim fromTbl As String = String.Empty
        Dim oddeven As Integer
        Dim bukkencount As Long
        Dim fileitem As String = String.Empty

        ' True means no pages are generated for the current entry; reset at the top of each
        ' iteration.
        Dim listhtmlflg As Boolean

        Dim cBU As OleDbConnection

        Dim drBukk() As DataRow
        Dim dtView As DataTable

        Dim topHtml As cDefine.CLASS_MAKE_HP_TABLE
        Dim addSQL As String

        strEvery = System.String.Empty
        strFolder = System.String.Empty

        ' Passed to WhereBunrui together with the mode; when it is True afterwards, MakeTblHtml
        ' and PicLayoutMake are skipped for every entry while map pages may still be written.
        Dim flg As Boolean = False 'リスト作成スキップフラグ

        '物件条件
        strWhere = WhereBunrui(p_intMode, flg)

        ' i 指定
        i = New System.Text.StringBuilder

        ' Color/category settings for the current mode and member flag; intRough, intMailToRough
        ' and strSyuSortItem shape every query below.
        typ = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))

        '特選リストがない場合は此処で終了
        If cProperty.DtTokusen Is Nothing Then
            strTokuList = String.Empty
            Exit Sub
        End If
        '物件リストがない場合は此処で終了
        If cProperty.DtBukken Is Nothing Then
            strTokuList = String.Empty
            Exit Sub
        End If

        ' An empty category condition would leave a dangling AND in the SQL, so the list is
        ' abandoned instead.
        If System.String.IsNullOrEmpty(strWhere) Then
            strTokuList = String.Empty
            Exit Sub
        End If

        Dim sql As String
        '特選のタイトル見出しが出力可能な物件が存在するか
        Dim blnTokuExist As Boolean = TokuBukCnt()

        ' TokuBukCnt only checks entries with HP表示 set, so the heading appears only when at least
        ' one visible entry has matching properties.
        If blnTokuExist = True Then
            '特選見出しの作成
            i.AppendLine("      <div class=""area-block"">")

            i.AppendLine("        <h3><a name=""" & cProperty.gHp.strTokuID & """ id=""" & cProperty.gHp.strTokuID & """>" & _
                         cProperty.gHp.strTokuName & IIf(p_intKaiin = 0, "", "（会員用）") & "</a></h3>")
            i.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""toku-table"" summary=""" & cProperty.gHp.strTokuName & """>")
            i.AppendLine("          <tbody>")

        End If

        'B-Htmlフォルダを含むパスの作成
        dRow = cProperty.DtTokusen.Select("切替フラグ=" & p_intMode, "表示順番 ASC")

        ' Any heading already appended to i is discarded here, because strTokuList is emptied and
        ' i is not read again.
        If dRow.Count < 1 Then
            strTokuList = String.Empty
            Exit Sub
        End If
        lngIchi = 0

        haichi = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" '物件一覧場所

        For Each dR As System.Data.DataRow In dRow

            listhtmlflg = False

            ' ファイル名 with line breaks removed names both the HTML file and the folder path used for
            ' this entry.
            fileitem = cCommon.DeleteCrlf(dR("ファイル名"), True)

            ' Mode 0 adds the area_ prefix, e.g. ファイル名 abc gives area_abc and a link to
            ' area_abc.html; mode 1 uses abc unchanged.
            Select Case p_intMakeMode
                Case 0
                    strFolder = "area_" & fileitem
                Case 1
                    strFolder = fileitem
            End Select

            ' GetFindTokusenSQL takes the one-based position, matching the counter TokuBukCnt
            ' increments before its own call.
            fWhere = Me.GetFindTokusenSQL(lngIchi + 1)

            strOrder = String.Empty

            '項目リストの作成
            GetPreviewItem(strEvery, strOrder, 0, lngIchi)

            ' The converted field list becomes the SELECT column list of both halves of the UNION.
            strEvery = FuncChangeFields(strEvery)

            ' Public pages go directly under B_Html; member pages (else branch) go under
            ' B_Html\kaiin and widen the 公開オプション filter.
            If p_intKaiin = 0 Then
                'PC パス設定
                strIch = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & strFolder

                If typ.intRough = 1 Then
                    If typ.intMailToRough = 1 Then
                        '一般非公開用に会員限定物件と一般公開物件を表示
                        fromTbl = "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=3)"
                    Else
                        '一般用に会員限定物件も表示
                        fromTbl = "(公開オプション=0 OR 公開オプション=3)"
                    End If
                Else
                    '一般公開
                    fromTbl = "公開オプション=0"
                End If

                ' Each property is left-joined to its 緯度経度マスタ row so the map pages get
                ' coordinates; ,緯度経度マスタ.* is always appended to the select list.
                addSQL = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "

                ' Mode 0 sorts by p_SortOrderK2 and any other mode by p_SortOrderJ2; chkJoinTbl
                ' receives the column list and sort order and its result replaces addSQL.
                If p_intMode = 0 Then
                    addSQL = chkJoinTbl(strEvery, p_SortOrderK2, addSQL)
                    ' The second UNION ALL half reruns the query on B_不要物件 by renaming every _取扱物件
                    ' in the FROM clause, including the join key, and drops 物件分類=3 rows;
                    ' strSyuSortItem is added with a leading comma only when non-empty.
                    sql = "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & addSQL & "WHERE " & _
                            fromTbl & " AND HP公開=True AND " & strWhere & " AND " & fWhere & _
                            " UNION ALL " & _
                            "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & Replace(addSQL, "_取扱物件", "_不要物件", 1, -1, vbBinaryCompare) & _
                            "WHERE 物件分類<>3 AND " & _
                            fromTbl & " AND HP公開=True AND " & strWhere & " AND " & fWhere & _
                            " ORDER BY " & p_SortOrderK2
                Else
                    addSQL = chkJoinTbl(strEvery, p_SortOrderJ2, addSQL)
                    sql = "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & addSQL & "WHERE " & _
                             fromTbl & " AND HP公開=True AND " & strWhere & " AND " & fWhere & _
                             " UNION ALL " & _
                             "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & Replace(addSQL, "_取扱物件", "_不要物件", 1, -1, vbBinaryCompare) & _
                             "WHERE 物件分類<>3 AND " & _
                             fromTbl & " AND HP公開=True AND " & strWhere & " AND " & fWhere & _
                             " ORDER BY " & p_SortOrderJ2
                End If

            Else
                'PC パス設定
                strIch = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & _
                    cCommon.VBAddBackslash("kaiin") & strFolder
                ' With intKaiinOnly=1 the code 0 is dropped, e.g. intRough=0 gives 公開オプション=2
                ' instead of (公開オプション=0 OR 公開オプション=2).
                If typ.intRough = 1 Then
                    If typ.intMailToRough = 1 Then
                        '一般非公開用に会員限定物件と一般公開物件を表示
                        fromTbl = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)")
                    Else
                        '一般用に会員限定物件も表示
                        fromTbl = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=2 OR 公開オプション=3)")
                    End If
                Else
                    '一般公開
                    fromTbl = IIf(cProperty.gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)")
                End If
                addSQL = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "

                If p_intMode = 0 Then
                    addSQL = chkJoinTbl(strEvery, p_SortOrderK2, addSQL)
                    sql = "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & addSQL & "WHERE " & _
                         fromTbl & "AND " & strWhere & " AND HP公開=True AND " & fWhere & _
                         " UNION ALL " & _
                         "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & Replace(addSQL, "_取扱物件", "_不要物件", 1, -1, vbBinaryCompare) & _
                         "WHERE 物件分類<>3 AND " & _
                         fromTbl & "AND " & strWhere & " AND HP公開=True AND " & fWhere & _
                         " ORDER BY " & p_SortOrderK2
                Else
                    addSQL = chkJoinTbl(strEvery, p_SortOrderJ2, addSQL)
                    sql = "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & addSQL & "WHERE " & _
                         fromTbl & "AND " & strWhere & " AND HP公開=True AND " & fWhere & _
                         " UNION ALL " & _
                         "SELECT " & strEvery & IIf(typ.strSyuSortItem = "", "", "," & typ.strSyuSortItem) & ",緯度経度マスタ.* FROM " & Replace(addSQL, "_取扱物件", "_不要物件", 1, -1, vbBinaryCompare) & _
                         "WHERE 物件分類<>3 AND " & _
                         fromTbl & "AND " & strWhere & " AND HP公開=True AND " & fWhere & _
                         " ORDER BY " & p_SortOrderJ2
                End If
            End If

            ' A connection is opened and closed for each entry; a Nothing result is handled below
            ' like an empty one.
            cBU = Nothing
            cBU = cDBAccess.OpenDB(False)
            dtView = cDBAccess.GetDataFromSql(cBU, sql)
            cDBAccess.CloseDB(cBU)

            drBukk = Nothing
            If Not (dtView Is Nothing) Then
                ' Select with an empty filter copies every row into the array that is passed to
                ' the page builders.
                drBukk = dtView.Select("")

                If drBukk.Count > 0 Then

                    bukkencount = drBukk.Count

                    ' HP表示 decides only whether a link cell is written; pages for a hidden entry
                    ' are still built unless intListNoMake is 1.
                    If CBool(dR("HP表示")) Then
                        intCount = intCount + 1
                        ' Cells alternate: odd counts open a <tr> with a tokuodd cell, even counts
                        ' add a tokueven cell and close the row, giving two links per row; e.g.
                        ' the third visible entry opens a new row.
                        oddeven = intCount Mod 2
                        Select Case oddeven
                            Case 0
                                i.AppendLine("            <td class=""tokueven"" colspan=""1""><a href=""" & _
                                        strFolder & ".html"" target=""_self"" title=""" & CStr(dR("特選名称")) & """>" & _
                                        CStr(dR("特選名称")) & "</a> (" & CStr(bukkencount) & "件)</td>")
                                i.AppendLine("          </tr>")

                            Case 1
                                i.AppendLine("          <tr>")
                                i.AppendLine("            <td class=""tokuodd"" colspan=""1""><a href=""" & _
                                        strFolder & ".html"" target=""_self"" title=""" & CStr(dR("特選名称")) & """>" & _
                                        CStr(dR("特選名称")) & "</a> (" & CStr(bukkencount) & "件)</td>")

                        End Select
                    Else

                        ' Hidden entries report zero regardless of how many rows matched.
                        bukkencount = 0

                        If cProperty.gHp.intListNoMake = 1 Then listhtmlflg = True

                    End If
                Else
                    bukkencount = 0

                    ' A visible entry with no matching rows still gets its pages built, with
                    ' drBukk empty or Nothing.
                    If cProperty.gHp.intListNoMake = 1 And Not CBool(dR("HP表示")) Then
                        listhtmlflg = True
                    End If

                End If
            Else
                bukkencount = 0

                If cProperty.gHp.intListNoMake = 1 And Not CBool(dR("HP表示")) Then
                    listhtmlflg = True
                End If

            End If

            topHtml = New cDefine.CLASS_MAKE_HP_TABLE

            If listhtmlflg = False Then

                With topHtml

                    .strFileName = strIch
                    .strHtmlName = strFolder
                    .strHtmlName2 = strFolder
                    ' Title example: 新築物件 ends in 物件 and becomes 新築物件情報, while 駅近 becomes 駅近物件情報.
                    .strTitle = CStr(dR("特選名称")) & IIf(Microsoft.VisualBasic.Right(CStr(dR("特選名称")), 2) = "物件", "情報", "物件情報")
                    .strAreaName = "" '参照元の問題で変更2
                    ' Zero-based entry position offset by 5, e.g. the third entry gets 7.
                    .intSyuIndex = lngIchi + 5
                    .blnAppearMode = CBool(dR("HP表示"))

                    .intMakeMode = p_intMakeMode
                    .lngStation = -1
                    .lngTrain = -1
                    .lngAppearTrain = -1
                    .blnNewMode = False
                    .blnKakakuMode = False
                    .blnSearchMode = False
                    .blnSearchGrMode = False
                    .strDescription = ""
                    .strKeywords = ""

                End With

                If flg = False Then
                    Call MakeTblHtml(topHtml, drBukk)

                    PicLayoutMake(drBukk, strFolder, "", cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)), topHtml)
                End If

                ' With maps enabled a -gl.html page is always written, plus a -lc.html page when
                ' ConfirmPicMake accepts MODE_LOCAL for the current color settings; member pages
                ' go under kaiin.
                If cProperty.gHp.intUseGoogleMap = 1 Then
                    If p_intKaiin = 0 Then
                        MakeGoogleMap(drBukk, cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & strFolder & "-gl.html", _
                                      strFolder, topHtml, False, 3)
                    Else
                        '会員用
                        MakeGoogleMap(drBukk, cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strFolder & _
                                      "-gl.html", strFolder, topHtml, False, 3)
                    End If
                    If cCommon.ConfirmPicMake(cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then
                        If p_intKaiin = 0 Then
                            '一般用
                            '※2016/4/28 地図表示の場合の内部／外部表示指定を追加
                            MakeGoogleMap(drBukk, cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & strFolder & "-lc.html", _
                                          strFolder, topHtml, True, 3)
                        Else
                            '会員用
                            '※2016/4/28 地図表示の場合の内部／外部表示指定を追加
                            MakeGoogleMap(drBukk, cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strFolder & _
                                          "-lc.html", strFolder, topHtml, True, 3)
                        End If

                    End If
                End If
            End If

            topHtml = Nothing

            ' Advanced for every entry, shown or not, so positions stay aligned with
            ' GetPreviewItem and GetFindTokusenSQL.
            lngIchi = lngIchi + 1
        Next

        If blnTokuExist = True Then
            ' oddeven holds the parity of the last written cell; 1 means a row was left open, so a
            ' blank tokueven cell closes it, e.g. three visible entries leave oddeven=1.
            Select Case oddeven
                Case 1
                    i.AppendLine("            <td colspan=""1"" class=""tokueven"">　</td>")
                    i.AppendLine("          </tr>")

            End Select

            i.AppendLine("          </tbody>")
            i.AppendLine("        </table>")
            i.AppendLine("      </div>")
            i.AppendLine("      <div class=""area-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")


            ' strTokuList is assigned here only when the heading was written.
            strTokuList = i.ToString

        End If

    End Sub

    ''' <summary>
    ''' 特選物件の存在チェック
    ''' </summary>
    ''' <returns>True:表示する特選に掲載物件あり、False:なし</returns>
    ''' <remarks>MakeTokuListと同じ条件で、HP表示の特選ごとに物件を抽出する</remarks>
    Private Function TokuBukCnt() As Boolean

        ' Uses the same color settings and category condition as MakeTokuList so the heading
        ' decision matches what the listing will contain.
        Dim typ As cDefine.HP_CATEGORY_COLOR_CLASS = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
        Dim strWhere As String = WhereBunrui(p_intMode, False)
        Dim fromTbl As String
        Dim fWhere As String
        Dim sql As String
        Dim lngIchi As Integer = 0
        Dim cBU As OleDbConnection
        Dim dtView As DataTable

        '公開オプションの条件
        If p_intKaiin = 0 Then
            If typ.intRough = 1 Then
                fromTbl = IIf(typ.intMailToRough = 1, "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=3)")
            Else
                fromTbl = "公開オプション=0"
            End If
        Else
            If typ.intRough = 1 Then
                If typ.intMailToRough = 1 Then
                    fromTbl = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)")
                Else
                    fromTbl = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=2 OR 公開オプション=3)")
                End If
            Else
                fromTbl = IIf(cProperty.gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)")
            End If
        End If

        ' Iterates the same rows in the same order as MakeTokuList; lngIchi is incremented before
        ' the HP表示 check so hidden entries still take up a position.
        For Each dR As System.Data.DataRow In cProperty.DtTokusen.Select("切替フラグ=" & p_intMode, "表示順番 ASC")

            lngIchi = lngIchi + 1

            If CBool(dR("HP表示")) Then
                fWhere = Me.GetFindTokusenSQL(lngIchi)
                ' Only 物件番号 is fetched, with no join or sort, since only whether any row exists
                ' matters.
                sql = "SELECT 物件番号 FROM B_取扱物件 WHERE " & fromTbl & " AND HP公開=True AND " & strWhere & " AND " & fWhere & _
                      " UNION ALL " & _
                      "SELECT 物件番号 FROM B_不要物件 WHERE 物件分類<>3 AND " & fromTbl & " AND HP公開=True AND " & strWhere & " AND " & fWhere

                cBU = cDBAccess.OpenDB(False)
                dtView = cDBAccess.GetDataFromSql(cBU, sql)
                cDBAccess.CloseDB(cBU)

                ' Returns at the first visible entry with a match, and AndAlso keeps a Nothing
                ' result from being read; False follows when no entry qualifies.
                If Not (dtView Is Nothing) AndAlso dtView.Rows.Count > 0 Then Return True
            End If
        Next

        Return False

    End Function

End Class
