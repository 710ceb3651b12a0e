' Builds parts of the station-list pages and their query: the table header row, default column
' lists for each property kind, relative paths to detail pages, placeholder filling for one
' property row, and the FROM clause with extra joins. FuncLoopHeader gets its caption list from
' GetPreviewItem. GetPreviewItem reads DtEkiPrev filtered by p_intMode and, when no row matches,
' falls back to the strStationA/strStationB arrays that SetAppearInitialString fills, so that
' method must run first. CustomReplace finds [[ %key% ]] markers through GetFixedKeyFromText and
' renders them with a cFixedKey. Settings in cProperty.gHp and the p_intMode/p_intKaiin fields
' steer most branches.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class cLists

    '詳細情報項目名

    ''' <summary>
    '''  テーブル中の項目の有無を調べる
    ''' </summary>
    Private Function FuncLoopHeader(ByVal intPicCnt As Integer, ByVal intDetailPos As Integer, _
                                     ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE) As String
        ' Returns the markup from the table start through the opening tbody, so the caller must
        ' append the body rows and close the table. Column order is: optional detail column
        ' (intDetailPos = 1), one th per caption, detail column on the right (intDetailPos = 0),
        ' then an image column when intPicCnt is 0.
        Dim i As Integer, k As Integer
        Dim strReturn As String = String.Empty
        Dim sb As New StringBuilder

        sb.AppendLine("        <table cellpadding=" & """" & "5" & """" & " cellspacing=" & """" & "0" & """" & " class=" & """" _
                                                        & "station-table" & """" & ">") '物件情報①、②
        sb.AppendLine("        <thead>")
        sb.AppendLine("          <tr>")

        '詳細情報を一番左に出力する場合
        If intDetailPos = 1 Then
            sb.AppendLine("            <th>詳細</th>") '物件情報①、②
        End If

        '▼▼▼プレビュー項目はプレビュー設定から取得▼▼▼

        Dim strField As String = String.Empty
        Dim strCaption As String = String.Empty
        Dim tmpCapt As String

        ' Index values above 4 are showcase entries: index 5 looks up 特選No 0, index 6 looks up
        ' 特選No 1, and so on; the kind index then stays at its default 0.
        If pTbl.intSyuIndex > 4 Then
            '複数の設定をショーケース優先
            Call GetPreviewItem(strField, strCaption, 0, pTbl.intSyuIndex - 5)
        Else
            Call GetPreviewItem(strField, strCaption, pTbl.intSyuIndex)
        End If


        ' Only the caption list is used here; strField is fetched but not read further in this
        ' method.
        Dim gg() As String = VB.Split(strCaption, ",")

        '項目が空白 or 行全てがスペースの場合はそのラインを出力しない
        Dim blnEmptyFlg As Boolean
        Dim strColCap As String
        For i = 0 To UBound(gg)
            ' InStr returns 0 when there is no slash, and 0 counts as False in the If below.
            ' Example: "土地面積/建物面積" gives k = 5, so Left takes 4 characters and Mid takes the
            ' remaining 9 - 5 = 4, rendering "土地面積<br />建物面積".
            k = VB.InStr(1, gg(i), "/")

            blnEmptyFlg = False '業集1行目＆間取 が追加されたため、毎回初期化
            If k Then 'スラッシュが含まれている場合、２行で表現を行う（賃貸・建売・業集1に適用） '<br />で改行を加える
                tmpCapt = VB.Left(gg(i), k - 1)
                strColCap = VB.Mid(gg(i), k + 1, Len(gg(i)) - k)
                ' In walk mode 1, transport captions (バス, 徒歩, 車 and their 2/3 variants) are
                ' blanked, and the column is dropped only when both halves end up blank. For
                ' "バス/徒歩" that means no th at all, while "バス/価格" renders "<br />価格".
                If (cProperty.gHp.intWalkMode = 1) Then
                    If tmpCapt = "バス" Or tmpCapt = "徒歩" Or tmpCapt = "車" _
                        Or tmpCapt = "バス2" Or tmpCapt = "徒歩2" Or tmpCapt = "車2" _
                        Or tmpCapt = "バス3" Or tmpCapt = "徒歩3" Or tmpCapt = "車3" Then
                        tmpCapt = "" '交通の場合、空白で取得
                    End If
                    If strColCap = "バス" Or strColCap = "徒歩" Or strColCap = "車" _
                        Or strColCap = "バス2" Or strColCap = "徒歩2" Or strColCap = "車2" _
                        Or strColCap = "バス3" Or strColCap = "徒歩3" Or strColCap = "車3" Then
                        strColCap = "" '交通の場合、空白で取得
                    End If
                    If tmpCapt = "" And strColCap = "" Then  '徒歩or車両指定で空欄の場合、表示しない
                        blnEmptyFlg = True
                    Else
                        strReturn = tmpCapt & "<br />" & strColCap
                    End If
                Else
                    ' Outside walk mode 1 both halves are kept as they are, even when one of them
                    ' is empty.
                    strReturn = VB.Left(gg(i), k - 1) & "<br />" & VB.Mid(gg(i), k + 1, Len(gg(i)) - k)
                End If
            Else
                ' A caption without a slash is dropped entirely in walk mode 1 when it is a
                ' transport name.
                If cProperty.gHp.intWalkMode = 1 Then
                    '2013/07 追加　交通指定で空欄の場合、表示しない
                    If gg(i) = "バス" Or gg(i) = "徒歩" Or gg(i) = "車" Or gg(i) = "バス2" Or gg(i) = "徒歩2" Or gg(i) = "車2" Or gg(i) = "バス3" Or gg(i) = "徒歩3" Or gg(i) = "車3" Then
                        blnEmptyFlg = True
                    Else
                        ' An empty caption becomes &nbsp; so the header cell is still rendered.
                        strReturn = VB.IIf(gg(i) = "", "&nbsp;", gg(i))
                    End If
                Else
                    strReturn = VB.IIf(gg(i) = "", "&nbsp;", gg(i))
                End If
            End If

            '私道面積を㎡表示する場合
            If VB.InStr(1, strReturn, "㎡", CompareMethod.Binary) Then
                strReturn = cCommon.ChangeMenseki(strReturn)
            End If

            If VB.InStr(1, strReturn, "㎡", CompareMethod.Binary) Then
                strReturn = cCommon.ChangeMenseki(strReturn)
            End If

            '▼▼２行表示の上付き▼▼
            If cProperty.gHp.intDesign = 1 Then
                '行方向
                strReturn = Replace(strReturn, "<sup>", "<sup class=" & """" & "head" & """" & ">")
            End If
            '▲▲２行表示の上付き▲▲

            If blnEmptyFlg = False Then
                ' When blnEmptyFlg is set, strReturn still holds the previous column's text, but
                ' it is not written because this check skips it.
                sb.AppendLine("            <th>" & strReturn & "</th>") '物件情報①、②
            End If
        Next

        '詳細情報を一番右に出力する場合
        If intDetailPos = 0 Then
            sb.AppendLine("            <th>詳細</th>") '物件情報①、②
        End If

        '▼▼アイドマ写真の場合▼▼
        If intPicCnt = 0 Then
            sb.AppendLine("            <th>画像</th>") '物件情報①、②
        End If
        '▲▲アイドマ写真の場合▲▲

        sb.AppendLine("          </tr>")

        sb.AppendLine("        </thead>") '物件情報①、②
        sb.AppendLine("        <tbody>") '物件情報①、②

        Return sb.ToString

    End Function

    ''' <summary>
    '''  一覧出力項目を設定
    ''' </summary>
    Private Sub SetAppearInitialString()

        ' strStationA holds header captions and strStationB holds the matching field names, index
        ' for index. Within a kind, the two lists must keep the same number of comma-separated
        ' entries in the same order, so each caption lines up with its field.
        Dim strBCode As String = IIf(cProperty.gHp.intBCodeMode = 0, "物件番号,", "物件コード,")
        ' In walk mode 0 every kind gets a "バス/徒歩" column after the price entries; in other modes
        ' that column is omitted.
        Dim strKotu As String = IIf(cProperty.gHp.intWalkMode = 0, "バス/徒歩,", "")
        ' Commas in the configured station name become full-width commas, so a later Split on ","
        ' keeps the name as one item.
        Dim strStation As String = Replace(cProperty.gHp.strStationNm, ",", "，") & ","
        Dim strReltStation As String = IIf(cProperty.gHp.intWalkMode = 0, "交通,", strStation)
        Dim strReltStation2 As String = IIf(cProperty.gHp.intWalkMode = 0, "交通,", "駅名,")

        strStationA(Shubetu_INDEX.Uri_Tikunai) = strBCode & "所在地,価格," & strKotu & "土地面積/建物面積,間取/構造,築年月/引渡時期"
        strStationB(Shubetu_INDEX.Uri_Tikunai) = strBCode & "住所1,価格," & strKotu & "土地面積/建物面積,間取/建物構造,和暦築年月/引渡時期"
        strStationA(Shubetu_INDEX.Uri_Central) = strBCode & "所在地,価格," & strKotu & "専有面積/間取,総戸数/階／階建,築年月/引渡時期"
        strStationB(Shubetu_INDEX.Uri_Central) = strBCode & "住所1,価格," & strKotu & "建物面積/間取,棟総戸数/階／階建,和暦築年月/引渡時期"
        strStationA(Shubetu_INDEX.Uri_Tochi) = strBCode & "所在地,価格,坪単価," & strKotu & "土地面積/私道面積,地目/用途地域,現況/引渡時期"
        strStationB(Shubetu_INDEX.Uri_Tochi) = strBCode & "住所1,価格,坪単価," & strKotu & "土地面積/私道面積,地目/用途地域1,現況/引渡時期"
        strStationA(Shubetu_INDEX.Tosi) = strBCode & "所在地,価格,年収/利回り," & strKotu & "建物面積,総戸数/階／階建,築年月/引渡時期"
        strStationB(Shubetu_INDEX.Tosi) = strBCode & "住所1,価格,年間収入/利回り," & strKotu & "建物面積,棟総戸数/階／階建,和暦築年月/引渡時期"
        strStationA(Shubetu_INDEX.TosiKindai) = strBCode & "所在地,価格,年収/利回り," & strKotu & "建物面積/間取,総戸数/階／階建,築年月/引渡時期"
        strStationB(Shubetu_INDEX.TosiKindai) = strBCode & "住所1,価格,年間収入/利回り," & strKotu & "建物面積/間取,棟総戸数/階／階建,和暦築年月/引渡時期"

    End Sub

    ''' <summary>
    ''' lngEnsenNo is used as a position in cProperty.uTrain, not as a line number. The result is
    ''' True as soon as any station of that line has the upload flag for the current mode: blnHpUp
    ''' for mode 0, blnHpUpJ for mode 1. Any other mode returns False.
    ''' </summary>
    Private Function Func_TrainHpUpChk(ByVal lngEnsenNo As Long) As Boolean

        Dim i As Integer

        Func_TrainHpUpChk = False

        For i = 0 To cProperty.uTrain(lngEnsenNo).uStation.Count - 1
            Select Case p_intMode
                Case 0
                    If cProperty.uTrain(lngEnsenNo).uStation(i).blnHpUp = True Then
                        Func_TrainHpUpChk = True
                        Exit For
                    End If
                Case 1
                    If cProperty.uTrain(lngEnsenNo).uStation(i).blnHpUpJ = True Then
                        Func_TrainHpUpChk = True
                        Exit For
                    End If
            End Select

        Next

    End Function

    ''' <summary>
    ''' Unlike Func_TrainHpUpChk, this one matches the line and station by their lngNo values. Exit
    ''' For leaves only the station loop, and the result is never reset, so a True found once is
    ''' what gets returned.
    ''' </summary>
    Private Function Func_StationHpUpChk(ByVal lngEnsenNo As Long, ByVal lngEkiNo As Long) As Boolean

        Dim i As Integer
        Dim k As Integer

        Func_StationHpUpChk = False

        For i = 0 To cProperty.uTrain.Count - 1
            If cProperty.uTrain(i).lngNo = lngEnsenNo Then
                For k = 0 To cProperty.uTrain(i).uStation.Count - 1
                    If cProperty.uTrain(i).uStation(k).lngNo = lngEkiNo Then
                        Select Case p_intMode
                            Case 0
                                If cProperty.uTrain(i).uStation(k).blnHpUp = True Then
                                    Func_StationHpUpChk = True
                                    Exit For
                                End If
                            Case 1
                                If cProperty.uTrain(i).uStation(k).blnHpUpJ = True Then
                                    Func_StationHpUpChk = True
                                    Exit For
                                End If
                        End Select
                    End If
                Next
            End If
        Next

    End Function

