' Builds the closing HTML of a mobile listing page: navigation links, the NEW legend, company
' info, the update date, and the closing body and html tags. The first page file is strHtName
' itself, and page n inserts _n before .html. lngPageCount is passed by reference and advanced
' when the page is full, so the caller must pass the same variable for each page, in order.
Imports System.Data.OleDb
Imports System.Text
Imports OutputHP.cProperty
Imports OutputHP.cCommon

Partial Public Class cLists

    ''' <summary>
    ''' 携帯用フッター
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function phFuncFutter(ByVal lngCount As Long, _
                                  ByRef lngPageCount As Long, _
                                  ByVal lngMaxBukkenCount As Long, _
                                  ByVal lngBukkenCount As Long, _
                                  ByVal strTitle As String, _
                                  ByVal strHtName As String, _
                                  ByVal blnTokusenFlg As Boolean, _
                                  Optional ByVal strNewExp1 As String = "本日入荷及びデータ更新", _
                                  Optional ByVal strNewExp7 As String = "入荷後1週間以内") As String

        Dim strsb As StringBuilder = New StringBuilder
        Dim strETop As String = String.Empty
        Dim strNextPage As String
        Dim strPriPage As String
        Dim strCommingPage As String = String.Empty         '前１０ページhtmlファイル名
        Dim strLeavingPage As String = String.Empty         '次１０ページhtmlファイル名
        Dim lngMaxPage As Long

        '①：更に物件があります。しかりHP表示件数に達してる。

        '基本的には次のページへリンクを張る
        '但し最終ページなら物件一覧・トップページへ戻るをはる。

        'hrタグ
        'パラグラフ
        '次のページへリンク
        '日付凡例
        'カレンダー

        If lngCount = gHp.intPhPageCut Then

            lngCount = 0

            ' Names come from the current index k before it is advanced. Example: for a-1.html
            ' with k = 0, next is a-1_1.html, previous is a-1.html (index 0 or below maps to the
            ' base name), and forward ten is a-1_10.html.
            strNextPage = Left(strHtName, InStr(1, strHtName, ".html") - 1) & "_" & _
                            CStr(lngPageCount + 1) & ".html"

            strPriPage = Left(strHtName, InStr(1, strHtName, ".html") - 1) & _
                            CStr(IIf(lngPageCount - 1 <= 0, "", "_" & CStr(lngPageCount - 1))) & ".html"

            strLeavingPage = Left(strHtName, InStr(1, strHtName, ".html") - 1) & "_" & _
                            CStr(lngPageCount + 10) & ".html" '次１０ページ

            ' Falls back to the base file only when k - 10 is exactly 0; names built for smaller k
            ' are never written, because of the check further down.
            strCommingPage = Left(strHtName, InStr(1, strHtName, ".html") - 1) & _
                            CStr(IIf(lngPageCount - 10 = 0, "", "_" & CStr(lngPageCount - 10))) & ".html" '前１０ページ
            ' From here lngPageCount is k + 1, so 1 means the first page (no previous link) and 2
            ' or more means a later page; equal property counts suppress the next link.
            lngPageCount = lngPageCount + 1

            strsb.AppendLine("    <hr color=""#00ff00"">")
            strsb.AppendLine("    <br>")
            If blnTokusenFlg = False Then
                ' The line-top link is e plus the text before the first hyphen, so a-1.html gives
                ' ea.html.
                strETop = "e" & Left(strHtName, InStr(1, strHtName, "-") - 1) & ".html"
            End If

            If lngPageCount = 1 Then
                If lngMaxBukkenCount <> lngBukkenCount Then

                    strsb.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                    If blnTokusenFlg = False Then
                        strsb.AppendLine("    <div align=""left""><a href=""" & strETop & """>" & gHp.strTrainNm & "Topへ</a></div>")
                    End If
                    strsb.AppendLine("    <div align=""left""><a href=""" & strNextPage & """>次のページへ</a></div>")

                Else
                    '[物件一覧へ戻る]
                    strsb.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                    If blnTokusenFlg = False Then
                        strsb.AppendLine("    <div align=""left""><a href=""" & strETop & """>" & gHp.strTrainNm & "Topへ</a></div>")
                    End If
                End If
            ElseIf lngPageCount >= 2 Then
                If lngMaxBukkenCount <> lngBukkenCount Then

                    strsb.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                    If blnTokusenFlg = False Then
                        strsb.AppendLine("    <div align=""left""><a href=""" & strETop & """>" & gHp.strTrainNm & "Topへ</a></div>")
                    End If
                    strsb.AppendLine("    <div align=""left""><a href=""" & strNextPage & """>次のページへ</a></div>")
                    strsb.AppendLine("    <div align=""left""><a href=""" & strPriPage & """>前のページへ</a></div>")

                Else
                    '[物件一覧へ戻る]
                    strsb.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                    If blnTokusenFlg = False Then
                        strsb.AppendLine("    <div align=""left""><a href=""" & strETop & """>" & gHp.strTrainNm & "Topへ</a></div>")
                    End If
                    strsb.AppendLine("    <div align=""left""><a href=""" & strPriPage & """>前のページへ</a></div>")

                End If

            End If

            ' Rounds total pages up: 25 properties at 10 per page give 3. The partial-page branch
            ' leaves lngMaxPage at 0, so it never writes a forward-ten link.
            If lngBukkenCount Mod gHp.intPhPageCut = 0 Then
                lngMaxPage = lngBukkenCount \ gHp.intPhPageCut
            Else
                lngMaxPage = lngBukkenCount \ gHp.intPhPageCut + 1
            End If

        Else

            'hrタグ
            'パラグラフ
            '次のページへリンク
            '最終ページ用トップページへリンク
            '日付凡例

            strsb.AppendLine("    <hr color=""#00ff00"">")
            strsb.AppendLine("    <br>")

            ' A partial page is the last page and lngPageCount is not advanced, so the value here
            ' is the current index, and the previous link is written only for index 1 or more.
            strPriPage = Left(strHtName, InStr(1, strHtName, ".html") - 1) & _
                            CStr(IIf(lngPageCount - 1 <= 0, "", "_" & CStr(lngPageCount - 1))) & ".html"
            strCommingPage = Left(strHtName, InStr(1, strHtName, ".html") - 1) & _
                            CStr(IIf(lngPageCount - 10 = 0, "", "_" & CStr(lngPageCount - 10))) & ".html" '前１０ページ

            If blnTokusenFlg = False Then
                strETop = "e" & Left(strHtName, InStr(1, strHtName, "-") - 1) & ".html"
            End If
            If lngPageCount <= 0 Then
                strsb.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                If blnTokusenFlg = False Then
                    strsb.AppendLine("    <div align=""left""><a href=""" & strETop & """>" & gHp.strTrainNm & "Topへ</a></div>")
                End If
            ElseIf lngPageCount >= 1 Then
                strsb.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                If blnTokusenFlg = False Then
                    strsb.AppendLine("    <div align=""left""><a href=""" & strETop & """>" & gHp.strTrainNm & "Topへ</a></div>")
                End If
                strsb.AppendLine("    <div align=""left""><a href=""" & strPriPage & """>前のページへ</a></div>")

            End If

        End If


        ' In the full-page branch, with lngMaxPage 15 and k = 2, 15 - 3 = 12, so a link to _12
        ' appears.
        If (lngMaxPage - lngPageCount) >= 10 Then
            strsb.AppendLine("    <div align=""left""><a href=""" & strLeavingPage & """>10ページ進む</a></div>")
        End If

        ' The full-page branch needs k ≥ 10 (k = 10 links to the base file); the partial-page
        ' branch needs index ≥ 11.
        If lngPageCount - 10 >= 1 Then
            strsb.AppendLine("    <div align=""left""><a href=""" & strCommingPage & """>10ページ戻る</a></div>")
        End If

        strsb.AppendLine("    <br>")
        strsb.AppendLine("    <div align=""left""><font color=""#ff0000""><blink>ＮＥＷ</blink></font>･･･" & strNewExp1 & "</div>")
        strsb.AppendLine("    <div align=""left""><font color=""#0000ff""><blink>ＮＥＷ</blink></font>･･･" & strNewExp7 & "</div>")

        strsb.AppendLine("    <br>")

        strsb.AppendLine("    <div align=""left"">")
        strsb.AppendLine(CompanyInfo(AddTagMobile(1, 1, 0)))
        strsb.AppendLine("    </div>")

        strsb.AppendLine("    <br>")
        strsb.AppendLine(ReturnUpdateDay())

        ' These tags end the document, so the caller must append nothing after the footer.
        strsb.AppendLine("</body>")
        strsb.AppendLine("</html>")

        phFuncFutter = strsb.ToString

    End Function

End Class
