' Builds paginated HTML listing pages from property rows and writes each page as a Shift_JIS file
' under AppPath and PhfilePath. phMakeTblHtml walks the rows and writes each one's NEW marker,
' number, station and travel time, price, comment, and an image or status badge. It starts a new
' file whenever intPhPageCut rows have been written and more rows remain. phMakeTblSearch writes
' the same header and footer around no rows at all. Headers come from phFuncHeader, which derives
' the page count and sibling file names from the ".html" base name; both methods read their
' settings from cProperty.gHp and their colour sets from cProperty.HpColor.
Imports System.Text
Imports OutputHP.cDefine

Partial Public Class cLists

#Region "*** PhotoHTML作成***"

    ''' <summary>
    ''' ※未使用※HTMLファイル作成：定型タイプ２
    ''' </summary>
    ''' <param name="strTitle">タイトル</param>
    ''' <param name="dataR">データテーブル</param>
    ''' <param name="blnHpUp">更新モード（True = 更新、False = 新規)</param>
    ''' <param name="strHtName">埋め込むHTML名</param>
    ''' <param name="strStation">駅ID</param>
    ''' <param name="blnTokusenFlg">特選フラグ（True = 特選、False = 特選以外)</param>
    ''' <remarks>※未使用</remarks>
    Private Sub phMakeTblHtml(ByVal strTitle As String, _
                              ByVal dataR() As DataRow, _
                              ByVal blnHpUp As Boolean, _
                              ByVal strHtName As String, _
                              Optional ByVal strStation As String = "", _
                              Optional ByVal blnTokusenFlg As Boolean = False)

        Dim lngRecCnt As Long
        Dim LBdate As Date
        Dim LBSYeardate As Date
        Dim LBRegistDate As Date
        Dim LBinfo As HP_CATEGORY_COLOR_CLASS
        Dim clsImageObject1 As New cImageObject
        Dim lngW_Bus As Integer    ' ﾊﾞｽ
        Dim lngW_Walk As Integer   ' 徒歩 
        Dim lngHantei As Long
        Dim lngCon_limit1 As Long
        ' Page index passed to phFuncHeader, phFuncFutter and the split file name; it is only ever
        ' assigned zero in this method.
        Dim lngBkNc As Long = 0
        Dim sbHTML As New StringBuilder
        ' 物件数をカウントアップする
        lngCon_limit1 = dataR.Count
        ' Keeps its value from row to row, so a row whose stations all miss strStation prints the
        ' previous row's station.
        Dim strPrntCStaion As String = ""
        Dim strCom1 As String
        Dim strNewHP As String
        Dim strNewHP2 As String
        Dim strNewSyuType As String
        ' Holds the name as passed in, because strHtName is overwritten with each split page's
        ' name.
        Dim strHtName2 As String = strHtName
        ' Counts every row handled so far, not pages; the split test compares it with dataR.Count
        ' to see whether rows remain.
        Dim lngPageCount As Integer = 0

        ' ヘッダー部
        If blnHpUp Then
            ' Update mode gets the navigation header built from the total row count; new mode gets
            ' a fixed header with the AddTag block.
            sbHTML.AppendLine(phFuncHeader(strTitle, lngCon_limit1, lngBkNc, strHtName, blnTokusenFlg))
        Else
            sbHTML.AppendLine("<html>")
            sbHTML.AppendLine("<head>")
            sbHTML.AppendLine("<title>" & strTitle & "</title>")
            sbHTML.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")
            sbHTML.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")
            sbHTML.AppendLine("</head>")
            sbHTML.AppendLine("<body>")
            sbHTML.AppendLine("    <br>")
            sbHTML.AppendLine("    <div align=""left"">" & strTitle & "</div>")
            sbHTML.AppendLine("    <br>")
            sbHTML.AppendLine(AddTag(-1, C1, C0, C0, C0))
            sbHTML.AppendLine("    <br>")
        End If

        ' Rows are only written in update mode with at least one row. The first row's 種別 alone
        ' picks the colour set, so its NEW windows and explanatory texts apply to every row.
        If dataR.Count > C0 And blnHpUp Then
            ' 入荷情報を取得します
            If CInt(dataR(0)("種別")) > C1 Then
                LBinfo = cProperty.HpColor(GetHPColorIndex(C1, C0))
            Else
                LBinfo = cProperty.HpColor(GetHPColorIndex(C0, C0))
            End If

            ' These two texts go to every footer call in the loop and after it.
            strNewHP = LBinfo.strNewExplanatory
            strNewHP2 = LBinfo.strNewExplanatory2

            lngRecCnt = 0
            lngBkNc = 0

            For Each row As DataRow In dataR
                '「NEW」データ生成(始まり)===========================================================================================================

                '「NEW」この日付より大きい場合はNEW
                LBdate = CDate(Format(Today.AddDays((LBinfo.intNewDates + C1) * -1), "yy/MM/dd"))
                ' Both cut-off dates are recomputed per row by going back the configured day count
                ' plus C1. The "yy/MM/dd" format and parse round trip leaves a date with no time
                ' part.
                LBSYeardate = CDate(Format(Today.AddDays((LBinfo.intNewDates2 + C1) * -1), "yy/MM/dd"))

                sbHTML.AppendLine("    <hr color=""#00ff00"">")
                ' 空伝票の場合は古い日付にする
                If Trim(CStr(row("登録日"))) <> "" AndAlso IsDate(CStr(row("登録日"))) Then
                    LBRegistDate = CDate(row("登録日"))
                Else
                    ' A blank or unparsable 登録日 gets a fixed old date, so the row fails both NEW
                    ' tests and shows no marker.
                    LBRegistDate = CDate("00/01/01")
                End If

                ' The symbol goes into the "B" number prefix passed to GetBukkenNoAdd and, for "t"
                ' or "z", switches badge wording from 間取 to 図.
                strNewSyuType = SyubetuSymbolGet(CInt(row("種別")))

                'New情報を判定します
                If LBRegistDate >= LBdate Then
                    ' A date inside the intNewDates window gets a red NEW; one inside only the
                    ' intNewDates2 window gets a blue NEW. Every branch prints the same number
                    ' line: 物件番号 via GetBukkenNoAdd when intBCodeMode is 0, otherwise 物件コード.
                    sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000""><blink>ＮＥＷ</blink></font></div>")
                    sbHTML.AppendLine("    <div align=""left"">" & CStr(IIf(cProperty.gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd("B" & strNewSyuType & CStr(row("物件番号"))), "物件コード：" & CStr(row("物件コード")))) & "</div>") '「物件番号表示」(変更20120202)
                ElseIf LBRegistDate >= LBSYeardate Then
                    sbHTML.AppendLine("    <div align=""left""><font color=""#0000ff""><blink>ＮＥＷ</blink></font></div>")
                    sbHTML.AppendLine("    <div align=""left"">" & CStr(IIf(cProperty.gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd("B" & strNewSyuType & CStr(row("物件番号"))), "物件コード：" & CStr(row("物件コード")))) & "</div>") '「物件番号表示」(変更20120202)
                Else
                    ' 「NEW」表示無し
                    sbHTML.AppendLine("    <div align=""left"">" & CStr(IIf(cProperty.gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd("B" & strNewSyuType & CStr(row("物件番号"))), "物件コード：" & CStr(row("物件コード")))) & "</div>") '「物件番号表示」(変更20120202)
                End If
                '「NEW」データ生成(終り)============================================================================================================

                If strStation = "" Or strStation = row("駅名").ToString Then
                    ' The travel data come from the station slot that matches. An empty strStation
                    ' or a match on 駅名 uses slot one; otherwise 駅名2 or 駅名3 is tried in that order.
                    ' A DBNull bus or walk time counts as C0.
                    strPrntCStaion = row("駅名").ToString
                    If IsDBNull(row("バス")) Then
                        lngW_Bus = C0
                    Else
                        lngW_Bus = CInt(row("バス"))
                    End If

                    If IsDBNull(row("徒歩")) Then
                        lngW_Walk = C0
                    Else
                        lngW_Walk = CInt(row("徒歩"))
                    End If
                ElseIf strStation = row("駅名2").ToString Then
                    strPrntCStaion = row("駅名2").ToString
                    If IsDBNull(row("バス2")) Then
                        lngW_Bus = C0
                    Else
                        lngW_Bus = CInt(row("バス2"))
                    End If

                    If IsDBNull(row("徒歩2")) Then
                        lngW_Walk = C0
                    Else
                        lngW_Walk = CInt(row("徒歩2"))
                    End If
                ElseIf strStation = row("駅名3").ToString Then
                    strPrntCStaion = row("駅名3").ToString
                    If IsDBNull(row("バス3")) Then
                        lngW_Bus = C0
                    Else
                        lngW_Bus = CInt(row("バス3"))
                    End If

                    If IsDBNull(row("徒歩3")) Then
                        lngW_Walk = C0
                    Else
                        lngW_Walk = CInt(row("徒歩3"))
                    End If
                End If

                ' 沿線駅
                sbHTML.AppendLine("    <div align=""left"">" & cProperty.gHp.strStationNm & "：" & strPrntCStaion & _
                       CStr(IIf(cProperty.gHp.intWalkMode = 1, "", CStr(IIf(lngW_Bus > C0, " バス：" & Format(lngW_Bus, "") & "分", "")) & CStr(IIf(lngW_Walk > C0, CStr(IIf(lngW_Bus > C0, " 停歩：", " 徒歩：")) & Format(lngW_Walk, "") & "分", "")))) & "</div>")

                ' 価格
                strCom1 = CStr(row("価格")) '２００７／０７／１３
                ' Price shows with 万円 only when positive; a positive-or-not test on a DBNull price
                ' would fail in CLng.
                sbHTML.AppendLine("    <div align=""left"">価格：" & CStr(IIf(CLng(row("価格")) > C0, strCom1 & "万円", "")) & "</div>")

                ' コメント
                If LBinfo.intWebComent <> C1 Then
                    ' The mobile comment is printed unless the colour set's intWebComent equals
                    ' C1, and only when the text is non-empty.
                    If Not String.IsNullOrEmpty(row("携帯Webコメント").ToString) Then
                        sbHTML.AppendLine("    <div align=""left"">コメント：" & row("携帯Webコメント").ToString & "</div>")
                    End If
                End If

                ' 物件タイプ５
                Select Case CInt(row("物件分類"))
                    ' Listed rows get an image badge and a detail link. Sold rows get the
                    ' strSyodanAlt text and a link. Contracted rows get only the 成約 mark. Any
                    ' other 物件分類 value adds nothing.
                    Case C0
                        '間取・写真
                        clsImageObject1.intBknKind = CInt(row("種別"))
                        ' intBknKind has to be set before GetPhoto, so the picture lookup uses
                        ' this row's 種別.
                        Dim udtPiture As List(Of PICTURE_DATA_CLASS) = clsImageObject1.GetPhoto(CLng(row("物件番号")), PIC_KIND.Pict_All, C0)
                        Dim blnInner As Boolean = False
                        Dim blnMadori As Boolean = False

                        ' A picture with intKind C1 and intKaiin C0 sets blnInner. One with
                        ' intKind C2, intKaiin C0 and intPrev below C21 sets blnMadori; other
                        ' pictures are ignored.
                        For Each stcPhoto As PICTURE_DATA_CLASS In udtPiture
                            If stcPhoto.intKind = C1 And stcPhoto.intKaiin = C0 Then
                                blnInner = True
                            ElseIf stcPhoto.intKind = C2 And stcPhoto.intKaiin = C0 And stcPhoto.intPrev < C21 Then
                                blnMadori = True
                            End If
                        Next

                        ' Both flags give the combined badge, blnMadori alone gives the 写真 badge,
                        ' and blnInner alone gives the 間取 (or 図) badge; with neither flag no badge
                        ' is written.
                        If blnInner And blnMadori Then
                            If strNewSyuType = "t" Or strNewSyuType = "z" Then
                                sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000"">図、写真画像付き</font></div>")
                            Else
                                sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000"">間取、写真画像付き</font></div>")
                            End If

                        ElseIf blnMadori Then
                            sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000"">写真画像付き</font></div>")
                        ElseIf blnInner Then
                            If strNewSyuType = "t" Or strNewSyuType = "z" Then
                                sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000"">図画像付き</font></div>")
                            Else
                                sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000"">間取画像付き</font></div>")
                            End If
                        End If
                        ' The detail page lives at syousai/<DetailPageFolder of the
                        ' number>/<number>.html, relative to this page.
                        sbHTML.AppendLine("    <div align=""left""><a href=""syousai/" & DetailPageFolder(CLng(row("物件番号"))) & "/" & CLng(row("物件番号")) & ".html"">詳細</a></div>")
                    Case C1
                        '売約済
                        If CInt(row("物件分類")) = C1 Then
                            sbHTML.AppendLine("    <div align=""left""><font color=""#ff0000"">" & cProperty.gHp.strSyodanAlt & "</font></div>")
                        End If
                        sbHTML.AppendLine("    <div align=""left""><a href=""syousai/" & DetailPageFolder(CLng(row("物件番号"))) & "/" & CLng(row("物件番号")) & ".html"">詳細</a></div>")
                    ' No detail link is written for contracted rows.
                    Case C2
                        '成約
                        sbHTML.AppendLine("    <div align=""left""><font color=""#ff00ff""><blink>成約</blink></font></div>")
                End Select
                lngRecCnt = lngRecCnt + 1
                lngHantei = CLng(row("物件番号"))
                lngPageCount = lngPageCount + 1

                ' A page is closed only when it is full and rows remain. With 20 rows and
                ' intPhPageCut 10, the split happens at row 10. At row 20 lngPageCount equals
                ' dataR.Count, so there is no split, and the footer after the loop closes the
                ' second page instead.
                If lngRecCnt = cProperty.gHp.intPhPageCut And dataR.Count > lngPageCount Then
                    sbHTML.AppendLine(phFuncFutter(lngRecCnt, lngBkNc, (lngBkNc * cProperty.gHp.intPhPageCut), lngCon_limit1, strTitle, strHtName2, blnTokusenFlg, strNewHP, strNewHP2))
                    ' The full page is written before the buffer is cleared, so each split file
                    ' holds its header, rows and footer.
                    FileWrite(VBAddBackslash(AppPath) & VBAddBackslash(PhfilePath) & strHtName, sbHTML.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    ' The new name takes the base cut at ".html" as found in the original name,
                    ' then adds "_" and lngBkNc.
                    strHtName = Left(strHtName, InStr(1, strHtName2, ".html") - C1) & "_" & lngBkNc & ".html"
                    sbHTML.Clear()

                    ' Resetting the per-page count lets the split test fire again after another
                    ' intPhPageCut rows.
                    lngRecCnt = C0
                    If blnHpUp Then
                        sbHTML.AppendLine(phFuncHeader(strTitle, lngCon_limit1, lngBkNc, strHtName2, blnTokusenFlg))
                    Else
                        sbHTML.AppendLine("<html>")
                        sbHTML.AppendLine("<head>")
                        sbHTML.AppendLine("<title>" & strTitle & "</title>")
                        sbHTML.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")
                        sbHTML.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")
                        sbHTML.AppendLine("</head>")
                        sbHTML.AppendLine("<body>")
                        sbHTML.AppendLine("    <br>")
                        sbHTML.AppendLine("    <div align=""left"">" & strTitle & "</div>")
                        sbHTML.AppendLine("    <br>")
                        sbHTML.AppendLine(AddTag(-1, C1, C0, C0, C0))
                        sbHTML.AppendLine("    <br>")
                    End If
                End If

            Next

            ' The footer is added only when the last page holds rows; a page just closed by a
            ' split already has one.
            If lngRecCnt <> C0 Then

                sbHTML.AppendLine(phFuncFutter(lngRecCnt, lngBkNc, lngCon_limit1, (lngBkNc * cProperty.gHp.intPhPageCut) + lngRecCnt, strTitle, strHtName2, blnTokusenFlg, strNewHP, strNewHP2))

            End If
        Else

            ' Reached with no rows or in new mode. lngRecCnt is still at its default, so the
            ' footer shows a zero position and fixed explanatory labels instead of the colour
            ' set's.
            sbHTML.AppendLine(phFuncFutter(lngRecCnt, lngBkNc, lngCon_limit1, (lngBkNc * cProperty.gHp.intPhPageCut) + lngRecCnt, strTitle, strHtName2, blnTokusenFlg, "本日入荷及びデータ更新", "入荷後1週間以内"))

        End If

        ' Writes to the current strHtName, which after any split is the last generated page name
        ' rather than the name passed in.
        FileWrite(VBAddBackslash(AppPath) & VBAddBackslash(PhfilePath) & strHtName, sbHTML.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))

    End Sub

    ''' <summary>
    ''' ※未使用※HTML空ファイル作成：定型タイプ２
    ''' </summary>
    ''' <param name="strTitle">タイトル</param>
    ''' <param name="intSyu">種別</param>
    ''' <param name="blnHpUp">更新モード（True = 更新、False = 新規)</param>
    ''' <param name="strHtName">物件番号＋サフィックス＋.html</param>
    ''' <param name="strStation">駅ID</param>
    ''' <param name="blnTokusenFlg">特選フラグ（True = 特選、False = 特選以外)</param>
    ''' <remarks>※未使用</remarks>
    Private Sub phMakeTblSearch(ByVal strTitle As String, _
                              ByVal intSyu As Integer, _
                              ByVal blnHpUp As Boolean, _
                              ByVal strHtName As String, _
                              Optional ByVal strStation As String = "", _
                              Optional ByVal blnTokusenFlg As Boolean = False)
        Dim lngRecCnt As Long
        Dim LBinfo As HP_CATEGORY_COLOR_CLASS
        Dim clsImageObject1 As New cImageObject
        Dim lngBkNc As Long = 0
        Dim sbHTML As New StringBuilder
        Dim LBsyutyoku1 As String = ""
        Dim strNewHP As String
        Dim strNewHP2 As String
        Dim strHtName2 As String

        strHtName2 = strHtName

        ' Here the colour set switches at 種別 above C2; phMakeTblHtml compares against C1 instead.
        If intSyu > C2 Then
            ' 入荷情報を取得します
            LBinfo = cProperty.HpColor(GetHPColorIndex(C1, C0))
        Else
            ' 入荷情報を取得します
            LBinfo = cProperty.HpColor(GetHPColorIndex(C0, C0))
        End If
        strNewHP = LBinfo.strNewExplanatory
        strNewHP2 = LBinfo.strNewExplanatory2

        If blnHpUp Then
            ' A total of zero gives phFuncHeader zero pages, so the header shows a single page
            ' with no next link.
            sbHTML.AppendLine(phFuncHeader(strTitle, 0, lngBkNc, strHtName, blnTokusenFlg))
        Else
            sbHTML.AppendLine("<html>")
            sbHTML.AppendLine("<head>")
            sbHTML.AppendLine("<title>" & strTitle & "</title>")
            sbHTML.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")
            sbHTML.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")
            sbHTML.AppendLine("</head>")
            sbHTML.AppendLine("<body>")
            sbHTML.AppendLine("    <br>")
            sbHTML.AppendLine("    <div align=""left"">" & strTitle & "</div>")
            sbHTML.AppendLine("    <br>")
            sbHTML.AppendLine(AddTag(-1, C1, C0, C0, C0))
            sbHTML.AppendLine("    <br>")
        End If

        ' lngRecCnt and lngBkNc are never assigned here, so both footer position arguments work
        ' out to zero.
        sbHTML.AppendLine(phFuncFutter(lngRecCnt, lngBkNc, C0, (lngBkNc * cProperty.gHp.intPhPageCut) + lngRecCnt, strTitle, strHtName2, blnTokusenFlg, strNewHP, strNewHP2))

        FileWrite(VBAddBackslash(AppPath) & VBAddBackslash(PhfilePath) & strHtName, sbHTML.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))
    End Sub

