' Turns property-record fields and numbers into display strings, and replaces "[[ %...% ]]"
' markers in template text with values. ReplaceKey is the public entry point. It calls
' GetFixedKeyFromText, which reports whether any marker is present and also rebuilds the shared
' _matchKey array. ReplaceKey then substitutes company settings from gHp and per-instance cached
' counts, then values from GetFixedKeyMast, and hands any markers still left to
' GetBukkenFieldData. The private helpers feed formatted text such as frontage, floors, building
' age, setback, rounded areas and walking distance. Most of them share the rounding helpers
' VBVarRaise and VBVarOmit.
Imports System.Text.RegularExpressions

Partial Public Class cFixedKey
    Implements IDisposable

#Region "固定キー定数"

#End Region

    ''' <summary>
    ''' Builds one frontage description from the columns whose names end in intNum, such as 接道方向1
    ''' and 幅員1. Each non-empty part is joined to the ones before it with a single space. For
    ''' example, 南, 4, 公道, an empty 位置指定 and 6.5 give "南 4m(幅員) 公道 6.5m(接面)"; all parts empty gives
    ''' "".
    ''' </summary>
    Private Function SetsudoCreate(ByVal row As DataRow, ByVal intNum As Integer) As String
        Dim strSETSUDO As String = ""

        If Trim(row("接道方向" & intNum).ToString) <> "" Then
            strSETSUDO = row("接道方向" & intNum).ToString
        End If

        ' Width and frontage length are kept only when Val of the text is above zero, so "0",
        ' blanks and non-numeric text are dropped. The original text, not the parsed number, is
        ' what gets printed.
        If Val(Trim(row("幅員" & intNum).ToString)) > 0 Then
            If strSETSUDO <> "" Then
                strSETSUDO = strSETSUDO & " " & row("幅員" & intNum).ToString & "m(幅員)"
            Else
                strSETSUDO = row("幅員" & intNum).ToString & "m(幅員)"
            End If

        End If

        If Trim(row("接道種別" & intNum).ToString) <> "" Then
            If strSETSUDO <> "" Then
                strSETSUDO = strSETSUDO & " " & row("接道種別" & intNum).ToString
            Else
                strSETSUDO = row("接道種別" & intNum).ToString
            End If
        End If

        If Trim(row("位置指定" & intNum).ToString) <> "" Then
            If strSETSUDO <> "" Then
                strSETSUDO = strSETSUDO & " 位置指定" & row("位置指定" & intNum).ToString
            Else
                strSETSUDO = "位置指定" & row("位置指定" & intNum).ToString
            End If
        End If

        If Val(Trim(row("接面" & intNum).ToString)) > 0 Then
            If strSETSUDO <> "" Then
                strSETSUDO = strSETSUDO & " " & row("接面" & intNum).ToString & "m(接面)"
            Else
                strSETSUDO = row("接面" & intNum).ToString & "m(接面)"
            End If
        End If

        SetsudoCreate = strSETSUDO

    End Function

