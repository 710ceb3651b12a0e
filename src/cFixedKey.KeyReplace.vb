' Resolves the placeholder keys embedded in a text and substitutes their values, as part of the
' cFixedKey class. ReplaceKeyTou is the entry point and works in a fixed order. It first swaps
' built-in keys for company settings, today's date and property counts. Next it resolves each free
' key in _matchKey through GetFixedKeyMast, and then passes any keys still present to
' GetTouFieldData. GetFixedKeyMast uses the fixed-key table's mode column to choose how to read a
' definition: as SQL whose row count is the value, as a full-width arithmetic expression evaluated
' by GetUseFixedKeyData, or as a template expanded by a nested cFixedKey. Results are stored on
' cProperty (count strings, _keyCollection, _userKeys), so later lookups reuse them.
Imports System.Data.OleDb

Partial Public Class cFixedKey : Implements IDisposable

#Region "--- メンバー定数 ---"

#End Region

#Region "--- プロパティー ---"

#End Region

#Region "--- 検索・置換キー情報を取得 ---"

    ''' <summary>
    ''' 固定キーを物件マスターからの物件数に変換
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFixedKeyMast(ByRef strKey As String, Optional ByVal blnPrevInstance As Boolean = False) As String
        ' Stays empty when the mode matches none of the three cases, and ReplaceKeyTou then leaves
        ' the key in the text untouched.
        Dim strRetTxt As String = String.Empty
        Dim tmpRows() As DataRow
        Dim i As Integer
        Try
            If cProperty.DtFixedKey IsNot Nothing Then
                If cProperty.DtFixedKey.Rows.Count > 0 Then
                    ' The key is pasted into the filter as a quoted literal; if the table holds
                    ' the same key more than once, only the first matching row is used.
                    tmpRows = cProperty.DtFixedKey.Select("固定キー='" & strKey & "'")
                    If tmpRows IsNot Nothing AndAlso tmpRows.Length > 0 Then
                        With tmpRows(0)
                            ' The mode decides how the definition column is read: as SQL to count,
                            ' as an expression to evaluate, or as template text to expand.
                            Select Case CInt(.Item("モード"))
                                '===== [0:物件検索] =====
                                Case cFixedKey.FIXED_KEY_MODE.enmBukkenSearch
                                    '### すでに結果があるならそれを返す ###
                                    For i = 0 To cProperty._keyCollection.GetUpperBound(0)
                                        ' Linear scan of the cache. On a hit, Exit Select leaves
                                        ' the whole Select Case with strRetTxt already set, so the
                                        ' query and the append below are skipped.
                                        If cProperty._keyCollection(i).Name = strKey Then
                                            strRetTxt = cProperty._keyCollection(i).Value
                                            Exit Select
                                        End If
                                    Next i
                                    '### なければ結果を取得して構造体にストック ###
                                    strRetTxt = GetBukkenSearchData(.Item("固定キー定義").ToString).ToString
                                    ' On a cache miss, the count from GetBukkenSearchData (0 on
                                    ' error or for an empty definition) is appended by growing the
                                    ' array by one slot, so the cache gains one entry per distinct
                                    ' key.
                                    ReDim Preserve cProperty._keyCollection(UBound(cProperty._keyCollection) + 1)
                                    cProperty._keyCollection(UBound(cProperty._keyCollection)).Name = strKey       '// キーを保存
                                    cProperty._keyCollection(UBound(cProperty._keyCollection)).Value = strRetTxt  '// 結果を保存
                                    '==============================================

                                    '===== [1:固定キー使用] =====
                                Case cFixedKey.FIXED_KEY_MODE.enmUseFixedKey
                                    ' _userKeys holds evaluated expressions by key; an entry that
                                    ' is already present is returned as text without evaluating
                                    ' again.
                                    If cProperty._userKeys.Item(strKey) Is Nothing Then
                                        strRetTxt = GetUseFixedKeyData(.Item("固定キー定義").ToString).ToString
                                        ' The Try swallows any failure of Add, so the computed
                                        ' value is still returned even when it cannot be stored.
                                        If cProperty._userKeys.Item(strKey) Is Nothing Then
                                            Try
                                                cProperty._userKeys.Add(strKey, strRetTxt)
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Else
                                        strRetTxt = cProperty._userKeys.Item(strKey).ToString
                                    End If
                                    '==============================================

                                    '===== [2:定型文] =====
                                Case cFixedKey.FIXED_KEY_MODE.enmTeikeiFixedKey
                                    ' Template mode expands the definition's own keys with a fresh
                                    ' cFixedKey, which Using disposes afterwards. When
                                    ' blnPrevInstance is True or the definition is blank, nothing
                                    ' is expanded, and the empty result leaves the key in place.
                                    ' Failures in the nested call are logged and also yield an
                                    ' empty result.
                                    If Not blnPrevInstance And Not Trim(.Item("固定キー定義").ToString) = "" Then
                                        Using objFix As New cFixedKey
                                            Try
                                                strRetTxt = objFix.ReplaceKey(.Item("固定キー定義").ToString, False, "")
                                            Catch ex As Exception
                                                cLogger.LogWrite("[FixedKeyConverter][GetFixedKeyMast->Catch]", cLogger.MessageType.Warn, ex)
                                            End Try
                                        End Using
                                    End If
                                    '==============================================
                            End Select
                        End With
                    Else
                        ' A missing table, an empty table or no matching key all give an empty
                        ' string, which callers treat as "leave the key as it is".
                        Return String.Empty
                    End If
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            ' Any unexpected error is logged and becomes an empty result, including a conversion
            ' failure thrown from inside GetUseFixedKeyData.
            cLogger.LogWrite("[FixedKeyConverter][GetFixedKeyMast->Catch]", cLogger.MessageType.Warn, ex)
            Return String.Empty
        Finally
            '### 後片付け ###
        End Try
        Return strRetTxt
    End Function

    ''' <summary>
    ''' 固定キーから集計モードに応じた文字列を取得
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <param name="enmMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCountFromFixedKey(ByRef strKey As String,
        Optional ByVal enmMode As FIXED_KEY_MAKEMODE = FIXED_KEY_MAKEMODE.enmBukkenSearch) As String
        Dim strRet As String = String.Empty
        Dim tmpRows() As DataRow = Nothing
        Try
            ' Both mode and key must match, so one key can be defined separately per mode; the
            ' enum value is concatenated as its number. If DtFixedKey is Nothing the Select
            ' throws, and the Catch returns empty.
            tmpRows = cProperty.DtFixedKey.Select("モード=" & enmMode & " AND 固定キー='" & strKey & "'")
            If tmpRows IsNot Nothing Then
                If tmpRows.Length > 0 Then
                    ' Search mode returns the row count as text. Use-fixed-key mode returns the
                    ' raw expression unevaluated and leaves evaluation to GetUseFixedKeyData. Any
                    ' other mode, or no match, gives an empty string.
                    If enmMode = cFixedKey.FIXED_KEY_MAKEMODE.enmBukkenSearch Then
                        strRet = GetBukkenSearchData(tmpRows(0).Item("固定キー定義").ToString).ToString
                    ElseIf enmMode = cFixedKey.FIXED_KEY_MAKEMODE.enmUseFixedKey Then
                        strRet = tmpRows(0).Item("固定キー定義").ToString
                    End If
                End If
            End If
            Return strRet

        Catch ex As Exception
            cLogger.LogWrite("[FixedKeyConverter][GetCountFromFixedKey->Catch]", cLogger.MessageType.Warn, ex)
            Return String.Empty
        Finally
            '### 後片付け ###
        End Try
    End Function

    ''' <summary>
    ''' 「物件検索」キーから物件数を取得
    ''' </summary>
    ''' <param name="strSQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBukkenSearchData(ByRef strSQL As String, Optional ByVal strCountField As String = "物件番号") As Long
        Dim objDB As OleDbConnection
        Dim tmpDT As DataTable = Nothing
        ' An empty definition counts as 0 without opening a connection; otherwise the value is
        ' simply the number of rows the query returns.
        If strSQL = "" Then Return 0

        ' The connection is opened before the Try, so the Finally always has one to close; the
        ' result table is disposed there after the count has been taken.
        objDB = cDBAccess.OpenDB(False)
        Try
            tmpDT = cDBAccess.GetDataFromSql(objDB, strSQL)
            If tmpDT IsNot Nothing Then
                Return tmpDT.Rows.Count

            Else
                Return 0
            End If

        Catch ex As Exception
            ' Query failures are logged and reported as 0, so a bad SQL definition shows up as a
            ' zero count rather than as an error.
            cLogger.LogWrite("[FixedKeyConverter][GetBukkenSearchData->Catch]", cLogger.MessageType.Warn, ex)
            Return 0
        Finally
            cDBAccess.CloseDB(objDB)
            If tmpDT IsNot Nothing Then
                tmpDT.Dispose()
                tmpDT = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' 「固定キー使用」キーから文字列を取得
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUseFixedKeyData(ByRef strData As String) As Long
        Dim strKeys() As String = Nothing
        Dim LngData As Long
        Dim strCnt As String
        ' Tokens are separated by full-width spaces. Text without such a separator yields a single
        ' token and therefore 0, so a lone number or key is not evaluated.
        strKeys = Split(strData, "　")
        If strKeys.GetUpperBound(0) <= 0 Then Return 0

        LngData = 0
        strCnt = String.Empty
        For i As Integer = 0 To strKeys.GetUpperBound(0)
            ' First pass resolves references. A token containing "[[ %" is looked up as a search
            ' key (row count) first. Only if that gives nothing is it looked up as an expression
            ' key, whose definition this method then evaluates recursively. The literal text
            ' "Nothing" counts as empty.
            If InStr(1, strKeys(i), "[[ %") Then
                '### 特殊キーを先に検索してあればそれを優先的に取得 ###
                strCnt = GetCountFromFixedKey(strKeys(i), cFixedKey.FIXED_KEY_MAKEMODE.enmBukkenSearch)
                If strCnt = "" Then
                    strCnt = GetCountFromFixedKey(strKeys(i), cFixedKey.FIXED_KEY_MAKEMODE.enmUseFixedKey)
                    If strCnt <> "" Then
                        strCnt = GetUseFixedKeyData(strCnt).ToString
                    End If
                ElseIf strCnt = "Nothing" Then
                    strCnt = ""
                End If
                ' Each token is replaced in place, so the second pass sees only numbers, operators
                ' and empty strings left by unresolved references.
                strKeys(i) = strCnt
            End If
        Next i
        ' Second pass evaluates strictly left to right with no precedence. It starts from the
        ' first token, then adds or subtracts the token after each full-width ＋ or －. Example:
        ' tokens 12, ＋, 5, －, 3 give 12+5-3 = 14. An empty or non-numeric operand, or an operator
        ' in last place, throws here uncaught, and GetFixedKeyMast's Catch then returns empty.
        LngData = strKeys(0)
        For i As Integer = 0 To strKeys.GetUpperBound(0)
            If strKeys(i) = "＋" Then
                LngData = LngData + CLng(strKeys(i + 1))
            ElseIf strKeys(i) = "－" Then
                LngData = LngData - CLng(strKeys(i + 1))
            End If
        Next i
        Return LngData
    End Function

    ''' <summary>
    ''' 物件フィールドから指定された値を置換
    ''' </summary>
    ''' <param name="strText">ソーステキスト</param>
    ''' <param name="BukkenNum">物件番号</param>
    ''' <returns>置換後テキスト</returns>
    ''' <remarks></remarks>
    Private Function GetBukkenFieldData(ByVal strText As String, ByVal BukkenNum As String) As String
        Dim tmpStr As String = ""
        Dim wkStr As String = ""
        Dim wkField As String = ""
        Dim tmpRows() As DataRow = Nothing

        Try
            ' Without a property number the text comes back unchanged; otherwise the number goes
            ' unquoted into the DataTable filter.
            If BukkenNum = "" Then
                Return strText
            End If
            tmpStr = strText
            tmpRows = cProperty.DtBukken.Select("物件番号=" & BukkenNum)
            ' No matching property row also returns the original text.
            If tmpRows Is Nothing OrElse tmpRows.Length <= 0 Then
                Return strText
            End If
            With tmpRows(0)
                ' Each recorded key is turned into a field name by GetFixedKeyToName, and Replace
                ' substitutes every occurrence of that key. Names not covered by a named case fall
                ' through to reading the column of the same name.
                For Each key As String In _matchKey
                    wkField = GetFixedKeyToName(key)
                    Select Case wkField
                        Case "物件番号"
                            tmpStr = Replace(tmpStr, key, cCommon.GetBukkenNoAdd(.Item(wkField).ToString))
                        Case "部屋数"
                            wkStr = .Item(wkField).ToString
                            ' A room count of exactly "0" is shown as blank.
                            If StrComp(wkStr, "0", CompareMethod.Text) = 0 Then
                                wkStr = ""
                            End If
                            tmpStr = Replace(tmpStr, key, wkStr)
                        Case "土地面積(坪)"
                            ' The tsubo cases read the square-metre column whose name lacks "(坪)"
                            ' and append 坪 to the converted figure.
                            tmpStr = Replace(tmpStr, key, cCommon.ConvTuboMenseki(.Item("土地面積").ToString) & "坪")
                        Case "建物面積(坪)"
                            tmpStr = Replace(tmpStr, key, cCommon.ConvTuboMenseki(.Item("建物面積").ToString) & "坪")
                        Case "私道面積(坪)"
                            tmpStr = Replace(tmpStr, key, cCommon.ConvTuboMenseki(.Item("私道面積").ToString) & "坪")
                        Case "バルコニ面積(坪)"
                            tmpStr = Replace(tmpStr, key, cCommon.ConvTuboMenseki(.Item("バルコニ面積").ToString) & "坪")
                        Case "セットバック面積(坪)"
                            tmpStr = Replace(tmpStr, key, ConvTuboMensekiRaise(.Item("セットバック面積").ToString) & "坪")
                        Case "築年数"
                            tmpStr = Replace(tmpStr, key, ConvChikunen(.Item("西暦築年月").ToString, False))
                        Case "和暦築年月(築年数)"
                            ' A blank build date becomes an empty string. Otherwise the age
                            ' computed from the western-style date is appended in parentheses.
                            tmpStr = Replace(tmpStr, key, IIf(.Item("和暦築年月").ToString <> "", .Item("和暦築年月").ToString & " ( " & ConvChikunen(.Item("西暦築年月").ToString, False) & " )", "").ToString)
                        Case "西暦築年月(築年数)"
                            tmpStr = Replace(tmpStr, key, IIf(.Item("西暦築年月").ToString <> "", .Item("西暦築年月").ToString & " ( " & ConvChikunen(.Item("西暦築年月").ToString, False) & " )", "").ToString)
                        Case "種別名称"
                            ' 種別 is used as an index into cProperty.strSyubetuM, so it must be
                            ' numeric and within the array's range; otherwise the Catch ends
                            ' processing.
                            tmpStr = Replace(tmpStr, key, cProperty.strSyubetuM(CInt(.Item("種別"))))
                        Case "Symbol"
                            tmpStr = Replace(tmpStr, key,
                                cCommon.SyubetuSymbolGet(CInt(Val(.Item("種別")))))
                        Case "Number"
                            tmpStr = Replace(tmpStr, key,
                                .Item("物件番号").ToString)
                        Case "Price"
                            ' Val turns a blank or non-numeric price into 0 before formatting, and
                            ' 万円 follows the formatted figure.
                            tmpStr = Replace(tmpStr, key,
                                cCommon.FormatDecimalCurrency(
                                Val(.Item("価格")), 4) &
                                "万円")
                        Case "徒歩_停歩"
                            ' With walk mode 0, the label is 停歩 when the bus minutes are positive
                            ' and 徒歩 otherwise; for example, バス 10 and 徒歩 3 give " 停歩3分". A
                            ' non-positive walk time, or any other walk mode, writes the HTML
                            ' non-breaking space &nbsp; so the slot stays filled.
                            If cProperty.gHp.intWalkMode = 0 Then '停歩表記
                                If Val(.Item("バス").ToString) > 0 Then
                                    tmpStr = Replace(tmpStr, key,
                                        IIf(Val(.Item("徒歩").ToString) > 0,
                                        " 停歩" & _
                                        CDbl(Val(.Item("徒歩").ToString)) & "分",
                                        "&nbsp;").ToString
                                    )
                                Else
                                    tmpStr = Replace(tmpStr, key,
                                        IIf(Val(.Item("徒歩").ToString) > 0,
                                        " 徒歩" & _
                                        CDbl(Val(.Item("徒歩").ToString)) & "分",
                                        "&nbsp;").ToString
                                    )
                                End If
                            Else
                                tmpStr = Replace(tmpStr, key, "&nbsp;")
                            End If
                        Case Else
                            ' A key naming a column that does not exist throws here. The Catch
                            ' then returns the text with only the keys processed so far replaced.
                            tmpStr = Replace(tmpStr, key, .Item(wkField).ToString & "")
                    End Select

                Next

            End With

            GetBukkenFieldData = tmpStr

        Catch ex As Exception
            ' Errors return the partially replaced text instead of raising.
            GetBukkenFieldData = tmpStr
        Finally
        End Try

    End Function

    ''' <summary>
    ''' 本日の表示パターンを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTodayStyle() As String
#Region "--- マスター.本日の表示[0:月日 1:年月日 2:西暦年月日 3:月日(漢字) 4:年月日(漢字) 5:西暦年月日(漢字) 6:和暦年月日(漢字)] ---"
        ' InvariantInfo keeps "/" as the separator whatever the machine's culture. An unknown
        ' style number yields an empty string, which then erases the today key.
        Select Case cProperty.gHp.intTodayStyle
            Case 2
                Return Date.Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case 1
                Return Date.Now.ToString("yy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case 0
                Return Date.Now.ToString("MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case 5
                Return Date.Now.ToString("yyyy年MM月dd日", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case 4
                Return Date.Now.ToString("yy年MM月dd日", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case 3
                Return Date.Now.ToString("MM月dd日", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case 6
                Return ConvWareki(Date.Now, "ggyy年MM月dd日")
            Case Else
                Return String.Empty
        End Select
#End Region
    End Function

    ''' <summary>
    ''' DateTime型の日付を和暦に変換する
    ''' </summary>
    ''' <param name="arg"></param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function ConvWareki(ByVal arg As DateTime, ByRef DateStyle As String) As String
        Dim strDateTime As String = ""
        Dim dtf As System.Globalization.DateTimeFormatInfo
        ' A new CultureInfo is built on each call because its DateTimeFormat is writable. The
        ' cached culture objects are read-only, and setting Calendar on them would throw.
        Dim wareki As New System.Globalization.CultureInfo("ja-JP", True)
        'カレンダーを和暦に変更する
        dtf = wareki.DateTimeFormat
        dtf.Calendar = New System.Globalization.JapaneseCalendar()

        ' Under JapaneseCalendar, "gg" produces the era name and "yy" the year within that era.
        strDateTime = arg.ToString(DateStyle, wareki)

        ' Era names are shortened to their Latin initials, so "ggyy年MM月dd日" yields, for example,
        ' "H" or "R" followed by the two-digit era year.
        strDateTime = strDateTime.Replace("大正", "T")
        strDateTime = strDateTime.Replace("明治", "M")
        strDateTime = strDateTime.Replace("昭和", "S")
        strDateTime = strDateTime.Replace("平成", "H")
        strDateTime = strDateTime.Replace("令和", "R")

        Return strDateTime
    End Function

    ''' <summary>
    ''' 物件数を取得
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBukkenCount(ByVal Index As Integer) As String
        Dim strSQl As String = String.Empty
        Dim objDB As OleDbConnection
        Dim DT As DataTable = Nothing
        Try
            ' Each index maps to a query whose row count is the answer. UNION ALL keeps
            ' duplicates, so a number present in both tables is counted twice. Indexes without a
            ' query return "0" without opening a connection.
            Select Case Index
                Case FIXED_KEY_INDEX.KEY_INDEX_ALL_COUNT '全物件数
                    strSQl = "SELECT 物件番号 FROM B_取扱物件 " & _
                            "UNION ALL SELECT 物件番号 FROM B_不要物件"
                Case FIXED_KEY_INDEX.KEY_INDEX_OPEN_COUNT '空き物件数
                    strSQl = "SELECT 物件番号 FROM B_取扱物件 " & _
                            "WHERE 物件分類=0"
                Case FIXED_KEY_INDEX.KEY_INDEX_REACH_COUNT '成約物件数
                    strSQl = "SELECT 物件番号 FROM B_不要物件 " & _
                            "WHERE 物件分類=2"
                Case FIXED_KEY_INDEX.KEY_INDEX_SYODAN_COUNT '商談中件数
                    strSQl = "SELECT 物件番号 FROM B_不要物件 " & _
                            "WHERE 物件分類=1"
                Case FIXED_KEY_INDEX.KEY_INDEX_HPUP_COUNT 'HP公開数
                    strSQl = "SELECT 物件番号 FROM B_取扱物件 " & _
                            "WHERE HP公開=True AND 物件分類<>3 " & _
                            "UNION ALL " & _
                            "SELECT 物件番号 FROM B_不要物件 " & _
                            "WHERE HP公開=True AND 物件分類<>3"
                Case FIXED_KEY_INDEX.KEY_INDEX_NONE_HPUP_COUNT 'HP未公開数
                    strSQl = "SELECT 物件番号 FROM B_取扱物件 " & _
                            "WHERE HP公開=False AND 物件分類<>3 " & _
                            "UNION ALL " & _
                            "SELECT 物件番号 FROM B_不要物件 " & _
                            "WHERE HP公開=False AND 物件分類<>3"
                Case FIXED_KEY_INDEX.KEY_INDEX_NEW_COUNT '新着全物件
                    ' The new-arrivals window spans intNewUpDate days including today; with 7, the
                    ' start is today minus 6 days. Both bounds are written into the SQL as
                    ' "yy/MM/dd" text literals.
                    Dim strStartDate As String = _
                        Date.Now.AddDays(-1 * (cProperty.gHp.intNewUpDate - 1)).ToString("yy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                    Dim strEndDate As String = Date.Now.ToString("yy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                    strSQl = "SELECT 物件番号 FROM B_取扱物件 WHERE 登録日>='" & strStartDate & "' AND 登録日<='" & strEndDate & "' AND 物件分類=0"
                Case FIXED_KEY_INDEX.KEY_INDEX_MEMBER_COUNT '会員物件数
                    strSQl = "SELECT 物件番号 FROM B_取扱物件 " & _
                        "WHERE 公開オプション=2 " & _
                        "UNION ALL " & _
                        "SELECT 物件番号 FROM B_不要物件 " & _
                        "WHERE 公開オプション=2"
                Case Else
                    Return "0"
            End Select

            ' The inner Try turns query failures into "0" without logging and always closes the
            ' connection. The outer Catch logs only failures outside it, such as opening the
            ' database.
            objDB = cDBAccess.OpenDB(True)
            Try
                DT = cDBAccess.GetDataFromSql(objDB, strSQl)
                If DT Is Nothing Then Return "0"
                Return DT.Rows.Count.ToString

            Catch ex As Exception
                Return "0"
            Finally
                cDBAccess.CloseDB(objDB)
            End Try

        Catch ex As Exception
            cLogger.LogWrite("[FixedKeyConverter][GetBukkenCount->Catch]", cLogger.MessageType.Warn, ex)
            Return "0"
        Finally
            ' DT is disposed only after the count string for the Return has been computed.
            If DT IsNot Nothing Then
                DT.Dispose()
                DT = Nothing
            End If
        End Try
    End Function

#End Region

#Region "--- ユーティリティーメソッド ---"

    ''' <summary>
    ''' 固定キーから該当項目名を取得
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFixedKeyToName(ByVal Key As String) As String
        Dim tmpStr As String = ""
        ' Every "[", "]" and "%" is removed and the result is trimmed, so "[[ %部屋数% ]]" becomes
        ' "部屋数". Any such characters inside the name itself are removed too.
        tmpStr = Replace(Key, "[", "")
        tmpStr = Replace(tmpStr, "]", "")
        tmpStr = Trim(Replace(tmpStr, "%", ""))
        Return tmpStr
    End Function

#End Region

#Region "--- インターフェース ---"

    ''' <summary>
    ''' キー置換メソッド
    ''' </summary>
    ''' <param name="strText">[IN]処理対象文字列</param>
    ''' <remarks></remarks>
    Public Function ReplaceKeyTou(ByRef strText As String, Optional ByVal blnPrevInstance As Boolean = False, Optional ByVal TouNum As Long = 0) As String
        Dim tmpcount As String = String.Empty
        Dim tmpkey As String = String.Empty
        Dim tmpStr As String = String.Empty
        ' Empty text, or text in which GetFixedKeyFromText finds no key, is returned unchanged
        ' without any lookups.
        If strText = "" Then Return strText
        If Not GetFixedKeyFromText(strText) Then Return strText

        tmpStr = strText

        '### キー置換の基本ルーチン ###
        For m_i As FIXED_KEY_INDEX = FIXED_KEY_INDEX.KEY_INDEX_START To FIXED_KEY_INDEX.KEY_INDEX_END


            ' The loop walks the built-in key indexes in order and re-checks the working text each
            ' time, so it stops as soon as no keys remain. START and END set nothing, so the
            ' Replace below runs with an empty value and either an empty key or one that has
            ' already been replaced.
            If GetFixedKeyFromText(tmpStr) = False Then Exit For
            tmpcount = String.Empty

            Select Case m_i
                Case FIXED_KEY_INDEX.KEY_INDEX_START, _
                        FIXED_KEY_INDEX.KEY_INDEX_END
                Case FIXED_KEY_INDEX.KEY_INDEX_COMPANY '会社名
                    tmpcount = cProperty.gHp.strCompany
                    tmpkey = FIXED_KEY_COMPANY
                Case FIXED_KEY_INDEX.KEY_INDEX_EMAIL 'メールアドレス
                    tmpcount = cProperty.gHp.strEMail
                    tmpkey = FIXED_KEY_EMAIL
                Case FIXED_KEY_INDEX.KEY_INDEX_TEL 'TEL
                    tmpcount = cProperty.gHp.strPrTel
                    tmpkey = FIXED_KEY_TEL
                Case FIXED_KEY_INDEX.KEY_INDEX_FAX 'FAX
                    tmpcount = cProperty.gHp.strFax
                    tmpkey = FIXED_KEY_FAX
                Case FIXED_KEY_INDEX.KEY_INDEX_ADDRESS '住所
                    tmpcount = cProperty.gHp.strAddress
                    tmpkey = FIXED_KEY_ADDRESS
                Case FIXED_KEY_INDEX.KEY_INDEX_URL 'URL
                    tmpcount = cProperty.gHp.strURL
                    tmpkey = FIXED_KEY_URL
                Case FIXED_KEY_INDEX.KEY_INDEX_PH_URL '携帯用URL
                    tmpcount = cProperty.gHp.strPhURL
                    tmpkey = FIXED_KEY_PH_URL
                Case FIXED_KEY_INDEX.KEY_INDEX_TODAY '本日
                    tmpcount = GetTodayStyle()
                    tmpkey = FIXED_KEY_TODAY
                Case FIXED_KEY_INDEX.KEY_INDEX_ALL_COUNT '全物件数
                    ' Counts are stored on cProperty as strings, and String.Empty marks a count
                    ' not yet computed, so later texts reuse it without another query. A failed
                    ' query stores "0", and that value is reused as well.
                    If cProperty._souBukken = String.Empty Then _
                        cProperty._souBukken = GetBukkenCount(m_i)
                    tmpcount = cProperty._souBukken
                    tmpkey = FIXED_KEY_ALL_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_OPEN_COUNT '空き物件数
                    If cProperty._akiBukken = String.Empty Then _
                        cProperty._akiBukken = GetBukkenCount(m_i)
                    tmpcount = cProperty._akiBukken
                    tmpkey = FIXED_KEY_OPEN_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_REACH_COUNT '成約物件数
                    If cProperty._seiyakuBukken = String.Empty Then _
                        cProperty._seiyakuBukken = GetBukkenCount(m_i)
                    tmpcount = cProperty._seiyakuBukken
                    tmpkey = FIXED_KEY_REACH_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_SYODAN_COUNT '商談中件数
                    If cProperty._syoudanBukken = String.Empty Then _
                        cProperty._syoudanBukken = GetBukkenCount(m_i)
                    tmpcount = cProperty._syoudanBukken
                    tmpkey = FIXED_KEY_SYODAN_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_HPUP_COUNT 'HP公開数
                    If cProperty._hpKoukai = String.Empty Then _
                        cProperty._hpKoukai = GetBukkenCount(m_i)
                    tmpcount = cProperty._hpKoukai
                    tmpkey = FIXED_KEY_HPUP_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_NONE_HPUP_COUNT 'HP未公開数
                    If cProperty._hpMiKoukai = String.Empty Then _
                        cProperty._hpMiKoukai = GetBukkenCount(m_i)
                    tmpcount = cProperty._hpMiKoukai
                    tmpkey = FIXED_KEY_NONE_HPUP_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_NEW_COUNT '新着全物件数
                    If cProperty._newBukken = String.Empty Then _
                        cProperty._newBukken = GetBukkenCount(m_i)
                    tmpcount = cProperty._newBukken
                    tmpkey = FIXED_KEY_NEW_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_MEMBER_COUNT '会員物件数
                    If cProperty._kaiinBukken = String.Empty Then _
                        cProperty._kaiinBukken = GetBukkenCount(m_i)
                    tmpcount = cProperty._kaiinBukken
                    tmpkey = FIXED_KEY_MEMBER_COUNT
            End Select

            '======================================================
            '<< 数値を置き換え >>
            tmpStr = Replace(tmpStr, tmpkey, tmpcount)
            '======================================================
        Next

        '####################################################
        '### フリー定義キーの置換えを行う ###
        If _matchKey IsNot Nothing Then
            '### 記録したキーの数だけ検索を行う ###
            For i As Integer = 0 To _matchKey.GetUpperBound(0)

                '========================================
                If _matchKey.GetUpperBound(0) >= i Then
                    ' Free keys are resolved after the built-in ones, with blnPrevInstance passed
                    ' through to control template expansion. An empty result leaves the key in the
                    ' text for the final GetTouFieldData pass.
                    tmpcount = GetFixedKeyMast(_matchKey(i), blnPrevInstance)
                    tmpkey = _matchKey(i)
                    If tmpcount <> String.Empty Then
                        tmpStr = Replace(tmpStr, tmpkey, tmpcount)
                    End If
                End If
                '========================================

            Next i
        End If

        '再度固定キーの有無をチェックして関数パラメータがある場合は値を取得して置換を行う
        If GetFixedKeyFromText(tmpStr) Then
            ' Whatever keys are still present are resolved against TouNum by GetTouFieldData.
            tmpStr = GetTouFieldData(tmpStr, TouNum)
        End If
        Return tmpStr


    End Function

#End Region

End Class