#Region "内部のパブリック関数"
    ''' <summary>
    ''' プレビュー項目を取得
    ''' </summary>
    ''' <param name="strField">項目ﾘｽﾄ</param>
    ''' <param name="strHeader">一覧名</param>
    ''' <param name="intShubetu">表示する種別ﾘｽﾄ内のインデックス</param>
    Private Sub GetPreviewItem(ByRef strField As String, ByRef strHeader As String, Optional ByVal intShubetu As Integer = 0, _
                               Optional ByVal intTokuNo As Integer = -1)

        ' The filter text has the form "切替フラグ=<mode> AND 特選No=<n>" or "... AND 種別No=<n>", and only
        ' the first matching DataRow is used. When a showcase lookup finds nothing, the fallback
        ' still reads index intShubetu, which is 0 in that call.
        Dim strWhere As StringBuilder = New StringBuilder()
        Dim findRows() As DataRow

        strWhere.Append("切替フラグ=")
        strWhere.Append(p_intMode)
        If intTokuNo <> -1 Then
            'ショーケース優先設定
            strWhere.Append(" AND 特選No=")
            strWhere.Append(intTokuNo)
        Else
            strWhere.Append(" AND 種別No=")
            strWhere.Append(intShubetu)
        End If

        findRows = cProperty.DtEkiPrev.Select(strWhere.ToString())

        'drowsからデータが見つかれば追加情報ありの一覧項目
        If findRows.Count > 0 Then
            '項目書き込み
            strField = findRows(0).Item("項目")
            strHeader = findRows(0).Item("表示項目名")
        Else
            '見つからなければ戸建設定の初期値として設定
            strField = strStationB(intShubetu)
            strHeader = strStationA(intShubetu)
        End If

    End Sub

    ''' <summary>
    ''' Returns a relative path prefix to the detail pages. Outside the member area, kouIdma/mirapoX
    ''' get "syousai/" and Dears gets "../kaiin/syousai/". Inside it, kouIdma/mirapoX get "syousai/"
    ''' when intGazouflg is 1 and "../syousai/" otherwise, and Dears gets "syousai/". Any other
    ''' index returns an empty string.
    ''' </summary>
    Private Function GetDescriptionlink(ByVal blnKaiinflg As Boolean, ByVal intHpUpIndex As Integer, ByVal intGazouflg As Integer) As String

        GetDescriptionlink = String.Empty
        If blnKaiinflg = False Then
            Select Case intHpUpIndex
                Case HP_INDEX.kouIdma, HP_INDEX.mirapoX
                    GetDescriptionlink = "syousai/"
                Case HP_INDEX.Dears
                    GetDescriptionlink = "../kaiin/syousai/"
            End Select
        Else
            Select Case intHpUpIndex
                Case HP_INDEX.kouIdma, HP_INDEX.mirapoX
                    GetDescriptionlink = IIf(intGazouflg = 1, "", "../") & "syousai/"
                Case HP_INDEX.Dears
                    GetDescriptionlink = "syousai/"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Replaces each [[ %key% ]] marker in the text with the row's rendered value, then lets
    ''' cFixedKey.ReplaceKey handle whatever is left. An empty input skips the marker loop but still
    ''' goes through ReplaceKey.
    ''' </summary>
    Private Function CustomReplace(ByVal replaceText As String, ByVal row As DataRow, ByVal intkaiin As Integer) As String

        Dim bukkenNo As Long = CType(row("物件番号"), Long)
        Dim tmpKey As String
        Dim xeyKey() As String
        Dim cellTag As New ArrayList
        ' The cFixedKey member flag comes from the p_intKaiin field, while the 詳細価格 price prefix
        ' uses the intkaiin argument.
        Dim fixedKey As cFixedKey = New cFixedKey(IIf(p_intKaiin = 0, False, True), False)

        ' Column names of DtBukken decide which plain keys count as real fields. If that table has
        ' no columns, the inner loop never runs and only 詳細価格 markers are replaced here.
        For Each col As DataColumn In cProperty.DtBukken.Columns
            cellTag.Add(col.ColumnName)
        Next

        Dim resultText As String = replaceText

        If resultText <> "" Then
            xeyKey = GetFixedKeyFromText(resultText)

            '後の物件番号にマッチング
            If Not xeyKey Is Nothing Then
                If xeyKey.Count > 0 Then
                    For k As Integer = 0 To xeyKey.Length - 1
                        ' 詳細価格 is rendered as the prefix from ComfirmYachinChange, followed by the
                        ' price formatted by FormatDecimalCurrency with argument 4, followed by
                        ' "万円".
                        If xeyKey(k) = "[[ %詳細価格% ]]" Then
                            '開発営業所の詳細価格を表示させる
                            resultText = Replace(resultText, "[[ %詳細価格% ]]", cCommon.ComfirmYachinChange(row("物件番号"), row("公開オプション"), False, intkaiin, False) & cCommon.FormatDecimalCurrency(row("価格"), 4) & "万円")
                        Else
                            tmpKey = xeyKey(k)
                            ' Stripping the fixed "[[ %" and "% ]]" wrappers leaves the bare key.
                            ' For example, "[[ %築年数% ]]" becomes "築年数".
                            tmpKey = Replace(tmpKey, "[[ %", "")
                            tmpKey = Replace(tmpKey, "% ]]", "")

                            For Each str As String In cellTag

                                ' The listed names do not depend on str, so a listed pseudo-key
                                ' matches on the first column already, while any other key must
                                ' equal one of the column names. Replace swaps every occurrence of
                                ' the same marker at once, and Exit For stops after the first
                                ' match. Keys that match nothing remain for ReplaceKey.
                                If tmpKey = str Or tmpKey = cProperty.gHp.strTrainNm Or tmpKey = cProperty.gHp.strTrainNm & "2" Or tmpKey = cProperty.gHp.strTrainNm & "3" _
                                    Or tmpKey = cProperty.gHp.strStationNm Or tmpKey = cProperty.gHp.strStationNm & "2" Or tmpKey = cProperty.gHp.strStationNm & "3" _
                                    Or tmpKey = "階／階建" Or tmpKey = "バス停最寄施設" Or tmpKey = "交通" _
                                    Or tmpKey = "交通(距離)" Or tmpKey = "価格履歴" Or tmpKey = "学区" _
                                    Or tmpKey = "接道(全て)" Or tmpKey = "接道1" Or tmpKey = "接道2" _
                                    Or tmpKey = "接道3" Or tmpKey = "接道4" _
                                    Or tmpKey = "諸費用(全て)" Or tmpKey = "諸費用1" Or tmpKey = "諸費用2" _
                                    Or tmpKey = "諸費用3" Or tmpKey = "諸費用4" _
                                    Or tmpKey = "借地期間" Or tmpKey = "借地期限" _
                                    Or tmpKey = "利回り" Or tmpKey = "経路" Or tmpKey = "経路(距離)" _
                                     Or tmpKey = "土地面積(坪)" _
                                     Or tmpKey = "土地面積㎡(坪)" _
                                     Or tmpKey = "建物面積(坪)" _
                                     Or tmpKey = "建物面積㎡(坪)" _
                                     Or tmpKey = "私道面積(坪)" _
                                     Or tmpKey = "私道面積㎡(坪)" _
                                     Or tmpKey = "バルコニ面積(坪)" _
                                     Or tmpKey = "バルコニ面積㎡(坪)" _
                                     Or tmpKey = "築年数" _
                                     Or tmpKey = "和暦築年月(築年数)" _
                                     Or tmpKey = "西暦築年月(築年数)" _
                                     Or tmpKey = "小学校区(時間)" _
                                     Or tmpKey = "中学校区(時間)" _
                                     Or tmpKey = "学区(時間)" _
                                     Or tmpKey = "フリーテキスト" _
                                     Or tmpKey = "セットバック" _
                                     Or tmpKey = "徒歩_停歩" _
                                     Or tmpKey = "セットバック面積(坪)" _
                                     Or tmpKey = "セットバック面積㎡(坪)" Then

                                    resultText = Replace(resultText, xeyKey(k), fixedKey.FuncIndicate(row, tmpKey, True, "", False, p_intKaiin))

                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If

        End If

        '任意項目置換
        resultText = fixedKey.ReplaceKey(resultText, False, "")

        Return resultText

    End Function


    ''' <summary>
    ''' The pattern requires exactly "[[ %" and "% ]]" with single spaces. Its lazy .*? splits "[[
    ''' %A% ]][[ %B% ]]" into two matches, and because . does not match line breaks, a marker that
    ''' spans lines is not found.
    ''' </summary>
    Private Function GetFixedKeyFromText(ByVal strText As String) As String()
        Dim strReturn As String()

        strReturn = Nothing

        Dim mc As MatchCollection = Regex.Matches(strText, "\[\[ \%.*?\% \]\]")
        Dim i As Integer

        ' With zero matches this is ReDim strReturn(-1), which gives an empty array rather than
        ' Nothing, so callers see Count = 0.
        ReDim strReturn(mc.Count - 1)

        For i = 0 To mc.Count - 1
            strReturn(i) = mc(i).Value
        Next

        Return strReturn
    End Function

    ''' <summary>
    ''' Adds a LEFT JOIN for each numbered cost (諸費用1–4) or road (接道1–4) query whose column names
    ''' occur in the field or ORDER BY text. Each join adds one "(" in front of strBase and a ")"
    ''' before its own LEFT JOIN, which gives the nested form that parenthesised multi-join SQL
    ''' expects. strBase is read but not changed.
    ''' </summary>
    Private Function chkJoinTbl(ByVal strField As String, ByVal strOrder As String, _
                                                    ByRef strBase As String) As String
        Dim intCnt As Integer
        Dim i As Integer
        Dim strFirstBracket As String = String.Empty
        Dim strSecondBracket As String = String.Empty
        Dim strMerge As String = String.Empty

        Dim strSQL As String = strField & " " & strOrder

        '追加テーブルの有無チェック
        If InStr(strSQL, "諸費用名1") > 0 Or InStr(strSQL, "諸費用額1") > 0 Then
            strFirstBracket = ") LEFT JOIN Q_取扱物件諸費用1 ON B_取扱物件.物件番号=Q_取扱物件諸費用1.諸費用物件番号1 "
            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "諸費用名2") > 0 Or InStr(strSQL, "諸費用額2") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件諸費用2 ON B_取扱物件.物件番号=Q_取扱物件諸費用2.諸費用物件番号2 "
            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "諸費用名3") > 0 Or InStr(strSQL, "諸費用額3") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件諸費用3 ON B_取扱物件.物件番号=Q_取扱物件諸費用3.諸費用物件番号3 "
            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "諸費用名4") > 0 Or InStr(strSQL, "諸費用額4") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件諸費用4 ON B_取扱物件.物件番号=Q_取扱物件諸費用4.諸費用物件番号4 "
            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "接道種別1") > 0 Or InStr(strSQL, "位置指定1") > 0 _
            Or InStr(strSQL, "接道方向1") > 0 Or InStr(strSQL, "幅員1") > 0 Or InStr(strSQL, "接面1") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件接道1 ON B_取扱物件.物件番号=Q_取扱物件接道1.接道物件番号1 "

            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "接道種別2") > 0 Or InStr(strSQL, "位置指定2") > 0 _
            Or InStr(strSQL, "接道方向2") > 0 Or InStr(strSQL, "幅員2") > 0 Or InStr(strSQL, "接面2") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件接道2 ON B_取扱物件.物件番号=Q_取扱物件接道2.接道物件番号2 "
            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "接道種別3") > 0 Or InStr(strSQL, "位置指定3") > 0 _
            Or InStr(strSQL, "接道方向3") > 0 Or InStr(strSQL, "幅員3") > 0 Or InStr(strSQL, "接面3") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件接道3 ON B_取扱物件.物件番号=Q_取扱物件接道3.接道物件番号3 "
            intCnt = intCnt + 1
        End If
        If InStr(strSQL, "接道種別4") > 0 Or InStr(strSQL, "位置指定4") > 0 _
            Or InStr(strSQL, "接道方向4") > 0 Or InStr(strSQL, "幅員4") > 0 Or InStr(strSQL, "接面4") > 0 Then
            strFirstBracket = strFirstBracket & ") LEFT JOIN Q_取扱物件接道4 ON B_取扱物件.物件番号=Q_取扱物件接道4.接道物件番号4 "
            intCnt = intCnt + 1
        End If

        For i = 0 To intCnt - 1
            strSecondBracket = strSecondBracket & "("
        Next

        strMerge = strSecondBracket & strBase & strFirstBracket

        'JOINは2個以上でnest
        If (Len(strMerge) - Len(Replace(UCase(strMerge), "JOIN", ""))) / Len("join") < 2 Then
            strMerge = Replace(strMerge, "(", "")
            strMerge = Replace(strMerge, ")", "")
        End If
        Return strMerge

    End Function

    ''' <summary>
    ''' Removes every entry of the comma list whose trimmed text equals strTarget, and keeps the
    ''' other entries untrimmed in their original order. Example: "物件番号, 価格,所在地" with target "価格"
    ''' becomes "物件番号,所在地".
    ''' </summary>
    Private Sub CustTargetString(ByRef strNecessary As String, ByVal strTarget As String)

        Dim i As Integer
        Dim strReturn As String = String.Empty

        Dim arySp() As String

        arySp = VB.Split(strNecessary, ",")

        For i = 0 To UBound(arySp)
            If Trim(arySp(i)) <> strTarget Then
                ' A comma is added only once strReturn is non-empty, so leading empty entries
                ' disappear: ",a" becomes "a". Empty entries in the middle survive: "a,,b" stays
                ' "a,,b".
                If strReturn <> "" Then
                    strReturn = strReturn & ","
                End If
                strReturn = strReturn & arySp(i)
            End If
        Next

        strNecessary = strReturn

    End Sub

#End Region

End Class