#Region "階数モード文字列作成"

    ''' <summary>
    ''' Formats floor counts. When intSyubetu is 0 or 1, "地上:" is left off. When intSyubetu is 1,
    ''' basement floors are ignored. For example, (3, 2, 1, 0) gives "地上:2階 地下:1階", (0, 2, 0, 3)
    ''' gives "2階／3階建", and (1, 0, 2, 0) gives "".
    ''' </summary>
    Private Function GetKaiString(ByVal intSyubetu As Integer, ByVal intUpKai As Integer, ByVal intDownKai As Integer, ByVal intKaidate As Integer) As String

        Dim strKaisuu As String = ""
        Dim strKaidate As String = ""

        ' If all three counts are zero or negative, the result is empty.
        If intUpKai <= 0 And intDownKai <= 0 And intKaidate <= 0 Then

            GetKaiString = ""
            Exit Function

        End If

        If intKaidate > 0 Then

            strKaidate = CStr(intKaidate) & "階建"

        End If

        If intUpKai > 0 Then

            If intSyubetu <> 0 And intSyubetu <> 1 Then

                strKaisuu = "地上:"

            End If

            strKaisuu = strKaisuu & CStr(intUpKai) & "階"

        End If

        ' With no upper floors, this still adds its leading space, so (3, 0, 1, 0) gives " 地下:1階".
        If intDownKai > 0 And intSyubetu <> 1 Then

            strKaisuu = strKaisuu & " 地下:" & CStr(intDownKai) & "階"

        End If

        If strKaidate = "" Then

            GetKaiString = strKaisuu

        Else

            ' The "／" separator is added only when there is a floor text before the 階建 part. A
            ' building count alone therefore comes out as "3階建".
            GetKaiString = strKaisuu & IIf(strKaisuu = "", "", "／").ToString & strKaidate

        End If

    End Function

    ''' <summary>
    ''' Negative values return "", zero returns "-", and positive values get a unit. 私道面積 prints the
    ''' raw number with ㎡, or m&lt;sup&gt;2&lt;/sup&gt; in HP mode. Every other field name is
    ''' treated as money with thousands separators: 1234567 gives "1,234,567円", or "￥1,234,567" in
    ''' HP mode.
    ''' </summary>
    Private Function ReturnZeroOrNothing(ByVal dblData As Double, ByVal strFieldName As String, Optional blnHpMode As Boolean = False) As String
        Dim strReturnString As String
        If dblData < 0 Then ' 数値が負なら空
            strReturnString = ""
        ElseIf dblData = 0 Then ' 数値が0なら-を返す
            strReturnString = "-"
        Else
            Select Case strFieldName
                Case "私道面積"
                    strReturnString = CStr(dblData) & IIf(Not blnHpMode, "㎡", "m<sup>2</sup>").ToString
                Case Else
                    strReturnString = IIf(Not blnHpMode, "", "￥").ToString _
                                      & Format(dblData, "###,##0") & IIf(Not blnHpMode, "円", "").ToString
            End Select

        End If
        ReturnZeroOrNothing = strReturnString
    End Function

#End Region

#Region "築年関連"
    ''' <summary>
    ''' Turns a build date string into an age label. The age is measured in whole months between the
    ''' year-month of the date and the current year-month, so the day is ignored. A US-English
    ''' culture with the Gregorian calendar is forced so that parsing and "yyyy/MM" output do not
    ''' depend on the machine's regional settings.
    ''' </summary>
    Private Function ConvChikunen(ByVal strChikunen As String, Optional HpFlg As Boolean = False) As String
        Dim intChikunen As Long
        Dim strReturnString As String = ""
        Dim cultureInfo As Globalization.CultureInfo =
                New Globalization.CultureInfo("en-US", True)
        cultureInfo.DateTimeFormat.Calendar =
                New Globalization.GregorianCalendar()

        ' Strings shorter than six characters are rejected before any date handling.
        If strChikunen = "" Or Len(strChikunen) < 6 Then
            ConvChikunen = ""
            Exit Function
        End If

        '年月だけのデータの場合、末尾に"01"をつけて日付データとみなす
        If Right(strChikunen, 2) = "00" Then
            strChikunen = Left(strChikunen, Len(strChikunen) - 2) & "01"
        End If


        ' When IsDate rejects the string, the result stays "".
        If IsDate(strChikunen) Then
            intChikunen = DateDiff("m",
                                   Date.Parse(strChikunen, cultureInfo).ToString("yyyy/MM", cultureInfo),
                                   Now().ToString("yyyy/MM", cultureInfo))
            ' A negative difference means the date lies in a later month than now. Values 0 to 11
            ' count as under one year. From 12 months on, the years are months \ 12 with integer
            ' division, so 30 months gives "築2年".
            If intChikunen < 0 Then
                ' 未完成
                strReturnString = "未完成"
            ElseIf intChikunen < 12 Then
                '1年未満は未満表示
                If HpFlg Then
                    strReturnString = gHp.strShinchiku
                Else
                    strReturnString = "築1年未満"
                End If
            Else
                strReturnString = "築" & intChikunen \ 12 & "年"
            End If
        End If

        ConvChikunen = strReturnString

    End Function

    '新築アイコン
    Private Function ShinchikuIcon(ByVal row As DataRow, ByVal blnMode As Boolean) As String
        ' Returns an img tag for the new-build icon, or "". When blnMode is False nothing sets the
        ' flag, so the result is always "". The image path starts from p_strLinkTarget, or
        ' "../../" when m_touMode is set.
        Dim IconPath As String = ""
        Dim blnSpecialFlg As Boolean = False
        Dim I As Integer

        'PC HPの時はパスがデフォルトで変わってしまう。
        If blnMode Then
            IconPath = p_strLinkTarget
            If m_touMode Then
                IconPath = "../../"
            End If

            ' gHp.intShinchikuIcon chooses the rule: 0 checks the item type and flag codes, and 1
            ' checks the build age. Any other value leaves the icon off.
            Select Case gHp.intShinchikuIcon

                Case 0   '種目・特選コードチェック
                    If row("種目").ToString.IndexOf("新築") <> -1 Then
                        blnSpecialFlg = True
                    Else
                        Dim strTmpShintikuNo() As String
                        ' 種別 values of 2 or less use the first comma-separated list in
                        ' pShintikuNo, and all others use the second. Each entry is a zero-based
                        ' character position in 特選コード.
                        If CInt(row("種別")) <= 2 Then
                            strTmpShintikuNo = Split(pShintikuNo(0), ",")
                        Else
                            strTmpShintikuNo = Split(pShintikuNo(1), ",")
                        End If
                        For I = 0 To UBound(strTmpShintikuNo)
                            ' A position counts only when 特選コード is exactly 200 characters and
                            ' holds "1" at that position. For example, the list "5,12" tests
                            ' characters 5 and 12, and the first hit stops the loop. Empty entries
                            ' from stray commas are skipped.
                            If strTmpShintikuNo(I) <> "" And
                                     Len(row("特選コード")) = 200 AndAlso
                                     row("特選コード").ToString.Substring(CInt(strTmpShintikuNo(I)), 1) = "1" Then
                                blnSpecialFlg = True
                                Exit For
                            End If
                        Next
                    End If
                Case 1  '築年数
                    If IsDate(row("西暦築年月")) Then
                        Dim lngChikunen As Long
                        ' The month difference here uses the full date, including the day, unlike
                        ' ConvChikunen.
                        lngChikunen = DateDiff("m", CDate(row("西暦築年月")), Now)

                        'Coverity #4378
                        If lngChikunen < 0 Then
                            ' Future build dates are clamped to zero months, so they also count as
                            ' new in the check below.
                            lngChikunen = 0
                        End If

                        ' 1年未満のものを新築扱いにする
                        If lngChikunen < 12 Then
                            blnSpecialFlg = True
                        End If
                    End If
            End Select
        End If
        '新築アイコン
        If blnSpecialFlg Then
            ShinchikuIcon = "<img src=""" & IconPath & "option/shintiku.gif"" width=""50"" alt=""新築"" />"
        Else
            ShinchikuIcon = ""
        End If

    End Function

#End Region

#Region "セットバック室内変換"

    ''' <summary>
    ''' Formats setback information by category. "" gives nothing, "無" is passed through, "済"
    ''' becomes "セットバック済", and "有" adds area and distance when they are positive. Any other category
    ''' returns "".
    ''' </summary>
    Private Function SetBackConv(ByVal strKubun As String, ByVal space As Single, ByVal distance As Single, Optional HpFlg As Boolean = False, Optional fullWidth As Boolean = False) As String
        Dim strRet As String = ""
        'セットバック区分が無い場合は出力なし
        If strKubun = "" Then
            SetBackConv = ""
            Exit Function
        End If

        'セットバック区分が無の場合はそのまま表示
        If strKubun = "無" Then
            SetBackConv = strKubun
            Exit Function
        End If

        'セットバック区分が済の場合
        If strKubun = "済" Then
            SetBackConv = "セットバック済"
            Exit Function
        End If

        'セットバックが有の場合
        If strKubun = "有" Then

            strRet = strKubun
            If space > 0 Then
                ' The Single is passed through CDec before CDbl so that binary noise in the Single
                ' is not carried into the rounding. Area and its 坪 equivalent are both rounded up
                ' to two decimals. For example, 10.5 gives "面積10.5平米(3.18坪)", because 10.5 ×
                ' 0.3025 = 3.17625 rounds up to 3.18.
                strRet = strRet & " 面積" & VBVarRaise(CDbl(CDec(space)), 2) & IIf(Not HpFlg, "平米", "㎡").ToString & "(" & ConvTuboMensekiRaise(space.ToString) & "坪)"
            End If

            If distance > 0 Then
                ' A distance of 0.333 rounds up to "距離0.34m". fullWidth switches only the unit
                ' letter to its full-width form.
                strRet = strRet & " 距離" & VBVarRaise(CDbl(CDec(distance)), 2) & IIf(Not fullWidth, "m", "ｍ").ToString
            End If

            SetBackConv = strRet
            Exit Function

        End If

        'それ以外の場合
        SetBackConv = strRet

    End Function

