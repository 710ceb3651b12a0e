' Builds HTML fragments for a property detail page: a contact link to a request form, YouTube
' embeds, a loan calculator block, and the substitution of "[[ %key% ]]" placeholders with values
' from a property row. Most helpers read shared settings from gHp. LoanSyubetuGet decides whether
' MakeLoanCalcHTML renders anything at all. CustomReplace uses GetFixedKeyFromText to find
' placeholders, fills those it recognises through _cFixedKey.FuncIndicate, and then passes the
' whole text to _cFixedKey.ReplaceKey for the rest.
Option Explicit On

Imports System.Text.RegularExpressions

Partial Public Class cDetail
    Implements System.IDisposable

    ''' <summary>
    ''' 希望条件リンクを返す
    ''' </summary>
    ''' <param name="hpCategoryColor"></param>
    ''' <param name="intkaiin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function KiboJoken(ByRef hpCategoryColor As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal intkaiin As Integer, ByVal koukaiOption As Long) As String
        Dim text As String = ""
        ' An empty file name yields an empty string, so no link is emitted.
        If hpCategoryColor.strKiboFileName <> "" Then

            ' Relative paths are wrapped in a contact div and rebased two levels up. Absolute
            ' paths become a bare anchor with a title attribute, no div and no trailing line
            ' break.
            If ConfirmAbsolutePath(hpCategoryColor.strKiboFileName) = False Then
                text = "        <div class=""contact"">"
                '非会員ONLY（公開オプション2を除く）or テストモードリンク変換処理
                text &= "<a href=""../../" & IIf(koukaiOption <> 2 And intkaiin = 1 And (gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0), "../", "") & ConfirmFirstSrush(hpCategoryColor.strKiboFileName) & """ target=""" & hpCategoryColor.strKiboTarget & """>"
                text &= hpCategoryColor.strKiboTitle
                text &= "</a>"
                text &= "</div>" & vbCrLf
            Else
                text = "<a href=""" & hpCategoryColor.strKiboFileName & """ target=""" & hpCategoryColor.strKiboTarget & """ title=""" & hpCategoryColor.strKiboTitle & """>"
                text &= hpCategoryColor.strKiboTitle
                text &= "</a>"
            End If

        End If
        Return text
    End Function

    ''' <summary>
    ''' リンク区分に応じたターゲット属性を返す
    ''' </summary>
    ''' <param name="intLinkTarget"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTarget(ByVal intLinkTarget As Integer) As String
        Dim ret As String
        ' Codes 3 and any unknown value both give "_top", so out-of-range settings fall back to
        ' the top frame.
        Select Case intLinkTarget
            Case 0
                ret = "_blank"
            Case 1
                ret = "_parent"
            Case 2
                ret = "_self"
            Case 3
                ret = "_top"
            Case Else
                ret = "_top"
        End Select
        Return ret

    End Function

    ''' <summary>
    ''' Removes one leading slash, so "/a/b.html" becomes "a/b.html". Text without a leading slash
    ''' is returned unchanged, and an empty input gives an empty string.
    ''' </summary>
    Private Function ConfirmFirstSrush(ByVal strLink As String) As String
        Dim ret As String = ""
        If strLink <> "" Then
            If Left(strLink, 1) = "/" Then
                ret = Right(strLink, (Len(strLink) - 1))
            Else
                ret = strLink
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' ローン計算を表示するか
    ''' </summary>
    ''' <param name="lngSyubetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoanSyubetuGet(ByVal lngSyubetu As Long) As Boolean
        Dim ret As Boolean = False
        ' With design 1, any positive intLoanCalcOn turns the calculator on for every type.
        ' Otherwise intLoanCalcOn is a bit mask, with one bit per type.
        If gHp.intDesign = 1 Then
            If gHp.intLoanCalcOn > 0 Then ret = True
        Else
            Dim strKetaWk10 As Integer
            Dim strKetaWk2 As String
            strKetaWk10 = gHp.intLoanCalcOn
            strKetaWk2 = Convert10to2(strKetaWk10)
            ' The binary string is read from the right, so type 0 checks its last character. For
            ' example, intLoanCalcOn 5 gives "00101": type 0 reads position 5 ("1", shown), type 1
            ' reads position 4 ("0", hidden), and type 2 reads position 3 ("1", shown).
            If Mid(strKetaWk2, 5 - lngSyubetu, 1) = "1" Then
                ret = True
            End If
        End If

        Return ret
    End Function

    Private Function Convert10to2(ByVal value As Long) As String
        Dim i As Long
        Dim ret As String = ""
        ' Bits are tested from the lowest upward, and each digit is prepended, so the most
        ' significant bit ends up on the left. A value of 0 never enters the loop and becomes
        ' "00000" through the padding.
        Do While value >= (2 ^ i)
            If (value And (2 ^ i)) <> 0 Then
                ret = "1" & ret
            Else
                ret = "0" & ret
            End If
            i = i + 1
        Loop
        ' Pads to five digits so that LoanSyubetuGet's fixed positions 1 to 5 always exist for
        ' small masks.
        If Len(ret) < 5 Then
            Do While Len(ret) < 5
                ret = "0" & ret
            Loop
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Youtubeコード作成
    ''' </summary>
    ''' <param name="movieCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateYoutubeCode(ByVal movieCode As String, Optional blnDesign As Boolean = False) As String
        Dim ret As String = ""
        Dim lngHeight,
            lngWidth As Long
        Dim strPre As String = ""
        Dim strCode As String
        Dim strAfter As String = ""
        ' Width and height come from the shared gHp settings, not from the caller.
        lngWidth = gHp.lngYoutubeWidth
        lngHeight = gHp.lngYoutubeHeight
        ' An empty code returns nothing, so no empty iframe is written.
        If movieCode = "" Then Return ""
        ' The design variant wraps the iframe in an interior_movie div.
        If blnDesign Then
            strPre = "<div class=""interior_movie"">" & vbCrLf
            strAfter = "</div>"
        End If
        ' "rel=0" is added only when intYoutubeRel is 0. "wmode=transparent" is always appended.
        strCode = "<iframe width=""" & lngWidth & """ height=""" & lngHeight & """ src=""http://www.youtube.com/embed/" & _
            movieCode & IIf(gHp.intYoutubeRel = 0, "?rel=0&wmode=transparent", "?wmode=transparent") & """ frameborder=""0"" allowfullscreen></iframe>" & vbCrLf
        ret = strPre & strCode & strAfter
        Return ret
    End Function

    ''' <summary>
    ''' ローン計算HTML作成
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="hpCategoryColor"></param>
    ''' <param name="nSyubetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeLoanCalcHTML(ByVal row As System.Data.DataRow, ByVal hpCategoryColor As cDefine.HP_CATEGORY_COLOR_CLASS, Optional nSyubetu As Long = 0) As String

        Dim loanHTML As String = ""
        ' This check runs before the template file is read, so disabled types cost no file access.
        Dim isDrawLoanCalc As Boolean = LoanSyubetuGet(nSyubetu)
        If Not isDrawLoanCalc Then
            Return ""
        End If

        loanHTML = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_LC.txt")

        ' The price is filled in for every type, using FormatDecimalCurrency with 4 as its second
        ' argument.
        Dim strPrice As String = FormatDecimalCurrency(row("価格"), 4)
        loanHTML = Replace(loanHTML, "[[ %価格% ]]", strPrice)
        ' Types 0 and 3 use the _kz loan defaults, types 1 and 4 use _mi, and type 2 uses _t. Any
        ' other type replaces only the price, and the remaining placeholders stay in the output.
        Select Case nSyubetu
            Case 0
                '考慮しない
                loanHTML = Replace(loanHTML, "[[ %頭金% ]]", hpCategoryColor.intLoanDownPay_kz.ToString)
                loanHTML = Replace(loanHTML, "[[ %ボーナス返済額% ]]", hpCategoryColor.intLoanBonus_kz.ToString)
                loanHTML = Replace(loanHTML, "[[ %借入期間% ]]", hpCategoryColor.intLoanSpan_kz.ToString)
                loanHTML = Replace(loanHTML, "[[ %金利% ]]", hpCategoryColor.strLoanRate_kz)
            Case 1
                '考慮（指定なし）
                loanHTML = Replace(loanHTML, "[[ %頭金% ]]", hpCategoryColor.intLoanDownPay_mi.ToString)
                loanHTML = Replace(loanHTML, "[[ %ボーナス返済額% ]]", hpCategoryColor.intLoanBonus_mi.ToString)
                loanHTML = Replace(loanHTML, "[[ %借入期間% ]]", hpCategoryColor.intLoanSpan_mi.ToString)
                loanHTML = Replace(loanHTML, "[[ %金利% ]]", hpCategoryColor.strLoanRate_mi)
            Case 2
                '考慮（戸建）
                loanHTML = Replace(loanHTML, "[[ %頭金% ]]", hpCategoryColor.intLoanDownPay_t.ToString)
                loanHTML = Replace(loanHTML, "[[ %ボーナス返済額% ]]", hpCategoryColor.intLoanBonus_t.ToString)
                loanHTML = Replace(loanHTML, "[[ %借入期間% ]]", hpCategoryColor.intLoanSpan_t.ToString)
                loanHTML = Replace(loanHTML, "[[ %金利% ]]", hpCategoryColor.strLoanRate_t)
            Case 3
                '考慮しない（マンションのみ）
                loanHTML = Replace(loanHTML, "[[ %頭金% ]]", hpCategoryColor.intLoanDownPay_kz.ToString)
                loanHTML = Replace(loanHTML, "[[ %ボーナス返済額% ]]", hpCategoryColor.intLoanBonus_kz.ToString)
                loanHTML = Replace(loanHTML, "[[ %借入期間% ]]", hpCategoryColor.intLoanSpan_kz.ToString)
                loanHTML = Replace(loanHTML, "[[ %金利% ]]", hpCategoryColor.strLoanRate_kz)
            Case 4
                '考慮しない（戸建のみ）
                loanHTML = Replace(loanHTML, "[[ %頭金% ]]", hpCategoryColor.intLoanDownPay_mi.ToString)
                loanHTML = Replace(loanHTML, "[[ %ボーナス返済額% ]]", hpCategoryColor.intLoanBonus_mi.ToString)
                loanHTML = Replace(loanHTML, "[[ %借入期間% ]]", hpCategoryColor.intLoanSpan_mi.ToString)
                loanHTML = Replace(loanHTML, "[[ %金利% ]]", hpCategoryColor.strLoanRate_mi)
        End Select

        Return loanHTML
    End Function

    ''' <summary>
    ''' 物件詳細独自置換え処理
    ''' </summary>
    ''' <param name="replaceText"></param>
    ''' <param name="row"></param>
    ''' <param name="intkaiin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CustomReplace(ByVal replaceText As String, ByVal row As DataRow, ByVal intkaiin As Integer) As String
        Dim lngBknum As Long = row.Item("物件番号")
        Dim arylist As New ArrayList
        Dim lastFixedKey As String
        Dim strReturn As String
        ' Every column name of DtBukken counts as a valid placeholder key below.
        For Each wCol As DataColumn In DtBukken.Columns
            arylist.Add(wCol.ColumnName)
        Next

        strReturn = replaceText

        If strReturn <> "" Then
            Dim FixedKeyAry() As String = GetFixedKeyFromText(strReturn)
            If SafeArrayGetDim(FixedKeyAry) <> 0 Then
                For i As Integer = 0 To FixedKeyAry.Length - 1
                    ' The detail price is built here, not through FuncIndicate: the prefix from
                    ' ComfirmYachinChange, then the formatted price, then "万円".
                    If FixedKeyAry(i) = "[[ %詳細価格% ]]" Then
                        strReturn = Replace(strReturn, _
                        "[[ %詳細価格% ]]", _
                           ComfirmYachinChange(row.Item("物件番号"), row.Item("公開オプション"), False, intkaiin, False) & _
                           FormatDecimalCurrency(row.Item("価格"), 4) & "万円")
                    Else
                        ' Strips the "[[ %" and "% ]]" delimiters to get the bare key, such as
                        ' "学区" from "[[ %学区% ]]".
                        lastFixedKey = FixedKeyAry(i)
                        lastFixedKey = Replace(lastFixedKey, "[[ %", "")
                        lastFixedKey = Replace(lastFixedKey, "% ]]", "")
                        ' A key matches either a column name or one of the derived names listed in
                        ' this condition. Derived names do not depend on str, so they match on the
                        ' first pass. Only the first match triggers a replacement, then the loop
                        ' exits.
                        For Each str As String In arylist
                            If lastFixedKey = str Or _
                               lastFixedKey = gHp.strTrainNm Or lastFixedKey = gHp.strTrainNm & "2" Or lastFixedKey = gHp.strTrainNm & "3" Or _
                               lastFixedKey = gHp.strStationNm Or lastFixedKey = gHp.strStationNm & "2" Or lastFixedKey = gHp.strStationNm & "3" Or _
                               lastFixedKey = "階／階建" Or lastFixedKey = "バス停最寄施設" Or _
                               lastFixedKey = "交通" Or lastFixedKey = "交通(距離)" Or _
                               lastFixedKey = "価格履歴" Or lastFixedKey = "学区" Or lastFixedKey = "接道(全て)" Or _
                               lastFixedKey = "接道1" Or lastFixedKey = "接道2" Or lastFixedKey = "接道3" Or lastFixedKey = "接道4" Or _
                               lastFixedKey = "諸費用(全て)" Or lastFixedKey = "諸費用1" Or lastFixedKey = "諸費用2" Or lastFixedKey = "諸費用3" Or lastFixedKey = "諸費用4" Or _
                               lastFixedKey = "借地期間" Or lastFixedKey = "借地期限" Or lastFixedKey = "利回り" Or lastFixedKey = "経路" Or _
                               lastFixedKey = "経路(距離)" Or lastFixedKey = "土地面積(坪)" Or lastFixedKey = "土地面積㎡(坪)" Or _
                               lastFixedKey = "建物面積(坪)" Or lastFixedKey = "建物面積㎡(坪)" Or lastFixedKey = "私道面積(坪)" Or _
                               lastFixedKey = "私道面積㎡(坪)" Or lastFixedKey = "バルコニ面積(坪)" Or lastFixedKey = "バルコニ面積㎡(坪)" Or _
                               lastFixedKey = "築年数" Or lastFixedKey = "和暦築年月(築年数)" Or _
                               lastFixedKey = "西暦築年月(築年数)" Or lastFixedKey = "小学校区(時間)" Or _
                               lastFixedKey = "中学校区(時間)" Or lastFixedKey = "学区(時間)" Or lastFixedKey = "フリーテキスト" Or lastFixedKey = "セットバック" Or _
                               lastFixedKey = "徒歩_停歩" Or _
                               lastFixedKey = "セットバック面積(坪)" Or lastFixedKey = "セットバック面積㎡(坪)" Then
                                ' Replace substitutes every occurrence at once. A key that appears
                                ' twice in FixedKeyAry finds nothing left to replace on its second
                                ' pass.
                                strReturn = Replace(strReturn, FixedKeyAry(i), _
                                _cFixedKey.FuncIndicate(row, lastFixedKey, False, "", False, intkaiin))

                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        End If
        ' Placeholders not recognised above stay in the text and are handled here, with the
        ' property number as a string.
        strReturn = _cFixedKey.ReplaceKey(strReturn, False, row("物件番号").ToString)

        Return strReturn

    End Function

    Private Function GetFixedKeyFromText(strText As String) As String()
        Dim ret() As String = Nothing
        ' The lazy ".*?" makes adjacent keys, as in "[[ %A% ]]…[[ %B% ]]", match separately rather
        ' than as one span. Keys broken across a line break are not found, because "." does not
        ' match a newline.
        Dim KeyMatcher As MatchCollection = Regex.Matches(strText, "\[\[ \%.*?\% \]\]")
        Dim intCount As Integer = 0
        ' With no matches, the array is sized to -1, which gives an empty array, so callers' loops
        ' run zero times.
        ReDim ret(KeyMatcher.Count - 1)
        For intCount = 0 To KeyMatcher.Count - 1
            ret(intCount) = KeyMatcher(intCount).Value
        Next
        Return ret
    End Function
End Class
