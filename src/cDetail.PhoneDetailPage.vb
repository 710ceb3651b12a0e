' Builds one property's mobile detail page as plain HTML from a single DataRow and writes it to an
' .html file under the application folder. MakePhShosai first uses the publication option to
' decide whether a page is made at all and which subfolder it goes to. It then appends to one
' StringBuilder, in order: the head, photo links, station and address lines, a block of fields
' chosen by 種別, fees, dates, comments, an optional static map, company contact links and a back
' link. Settings held in gHp switch many of these lines on or off or supply their text. The file
' is written in a single call at the end, and any exception inside the Try is logged rather than
' passed to the caller.
Imports System.IO
Imports System.Text

Partial Public Class cDetail
    Implements IDisposable

#Region "携帯版詳細ページ出力"
    ''' <summary>
    ''' 詳細ページ作成(携帯版)
    ''' </summary>
    ''' <param name="row"></param>
    ''' <remarks></remarks>
    Private Sub MakePhShosai(ByVal row As DataRow)

        Dim strOutputPath As String 'ファイル出力先パス
        Dim strWriteFile As String  'ファイル名

        ' This log call runs before the Try, so a 物件番号 that CLng cannot convert raises to the
        ' caller instead of reaching the error log at the bottom.
        Call cLogger.LogWrite(String.Format("詳細ページ作成(携帯) 物件番号:{0}", CLng(row("物件番号"))), cLogger.MessageType.Debug, Nothing)

        Try
            Dim strTitle As String 'ページタイトル
            Dim strSetudo As Hashtable
            Dim strShohiyo As Hashtable

            Dim picList As List(Of cDefine.PICTURE_DATA_MOBILE_CLASS)
            Dim picOne As cDefine.PICTURE_DATA_MOBILE_CLASS
            Dim objOne As String

            Dim work As StringBuilder
            Dim blank As String
            Dim kaiString As String
            Dim price As String
            Dim nenKanShunyu As String
            Dim rentReport As String

            Dim typestr As String
            Dim id_Modosi As String

            Dim i As Integer
            Dim work1 As String
            Dim j As Integer

            Dim tempString As String

            work = New StringBuilder
            ' When intPhDescriptionPageMake is 1, only 公開オプション 0 and 1 get a page. Both sides of
            ' And are evaluated, so 公開オプション is converted even when the setting is something else.
            If gHp.intPhDescriptionPageMake = 1 And CLng(row("公開オプション")) >= 2 Then
                Exit Sub
            End If
            ' Option 3 never gets a page, whatever the settings, so the folder choice below only
            ' ever sees 0, 1, 2 or other values.
            If CLng(row("公開オプション")) = 3 Then
                Exit Sub
            End If

            '出力先パス設定
            strOutputPath = cCommon.VBAddBackslash(AppPath) & cCommon.VBAddBackslash("B_Html\")
            ' Option 1 goes under mail\i\, option 2 under kaiin\i\, and any other value under i\.
            ' The back link near the end relies on this depth.
            If CLng(row("公開オプション")) = 1 Then
                strOutputPath = strOutputPath & cCommon.VBAddBackslash("mail") + cCommon.VBAddBackslash("i")
            ElseIf CLng(row("公開オプション")) = 2 Then
                strOutputPath = strOutputPath & cCommon.VBAddBackslash("kaiin") + cCommon.VBAddBackslash("i")
            Else
                strOutputPath = strOutputPath & cCommon.VBAddBackslash("i")
            End If

            ' Integer division groups pages 5000 to a folder. For example, 物件番号 12345 gives 12345
            ' \ 5000 = 2, so with option 0 the page becomes B_Html\i\syousai\2\12345.html.
            strOutputPath = strOutputPath & cCommon.VBAddBackslash("syousai") & cCommon.VBAddBackslash((CLng(row("物件番号")) \ 5000).ToString)

            ' CreateDirectory also creates any missing parent folders, so the first page in a new
            ' group of 5000 needs no other setup.
            If Not Directory.Exists(strOutputPath) = True Then
                Directory.CreateDirectory(strOutputPath)
            End If

            strWriteFile = cCommon.VBAddBackslash(strOutputPath) & CLng(row("物件番号")).ToString & ".html"

            '種別用
            typestr = cCommon.SyubetuSymbolGet(CLng(row("種別")))

            '物件番号の表示・非表示判断
            strTitle = IIf(gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd("B" & typestr & CLng(row("物件番号"))), "物件コード：" & row("物件コード").ToString)

            ' strTitle is reused in the header div and in the mail subject at the bottom, so
            ' changing its format changes all three places.
            work.AppendLine("<html><head><title>" & strTitle & " 物件詳細</title>")

            ' The keywords and description come from site-wide settings and are the same on every
            ' detail page.
            work.AppendLine("<meta name=""keywords"" content=""" & gHp.strKeyWord & """>")
            work.AppendLine("<meta name=""description"" content=""" & gHp.strTitle & """>")

            work.AppendLine("</head>")
            work.AppendLine("<body>")
            work.AppendLine("    <br>")
            work.AppendLine("    <div align=""left"">" & strTitle & " 物件詳細</font></div>")
            work.AppendLine("    <br>")

            ' AddTagMobile is called here with 0 as its second argument and again with 1 for the
            ' closing block. Its text is appended unchanged.
            work.AppendLine(cCommon.AddTagMobile(2, 0, CLng(row("物件番号"))))
            work.AppendLine("    <br>")

            '写真・間取り・区画図
            _cImageObject = New cImageObject
            ' The picture list depends on 物件番号, 種別 and 公開オプション. An empty list simply produces no
            ' link lines.
            picList = _cImageObject.GetPhotoMobile(CLng(row("物件番号")), CType(row("種別"), Integer), CType(row("公開オプション"), Integer))

            For Each picOne In picList

                objOne = ""

                ' Kind 1 is labelled 図 for 種別 2 or 3 and 間取 otherwise, kind 2 is labelled 写真, and
                ' any other kind gets no word. intPrev is appended as the number, so kind 2 with
                ' intPrev 3 becomes 写真3.
                If picOne.intKind = 1 Then
                    If CLng(row("種別")) = 2 OrElse CLng(row("種別")) = 3 Then
                        objOne = "図"
                    Else
                        objOne = "間取"
                    End If
                ElseIf picOne.intKind = 2 Then
                    objOne = "写真"
                End If

                work.AppendLine("    <div align=""left""><a href=""" & picOne.strFilePath & """>" & objOne & CStr(picOne.intPrev) & "</a></div>")

            Next

            '2010/11/06 追加
            '物件分類が1の場合、警告文の表示
            If CLng(row("物件分類")) = 1 Then
                ' The warning text from gHp.strSyodanAlt is shown only when 物件分類 is exactly 1.
                work.AppendLine("    <div align=""left""><font color=""#ff0000"">" & gHp.strSyodanAlt & "</font></div>")
            End If

            work.AppendLine("    <div align=""left"">★★★物件情報★★★</div>")

            ' Each of up to three stations is printed only when its name is non-blank, and a null
            ' bus or walk time counts as 0. When intWalkMode is 0, a positive bus time adds バスN分
            ' and a positive walk time adds 徒歩N分, which becomes 停歩 when there is a bus leg. For
            ' example, bus 10 and walk 3 give " バス10分 停歩3分". Any other intWalkMode shows the
            ' station name alone.
            If Trim(row("駅名").ToString) <> "" Then
                Dim intBusTime As Integer
                Dim intWalkTime As Integer
                intBusTime = 0
                intWalkTime = 0
                If row.IsNull("バス") = False Then intBusTime = CType(row("バス"), Integer)
                If row.IsNull("徒歩") = False Then intWalkTime = CType(row("徒歩"), Integer)
                work.AppendLine("    <div align=""left"">" & gHp.strStationNm & "1：" & row("駅名").ToString & IIf(gHp.intWalkMode = 0 And intBusTime > 0, " バス" & intBusTime & "分", "") & IIf(gHp.intWalkMode = 0 And intWalkTime > 0, IIf(intBusTime > 0, " 停歩", " 徒歩") & intWalkTime & "分", "") & "</div>")
            End If
            If Trim(row("駅名2").ToString) <> "" Then
                Dim intBusTime As Integer
                Dim intWalkTime As Integer
                intBusTime = 0
                intWalkTime = 0
                If row.IsNull("バス2") = False Then intBusTime = CType(row("バス2"), Integer)
                If row.IsNull("徒歩2") = False Then intWalkTime = CType(row("徒歩2"), Integer)
                work.AppendLine("    <div align=""left"">" & gHp.strStationNm & "2：" & row("駅名2").ToString & IIf(gHp.intWalkMode = 0 And intBusTime > 0, " バス" & intBusTime & "分", "") & IIf(gHp.intWalkMode = 0 And intWalkTime > 0, IIf(intBusTime > 0, " 停歩", " 徒歩") & intWalkTime & "分", "") & "</div>")
            End If
            If Trim(row("駅名3").ToString) <> "" Then
                Dim intBusTime As Integer
                Dim intWalkTime As Integer
                intBusTime = 0
                intWalkTime = 0
                If row.IsNull("バス3") = False Then intBusTime = CType(row("バス3"), Integer)
                If row.IsNull("徒歩3") = False Then intWalkTime = CType(row("徒歩3"), Integer)
                work.AppendLine("    <div align=""left"">" & gHp.strStationNm & "3：" & row("駅名3").ToString & IIf(gHp.intWalkMode = 0 And intBusTime > 0, " バス" & intBusTime & "分", "") & IIf(gHp.intWalkMode = 0 And intWalkTime > 0, IIf(intBusTime > 0, " 停歩", " 徒歩") & intWalkTime & "分", "") & "</div>")
            End If

            work.AppendLine("    <div align=""left"">住所：" & row("住所1").ToString & "</div>")


            strSetudo = New Hashtable
            ' work1 is the separator appended after each frontage part except the last, which is
            ' 接面.
            work1 = " "
            '接道　４つまで調整
            For j = 1 To 4
                tempString = ""
                ' A frontage entry is built only when all five of its columns are non-null. A null
                ' in any one leaves the whole entry empty. Non-blank parts are joined in a fixed
                ' order: 南, 4, 公道, a blank 位置指定 and 接面 6 give "南 4m(幅員) 公道 6m(接面)".
                If row.IsNull("接道方向" & j) = False And row.IsNull("幅員" & j) = False And row.IsNull("接道種別" & j) = False And row.IsNull("位置指定" & j) = False And row.IsNull("接面" & j) = False Then
                    If Trim(row("接道方向" & j).ToString) <> "" Then tempString = row("接道方向" & j).ToString & work1
                    If Trim(row("幅員" & j).ToString) <> "" Then tempString = tempString & row("幅員" & j).ToString & "m(幅員)" & work1
                    If Trim(row("接道種別" & j).ToString) <> "" Then tempString = tempString & row("接道種別" & j).ToString & work1
                    If Trim(row("位置指定" & j).ToString) <> "" Then tempString = tempString & "位置指定" & row("位置指定" & j).ToString & work1
                    If CType(row("接面" & j), Single) > 0 Then tempString = tempString & CType(row("接面" & j), Single) & "m(接面)"
                End If
                ' Every key from setudo1 to setudo4 is added, even when its text is empty. The
                ' Item(...).ToString calls in the type blocks depend on each key being present.
                strSetudo.Add("setudo" & j, tempString)
            Next

            ' The floor text is worked out once from 種別 and the floor columns. Types 0, 1, 3 and 4
            ' reuse it in their 階 line.
            kaiString = GetKaiString(row("種別"), row("地上階"), row("地下階"), row("階建"))

            ' Each type block shows this text with 万円 only when 価格 is positive. Zero or a negative
            ' price leaves 価格 empty.
            price = CType(row("価格"), Double).ToString
            blank = ""

            ' The price history is printed as a 【価格履歴】 line only when this call returns non-empty
            ' text.
            rentReport = GetRentReportMobile(row("物件番号"))

            strShohiyo = New Hashtable
            For i = 1 To 4
                tempString = ""
                ' A fee entry needs both columns non-null and a non-blank name. The amount is
                ' added only when it is positive, with a literal backslash before the grouped
                ' digits, so 登記費用 with 250000 gives "登記費用 \250,000". A blank name gives an empty
                ' entry even when an amount exists.
                If row.IsNull("諸費用名" & i) = False And row.IsNull("諸費用額" & i) = False Then
                    If Trim(row("諸費用名" & i).ToString) <> "" Then
                        tempString = row("諸費用名" & i).ToString
                        If CType(row("諸費用額" & i), Double) > 0 Then tempString = tempString & " " & Format(CType(row("諸費用額" & i), Double), "\\#,##0")
                    End If
                End If
                ' As with the frontage table, all four keys are always present for the lookups
                ' after the Select.
                strShohiyo.Add("shohiyo" & i, tempString)
            Next

            '副題足すよう
            Select Case CLng(row("種別"))

                ' A 種別 outside 0 to 4 matches no Case and gets no type-specific lines. The shared
                ' lines after End Select still appear.
                Case 0 '売土地

                    work.AppendLine("    <div align=""left"">種目：" & row("種目").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">価格：" & IIf(CType(row("価格"), Double) > 0, price & "万円", "") & "</div>")
                    '2010/04/09 追加
                    If rentReport <> "" Then
                        work.AppendLine("    <div align=""left"">【価格履歴】" & rentReport & "</div>")
                    End If
                    ' The layout is shown only when the room count is positive and 間取 is
                    ' non-empty. For example, 3 and LDK give 3LDK.
                    work.AppendLine("    <div align=""left"">間取：" & IIf(CType(row("部屋数"), Long) > 0 And row("間取").ToString <> "", CType(row("部屋数"), Long).ToString & row("間取").ToString, "") & "</div>")
                    work.AppendLine("    <div align=""left"">間取詳細：" & IIf(row("間取詳細").ToString <> "", row("間取詳細").ToString, "") & "</div>")

                    ' Tsubo is the area in square metres times 0.3025, passed through
                    ' FormatDecimalOmit with 2. For example, 100 gives 100平米 (30.25坪). A
                    ' non-positive area leaves only the label.
                    work.AppendLine("    <div align=""left"">建物面積：" & IIf(CType(row("建物面積"), Double) > 0, CType(row("建物面積"), Double).ToString & "平米 (" & CType(FormatDecimalOmit((CType(row("建物面積"), Double) * 0.3025!), 2), Double) & "坪)", "") & "</div>")
                    work.AppendLine("    <div align=""left"">土地面積：" & IIf(CType(row("土地面積"), Double) > 0, CType(row("土地面積"), Double).ToString & "平米 (" & CType(FormatDecimalOmit((CType(row("土地面積"), Double) * 0.3025!), 2), Double) & "坪)", "") & "</div>")
                    ' When 和暦築年月 is empty, TikuDateKanjiConv("") supplies the text. Otherwise the
                    ' wareki value is followed by ConvChikunen of 西暦築年月 in parentheses. IIf
                    ' evaluates both branches, so both conversions run every time.
                    work.AppendLine("    <div align=""left"">築年月：" & IIf(row("和暦築年月").ToString = "", cCommon.TikuDateKanjiConv(""), row("和暦築年月").ToString & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )") & "</div>")
                    work.AppendLine("    <div align=""left"">階：" & kaiString & "</div>")
                    work.AppendLine("    <div align=""left"">構造：" & row("建物構造").ToString & "</div>")
                    ' The first frontage line is always printed, even when empty. Later ones
                    ' appear only when non-empty and are indented with full-width spaces so they
                    ' sit under the first line's text.
                    work.AppendLine("    <div align=""left"">接道：" & strSetudo.Item("setudo1").ToString & "</div>")
                    If strSetudo.Item("setudo2").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo2").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo3").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo3").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo4").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo4").ToString & "</div>")
                    End If
                    '2017/04/15
                    work.AppendLine("    <div align=""left"">セットバック：" & SetBackConv(row("セットバック区分").ToString & "", row("セットバック面積"), row("セットバック距離"), True, False) & "</div>")

                    work.AppendLine("    <div align=""left"">用途地域：" & row("用途地域1").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">国土法届出：" & row("国土法届出").ToString & "</div>")

                ' Type 1 shows management and repair fees in place of the land, frontage and
                ' setback lines.
                Case 1 '中古マンション Ca 

                    work.AppendLine("    <div align=""left"">種目：" & row("種目").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">価格：" & IIf(CType(row("価格"), Double) > 0, price & "万円", "") & "</div>")
                    '2010/04/09 追加
                    If rentReport <> "" Then
                        work.AppendLine("    <div align=""left"">【価格履歴】" & rentReport & "</div>")
                    End If
                    '2010/11/06 修正
                    work.AppendLine("    <div align=""left"">管理費：" & IIf(CType(row("管理費"), Single) > 0, Format(CType(row("管理費"), Single), "\\#,##0"), "") & "</div>")
                    ' For the repair fund, a positive amount is formatted, exactly 0 shows 込み, and
                    ' a negative value shows nothing.
                    work.AppendLine("    <div align=""left"">修繕積立費：" & IIf(CType(row("修繕積立費"), Single) > 0, Format(CType(row("修繕積立費"), Single), "\\#,##0"), IIf(CType(row("修繕積立費"), Single) = 0, "込み", "")) & "</div>")
                    work.AppendLine("    <div align=""left"">方向：" & row("方向").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">間取：" & IIf(CType(row("部屋数"), Long) > 0 And row("間取").ToString <> "", CType(row("部屋数"), Long).ToString & row("間取").ToString, "") & "</div>")
                    work.AppendLine("    <div align=""left"">間取詳細：" & IIf(row("間取詳細").ToString <> "", row("間取詳細").ToString, "") & "</div>")
                    work.AppendLine("    <div align=""left"">専有面積：" & IIf(CType(row("建物面積"), Double) > 0, CType(row("建物面積"), Double).ToString & "平米 (" & CType(FormatDecimalOmit((CType(row("建物面積"), Double) * 0.3025!), 2), Double) & "坪)", "") & "</div>")
                    work.AppendLine("    <div align=""left"">築年月：" & IIf(row("和暦築年月").ToString = "", cCommon.TikuDateKanjiConv(""), row("和暦築年月").ToString & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )") & "</div>")
                    work.AppendLine("    <div align=""left"">階：" & kaiString & "</div>")
                    work.AppendLine("    <div align=""left"">構造：" & row("建物構造").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">用途地域：" & row("用途地域1").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">国土法届出：" & row("国土法届出").ToString & "</div>")

                ' Type 2 shows land-oriented fields: tsubo price, land and private-road area,
                ' coverage and floor-area ratios, current state, frontage and setback. It has no 階
                ' or 築年月 line.
                Case 2 '投資用マンション Ka（売土地）

                    work.AppendLine("    <div align=""left"">種目：" & row("種目").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">価格：" & IIf(CType(row("価格"), Double) > 0, price & "万円", "") & "</div>")
                    '2010/04/09 追加
                    If rentReport <> "" Then
                        work.AppendLine("    <div align=""left"">【価格履歴】" & rentReport & "</div>")
                    End If
                    work.AppendLine("    <div align=""left"">坪単価：" & IIf(CType(row("坪単価"), Single) > 0, CType(row("坪単価"), Single).ToString & "万円", "") & "</div>")
                    work.AppendLine("    <div align=""left"">土地面積：" & IIf(CType(row("土地面積"), Double) > 0, CType(row("土地面積"), Double).ToString & "平米 (" & CType(FormatDecimalOmit((CType(row("土地面積"), Double) * 0.3025!), 2), Double) & "坪)", "") & "</div>")
                    work.AppendLine("    <div align=""left"">私道面積：" & IIf(CType(row("私道面積"), Double) > 0, CType(row("私道面積"), Double).ToString & "平米", "") & "</div>")
                    work.AppendLine("    <div align=""left"">建ぺい率：" & IIf(CType(row("建ぺい率1"), Single) > 0, CType(row("建ぺい率1"), Single).ToString & "%", "") & "</div>")
                    work.AppendLine("    <div align=""left"">容積率：" & IIf(CType(row("容積率1"), Single) > 0, CType(row("容積率1"), Single).ToString & "%", "") & "</div>")
                    work.AppendLine("    <div align=""left"">現況：" & row("現況").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">接道：" & strSetudo.Item("setudo1").ToString & "</div>")
                    If strSetudo.Item("setudo2").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo2").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo3").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo3").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo4").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo4").ToString & "</div>")
                    End If

                    '2017/04/15
                    work.AppendLine("    <div align=""left"">セットバック：" & SetBackConv(row("セットバック区分").ToString & "", row("セットバック面積"), row("セットバック距離"), True, False) & "</div>")

                    work.AppendLine("    <div align=""left"">用途地域：" & row("用途地域1").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">国土法届出：" & row("国土法届出").ToString & "</div>")

                Case 3 '投資用一棟(一棟マンション) Kb '投資用一棟(その他) Kc

                    ' Annual income is turned into Single text once and printed with 万円 only when
                    ' positive.
                    nenKanShunyu = CType(row("年間収入"), Single).ToString
                    work.AppendLine("    <div align=""left"">種目：" & row("種目").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">価格：" & IIf(CType(row("価格"), Double) > 0, price & "万円", "") & "</div>")
                    '2010/04/09 追加
                    If rentReport <> "" Then
                        work.AppendLine("    <div align=""left"">【価格履歴】" & rentReport & "</div>")
                    End If
                    work.AppendLine("    <div align=""left"">年間収入：" & IIf(CType(row("年間収入"), Single) > 0, nenKanShunyu & "万円", "") & "</div>")
                    ' The yield line puts the 現状・予想 text in front of the yield, which is shown
                    ' with a full-width ％ only when positive. For example, 現状 and 8.5 give 現状8.5％.
                    work.AppendLine("    <div align=""left"">利回り：" & IIf(Trim(row("現状・予想").ToString) = "", "", row("現状・予想").ToString) & IIf(CType(row("利回り"), Single) > 0, CType(row("利回り"), Single).ToString & "％", "") & "</div>")
                    work.AppendLine("    <div align=""left"">建物面積：" & IIf(CType(row("建物面積"), Double) > 0, CType(row("建物面積"), Double).ToString & "平米 (" & CType(FormatDecimalOmit((CType(row("建物面積"), Double) * 0.3025!), 2), Double) & "坪)", "") & "</div>")
                    work.AppendLine("    <div align=""left"">建ぺい率：" & IIf(CType(row("建ぺい率1"), Single) > 0, CType(row("建ぺい率1"), Single).ToString & "%", "") & "</div>")
                    work.AppendLine("    <div align=""left"">容積率：" & IIf(CType(row("容積率1"), Single) > 0, CType(row("容積率1"), Single).ToString & "%", "") & "</div>")
                    work.AppendLine("    <div align=""left"">総戸数：" & IIf(CType(row("棟総戸数"), Long) > 0, CType(row("棟総戸数"), Long).ToString & "戸", "") & "</div>")
                    work.AppendLine("    <div align=""left"">築年月：" & IIf(row("和暦築年月").ToString = "", cCommon.TikuDateKanjiConv(""), row("和暦築年月").ToString & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )") & "</div>")
                    work.AppendLine("    <div align=""left"">階：" & kaiString & "</div>")
                    work.AppendLine("    <div align=""left"">構造：" & row("建物構造").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">接道：" & strSetudo.Item("setudo1").ToString & "</div>")
                    If strSetudo.Item("setudo2").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo2").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo3").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo3").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo4").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo4").ToString & "</div>")
                    End If

                    '2017/04/15
                    work.AppendLine("    <div align=""left"">セットバック：" & SetBackConv(row("セットバック区分").ToString & "", row("セットバック面積"), row("セットバック距離"), True, False) & "</div>")

                    work.AppendLine("    <div align=""left"">用途地域：" & row("用途地域1").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">国土法届出：" & row("国土法届出").ToString & "</div>")

                ' Type 4 matches type 3 but adds the 間取 line and has no setback line.
                Case 4 '事業用　TLMN

                    nenKanShunyu = CType(row("年間収入"), Single).ToString

                    work.AppendLine("    <div align=""left"">種目：" & row("種目").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">価格：" & IIf(CType(row("価格"), Double) > 0, price & "万円", "") & "</div>")
                    '2010/04/09 追加
                    If rentReport <> "" Then
                        work.AppendLine("    <div align=""left"">【価格履歴】" & rentReport & "</div>")
                    End If
                    work.AppendLine("    <div align=""left"">年間収入：" & IIf(CType(row("年間収入"), Single) > 0, nenKanShunyu & "万円", "") & "</div>")
                    work.AppendLine("    <div align=""left"">利回り：" & IIf(Trim(row("現状・予想").ToString) = "", "", row("現状・予想").ToString) & IIf(CType(row("利回り"), Single) > 0, CType(row("利回り"), Single).ToString & "％", "") & "</div>")
                    work.AppendLine("    <div align=""left"">間取：" & IIf(CType(row("部屋数"), Long) > 0 And row("間取").ToString <> "", CType(row("部屋数"), Long).ToString & row("間取").ToString, "") & "</div>")
                    work.AppendLine("    <div align=""left"">建物面積：" & IIf(CType(row("建物面積"), Double) > 0, CType(row("建物面積"), Double).ToString & "平米 (" & CType(FormatDecimalOmit((CType(row("建物面積"), Double) * 0.3025!), 2), Double) & "坪)", "") & "</div>")
                    work.AppendLine("    <div align=""left"">建ぺい率：" & IIf(CType(row("建ぺい率1"), Single) > 0, CType(row("建ぺい率1"), Single).ToString & "%", "") & "</div>")
                    work.AppendLine("    <div align=""left"">容積率：" & IIf(CType(row("容積率1"), Single) > 0, CType(row("容積率1"), Single).ToString & "%", "") & "</div>")
                    work.AppendLine("    <div align=""left"">総戸数：" & IIf(CType(row("棟総戸数"), Long) > 0, CType(row("棟総戸数"), Long).ToString & "戸", "") & "</div>")
                    work.AppendLine("    <div align=""left"">築年月：" & IIf(row("和暦築年月").ToString = "", cCommon.TikuDateKanjiConv(""), row("和暦築年月").ToString & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )") & "</div>")
                    work.AppendLine("    <div align=""left"">階：" & kaiString & "</div>")
                    work.AppendLine("    <div align=""left"">構造：" & row("建物構造").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">接道：" & strSetudo.Item("setudo1").ToString & "</div>")
                    If strSetudo.Item("setudo2").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo2").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo3").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo3").ToString & "</div>")
                    End If
                    If strSetudo.Item("setudo4").ToString <> "" Then
                        work.AppendLine("    <div align=""left"">　　　" & strSetudo.Item("setudo4").ToString & "</div>")
                    End If
                    work.AppendLine("    <div align=""left"">用途地域：" & row("用途地域1").ToString & "</div>")
                    work.AppendLine("    <div align=""left"">国土法届出：" & row("国土法届出").ToString & "</div>")
            End Select

            ' The land-lease fee appears for every 種別 except 1 and 3, so types 0, 2, 4 and any
            ' unmatched value show it. A non-positive amount leaves only the label.
            If CLng(row("種別")) <> 1 And CLng(row("種別")) <> 3 Then

                work.AppendLine("    <div align=""left"">借地料：" & IIf(CType(row("借地料"), Double) > 0, Format(CType(row("借地料"), Double), "\\#,##0"), "") & "</div>")

            End If

            ' The first fee line is always printed, even when empty. Fees 2 to 4 follow only when
            ' non-empty, indented under it.
            work.AppendLine("    <div align=""left"">諸費用：" & strShohiyo.Item("shohiyo1").ToString & "</div>")

            If strShohiyo.Item("shohiyo2").ToString <> "" Then
                work.AppendLine("    <div align=""left"">　　　　" & strShohiyo.Item("shohiyo2").ToString & "</div>")
            End If
            If strShohiyo.Item("shohiyo3").ToString <> "" Then
                work.AppendLine("    <div align=""left"">　　　　" & strShohiyo.Item("shohiyo3").ToString & "</div>")
            End If
            If strShohiyo.Item("shohiyo4").ToString <> "" Then
                work.AppendLine("    <div align=""left"">　　　　" & strShohiyo.Item("shohiyo4").ToString & "</div>")
            End If

            work.AppendLine("    <div align=""left"">取引態様：" & row("取引態様").ToString & "</div>")
            ' Both dates come from helpers that read the row and are formatted as yyyy/MM/dd.
            work.AppendLine("    <div align=""left"">確認日：" & Format(returnKakunin(row), "yyyy/MM/dd") & "</div>")
            work.AppendLine("    <div align=""left"">次回確認予定日：" & Format(returnKakuninYotei(row), "yyyy/MM/dd") & "</div>")
            work.AppendLine("    <div align=""left"">特色：" & row("特色").ToString & "</div>")

            ' 備考 is printed only for 種別 3 and above.
            If CLng(row("種別")) >= 3 Then
                work.AppendLine("    <div align=""left"">備考：" & row("備考").ToString & "</div>")
            End If
            ' Both branches append the same line, so the mobile web comment appears for any 種別
            ' whenever it is non-empty.
            If CLng(row("種別")) <= 2 Then
                '2012/03/29 WEBコメント追加
                If row("携帯Webコメント").ToString <> "" Then
                    work.AppendLine("    <div align=""left"">コメント：" & row("携帯Webコメント").ToString & "</div>")
                End If

            Else
                If row("携帯Webコメント").ToString <> "" Then
                    work.AppendLine("    <div align=""left"">コメント：" & row("携帯Webコメント").ToString & "</div>")
                End If
            End If

            '地図
            '2011/05/09 case.879 GoogleMap機能未使用時にGoogleMapが表示される障害に対するコード漏れ追記
            If gHp.intUseGoogleMap > 0 Then
                ' The map needs all three conditions: the Google Maps feature on, the phone detail
                ' map on, and non-null 緯度 and 経度.
                If gHp.intShowDetailsMapPh > 0 Then
                    If row.IsNull("緯度") = False And row.IsNull("経度") = False Then
                        ' InvariantCulture keeps '.' as the decimal point so the "lat,lon" pair
                        ' stays separable by its comma on any system locale. The red marker is
                        ' added only when intShowDetailsMapPinPh is 0. Zoom, width and height come
                        ' straight from the settings.
                        work.AppendLine("    <div align=""left""><img src=""http://maps.google.com/maps/api/staticmap?center=" & CType(row("緯度"), Double).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & CType(row("経度"), Double).ToString(System.Globalization.CultureInfo.InvariantCulture) & "&maptype=mobile&format=gif" & IIf(gHp.intShowDetailsMapPinPh = 0, "&markers=color:red|label:|" & CType(row("緯度"), Double).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & CType(row("経度"), Double).ToString(System.Globalization.CultureInfo.InvariantCulture), "") & "&zoom=" & gHp.intZoomDetailsMapPh & "&size=" & gHp.intWidthDetailsMapPh & "x" & gHp.intHeightDetailsMapPh & "&sensor=false""></div>")
                        work.AppendLine("    <div align=""left"">" & gHp.strMapAttension & "</div>")
                    End If
                End If
            End If

            work.AppendLine("    <br>")

            work.AppendLine("    <hr color=""#00ff00"">")

            ' The closing tag block and its br are added only when AddTagMobile returns non-empty
            ' text.
            id_Modosi = cCommon.AddTagMobile(2, 1, CLng(row("物件番号")))
            If id_Modosi <> "" Then
                work.AppendLine(id_Modosi)
                work.AppendLine("    <br>")
            End If

            work.AppendLine("    <div align=""left""><font size=""2"">掲載されている物件データが現況と異なる場合は現況を優先します。</font></div>")
            ' The yield note from gHp.strRimawari is shown for 種別 above 2, which covers the two
            ' types that print a 利回り line.
            If CLng(row("種別")) > 2 Then
                work.AppendLine("    <div align=""left""><font size=""2"">" & gHp.strRimawari & "</font></div>")
            End If

            work.AppendLine("    <br>")

            work.AppendLine("    <div align=""left"">★★★会社情報★★★</div>")
            work.AppendLine("    <div align=""left"">" & gHp.strCompany & "</div>")

            ' The first mail link fills in the subject with strTitle. The next link offers the
            ' bare address for phones where that does not work.
            work.AppendLine("    <div align=""left""><a href=""mailto:" & gHp.strEMail & "?subject=【携帯】" & strTitle & "問い合わせ"">メール問い合わせ(推奨)</a></div>")
            work.AppendLine("    <div align=""left"">上記リンクでうまく行かない場合は↓</div>")
            work.AppendLine("    <div align=""left""><a href=""mailto:" & gHp.strEMail & """>メール問い合わせ</a></div>")
            work.AppendLine("    <div align=""left""><a href=tel:" & gHp.strPrTel & ">電話問い合わせ</a></div>")
            work.AppendLine("    <div align=""left"">FAX番号：" & gHp.strFax & "</div>")

            work.AppendLine("    <br>")
            ' A page for option 0 sits in B_Html\i\syousai\N\, so ../../bukken.html resolves to
            ' B_Html\i\bukken.html. Options 1 and 2 sit under mail\i or kaiin\i, so
            ' ../../../../i/bukken.html climbs four levels to B_Html and reaches the same file.
            work.AppendLine("    <div align=""left""><a href=""../../" & IIf(CLng(row("公開オプション")) <> 2 And CLng(row("公開オプション")) <> 1, "", "../../i/") & "bukken.html"">物件一覧へ戻る</a></div>")
            work.AppendLine("    <br>")
            work.AppendLine(cCommon.ReturnUpdateDay)
            work.AppendLine("</body>")
            work.AppendLine("</html>")

            ' The page is written only after it is fully built. An exception at any earlier step
            ' means WriteFile is not called for this row.
            Call WriteFile(strWriteFile, work.ToString)

        Catch ex As Exception
            ' The exception is logged at Err level together with the exception object and is not
            ' rethrown, so the caller gets no exception for a failed page.
            Call cLogger.LogWrite("【MakePhShosai】" & ex.Message, cLogger.MessageType.Err, ex)
        End Try

    End Sub

#End Region

End Class