#End Region

#Region "用途地域名作成"

    ''' <summary>
    ''' Shortens the listed zoning-district names. Any other text, including an empty string, is
    ''' returned unchanged.
    ''' </summary>
    Private Function YoutoNmGet(ByVal strOrg As String) As String

        Select Case strOrg

            Case "第一種低層住居専用地域"
                YoutoNmGet = "第一種低層"
                Exit Function
            Case "第二種低層住居専用地域"
                YoutoNmGet = "第二種低層"
                Exit Function
            Case "第一種中高層住居専用地域"
                YoutoNmGet = "第一種中高"
                Exit Function
            Case "第二種中高層住居専用地域"
                YoutoNmGet = "第二種中高"
                Exit Function
            Case "第一種住居地域"
                YoutoNmGet = "第一種住居"
                Exit Function
            Case "第二種住居地域"
                YoutoNmGet = "第二種住居"
                Exit Function
            Case "準住居地域"
                YoutoNmGet = "準住居"
                Exit Function
            Case "近隣商業地域"
                YoutoNmGet = "近隣商業"
                Exit Function
            Case "準工業地域"
                YoutoNmGet = "準工業"
                Exit Function
            Case "工業専用地域"
                YoutoNmGet = "工業専用"
                Exit Function
            Case Else
                YoutoNmGet = strOrg
                Exit Function

        End Select

    End Function

