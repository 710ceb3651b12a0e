' Builds display text for a property detail view: an HTML price-change history read through the
' shared connection Me._conn, floor descriptions, building-age wording, setback text with areas in
' square metres and tsubo, and confirmation dates that fall back to windows set by cProperty.gHp.
' SetBackConv relies on VBVarRaise and ConvTuboMensekiRaise, and ConvTuboMensekiRaise in turn
' rounds through VBVarRaise. GetRentReportMobile needs the connection open before it is called,
' logs any failure, and returns whatever text it had built up to that point.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class cDetail
    Implements IDisposable

    ''' <summary>賃料変動履歴の取得（スマオ2は除く）</summary>
    Private Function GetRentReportMobile(ByVal lngBukkenNo As Long) As String
        Dim strData As String = ""
        Dim objDataReader As OleDbDataReader = Nothing
        Dim sql As New Text.StringBuilder
        ' The culture is forced to en-US with a Gregorian calendar so the date literal in the
        ' query always has a Western yyyy/MM/dd year, whatever the machine's culture.
        Dim cultureUs As New System.Globalization.CultureInfo("en-US", True)
        cultureUs.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar

        sql.AppendLine("SELECT")
        sql.AppendLine("  ID, ")
        sql.AppendLine("  物件No, ")
        sql.AppendLine("  属性, ")
        sql.AppendLine("  金額, ")
        sql.AppendLine("  金額変更前, ")
        sql.AppendLine("  単位, ")
        sql.AppendLine("  日付, ")
        sql.AppendLine("  HP掲載, ")
        sql.AppendLine("  コメント ")
        sql.AppendLine("FROM")
        sql.AppendLine("  価格履歴マスタ ")
        sql.AppendLine("WHERE")
        sql.AppendLine("  物件No = " & lngBukkenNo & " AND")
        sql.AppendLine("  HP掲載 = TRUE AND")
        ' The window covers today plus the previous intPayChangeListing−1 days, so a setting of 30
        ' gives Now.AddDays(-29).
        sql.AppendLine("  日付>='" & Now.AddDays(-1 * (cProperty.gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultureUs) & "'")
        sql.AppendLine("ORDER BY 日付 DESC")

        Try
            Using cmd As New OleDb.OleDbCommand(sql.ToString(), Me._conn)
                objDataReader = cmd.ExecuteReader()
                Do Until objDataReader.Read = False
                    '変動履歴コメントのみ表示
                    If cProperty.gHp.intPayAppear = 0 Then
                        If objDataReader("コメント").ToString <> "" Then
                            strData = strData & "<br>" & objDataReader("日付").ToString & "&nbsp;『" & _
                                        objDataReader("コメント").ToString & "』"
                        End If
                    Else
                        ' The first entry is prefixed with one <br> and later entries with two.
                        ' Amounts get thousands separators, so 85000 becomes "85,000" followed by
                        ' the unit.
                        strData = strData & CStr(IIf(strData = "", "<br>", "<br><br>")) & objDataReader("日付").ToString & _
                            "<br>" & Format(CDbl(objDataReader("金額変更前")), "###,##0") & objDataReader("単位").ToString & _
                            "&nbsp;→&nbsp;" & Format(CDbl(objDataReader("金額")), "###,##0") & objDataReader("単位").ToString & _
                            CStr(IIf(objDataReader("コメント").ToString <> "", "<br>" & "『" & objDataReader("コメント").ToString & "』", ""))
                    End If
                Loop
            End Using
        Catch ex As Exception
            cLogger.LogWrite(ex.Message, cLogger.MessageType.Err, ex)
        Finally
            ' The Using block only disposes the command, so the reader is closed here, including
            ' after an exception.
            If Not (objDataReader Is Nothing) Then objDataReader.Close()
        End Try

        Return strData
    End Function

    ''' <summary> 日を上旬、中旬、下旬に変換 </summary>
    Private Function DaysGetSeason(ByVal strDay As String) As String
        ' Days 1–10 give 上旬, 11–20 give 中旬 and anything higher gives 下旬. For example, "15" gives
        ' 中旬. A non-numeric string makes CInt throw.
        If CInt(strDay) <= 10 Then
            DaysGetSeason = "上旬"
        ElseIf CInt(strDay) <= 20 Then
            DaysGetSeason = "中旬"
        Else
            DaysGetSeason = "下旬"
        End If
    End Function

    ''' <summary>
    ''' 階数文字列作成
    ''' </summary>
    ''' <param name="intSyubetu">物件種別</param>
    ''' <param name="intUpKai">地上階</param>
    ''' <param name="intDownKai">地下階</param>
    ''' <param name="intKaidate">階建</param>
    Private Function GetKaiString(ByVal intSyubetu As Integer, ByVal intUpKai As Integer, _
        ByVal intDownKai As Integer, ByVal intKaidate As Integer) As String
        Dim strReturn As String = ""
        Dim strReturn2 As String = ""
        ' When all three counts are zero or negative, the result is empty.
        If (intUpKai <= 0 And intDownKai <= 0 And intKaidate <= 0) Then
            Return ""
        End If
        If intKaidate > 0 Then
            strReturn2 = intKaidate & "階建"
        End If
        If intUpKai > 0 Then
            ' The "地上:" label is added only when the type is neither 0 nor 1, and type 1 never
            ' shows basement floors.
            If intSyubetu <> 0 And intSyubetu <> 1 Then
                strReturn = "地上:"
            End If
            strReturn = strReturn & intUpKai & "階"
        End If
        If intDownKai > 0 And intSyubetu <> 1 Then
            strReturn = strReturn & " 地下:" & intDownKai & "階"
        End If

        If strReturn2 = "" Then
            Return strReturn
        Else
            ' The two parts are joined with "／". For example, type 0, 3 floors up and 10 stories
            ' gives "3階／10階建", while type 2, 5 up and 1 down with no story count gives "地上:5階
            ' 地下:1階".
            Return strReturn & IIf(strReturn = "", "", "／").ToString & strReturn2
        End If
    End Function

    ''' <summary>指定した桁以降の小数点を切り捨てる</summary>
    Private Function FormatDecimalOmit(ByVal dblValue As Double, ByVal pos As Integer)
        Dim digit As Double
        Dim ret As Double
        digit = Math.Pow(10, pos)
        ' This truncates toward zero: 2.789 with pos 2 gives Floor(278.9)/100 = 2.78, and -2.789
        ' gives Ceiling(-278.9)/100 = -2.78.
        If dblValue > 0 Then
            ret = Math.Floor(dblValue * digit) / digit
        Else
            ret = Math.Ceiling(dblValue * digit) / digit
        End If

        Return ret
    End Function

    ''' <summary> 築年月日、入力中を「築年」変換します </summary>
    Private Function ConvChikunen(ByVal strChikunen As String, Optional ByVal HpFlg As Boolean = False) As String
        Dim lngDate As Long
        Dim strBuf As String = ""
        ' 入力中なら
        If strChikunen = "" Or Len(strChikunen) < 6 Then Return ""
        ' 日付に月初の1日を設定
        If Right(strChikunen, 2) = "00" Then strChikunen = Left(strChikunen, Len(strChikunen) - 2) & "01"
        If IsDate(strChikunen) Then
            ' DateDiff with "m" counts calendar month boundaries crossed, not elapsed days.
            lngDate = DateDiff("m", CDate(strChikunen & ""), Now)

            If lngDate < 0 Then
                strBuf = "未完成"
            ElseIf lngDate < 12 Then
                If HpFlg Then
                    strBuf = cProperty.gHp.strShinchiku
                Else
                    strBuf = "築1年未満"
                End If
            Else
                ' Whole years are counted by integer division, so 30 months gives 築2年.
                strBuf = "築" & lngDate \ 12 & "年"
            End If
        End If
        ConvChikunen = strBuf
    End Function

    ''' <summary> セットバック区分文字列変換 </summary>
    Private Function SetBackConv(ByVal strKubun As String, ByVal space As Single, ByVal distance As Single, _
                                 Optional HpFlg As Boolean = False, Optional ByVal fullWidth As Boolean = False) As String
        Dim strBuf As String = ""

        If strKubun = "" Then Return ""
        If strKubun = "無" Then Return strKubun
        If strKubun = "済" Then Return "セットバック済"
        If strKubun = "有" Then
            strBuf = strKubun
            If space > 0.0F Then
                ' The area is rounded up to two decimals, and HpFlg picks between "平米" and "㎡".
                ' The tsubo figure is derived from the raw area.
                strBuf = strBuf & " 面積" & VBVarRaise(CDbl(CDec(space)), 2) & IIf(HpFlg = False, "平米", "㎡").ToString() & _
                         "(" & ConvTuboMensekiRaise(space.ToString()) & "坪)"
            End If
            If distance > 0.0F Then
                strBuf = strBuf & " 距離" & VBVarRaise(CDbl(CDec(distance)), 2) & IIf(fullWidth = False, "m", "ｍ").ToString()
            End If
        End If

        SetBackConv = strBuf
    End Function

    ''' <summary>変動低下価格を表示する為の加工（切り上げ）</summary>
    Private Function VBVarRaise(ByVal vValue As Double, ByVal nPos As Long) As Double
        Dim varData As Double
        Try
            If IsNumeric(vValue) Then
                If Val(vValue) = Fix(Val(vValue)) Then
                    varData = vValue
                Else
                    ' -Int(-x) is the ceiling of the absolute value, and the sign is then
                    ' reapplied, so rounding goes away from zero. For example, 12.341 with nPos 2
                    ' gives ceiling(1234.1)/100 = 12.35, and -12.341 gives -12.35. Whole numbers
                    ' skip this and are returned unchanged.
                    varData = CDbl((Math.Sign(vValue) * -Int(-Math.Abs(CDec(vValue) * CDec(10 ^ nPos)))) / CDec(10 ^ nPos))
                End If
            Else
                varData = vValue
            End If
            Return varData
        Catch ex As Exception
            ' If the computation fails, the input is returned unrounded.
            Return vValue
        End Try
    End Function

    ''' <summary>坪数変換（切り上げ）</summary>
    Private Function ConvTuboMensekiRaise(ByVal strMenseki As String) As String
        ' One square metre is multiplied by 0.3025. For example, "50" gives 15.125, which rounds
        ' up to 15.13. A non-numeric string gives 0 through Val.
        Return VBVarRaise((Val(strMenseki) * 0.3025), 2).ToString()
    End Function

    ''' <summary>構造体の定義</summary>
    Private Structure STRUCT_APPEAR
        Public strAppear As String      '表記
        Public strField As String       'フィールド名
    End Structure

    '----------------------------------------------------------------------------------------------------------------
    ' 確認予定日を返す
    '   確認予定日に日付がない場合は、システム日付＋HP反映日数（確認予定）を返す
    '----------------------------------------------------------------------------------------------------------------
    Private Function returnKakuninYotei(ByVal row As System.Data.DataRow) As Date
        Dim ret As Date

        ' 初期値 システム日付＋HP反映日数（確認予定）を返す
        ret = Now.AddDays(cProperty.gHp.intKakuninYotei)
        ' 存在する場合は、確認予定日を返す
        If IsDate(row("確認予定日")) AndAlso Date.Compare(CDate(row("確認予定日")), Now) > 0 Then
            ret = CDate(row("確認予定日"))
        End If

        Return ret
    End Function

    '----------------------------------------------------------------------------------------------------------------
    ' 確認日を返す
    '   確認日が現在を基準とした反映期間内で、かつ現在以前の場合のみ確認日を返す
    '----------------------------------------------------------------------------------------------------------------
    Private Function returnKakunin(ByVal row As System.Data.DataRow) As Date
        Dim ret As Date

        ' 初期値 システム日付－HP反映日数（確認予定）を返す
        ret = Now.AddDays(-cProperty.gHp.intKakuninYotei)
        '反映期間内で現在以前であれば確認日を返す。
        If row("確認日").ToString <> "" AndAlso (Date.Compare(ret, CDate("20" & row("確認日").ToString)) < 0 And Date.Compare(CDate("20" & row("確認日").ToString), Now) <= 0) Then
            ret = CDate("20" & row("確認日").ToString)
        End If

        Return ret
    End Function
End Class
