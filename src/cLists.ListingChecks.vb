' Answers listing-page questions from the in-memory tables DtEki and DtBukken, and from one
' database query. It counts hidden stations on a line, tells whether a station is shown, checks
' whether a visible kind has new or price-reduced properties, and fetches a property's web
' comment. Two helpers turn search conditions into LIKE syntax. The checks read gHp settings (day
' windows and per-kind visibility flags), so those settings, and DtEki or DtBukken, must be loaded
' before any check runs.
Imports System.Globalization
Imports System.Data.OleDb
Imports OutputHP.cProperty

Partial Public Class cLists

    ''' <summary>
    ''' Counts the rows of the given line whose HP表示 is False, and returns 0 when DtEki is Nothing
    ''' or the line has no rows. Example: a line with five station rows, two unchecked, gives 2.
    ''' </summary>
    Private Shared Function Func_AllStationChk(ByVal lngTrainNo As Long) As Long
        '------------------------------------------
        '機能：駅非表示設定を当路線内で何駅しているかを戻す
        '引数：lngTrainNo
        '戻値：非表示駅数を返す
        '------------------------------------------

        Dim strFind As String
        Dim rowCol() As DataRow
        Dim lngStationCount As Integer

        Dim rowChk As DataRow

        strFind = "沿線番号=" & lngTrainNo
        lngStationCount = 0

        If DtEki Is Nothing Then
            Func_AllStationChk = lngStationCount
            Exit Function
        End If

        rowCol = DtEki.Select(strFind)

        For Each rowChk In rowCol

            If Not CBool(rowChk("HP表示")) Then
                lngStationCount = lngStationCount + 1
            End If

        Next

        Func_AllStationChk = lngStationCount

    End Function

    ''' <summary>
    ''' No matching row leaves the result False; when several rows match the same line and station,
    ''' the last row's HP表示 decides.
    ''' </summary>
    Private Function Func_StationChk(ByVal lngTrainNo As Long, ByVal lngStationNo As Long) As Boolean
        '------------------------------------------
        '機能：該当路線の、該当駅を表示するかをはかる
        '引数：lngTrainNo、lngStationNo
        '戻値：True:表示、False:非表示
        '------------------------------------------
        Dim strFind As String
        Dim rowCol() As DataRow

        Dim rowChk As DataRow

        strFind = "沿線番号=" & lngTrainNo & " AND 駅番号=" & lngStationNo

        rowCol = DtEki.Select(strFind)
        Func_StationChk = False

        For Each rowChk In rowCol

            If CBool(rowChk("HP表示")) Then
                Func_StationChk = True
            Else
                Func_StationChk = False
            End If

        Next

    End Function

    ''' <summary>
    ''' Scans kinds 0 through 4 for rows registered within the last intNewUpDate days, counting
    ''' today, excluding 物件分類 3 and non-zero 公開オプション, and stops at the first kind that has rows and
    ''' whose visibility flag is on.
    ''' </summary>
    Private Function Func_NewBukkenChk() As Boolean
        '------------------------------------------
        '機能：新着物件があるかをチェック（初日が新着）
        '引数：なし
        '戻値：True:ある、False:無し
        '備考：物件サイト毎に調べる
        '------------------------------------------
        Dim lngCountNo As Long = 0
        Dim dtFrom As String                                '更新日範囲開始
        Dim dtTo As String                                  '更新日範囲終了
        Dim strSQL As String                                '抽出条件
        Dim rowCol() As DataRow                             '抽出物件配列

        Dim typGregorianCalendar As New System.Globalization.GregorianCalendar
        Dim cultFormat As New System.Globalization.CultureInfo("en-US", True)
        cultFormat.DateTimeFormat.Calendar = typGregorianCalendar

        ' Both bounds use a fixed Gregorian en-US culture so they do not vary with the machine's
        ' locale, and the filter compares them as yy/MM/dd text. Example: intNewUpDate = 7 starts
        ' the window six days before today.
        dtTo = Now.ToString("yy/MM/dd", cultFormat)
        dtFrom = Now.AddDays((gHp.intNewUpDate - 1) * -1).ToString("yy/MM/dd", cultFormat)

        Dim blnExist As Boolean = False '存在フラグ
        Dim blnVisible As Boolean

        For i As Integer = 0 To 4       '上位5種別で調査
            strSQL = "物件分類<>3 AND 種別=" & i & " AND 公開オプション=0 AND 登録日>='"
            strSQL = strSQL & dtFrom & "' AND 登録日<='" & dtTo & "'"

            rowCol = DtBukken.Select(strSQL)

            If rowCol.Count > 0 Then
                lngCountNo = rowCol.Count
            Else
                lngCountNo = 0
            End If

            blnVisible = False
            ' Maps each kind index to its flag: 0 k, 1 m, 2 t, 3 z, 4 i. A kind that has rows but
            ' a False flag does not count.
            Select Case i
                Case 0
                    blnVisible = gHp.blnVisible_k
                Case 1
                    blnVisible = gHp.blnVisible_m
                Case 2
                    blnVisible = gHp.blnVisible_t
                Case 3
                    blnVisible = gHp.blnVisible_z
                Case 4
                    blnVisible = gHp.blnVisible_i
            End Select

            If (lngCountNo > 0) And (blnVisible = True) Then
                blnExist = True
                Exit For
            End If

        Next i

        Return blnExist

    End Function

    ''' <summary>
    ''' Follows the same loop as the new-property check, but queries the database, opening and
    ''' closing one connection per kind, so an answer can take up to five round trips.
    ''' </summary>
    Private Function Func_ChangePayBukkenChk() As Boolean
        '------------------------------------------
        '機能：値下げ物件があるかをチェック（初日が新着）
        '引数：なし
        '戻値：True:ある、False:無し
        '備考：物件サイト毎に調べる
        '------------------------------------------
        Dim lngCountNo As Long = 0
        Dim blnExist As Boolean = False '存在フラグ

        Dim typGregorianCalendar As New System.Globalization.GregorianCalendar
        Dim cultFormat As New System.Globalization.CultureInfo("en-US", True)
        cultFormat.DateTimeFormat.Calendar = typGregorianCalendar
        Dim dt As DataTable
        Dim blnVisible As Boolean

        For i As Integer = 0 To 4
            ' Takes property numbers from both B_取扱物件 and B_不要物件 that are public and listed and
            ' have a 価格履歴マスタ entry dated on or after the window start. The window counts today, so
            ' intPayChangeListing = 3 starts two days back.
            Dim strSQL As String = "SELECT 物件番号 FROM B_取扱物件 WHERE EXISTS(SELECT * FROM 価格履歴マスタ WHERE B_取扱物件.物件番号=価格履歴マスタ.物件No AND 物件分類<>3 AND HP公開=True AND HP掲載=True AND 公開オプション=0 AND 種別=" & i & " AND 日付>='" & Now.AddDays(-1 * (gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultFormat) & "') UNION ALL SELECT 物件番号 FROM B_不要物件 WHERE EXISTS(SELECT * FROM 価格履歴マスタ WHERE B_不要物件.物件番号=価格履歴マスタ.物件No AND 物件分類<>3 AND HP公開=True AND HP掲載=True AND 公開オプション=0 AND 種別=" & i & " AND 日付>='" & Now.AddDays(-1 * (gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultFormat) & "')"
            Dim con As OleDbConnection = Nothing

            con = cDBAccess.OpenDB(False)
            dt = cDBAccess.GetDataFromSql(con, strSQL)
            cDBAccess.CloseDB(con)

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                lngCountNo = dt.Rows.Count
            Else
                lngCountNo = 0
            End If

            blnVisible = False
            Select Case i
                Case 0
                    blnVisible = gHp.blnVisible_k
                Case 1
                    blnVisible = gHp.blnVisible_m
                Case 2
                    blnVisible = gHp.blnVisible_t
                Case 3
                    blnVisible = gHp.blnVisible_z
                Case 4
                    blnVisible = gHp.blnVisible_i
            End Select

            If lngCountNo > 0 And blnVisible = True Then
                blnExist = True
                Exit For
            End If
        Next

        Return blnExist

    End Function
    ''' <summary>
    ''' Matches 特選コード values whose intForCnt-th character is 1, using intForCnt - 1 single-character
    ''' wildcards followed by 1%. Example: 3 gives '__1%'; 1 or less gives '1%'.
    ''' </summary>
    Private Function GetFindTokusenSQL(ByVal intForCnt As Integer) As String
        Dim strTokusen As String
        Dim strSQL As String = String.Empty
        strTokusen = String.Empty
        For i As Integer = 1 To intForCnt - 1
            strTokusen = strTokusen & "_"
        Next
        strTokusen = strTokusen & "1%"
        strSQL = "特選コード LIKE '" & strTokusen & "'"

        Return strSQL
    End Function
    ''' <summary>
    ''' An asterisk becomes % only when it sits next to a quote, while every ? and # in the whole
    ''' string becomes _. Example: 名称 LIKE '*駅?' becomes 名称 LIKE '%駅_'.
    ''' </summary>
    Private Function SearchSQLConv(ByVal strSQL As String) As String
        strSQL = Replace(strSQL, "'*", "'%")                '抽出条件内で行頭が半角アスタの場合は置換
        strSQL = Replace(strSQL, "*'", "%'")                '抽出条件内で行末が半角アスタの場合は置換
        strSQL = Replace(strSQL, "?", "_")                  '抽出条件内で半角クエッションの場合は置換
        strSQL = Replace(strSQL, "#", "_")                  '抽出条件内で半角シャープの場合は置換
        Return strSQL
    End Function

#Region "Webコメント取得関数"
    ''' <summary>
    ''' Returns the first matching row's Webコメント, or an empty string when DtBukken is Nothing or no
    ''' row matches; a DBNull comment also comes back empty through ToString.
    ''' </summary>
    Private Function GetWebComment(ByVal lngBukkenNo As Long) As String
        '------------------------------------------
        '機能：該当物件のWebコメントを取得する
        '引数：lngBukkenNo
        '戻り値：Webコメント
        '------------------------------------------
        Dim strFind As String
        Dim rowCol() As DataRow

        Dim strComment As String = String.Empty

        strFind = "物件番号=" & lngBukkenNo
        If DtBukken Is Nothing Then
            Return strComment
        End If

        rowCol = DtBukken.Select(strFind)

        If rowCol.Count >= 1 Then
            strComment = rowCol(0).Item("Webコメント").ToString
        End If

        Return strComment

    End Function
#End Region

    ''' <summary>
    ''' Holds one listing entry, with text fields already converted for display and integer codes
    ''' such as kind and image publication.
    ''' </summary>
    Private Structure STRUCT_STATION_DATA

        Dim strPrice As String
        '価格（変換後）

        Dim strBukkenNo As String
        '物件番号（HP表示）

        Dim strBukkenNoAppear As String
        '物件番号（HP非表示版・フォーマットしてある）

        Dim strMenseki As String
        '面積（１項目）

        Dim strStation As String
        '駅名

        Dim strKyoeki As String
        '駅距離（分に変換）

        Dim strBuilt As String
        '築年（ && 以降）

        Dim strImageLink As String
        '画像リンク

        Dim strSumNailImage As String
        'サムネイル用画像リンク（主な部屋調査用）

        Dim lngImageHeight As Long
        Dim lngImageWidth As Long

        Dim strImageComment As String
        '画像コメント

        Dim strSyumoku As String
        '種目

        Dim intSyubetu As Integer
        '種別

        Dim intHpOption As Integer

        Dim intGazouKoukai As Integer
        '画像公開

    End Structure

End Class