#End Region

#Region "上中下旬"

    ''' <summary>
    ''' Maps a day of the month to a third of the month: up to 10 is 上旬, 11 to 20 is 中旬, and
    ''' anything higher is 下旬. Zero or negative values also give 上旬. CInt throws on text that is not
    ''' numeric.
    ''' </summary>
    Private Function DaysGetSeason(ByVal strDay As String) As String

        If CInt(strDay) <= 10 Then
            DaysGetSeason = "上旬"
        ElseIf CInt(strDay) <= 20 Then
            DaysGetSeason = "中旬"
        Else
            DaysGetSeason = "下旬"
        End If

    End Function

#End Region

#Region "キー接尾用関数"

    ''' <summary>
    ''' The expected confirmation date defaults to now plus gHp.intKakuninYotei days. The row's
    ''' 確認予定日 replaces it only when it parses as a date later than now.
    ''' </summary>
    Private Function returnKakuninYotei(ByVal row As DataRow) As Date

        Dim lngKakuninDate As Date = Nothing
        '初期設定は現在の日付に設定日数を加えた日付
        lngKakuninDate = Now.AddDays(gHp.intKakuninYotei)

        If IsDate(row("確認予定日")) Then

            If CDate(row("確認予定日")) > Now Then

                lngKakuninDate = CDate(row("確認予定日"))

            End If

        End If

        returnKakuninYotei = lngKakuninDate

    End Function

    ''' <summary>
    ''' The confirmation date defaults to now minus gHp.intKakuninYotei days. 確認日 holds a year
    ''' without its century, so "20" is put in front before it is parsed.
    ''' </summary>
    Private Function returnKakunin(ByVal row As DataRow) As Date

        Dim lngKakuninDate As Date = Nothing
        '初期設定は現在の日付から設定日数を引いた日付
        lngKakuninDate = Now.AddDays(-gHp.intKakuninYotei)

        If row("確認日").ToString <> "" Then

            ' The row value is used only when it falls after the default and no later than now.
            ' Otherwise the default is kept.
            If lngKakuninDate < ("20" & row("確認日").ToString) And CDate("20" & row("確認日").ToString) <= Now Then

                lngKakuninDate = CDate("20" & row("確認日").ToString)

            End If

        End If

        returnKakunin = lngKakuninDate

    End Function
#End Region

#Region "数値切り出し"
#Region "任意文字列で切り捨て処理"

    ''' <summary>
    ''' 任意文字列で切り捨てた文字列を返す
    ''' Example:
    ''' FormatDecimalCurrencyEx(100.11111, 2)
    ''' 出力:\100.11
    ''' </summary>
    ''' <param name="vValue"></param>
    ''' <param name="intCut"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FormatDecimalCurrencyEx(ByVal vValue As Object, Optional ByVal intCut As Integer = 4) As String
        '切り捨
        Dim strFormat As String

        ' The choice between formats looks at the original value, not the truncated one. "\\" in a
        ' VB Format string prints one literal backslash as the currency mark. Example: 100.11111
        ' with intCut 2 is truncated to 100.11 and prints as "\100.11". The format shows at most
        ' four decimals.
        If Val(vValue) = Fix(Val(vValue)) Then
            strFormat = "\\###,##0"
        Else
            strFormat = "\\###,##0.####"
        End If

        FormatDecimalCurrencyEx = Format(VBVarOmit(vValue, intCut), strFormat)
    End Function

#End Region

#Region "任意文字列で切り捨て"
    ''' <summary>
    ''' Truncates toward zero at nPos decimals by scaling, dropping the fraction, and scaling back.
    ''' For example, 100.11111 with 2 gives 10011.111, then 10011, then 100.11, and -1.239 gives
    ''' -1.23. Whole numbers come back as a Long, and any exception returns the input unchanged.
    ''' </summary>
    Private Function VBVarOmit(ByVal vValue As Double, ByVal nPos As Long) As Object
        Try
            If IsNumeric(vValue) Then
                If Val(vValue) = Fix(Val(vValue)) Then
                    VBVarOmit = CLng(vValue)
                Else
                    ' The scaled value goes through its string form into Decimal, so Fix works on
                    ' the decimal digits that were printed rather than the raw binary value.
                    VBVarOmit = (Fix(Decimal.Parse((vValue * (10 ^ nPos)).ToString, Globalization.NumberStyles.Currency))) / (10 ^ nPos)
                End If
            Else
                VBVarOmit = vValue
            End If
        Catch ex As Exception
            VBVarOmit = vValue
        End Try
    End Function

