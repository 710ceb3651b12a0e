Option Explicit On

Imports System

''' <summary>
''' 定型文字列を管理するクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class cFixedKey : Implements IDisposable

    ''' <summary>
    ''' Members count up from KEY_INDEX_COMPANY = 0, so KEY_INDEX_MEMBER_COUNT is 23 and
    ''' KEY_INDEX_END is 24. KEY_INDEX_START and KEY_INDEX_END sit one step outside the keys, so a
    ''' loop from START + 1 to END - 1 visits 24 keys. Inserting a member shifts every later value,
    ''' wherever those values are stored or used as positions.
    ''' </summary>
    Private Enum FIXED_KEY_INDEX
        KEY_INDEX_START = -1
        KEY_INDEX_COMPANY = 0
        KEY_INDEX_EMAIL
        KEY_INDEX_TEL
        KEY_INDEX_FAX
        KEY_INDEX_ADDRESS
        KEY_INDEX_URL
        KEY_INDEX_PH_URL
        KEY_INDEX_CUSTNAME
        KEY_INDEX_LAST_CUSTNAME
        KEY_INDEX_FIRST_CUSTNAME
        KEY_INDEX_TANTONAME
        KEY_INDEX_CUSTOFFICE
        KEY_INDEX_CUSTSECTION
        KEY_INDEX_CUSTPOST
        KEY_INDEX_AGENTNAME
        KEY_INDEX_TODAY
        KEY_INDEX_ALL_COUNT
        KEY_INDEX_OPEN_COUNT
        KEY_INDEX_REACH_COUNT
        KEY_INDEX_SYODAN_COUNT
        KEY_INDEX_HPUP_COUNT
        KEY_INDEX_NONE_HPUP_COUNT
        KEY_INDEX_NEW_COUNT
        KEY_INDEX_MEMBER_COUNT
        KEY_INDEX_END
    End Enum

    ''' <summary>
    ''' Values run from 0 to 2 in declaration order. enmBukkenSearch is pinned to 0, so it is also
    ''' the value of an uninitialised variable of this type.
    ''' </summary>
    Private Enum FIXED_KEY_MAKEMODE
        enmBukkenSearch = 0
        enmUseFixedKey
        enmFreeMake
    End Enum

    ''' <summary>
    ''' Values run from 0 to 6, and JAPAN_STYLE is 6. Reordering members changes the number of every
    ''' later one.
    ''' </summary>
    Private Enum STRUCT_TODAY_STYLE
        STYLE_MMDD = 0
        STYLE_YYMMDD
        STYLE_YYYYMMDD
        JAPAN_MMDD
        JAPAN_YYMMDD
        JAPAN_YYYYMMDD
        JAPAN_STYLE
    End Enum



    ''' <summary>
    ''' 指定されたキーワードの棟の場合に表示する帖子を返す。
    ''' </summary>
    ''' <param name="strKomoku">キーワード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FuncIndicateTou(ByVal row As DataRow, ByVal strKomoku As String) As String
        ' Every range case returns "&nbsp;" rather than an empty string when no value exists, so
        ' the HTML cell still renders. Only an empty keyword or a caught exception yields "".
        Dim strRet As String = String.Empty

        ' The Try covers the whole body, including the FuncIndicate call for unmatched keywords,
        ' so an exception thrown inside that call also ends in the Catch and yields "".
        Try

            ' An empty keyword skips both the range cases and the general formatter and returns
            ' String.Empty.
            If (strKomoku <> "") Then
                ' Keywords match as whole strings, so only these exact labels take the special
                ' formatting; a label without the (棟) suffix, such as "価格", goes to FuncIndicate.
                ' Range values come from Me.struct, while the comment and 種別 cases read the given
                ' row.
                Select Case strKomoku
                    Case "価格(棟)"
                        ' Each (棟) range case follows the same pattern: min alone, max alone, or
                        ' "min ～ max". For example, min 3000 and max 4500 give "3000万円 ～ 4500万円",
                        ' and min 3000 with an empty max gives "3000万円".
                        If (Me.struct.MinKakaku <> "") Then
                            ' Bounds are held as strings and appended as stored, with no number
                            ' formatting, so "3000" becomes "3000万円" exactly.
                            strRet = Me.struct.MinKakaku & "万円"
                        End If
                        If (Me.struct.MaxKakaku <> "") Then
                            ' Equal min and max collapse to one value. The match is on the
                            ' formatted text, not on numbers, so "3000" and "3000.0" would still
                            ' show as a range.
                            If (strRet = (Me.struct.MaxKakaku & "万円")) Then
                            ElseIf (strRet <> "") Then
                                ' Every range case uses the same separator, a full-width tilde
                                ' with a space on each side, so ranges look alike across fields.
                                strRet = strRet & " ～ " & (Me.struct.MaxKakaku & "万円")
                            Else
                                strRet = (Me.struct.MaxKakaku & "万円")
                            End If
                        End If
                        ' IIf returns Object and evaluates both branches, hence the ToString on
                        ' its result.
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        ' Each matched case returns here, so control never reaches the
                        ' FuncIndicate call after End Select for these keywords.
                        Return strRet

                    ' Same min/max pattern on MinBalcony and MaxBalcony. The unit is the HTML
                    ' markup m<sup>2</sup>, so the text is meant for an HTML page and would show
                    ' the tags as plain text anywhere else.
                    Case "バルコニ面積(棟)"
                        If (Me.struct.MinBalcony <> "") Then
                            strRet = Me.struct.MinBalcony & "m<sup>2</sup>"
                        End If
                        If (Me.struct.MaxBalcony <> "") Then
                            If (strRet = (Me.struct.MaxBalcony & "m<sup>2</sup>")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxBalcony & "m<sup>2</sup>")
                            Else
                                strRet = (Me.struct.MaxBalcony & "m<sup>2</sup>")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Same min/max pattern on MinTateMen and MaxTateMen in square metres;
                    ' 建物面積(坪)(棟) reads the same two fields.
                    Case "建物面積(棟)"
                        If (Me.struct.MinTateMen <> "") Then
                            strRet = Me.struct.MinTateMen & "m<sup>2</sup>"
                        End If
                        If (Me.struct.MaxTateMen <> "") Then
                            If (strRet = (Me.struct.MaxTateMen & "m<sup>2</sup>")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxTateMen & "m<sup>2</sup>")
                            Else
                                strRet = (Me.struct.MaxTateMen & "m<sup>2</sup>")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Same min/max pattern on MinTochiMen and MaxTochiMen; 土地面積(坪)(棟) reads the
                    ' same two fields.
                    Case "土地面積(棟)"
                        If (Me.struct.MinTochiMen <> "") Then
                            strRet = Me.struct.MinTochiMen & "m<sup>2</sup>"
                        End If
                        If (Me.struct.MaxTochiMen <> "") Then
                            If (strRet = (Me.struct.MaxTochiMen & "m<sup>2</sup>")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxTochiMen & "m<sup>2</sup>")
                            Else
                                strRet = (Me.struct.MaxTochiMen & "m<sup>2</sup>")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    Case "バルコニ面積(坪)(棟)"
                        If (Me.struct.MinBalcony <> "") Then
                            ' Each bound passes through cCommon.ConvTuboMenseki before 坪 is
                            ' appended. The max is converted up to twice, once for the comparison
                            ' and once to build the text.
                            strRet = cCommon.ConvTuboMenseki(Me.struct.MinBalcony) & "坪"
                        End If
                        If (Me.struct.MaxBalcony <> "") Then
                            ' The comparison happens after conversion, so two square-metre values
                            ' that ConvTuboMenseki renders identically show as one tsubo value,
                            ' even when the square-metre case for the same field shows a range.
                            If (strRet = (cCommon.ConvTuboMenseki(Me.struct.MaxBalcony) & "坪")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (cCommon.ConvTuboMenseki(Me.struct.MaxBalcony) & "坪")
                            Else
                                strRet = cCommon.ConvTuboMenseki(Me.struct.MaxBalcony) & "坪"
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Tsubo form of 建物面積(棟). It uses the same MinTateMen/MaxTateMen fields,
                    ' converts each with cCommon.ConvTuboMenseki and appends 坪.
                    Case "建物面積(坪)(棟)"
                        If (Me.struct.MinTateMen <> "") Then
                            strRet = cCommon.ConvTuboMenseki(Me.struct.MinTateMen) & "坪"
                        End If
                        If (Me.struct.MaxTateMen <> "") Then
                            If (strRet = (cCommon.ConvTuboMenseki(Me.struct.MaxTateMen) & "坪")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (cCommon.ConvTuboMenseki(Me.struct.MaxTateMen) & "坪")
                            Else
                                strRet = cCommon.ConvTuboMenseki(Me.struct.MaxTateMen) & "坪"
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Tsubo form of 土地面積(棟), built the same way from MinTochiMen and MaxTochiMen.
                    Case "土地面積(坪)(棟)"
                        If (Me.struct.MinTochiMen <> "") Then
                            strRet = cCommon.ConvTuboMenseki(Me.struct.MinTochiMen) & "坪"
                        End If
                        If (Me.struct.MaxTochiMen <> "") Then
                            If (strRet = (cCommon.ConvTuboMenseki(Me.struct.MaxTochiMen) & "坪")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (cCommon.ConvTuboMenseki(Me.struct.MaxTochiMen) & "坪")
                            Else
                                strRet = cCommon.ConvTuboMenseki(Me.struct.MaxTochiMen) & "坪"
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Example: MinMadori "3LDK" and MaxMadori "4LDK" give "3LDK ～ 4LDK". Both set
                    ' to "3LDK" give "3LDK", and both empty give "&nbsp;".
                    Case "間取(棟)"
                        If (Me.struct.MinMadori <> "") Then
                            strRet = Me.struct.MinMadori
                        End If
                        If (Me.struct.MaxMadori <> "") Then
                            ' Floor plans carry no unit, so the raw stored strings are compared.
                            If (strRet = Me.struct.MaxMadori) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & Me.struct.MaxMadori
                            Else
                                strRet = Me.struct.MaxMadori
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                        '最多価格帯
                    Case "最多価格帯"
                        ' Example: MostPriceRange "3500" with MostpriceCount 12 gives "3500万円台
                        ' (12戸)". An empty MostPriceRange gives "&nbsp;" whatever the count holds.
                        If (Me.struct.MostPriceRange <> "") Then
                            ' The count is appended only when a most-frequent price range exists.
                            strRet = Me.struct.MostPriceRange & "万円台" & " (" & Me.struct.MostpriceCount & "戸)"
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()
                        Return strRet

                    Case "Webコメント(棟)"
                        Dim strComment1 As String = ""

                        ' strRet is still empty here, so the result is just the comment text, or
                        ' "&nbsp;" when the column is empty.
                        strComment1 = row("Webコメント").ToString

                        ' DBNull.ToString returns "", so a null Webコメント column shows as "&nbsp;".
                        ' A column name absent from the row's table throws, and the Catch then
                        ' returns "".
                        strRet = (IIf(strRet = "", "", strRet & "<br />")).ToString _
                                    & IIf(strComment1 = "", "&nbsp;", strComment1).ToString
                        Return strRet

                    Case "Webコメント2(棟)"
                        Dim strComment2 As String = ""

                        ' As for Webコメント, only the comment or "&nbsp;" is returned.
                        strComment2 = row("Webコメント2").ToString

                        ' Reads Webコメント2 from the row the same way, so a null column shows as
                        ' "&nbsp;".
                        strRet = (IIf(strRet = "", "", strRet & "<br />")).ToString _
                                    & IIf(strComment2 = "", "&nbsp;", strComment2).ToString
                        Return strRet

                    ' Same min/max pattern with a full-width ％ unit. Example: MinKenpei1 "60" and
                    ' MaxKenpei1 "80" give "60％ ～ 80％"; MaxKenpei1 alone gives "80％".
                    Case "建ぺい率1(棟)"
                        If (Me.struct.MinKenpei1 <> "") Then
                            strRet = Me.struct.MinKenpei1 & "％"
                        End If
                        If (Me.struct.MaxKenpei1 <> "") Then
                            If (strRet = (Me.struct.MaxKenpei1 & "％")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxKenpei1 & "％")
                            Else
                                strRet = (Me.struct.MaxKenpei1 & "％")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Second pair, MinKenpei2 and MaxKenpei2, formatted exactly like 建ぺい率1(棟).
                    Case "建ぺい率2(棟)"
                        If (Me.struct.MinKenpei2 <> "") Then
                            strRet = Me.struct.MinKenpei2 & "％"
                        End If
                        If (Me.struct.MaxKenpei2 <> "") Then
                            If (strRet = (Me.struct.MaxKenpei2 & "％")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxKenpei2 & "％")
                            Else
                                strRet = (Me.struct.MaxKenpei2 & "％")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Same ％ pattern on MinYouseki1 and MaxYouseki1.
                    Case "容積率1(棟)"
                        If (Me.struct.MinYouseki1 <> "") Then
                            strRet = Me.struct.MinYouseki1 & "％"
                        End If
                        If (Me.struct.MaxYouseki1 <> "") Then
                            If (strRet = (Me.struct.MaxYouseki1 & "％")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxYouseki1 & "％")
                            Else
                                strRet = (Me.struct.MaxYouseki1 & "％")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' Same ％ pattern on MinYouseki2 and MaxYouseki2.
                    Case "容積率2(棟)"
                        If (Me.struct.MinYouseki2 <> "") Then
                            strRet = Me.struct.MinYouseki2 & "％"
                        End If
                        If (Me.struct.MaxYouseki2 <> "") Then
                            If (strRet = (Me.struct.MaxYouseki2 & "％")) Then
                            ElseIf (strRet <> "") Then
                                strRet = strRet & " ～ " & (Me.struct.MaxYouseki2 & "％")
                            Else
                                strRet = (Me.struct.MaxYouseki2 & "％")
                            End If
                        End If
                        strRet = (IIf(strRet = "", "&nbsp;", strRet)).ToString()

                        Return strRet

                    ' 種別 is read only when HanbaiKosu is non-empty, so an empty count returns
                    ' "&nbsp;" even when 種別 is null. Example: HanbaiKosu "20" with 種別 2 gives
                    ' "20区画", and with 種別 1 gives "20戸". Unlike the range cases, this case sets
                    ' the "&nbsp;" branch directly and does not use IIf.
                    Case "販売戸数"
                        If (Me.struct.HanbaiKosu <> "") Then
                            ' CInt throws for a DBNull or non-numeric 種別. The exception is caught
                            ' below and the method returns "". 種別 2 is counted in 区画, and every
                            ' other value in 戸.
                            If (CInt(row("種別")) = 2) Then
                                strRet = Me.struct.HanbaiKosu & "区画"
                            Else
                                strRet = Me.struct.HanbaiKosu & "戸"
                            End If
                        Else
                            strRet = "&nbsp;"
                        End If

                        Return strRet

                    ' The empty Case Else lets an unmatched keyword leave the Select with strRet
                    ' still empty and continue to the FuncIndicate call below.
                    Case Else

                End Select

                ' Keywords not matched above fall through Case Else to the general formatter with
                ' fixed default arguments.
                strRet = FuncIndicate(row, strKomoku, False, "", False, 0)

                ' The FuncIndicate result is returned unchanged, so whether an unmatched keyword
                ' yields "", "&nbsp;" or text depends on that method alone.
                Return strRet

            End If

            Return strRet

        Catch ex As Exception
            ' Any failure, including a missing column in row, is logged as a warning and returns
            ' "", not "&nbsp;".
            cLogger.LogWrite("[FidexKey][FuncIndicateTou->Catch]", cLogger.MessageType.Warn, ex)
            ' Callers get "" on a failure and "&nbsp;" for an empty value, so the two cases can be
            ' told apart in the output.
            Return ""
        End Try
    End Function

End Class