#End Region

#Region "*** PhotoHTMLモジュール群 ***"
    ''' <summary>
    ''' ノード情報の中にアサインされた路線があるかを調べる(True = アサインあり、False = アサインなし)
    ''' </summary>
    ''' <param name="lngTrainNo">路線番号</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>Boolean</remarks>
    Private Function Func_TrainChk(ByVal lngTrainNo As Long) As Boolean
        Dim lngCount As Integer = C0

        ' Scans every route entry rather than stopping at the first lngNo match.
        For lngCount = C0 To cProperty.uTrain.Count - C1
            If cProperty.uTrain(lngCount).lngNo = lngTrainNo Then
                For Each itm As STATION_INFO In cProperty.uTrain(lngCount).uStation
                    ' The first station flagged blnHpUp on a matching route returns True. A
                    ' matching route with no flagged station lets the scan continue to later
                    ' entries with the same number.
                    If itm.blnHpUp Then
                        Return True
                    End If
                Next
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' 【ヘッダー部（参照）】全ページから呼ばれるヘッダー部
    ''' </summary>
    ''' <param name="strTitle">タイトル</param>
    ''' <param name="lngToTalBukkenCnt">全物件数</param>
    ''' <param name="lngPageCount">現在のページ数</param>
    ''' <param name="strHtmlName">物件番号＋サフィックス</param>
    ''' <param name="blnTokusenFlg">特選フラグ（True = 特選、False = 特選以外)</param>
    ''' <returns>文字列</returns>
    ''' <remarks>文字列</remarks>
    Private Function phFuncHeader(ByVal strTitle As String, _
                                ByVal lngToTalBukkenCnt As Long, _
                                ByVal lngPageCount As Long, _
                                ByVal strHtmlName As String, _
                                Optional ByVal blnTokusenFlg As Boolean = False) As String

        Dim lngFooterTotalPage As Long = C0 '総ページ数
        Dim lngNowPage As Long = C0 '現在のページ数

        Dim strNFName3 As String = String.Empty '次のページへ移動用
        Dim strNFName4 As String = String.Empty '前のページへ移動用
        Dim strNFName5 As String = String.Empty '指定のページへ移動(10ページ進む)用
        Dim strNFName6 As String = String.Empty '指定のページへ移動(10ページ戻る)用

        Dim str_T As String = String.Empty
        Dim sbio As New System.Text.StringBuilder

        ' Ceiling division: 20 rows at intPhPageCut 10 give 2 pages, and 25 rows give the quotient
        ' 2 plus C1 for the remainder. An intPhPageCut of zero would fail here.
        If lngToTalBukkenCnt Mod cProperty.gHp.intPhPageCut = C0 Then
            lngFooterTotalPage = lngToTalBukkenCnt \ cProperty.gHp.intPhPageCut
        Else
            lngFooterTotalPage = (lngToTalBukkenCnt \ cProperty.gHp.intPhPageCut) + C1
        End If

        ' lngPageCount is the page index used in file names; the displayed page number is that
        ' index shifted by C1.
        lngNowPage = lngPageCount + C1


        ' The next page's file is the base name cut at ".html", plus "_" and the index plus C1;
        ' strHtmlName must contain ".html".
        strNFName3 = Left(strHtmlName, InStr(1, strHtmlName, ".html") - C1) & "_" & lngPageCount + C1 & ".html"
        ' The previous link drops the suffix when the previous index is C0 or less, so page two
        ' links back to the unsuffixed first file.
        strNFName4 = Left(strHtmlName, InStr(1, strHtmlName, ".html") - C1) & CStr(IIf(lngPageCount - C1 <= C0, "", "_" & (lngPageCount - C1))) & ".html"

        strNFName5 = Left(strHtmlName, InStr(1, strHtmlName, ".html") - C1) & "_" & lngPageCount + 10 & ".html"
        ' The ten-back link drops the suffix only when the index minus 10 is exactly C0.
        strNFName6 = Left(strHtmlName, InStr(1, strHtmlName, ".html") - C1) & CStr(IIf(lngPageCount - 10 = C0, "", "_" & (lngPageCount - 10))) & ".html"


        sbio.AppendLine("<html>")
        sbio.AppendLine("<head>")
        sbio.AppendLine("<title>" & strTitle & "</title>")
        sbio.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")
        sbio.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")
        sbio.AppendLine("</head>")
        sbio.AppendLine("<body>")
        sbio.AppendLine("    <br>")
        sbio.AppendLine("    <div align=""left"">" & strTitle & "</div>")
        sbio.AppendLine("    <br>")
        sbio.AppendLine(cCommon.AddTagMobile(C1, C0, C0))

        sbio.AppendLine("    <br>")

        If blnTokusenFlg = False Then
            ' The route top link is "e" plus the part of strHtmlName in front of its first "-", so
            ' non-special pages need a "-" in the name.
            str_T = "e" & Mid(strHtmlName, C1, InStr(C1, strHtmlName, "-") - C1) & ".html"
        End If

        ' The first page gets list and top links, plus a next link when it isn't the only page.
        ' Later pages add a previous link, and a next link unless they are the last page.
        If lngNowPage = C1 Then
            If lngNowPage <> lngFooterTotalPage Then

                sbio.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                If blnTokusenFlg = False Then sbio.AppendLine("    <div align=""left""><a href=""" & str_T & """>" & cProperty.gHp.strTrainNm & "Topへ</a></div>")

                If lngFooterTotalPage >= C1 Then
                    sbio.AppendLine("    <div align=""left""><a href=""" & strNFName3 & """>次のページへ</a></div>")
                End If
            Else
                sbio.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                If blnTokusenFlg = False Then sbio.AppendLine("    <div align=""left""><a href=""" & str_T & """>" & cProperty.gHp.strTrainNm & "Topへ</a></div>")
            End If

        ElseIf lngNowPage >= C2 Then
            If lngNowPage <> lngFooterTotalPage Then
                sbio.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                If blnTokusenFlg = False Then sbio.AppendLine("    <div align=""left""><a href=""" & str_T & """>" & cProperty.gHp.strTrainNm & "Topへ</a></div>")
                sbio.AppendLine("    <div align=""left""><a href=""" & strNFName3 & """>次のページへ</a></div>")
                sbio.AppendLine("    <div align=""left""><a href=""" & strNFName4 & """>前のページへ</a></div>")
            Else
                sbio.AppendLine("    <div align=""left""><a href=""bukken.html"">物件一覧へ</a></div>")
                If blnTokusenFlg = False Then sbio.AppendLine("    <div align=""left""><a href=""" & str_T & """>" & cProperty.gHp.strTrainNm & "Topへ</a></div>")
                sbio.AppendLine("    <div align=""left""><a href=""" & strNFName4 & """>前のページへ</a></div>")
            End If
        End If


        ' The ten-forward jump appears only when at least 10 pages lie ahead. The ten-back jump
        ' appears only when the displayed page minus C10 is at least C1.
        If (lngFooterTotalPage - lngNowPage) >= C10 Then
            sbio.AppendLine("    <div align=""left""><a href=""" & strNFName5 & """>" & "10ページ進む</a></div>")
        End If
        If (lngNowPage - C10) >= C1 Then
            sbio.AppendLine("    <div align=""left""><a href=""" & strNFName6 & """>" & "10ページ戻る</a></div>")
        End If

        sbio.AppendLine("    <br>")
        ' An empty listing has zero total pages, so C1 is shown as the total instead.
        sbio.AppendLine("    <div align=""left"">ページ " & lngNowPage & "/" & CStr(IIf(lngFooterTotalPage = C0, C1, lngFooterTotalPage)) & "</div>")

        Return sbio.ToString


    End Function


#End Region

End Class