#End Region

#Region "任意文字列で切り上げ"

    ''' <summary>
    ''' Rounds away from zero at nPos decimals, so a positive number is never rounded down in
    ''' magnitude. Whole numbers are returned as they are, and an exception returns the input.
    ''' </summary>
    Private Function VBVarRaise(ByVal vValue As Double, ByVal nPos As Long) As Double
        Try
            Dim dblRet As Double
            If IsNumeric(vValue) Then
                If Val(vValue) = Fix(Val(vValue)) Then
                    dblRet = vValue
                Else
                    ' -Int(-x) is the ceiling of x. The ceiling is taken on the absolute scaled
                    ' Decimal, and then the sign is put back. For example, 3.17625 with 2 gives
                    ' 317.625, then 318, then 3.18; -1.231 gives -1.24.
                    dblRet = CDbl(Math.Sign(vValue) * -Int(-Math.Abs(CDec(vValue) * CDec(10 ^ nPos))) / CDec(10 ^ nPos))
                End If
            Else
                dblRet = vValue
            End If

            Return dblRet

        Catch ex As Exception
            Return vValue
        End Try

    End Function

#End Region
#End Region

#Region "坪面積変換"

    Private Function ConvTuboMensekiRaise(ByVal strMenseki As String) As String

        ' The text is read with Val, so anything that is not numeric counts as 0. The value is
        ' multiplied by 0.3025 and rounded up to two decimals: "100" gives 30.25.
        ConvTuboMensekiRaise = VBVarRaise(Val(strMenseki) * 0.3025, 2).ToString

    End Function

#End Region

#Region "徒歩距離距離変換"
    ''' <summary>
    ''' Converts intWalk to a distance at 80 m per unit. Values below 1 give "". Under 10000 m the
    ''' result is shown in metres, for example 12 gives "960m". From 10000 m on it is shown in km
    ''' rounded up to one decimal, so 125 gives "10km" and 130 gives "10.4km".
    ''' </summary>
    Private Function WalkDistanceConv(ByVal intWalk As Integer) As String
        Dim intDistance As Long

        If intWalk < 1 Then
            Return ""
        End If

        intDistance = intWalk * 80

        If intDistance < 10000 Then
            Return CStr(intDistance) & "m"
        Else
            Return CStr(VBVarRaise(intDistance / 1000, 1)) & "km"
        End If

    End Function

#End Region

#Region "初期化"
    ''' <summary>
    ''' Because the constructor is private, only code inside this class can create instances. It
    ''' starts _keyCollection as a one-element array.
    ''' </summary>
    Private Sub New()
        ReDim _keyCollection(0)
    End Sub

#End Region

#Region "固定キー取得"

    ''' <summary>
    ''' Maps an index to its marker constant. KEY_INDEX_START, KEY_INDEX_END and any unmapped value
    ''' give String.Empty.
    ''' </summary>
    Private Function GetFixedKey(ByVal Index As FIXED_KEY_INDEX) As String
        Select Case Index
            Case FIXED_KEY_INDEX.KEY_INDEX_COMPANY
                Return FIXED_KEY_COMPANY
            Case FIXED_KEY_INDEX.KEY_INDEX_EMAIL
                Return FIXED_KEY_EMAIL
            Case FIXED_KEY_INDEX.KEY_INDEX_TEL
                Return FIXED_KEY_TEL
            Case FIXED_KEY_INDEX.KEY_INDEX_FAX
                Return FIXED_KEY_FAX
            Case FIXED_KEY_INDEX.KEY_INDEX_ADDRESS
                Return FIXED_KEY_ADDRESS
            Case FIXED_KEY_INDEX.KEY_INDEX_URL
                Return FIXED_KEY_URL
            Case FIXED_KEY_INDEX.KEY_INDEX_PH_URL
                Return FIXED_KEY_PH_URL
            Case FIXED_KEY_INDEX.KEY_INDEX_TODAY
                Return FIXED_KEY_TODAY
            Case FIXED_KEY_INDEX.KEY_INDEX_ALL_COUNT
                Return FIXED_KEY_ALL_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_OPEN_COUNT
                Return FIXED_KEY_OPEN_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_REACH_COUNT
                Return FIXED_KEY_REACH_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_SYODAN_COUNT
                Return FIXED_KEY_SYODAN_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_HPUP_COUNT
                Return FIXED_KEY_HPUP_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_NONE_HPUP_COUNT
                Return FIXED_KEY_NONE_HPUP_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_NEW_COUNT
                Return FIXED_KEY_NEW_COUNT
            Case FIXED_KEY_INDEX.KEY_INDEX_MEMBER_COUNT
                Return FIXED_KEY_MEMBER_COUNT
            Case Else
                Return String.Empty
        End Select
    End Function

#End Region

#Region "固定キー置換"

    ''' <summary>
    ''' Replaces markers in three passes: fixed settings and counts by enum order, then the entries
    ''' collected in _matchKey through GetFixedKeyMast, then the row data for BukkenNum. Text that
    ''' is empty or has no marker is returned unchanged.
    ''' </summary>
    Public Function ReplaceKey(ByRef strText As String, Optional ByVal blnPrevInstance As Boolean = False, Optional ByVal BukkenNum As String = "") As String
        Dim strReplaced As String
        Dim strKey As String
        Dim strValue As String = String.Empty
        strKey = String.Empty
        strReplaced = String.Empty

        If strText = "" OrElse Not GetFixedKeyFromText(strText) Then
            Return strText
        End If

        strReplaced = strText

        For keyIndex As FIXED_KEY_INDEX = FIXED_KEY_INDEX.KEY_INDEX_START To FIXED_KEY_INDEX.KEY_INDEX_END
            ' Each pass rescans the current text, which also rebuilds _matchKey. The loop stops as
            ' soon as no marker is left.
            If Not GetFixedKeyFromText(strReplaced) Then
                Exit For
            End If

            strValue = String.Empty

            Select Case keyIndex
                ' The START and END bounds assign no key, so nothing new is replaced on those
                ' iterations.
                Case FIXED_KEY_INDEX.KEY_INDEX_START, FIXED_KEY_INDEX.KEY_INDEX_END

                Case FIXED_KEY_INDEX.KEY_INDEX_COMPANY
                    strValue = gHp.strCompany
                    strKey = FIXED_KEY_COMPANY
                Case FIXED_KEY_INDEX.KEY_INDEX_EMAIL
                    strValue = gHp.strEMail
                    strKey = FIXED_KEY_EMAIL
                Case FIXED_KEY_INDEX.KEY_INDEX_TEL
                    strValue = gHp.strPrTel
                    strKey = FIXED_KEY_TEL
                Case FIXED_KEY_INDEX.KEY_INDEX_FAX
                    strValue = gHp.strFax
                    strKey = FIXED_KEY_FAX
                Case FIXED_KEY_INDEX.KEY_INDEX_ADDRESS
                    strValue = gHp.strAddress
                    strKey = FIXED_KEY_ADDRESS
                Case FIXED_KEY_INDEX.KEY_INDEX_URL
                    strValue = gHp.strURL
                    strKey = FIXED_KEY_URL
                Case FIXED_KEY_INDEX.KEY_INDEX_PH_URL
                    strValue = gHp.strPhURL
                    strKey = FIXED_KEY_PH_URL
                Case FIXED_KEY_INDEX.KEY_INDEX_TODAY
                    strValue = GetTodayStyle()
                    strKey = FIXED_KEY_TODAY
                Case FIXED_KEY_INDEX.KEY_INDEX_ALL_COUNT
                    ' Each count is fetched through GetBukkenCount only while its cache field is
                    ' empty. After that, later calls on this instance reuse the stored string.
                    If _souBukken = String.Empty Then
                        _souBukken = GetBukkenCount(keyIndex)
                    End If
                    strValue = _souBukken
                    strKey = FIXED_KEY_ALL_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_OPEN_COUNT
                    If _akiBukken = String.Empty Then
                        _akiBukken = GetBukkenCount(keyIndex)
                    End If
                    strValue = _akiBukken
                    strKey = FIXED_KEY_OPEN_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_REACH_COUNT
                    If _seiyakuBukken = String.Empty Then
                        _seiyakuBukken = GetBukkenCount(keyIndex)
                    End If
                    strValue = _seiyakuBukken
                    strKey = FIXED_KEY_REACH_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_SYODAN_COUNT
                    If _syoudanBukken = String.Empty Then
                        _syoudanBukken = GetBukkenCount(keyIndex)
                    End If
                    strValue = _syoudanBukken
                    strKey = FIXED_KEY_SYODAN_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_HPUP_COUNT
                    If _hpKoukai = String.Empty Then
                        _hpKoukai = GetBukkenCount(keyIndex)
                    End If
                    strValue = _hpKoukai
                    strKey = FIXED_KEY_HPUP_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_NONE_HPUP_COUNT
                    If _hpMiKoukai = String.Empty Then
                        _hpMiKoukai = GetBukkenCount(keyIndex)
                    End If
                    strValue = _hpMiKoukai
                    strKey = FIXED_KEY_NONE_HPUP_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_NEW_COUNT
                    If _newBukken = String.Empty Then
                        _newBukken = GetBukkenCount(keyIndex)
                    End If
                    strValue = _newBukken
                    strKey = FIXED_KEY_NEW_COUNT
                Case FIXED_KEY_INDEX.KEY_INDEX_MEMBER_COUNT
                    If _kaiinBukken = String.Empty Then
                        _kaiinBukken = GetBukkenCount(keyIndex)
                    End If
                    strValue = _kaiinBukken
                    strKey = FIXED_KEY_MEMBER_COUNT
            End Select

            ' Every occurrence of the key is replaced, so a key repeated in the text needs only
            ' one pass.
            strReplaced = Replace(strReplaced, strKey, strValue)
        Next

        ' _matchKey still holds the scan from the start of the last loop iteration. Entries for
        ' which GetFixedKeyMast returns an empty string stay in the text for the next step.
        If _matchKey IsNot Nothing Then
            For I As Integer = 0 To _matchKey.GetUpperBound(0)
                If _matchKey.GetUpperBound(0) >= I Then
                    strValue = GetFixedKeyMast(_matchKey(I), blnPrevInstance)
                    strKey = _matchKey(I)
                    If strValue <> String.Empty Then
                        strReplaced = Replace(strReplaced, strKey, strValue)
                    End If
                End If
            Next
        End If

        ' Markers left after the first two passes are handed to GetBukkenFieldData together with
        ' BukkenNum.
        If GetFixedKeyFromText(strReplaced) Then
            strReplaced = GetBukkenFieldData(strReplaced, BukkenNum)
        End If

        Return strReplaced
    End Function

    ''' <summary>
    ''' Returns whether strText contains a marker, and as a side effect replaces _matchKey with
    ''' every marker found, in order. Duplicates are kept as separate entries. When there is no
    ''' match, _matchKey stays Nothing.
    ''' </summary>
    Private Function GetFixedKeyFromText(ByRef strText As String) As Boolean
        Dim intIndex As Integer = 0
        _matchKey = Nothing
        ' A marker is "[[ %", then the shortest run of text, then "% ]]", with exactly one space
        ' on each side. The lazy match keeps two markers on one line apart. Because "." does not
        ' match a line break, a marker cannot span lines.
        Dim objRegex As Regex = New Regex("\[\[ \%.*?\% \]\]", RegexOptions.IgnoreCase Or RegexOptions.Multiline)

        Try
            Dim objMatches As MatchCollection
            Dim objMatch As Match

            With objRegex
                If .IsMatch(strText) Then
                    objMatches = objRegex.Matches(strText)
                    For Each objMatch In objMatches
                        If _matchKey Is Nothing Then
                            intIndex = 0
                        Else
                            intIndex = UBound(_matchKey) + 1
                        End If
                        ' The array grows by one slot per match, with Preserve keeping the earlier
                        ' entries.
                        ReDim Preserve _matchKey(intIndex)
                        _matchKey(intIndex) = objMatch.Value
                    Next
                    objMatches = Nothing
                    Return True
                End If
                Return False
            End With

        Catch ex As Exception
            ' The failure is logged as a warning and then rethrown, so callers still see the
            ' exception.
            cLogger.LogWrite("[FixedKeyConverter][GetFixedKeyFromText->Catch]", cLogger.MessageType.Warn, ex)
            Throw
        Finally
            objRegex = Nothing
        End Try
    End Function

#End Region
End Class
