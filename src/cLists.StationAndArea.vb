' Builds the line/station and area index sections of the property listing pages, and for each
' index cell it also generates the matching per-category listing, picture layout and map pages.
' MakeEkiList walks every line and station in cProperty.uTrain and filters the in-memory
' cProperty.DtBukken table by station name, category and 公開オプション, emitting one table per line.
' MakeAreaList walks cProperty.DtArea, builds SQL through MakeAreaSQL, queries the database once
' per area and category, and emits one table for all areas. Both methods write their markup into
' strEnsenEki, overwriting it, so it holds only the output of the method that ran last. p_intMode
' picks categories 0–2 or 3–4, and p_intKaiin switches file paths and filters to the member
' variant under the kaiin folder.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class cLists

    ''' <summary>
    ''' Builds the line/station index into strEnsenEki and, for each station and category, one
    ''' listing page plus its picture layout and map pages. A line's table is written only when
    ''' Func_TrainHpUpChk(i) is true, and a station row only when Func_StationHpUpChk is also true.
    ''' Pages are still generated for hidden lines and stations, unless the station is hidden and
    ''' gHp.intListNoMake is 1. Any exception inside the loop is logged, and the markup built up to
    ''' that point is still stored.
    ''' </summary>
    Private Sub MakeEkiList()
        Dim sbHtml As New System.Text.StringBuilder
        Dim strHtmlName As String
        Dim strFilterOpt As String
        Dim strKakakuFilter As String


        Dim strMyOrder As String = String.Empty
        Dim strSyubetuName As String = String.Empty
        Dim strHtmlFileName As String = String.Empty
        Dim blnMake As Boolean = False

        Dim blnPrintFlg As Boolean = False

        '初期チェック
        If cProperty.uTrain Is Nothing OrElse cProperty.uTrain.Count = 0 Then
            strEnsenEki = String.Empty
            Exit Sub
        End If

        If cProperty.DtBukken Is Nothing Then
            strEnsenEki = String.Empty
            Exit Sub
        End If

        Try
            Dim i As Integer
            Dim flg As Boolean
            Dim iStn As Boolean
            Dim j As Integer
            Dim mySFilter As String
            Dim r() As DataRow
            Dim k As Integer
            Dim l As Long
            Dim TmpTable As cDefine.CLASS_MAKE_HP_TABLE
            Dim strSyubetu As String

            'ooooooooooooooooooooooooooooooooooooooooooooooooooooooooooo
            '沿線／駅一覧

            ' HTML作成ループ（沿線数分） 沿線、沿線検索エリアへの追加
            For i = 0 To cProperty.uTrain.Count - 1

                Dim wt As cDefine.TRAIN_CLASS = CType(cProperty.uTrain(i), cDefine.TRAIN_CLASS)
                'ページタイトルの出力

                flg = Func_TrainHpUpChk(i)

                If flg Then
                    sbHtml.AppendLine("      <div class=""area-block"">")
                    sbHtml.AppendLine("        <h2><a name=""Train" & CStr(wt.lngNo) & """ id=""Train" & CStr(wt.lngNo) & """>" & wt.strName & IIf(p_intKaiin = 0, "", "（会員用）") & "</a></h2>")
                    sbHtml.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""area-table"" summary=""" & wt.strName & "一覧"">")
                    sbHtml.AppendLine("          <tbody>")

                End If

                If wt.uStation IsNot Nothing AndAlso wt.uStation.Count > 0 Then
                    For j = 0 To wt.uStation.Count - 1
                        ' iStn is checked per station using line and station numbers; a row is
                        ' written only when both the line and the station checks pass, so one
                        ' passing without the other leaves no visible row.
                        iStn = Func_StationHpUpChk(cProperty.uTrain(i).lngNo, cProperty.uTrain(i).uStation(j).lngNo)

                        If flg And iStn Then
                            sbHtml.AppendLine("          <tr>")
                            sbHtml.AppendLine("            <td class=""ichititle""><a name=""Train" & CStr(wt.lngNo) & "-" & CStr(wt.uStation(j).lngNo) & """ id=""Train" & CStr(wt.lngNo) & "-" & CStr(wt.uStation(j).lngNo) & """><strong>" & wt.uStation(j).strName & "</strong></a></td>")
                        End If

                        ' Matches a property if any of its three station-name columns equals this
                        ' station's name. Single quotes are doubled for the DataTable expression,
                        ' so a name A'B becomes 'A''B'. Matching is by name, so two stations with
                        ' the same name on different lines select the same properties.
                        mySFilter = "(駅名='" & Replace(wt.uStation(j).strName, "'", "''") & "' OR 駅名2='" & Replace(wt.uStation(j).strName, "'", "''") & "' OR 駅名3='" & Replace(wt.uStation(j).strName, "'", "''") & "')"
                        Dim intI_MS As Integer = 0
                        Dim intI_ME As Integer = 0
                        ' Mode 0 covers categories 0 to 2 (k, m, t), sorted by p_SortOrderK; any
                        ' other mode covers 3 and 4 (z, i), sorted by p_SortOrderJ. k is also
                        ' written into the 種別 filter, so these indexes must match the stored
                        ' category values.
                        If p_intMode = 0 Then
                            intI_MS = 0
                            intI_ME = 2
                            strMyOrder = p_SortOrderK
                        Else
                            intI_MS = 3
                            intI_ME = 4
                            strMyOrder = p_SortOrderJ
                        End If
                        For k = intI_MS To intI_ME
                            strSyubetu = String.Empty
                            strSyubetuName = String.Empty
                            blnPrintFlg = False
                            Select Case k
                                Case 0
                                    strSyubetu = "k"
                                    strSyubetuName = "kodate"
                                Case 1
                                    strSyubetu = "m"
                                    strSyubetuName = "mansyon"
                                Case 2
                                    strSyubetu = "t"
                                    strSyubetuName = "tochi"
                                Case 3
                                    strSyubetu = "z"
                                    strSyubetuName = "zenbu"
                                Case 4
                                    strSyubetu = "i"
                                    strSyubetuName = "ichibu"
                            End Select


                            strHtmlName = Format$(wt.lngNo, "") & "-" & Format$(wt.uStation(j).lngNo, "")


                            '物件取り出し SQL分作成

                            strHtmlFileName = VBAddBackslash(cProperty.AppPath) & "B_Html\" & IIf(p_intKaiin = 0, "", VBAddBackslash("kaiin")) & Format$(wt.lngNo, "") & "-" & Format$(wt.uStation(j).lngNo, "") & strSyubetu

                            ' Chooses which 公開オプション values are listed. Public builds always
                            ' include 0; they add 3 when intRough is 1, and also 1 when
                            ' intMailToRough is 1. Member builds additionally include 2, and drop
                            ' 0 when gHp.intKaiinOnly is 1. For example, a member build with
                            ' intRough 1, intMailToRough 0 and intKaiinOnly 1 gives (公開オプション=2 OR
                            ' 公開オプション=3).
                            If p_intKaiin = 0 Then
                                If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intRough = 1 Then

                                    If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intMailToRough = 1 Then
                                        strKakakuFilter = "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=3)"
                                    Else
                                        strKakakuFilter = "(公開オプション = 0 Or 公開オプション = 3)"
                                    End If

                                Else
                                    strKakakuFilter = "公開オプション=0"
                                End If

                            Else
                                If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intRough = 1 Then
                                    If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intMailToRough = 1 Then

                                        strKakakuFilter = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)",
                                                            "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)")
                                    Else
                                        strKakakuFilter = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=2 OR 公開オプション=3)",
                                                            "(公開オプション=0 OR 公開オプション=2 OR 公開オプション=3)")
                                    End If
                                Else
                                    strKakakuFilter = IIf(cProperty.gHp.intKaiinOnly = 1, "公開オプション=2",
                                                                                         "(公開オプション=0 OR 公開オプション=2)")
                                End If
                            End If


                            ' Combined filter, e.g. for category 1 in a plain public build:
                            ' 物件分類<>3 AND 公開オプション=0 AND (駅名='X' OR 駅名2='X' OR 駅名3='X') AND 種別=1.
                            strFilterOpt = "物件分類<>3 AND " & strKakakuFilter & " AND " & mySFilter & " AND 種別=" & CStr(k)

                            ' DataTable.Select returns an empty array, not Nothing, when no row
                            ' matches, so the Count checks below always run.
                            r = cProperty.DtBukken.Select(strFilterOpt, strMyOrder)

                            '物件数処理
                            l = 0
                            ' A category hidden by GetHpVisible gets no cell at all. A visible one
                            ' gets a linked cell with its count (件) when properties exist, or a
                            ' plain unlinked label when none do.
                            If r.Count > 0 Then
                                l = r.Count
                                If GetHpVisible(k) Then
                                    If flg And iStn Then
                                        sbHtml.AppendLine("            <td class=""" & strSyubetuName & """><a href=""" & strHtmlName & strSyubetu & ".html"" target=""_self"" title=""" & wt.strName & "&nbsp;" & wt.uStation(j).strName & "&nbsp;" & cProperty.strSyubetuM(k) & """>" & cProperty.strSyubetuM(k) & "</a>（" & l & "件）</td>")
                                    ElseIf Not iStn AndAlso cProperty.gHp.intListNoMake = 1 Then
                                        blnPrintFlg = True
                                    End If
                                End If
                            Else
                                l = 0
                                If GetHpVisible(k) Then
                                    If flg And iStn Then
                                        sbHtml.AppendLine("            <td class=""" & strSyubetuName & """>" & cProperty.strSyubetuM(k) & "</td>")
                                    ElseIf Not iStn AndAlso cProperty.gHp.intListNoMake = 1 Then
                                        blnPrintFlg = True
                                    End If
                                End If
                            End If

                            ' A fresh settings object is created for each category, so no field
                            ' set for the previous page carries over to the next.
                            TmpTable = New cDefine.CLASS_MAKE_HP_TABLE

                            'htmlファイル作成
                            If blnPrintFlg = False Then
                                With TmpTable

                                    .strFileName = strHtmlFileName


                                    .strTitle = cProperty.strSyubetuM(k) & "・" & wt.uStation(j).strName & "物件情報"
                                    .intSyuIndex = k
                                    ' blnAppearMode marks a page whose link actually appears in
                                    ' the index; pages built for hidden stations or hidden
                                    ' categories get False.
                                    If iStn And GetHpVisible(k) Then
                                        .blnAppearMode = True
                                    Else
                                        .blnAppearMode = False
                                    End If

                                    'HTML作成データの書き込み

                                    .intMakeMode = p_intMakeMode

                                    .strHtmlName = strHtmlName & strSyubetu & ""
                                    .strHtmlName2 = strHtmlName & strSyubetu & ""

                                    .strAreaName = ""
                                    ' lngStation and lngAppearTrain are loop indexes into uStation
                                    ' and uTrain, while lngTrain is the line number itself; code
                                    ' reading these fields has to treat them differently.
                                    .lngStation = j
                                    .lngTrain = wt.lngNo
                                    .lngAppearTrain = i
                                    .blnNewMode = False
                                    .blnKakakuMode = False
                                    .blnSearchMode = False
                                    .blnSearchGrMode = False
                                    .strDescription = ""
                                    .strKeywords = ""
                                    ' MakeTblHtml, PicLayoutMake and MakeGoogleMap all receive the
                                    ' same row array and settings, so every page for this station
                                    ' and category shows the same properties in the same order.
                                    MakeTblHtml(TmpTable, r)

                                    PicLayoutMake(r, strHtmlName, strSyubetu, cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)), TmpTable)

                                    ' When maps are enabled, a -gl.html page is always made, and a
                                    ' -lc.html page only when ConfirmPicMake allows MODE_LOCAL.
                                    ' The fifth argument is False for -gl and True for -lc, and
                                    ' member builds place both pages under the kaiin folder.
                                    If cProperty.gHp.intUseGoogleMap = 1 Then
                                        '地図作成
                                        If p_intKaiin = 0 Then
                                            MakeGoogleMap(r, VBAddBackslash(cProperty.AppPath) & "B_Html\" & strHtmlName & strSyubetu & "-gl.html", strHtmlName & strSyubetu, TmpTable, False, 0)              'DEL 2014/04/26　道c.html⇒ xxx-gl.html
                                        Else
                                            MakeGoogleMap(r, VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strHtmlName & strSyubetu & "-gl.html", strHtmlName & strSyubetu, TmpTable, False, 0)      'DEL 2014/04/26　道c.html⇒ xx-gl.html
                                        End If

                                        If ConfirmPicMake(cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then                          'ADD 2014/04/28　道c⇒xxx-lc.html
                                            If p_intKaiin = 0 Then
                                                MakeGoogleMap(r, VBAddBackslash(cProperty.AppPath) & "B_Html\" & strHtmlName & strSyubetu & "-lc.html", strHtmlName & strSyubetu, TmpTable, True, 0)
                                            Else
                                                MakeGoogleMap(r, VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strHtmlName & strSyubetu & "-lc.html", strHtmlName & strSyubetu, TmpTable, True, 0)
                                            End If
                                        End If
                                    End If

                                End With
                            End If

                        Next

                        ' Closes the row opened for a visible station only after every category
                        ' cell has been appended.
                        If flg And iStn Then
                            sbHtml.AppendLine("          </tr>")
                        End If
                    Next
                End If

                ' The wrapper is closed only when it was opened for this line; the footer links
                ' back to the IchiTop anchor.
                If flg Then
                    sbHtml.AppendLine("          </tbody>")
                    sbHtml.AppendLine("        </table>")
                    sbHtml.AppendLine("      </div>")
                    sbHtml.AppendLine("      <div class=""area-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")
                End If

                wt = Nothing
                'next Train
            Next
        Catch ex As Exception
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        End Try

        ' Reached both on success and after a logged exception, so after a failure strEnsenEki
        ' holds the partial markup built up to that point.
        strEnsenEki = sbHtml.ToString

    End Sub


    ''' <summary>
    ''' Builds the area index into strEnsenEki from cProperty.DtArea, and for each area and category
    ''' generates listing, picture layout and map pages. Rows are fetched from the database through
    ''' MakeAreaSQL rather than from the in-memory property table. All areas share one table, and an
    ''' area gets a row only when its HP表示 flag (HP表示J outside mode 0) is true. There is no
    ''' exception handling here, so a failing query or conversion reaches the caller with
    ''' strEnsenEki unchanged.
    ''' </summary>
    Private Sub MakeAreaList()
        Dim sbHtml As New System.Text.StringBuilder
        Dim intCnt As Long

        Dim strTableFilter As String
        Dim strKakakuFilter As String
        Dim strHtmlName As String
        Dim r() As DataRow
        Dim pDt As DataTable
        Dim rR() As DataRow
        ' Without an area table the index is cleared and no pages are made.
        If cProperty.DtArea Is Nothing Then
            strEnsenEki = String.Empty
            Exit Sub
        End If


        'ページタイトルの出力


        intCnt = 0


        ' The empty filter selects every area, ordered by area number. When there are none, no
        ' wrapper is written and the loop does not run, leaving strEnsenEki empty.
        r = cProperty.DtArea.Select("", "エリア番号 ASC")
        If r.Count > 0 Then
            sbHtml.AppendLine("      <div class=""area-block"">")
            sbHtml.AppendLine("        <h2>" & cProperty.gHp.strAreaName & IIf(p_intKaiin = 0, "", "（会員用）") & "</h2>")
            sbHtml.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""area-table"">")
            sbHtml.AppendLine("          <tbody>")
        End If

        Dim blnPrintFlg As Boolean
        Dim blnPrintMode As Boolean
        Dim strAreaName As String
        Dim strSyubetu As String
        Dim rw As DataRow
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strAreaNo As String
        Dim pCn As OleDbConnection
        Dim intK As Integer
        Dim strHtmlFileName As String
        Dim strSyubetuName As String
        Dim strWhere As String
        Dim strFilterOpt As String
        Dim strKoukaiOption As String
        Dim strMyOrder As String
        Dim TmpTable As cDefine.CLASS_MAKE_HP_TABLE



        For Each rw In r

            ' Under Option Strict Off the area number is converted to text implicitly; it is
            ' inserted unquoted into SQL, so it has to be numeric.
            strAreaNo = rw.Item("エリア番号")
            strAreaName = Trim(rw.Item("エリア名"))

            ' blnPrintMode controls the visible row and, together with intListNoMake, whether the
            ' pages of a hidden area are skipped.
            blnPrintMode = IIf(p_intMode = 0, CBool(rw.Item("HP表示")), CBool(rw.Item("HP表示J")))

            If blnPrintMode Then
                sbHtml.AppendLine("            <tr>")
                sbHtml.AppendLine("              <td class=""ichititle""><strong>" & strAreaName & "</strong></td>")
            End If

            If p_intMode = 0 Then
                intStart = 0
                intEnd = 2
            Else
                intStart = 3
                intEnd = 4
            End If
            For intK = intStart To intEnd

                blnPrintFlg = False

                strSyubetu = String.Empty
                strSyubetuName = ""


                Select Case intK
                    Case 0
                        strSyubetu = "k"
                        strSyubetuName = "kodate"
                    Case 1
                        strSyubetu = "m"
                        strSyubetuName = "mansyon"
                    Case 2
                        strSyubetu = "t"
                        strSyubetuName = "tochi"
                    Case 3
                        strSyubetu = "z"
                        strSyubetuName = "zenbu"
                    Case 4
                        strSyubetu = "i"
                        strSyubetuName = "ichibu"
                End Select

                strHtmlFileName = VBAddBackslash(cProperty.AppPath) & "B_Html\area-" & strAreaNo

                strHtmlName = "area-" & strAreaNo


                strMyOrder = String.Empty
                strKoukaiOption = String.Empty
                ' After GetPreviewItem and FuncChangeFields, strMyOrder is passed to MakeAreaSQL
                ' as its field list, not as a sort order; the actual sort comes from p_SortOrderK
                ' or p_SortOrderJ.
                Call GetPreviewItem(strMyOrder, strKoukaiOption, intK, -1)

                strMyOrder = FuncChangeFields(strMyOrder)

                strWhere = String.Empty
                strFilterOpt = String.Empty
                strTableFilter = String.Empty

                ' The 公開オプション filter follows the same rules as in MakeEkiList. Here HP公開=True is
                ' also required, and a property is matched to the area inside MakeAreaSQL by line
                ' and station numbers, not by names.
                If p_intKaiin = 0 Then


                    strHtmlFileName = VBAddBackslash(cProperty.AppPath) & "B_Html\" & strHtmlName & strSyubetu

                    If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intRough = 1 Then
                        If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intMailToRough = 1 Then
                            strKakakuFilter = "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=3)"
                        Else
                            strKakakuFilter = "(公開オプション=0 OR 公開オプション=3)"
                        End If
                    Else
                        strKakakuFilter = "公開オプション=0"
                    End If

                    strTableFilter = "SELECT * FROM B_取扱物件 INNER JOIN エリア駅 ON (エリア駅.沿線番号 = B_取扱物件.沿線番号 AND エリア駅.駅番号 = B_取扱物件.駅番号) OR (エリア駅.沿線番号 = B_取扱物件.沿線番号2 AND エリア駅.駅番号 = B_取扱物件.駅番号2) OR (エリア駅.沿線番号 = B_取扱物件.沿線番号3 AND エリア駅.駅番号 = B_取扱物件.駅番号3) WHERE " & strKakakuFilter & " AND 種別=" & intK & " AND エリア番号=" & strAreaNo & " AND 物件分類<>3 AND HP公開=True"


                    ' For example, a public build with intRough 0 and category 2 gives 公開オプション=0
                    ' AND 種別=2 AND 物件分類<>3 AND HP公開=True.
                    strFilterOpt = strKakakuFilter & " AND 種別=" & CStr(intK) & " AND 物件分類<>3 AND HP公開=True"

                    strWhere = MakeAreaSQL(strFilterOpt, strAreaNo, strMyOrder, IIf(p_intMode = 0, p_SortOrderK, p_SortOrderJ))

                Else
                    strHtmlFileName = VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strHtmlName & strSyubetu

                    If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intRough = 1 Then
                        If cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intMailToRough = 1 Then
                            strKakakuFilter = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)")
                        Else
                            strKakakuFilter = IIf(cProperty.gHp.intKaiinOnly = 1, "(公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=2 OR 公開オプション=3)")
                        End If
                    Else
                        strKakakuFilter = IIf(cProperty.gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)")
                    End If


                    strTableFilter = "SELECT * FROM B_取扱物件 INNER JOIN エリア駅 ON (エリア駅.沿線番号 = B_取扱物件.沿線番号 AND エリア駅.駅番号 = B_取扱物件.駅番号) OR (エリア駅.沿線番号 = B_取扱物件.沿線番号2 AND エリア駅.駅番号 = B_取扱物件.駅番号2) OR (エリア駅.沿線番号 = B_取扱物件.沿線番号3 AND エリア駅.駅番号 = B_取扱物件.駅番号3) WHERE " & strKakakuFilter & " AND 種別=" & intK & " AND エリア番号=" & strAreaNo & " AND 物件分類<>3 AND HP公開=True"

                    strFilterOpt = strKakakuFilter & " AND 種別=" & CStr(intK) & " AND 物件分類<>3 AND HP公開=True "

                    strWhere = MakeAreaSQL(strFilterOpt, strAreaNo, strMyOrder, IIf(p_intMode = 0, p_SortOrderK, p_SortOrderJ))
                End If

                ' The ORDER BY is appended after the UNION ALL built by MakeAreaSQL, so it sorts
                ' the combined rows of both tables, and its columns must be resolvable in the
                ' union's output.
                strWhere = strWhere & " ORDER BY " & IIf(p_intMode = 0, p_SortOrderK, p_SortOrderJ)

                ' A connection is opened and closed for each area and category, and it is closed
                ' as soon as pDt has been returned, before any rows are examined.
                pCn = Nothing
                pCn = OpenDB(False)


                pDt = GetDataFromSql(pCn, strWhere)

                CloseDB(pCn)

                rR = Nothing

                ' When GetDataFromSql returns Nothing, no cell is written for this category and rR
                ' stays Nothing; blnPrintFlg stays False, so the page calls below still receive
                ' it.
                If pDt IsNot Nothing Then

                    rR = pDt.Select("")

                    '物件数処理
                    If rR.Count > 0 Then
                        ' intCnt is reused across areas and categories and holds the current count
                        ' only when it is written into the cell.
                        intCnt = rR.Count
                        If GetHpVisible(intK) Then

                            If blnPrintMode Then

                                sbHtml.AppendLine("              <td class=""" & strSyubetuName & """><a href=""" & strHtmlName & strSyubetu & ".html"" target=""_self"" title=""" & strAreaName & " " & cProperty.strSyubetuM(intK) & """>" & cProperty.strSyubetuM(intK) & "</a>（" & intCnt & "件）</td>")
                            ElseIf cProperty.gHp.intListNoMake = 1 Then
                                blnPrintFlg = True

                            End If
                        End If
                    Else
                        intCnt = 0
                        If GetHpVisible(intK) Then
                            If blnPrintMode Then
                                sbHtml.AppendLine("              <td class=""" & strSyubetuName & """>" & cProperty.strSyubetuM(intK) & "</td>")
                            ElseIf cProperty.gHp.intListNoMake = 1 Then
                                blnPrintFlg = True
                            End If
                        End If
                    End If

                End If

                If Not blnPrintFlg Then
                    TmpTable = New cDefine.CLASS_MAKE_HP_TABLE

                    'htmlファイル作成
                    With TmpTable
                        .strFileName = strHtmlFileName

                        .strTitle = cProperty.strSyubetuM(intK) & "・" & strAreaName & "物件情報"

                        .intSyuIndex = intK

                        If blnPrintMode And GetHpVisible(intK) Then
                            .blnAppearMode = True
                        Else
                            .blnAppearMode = False
                        End If

                        'HTML作成データの書き込み

                        .intMakeMode = 0

                        .strHtmlName = strHtmlName & strSyubetu & ""
                        .strHtmlName2 = strHtmlName & strSyubetu & ""

                        .strAreaName = strAreaName
                        ' A value of -1 for the line, station and appearance index marks a page
                        ' that is not tied to any line or station; the area name is carried in
                        ' strAreaName instead.
                        .lngStation = -1
                        .lngTrain = -1
                        .lngAppearTrain = -1
                        .blnNewMode = False
                        .blnKakakuMode = False
                        .blnSearchMode = False
                        .blnSearchGrMode = False
                        .strDescription = ""
                        .strKeywords = ""

                    End With

                    MakeTblHtml(TmpTable, rR)

                    PicLayoutMake(rR, strHtmlName, strSyubetu, cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)), TmpTable)

                    If cProperty.gHp.intUseGoogleMap = 1 Then
                        '地図作成
                        If p_intKaiin = 0 Then
                            MakeGoogleMap(rR, VBAddBackslash(cProperty.AppPath) & "B_Html\" & strHtmlName & strSyubetu & "-gl.html", strHtmlName & strSyubetu, TmpTable, False, 0)            'DEL 2014/04/26　道c.html⇒ xxx-gl.html
                        Else
                            MakeGoogleMap(rR, VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strHtmlName & strSyubetu & "-gl.html", strHtmlName & strSyubetu, TmpTable, False, 0)    'DEL 2014/04/26　道c.html⇒ xx-gl.html
                        End If

                        If ConfirmPicMake(cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then                          'ADD 2014/04/28　道c⇒xxx-lc.html
                            If p_intKaiin = 0 Then
                                MakeGoogleMap(rR, VBAddBackslash(cProperty.AppPath) & "B_Html\" & strHtmlName & strSyubetu & "-lc.html", strHtmlName & strSyubetu, TmpTable, True, 0)
                            Else
                                MakeGoogleMap(rR, VBAddBackslash(cProperty.AppPath) & "B_Html\kaiin\" & strHtmlName & strSyubetu & "-lc.html", strHtmlName & strSyubetu, TmpTable, True, 0)
                            End If
                        End If
                    End If

                End If
            Next


            If blnPrintMode Then
                sbHtml.AppendLine("          </tr>")
            End If
        Next


        ' Closes the wrapper under the same condition that opened it.
        If r.Count > 0 Then
            sbHtml.AppendLine("          </tbody>")
            sbHtml.AppendLine("        </table>")
            sbHtml.AppendLine("      </div>")
            sbHtml.AppendLine("      <div class=""area-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")
        End If


        ' Overwrites any station index left by MakeEkiList, so when both methods run, the earlier
        ' output is lost unless it is read in between.
        strEnsenEki = sbHtml.ToString

    End Sub

    ''' <summary>
    ''' エリア別物件一覧の抽出SQL作成（WHERE句まで）
    ''' </summary>
    ''' <param name="strFilter">抽出条件（公開オプション・種別など）</param>
    ''' <param name="strAreaNo">エリア番号</param>
    ''' <param name="strFields">取得項目</param>
    ''' <param name="strOrder">並び順（追加テーブルの判定用）</param>
    ''' <returns>駅1～駅3のいずれかがエリア駅に含まれる物件のSQL（ORDER BYは呼出し元で付加）</returns>
    Private Function MakeAreaSQL(ByVal strFilter As String, ByVal strAreaNo As String, ByVal strFields As String, ByVal strOrder As String) As String
        Dim strJoin As String
        Dim strSQL As String

        ' The base source always left-joins 緯度経度マスタ on 物件ID, so 緯度経度マスタ.* can be selected while
        ' properties without a matching row are kept. chkJoinTbl receives the fields and the order
        ' to extend this join. The text ends with a space because WHERE is appended to it
        ' directly.
        strJoin = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "
        strJoin = chkJoinTbl(strFields, strOrder, strJoin)

        'エリア内の駅（駅1→駅2→駅3の順で最初のもの）の沿線・駅・交通を対象～列で返す（FuncIndicateのエリア表示用）
        Dim strIn As String = "EXISTS (SELECT * FROM エリア駅 WHERE エリア駅.エリア番号=" & strAreaNo & _
                              " AND エリア駅.沿線番号=B_取扱物件.沿線番号# AND エリア駅.駅番号=B_取扱物件.駅番号#)"
        ' strIn is a template in which # marks the station slot. Replacing it with nothing, 2 or 3
        ' tests whether slot 1, 2 or 3 of the property is a station of this area, comparing line
        ' and station numbers.
        Dim strTarget As String = String.Empty
        ' Each pair is source column / alias suffix. For 駅名/駅 this yields IIF(slot 1 in area, 駅名,
        ' IIF(slot 2 in area, 駅名2, 駅名3)) AS 対象駅, so the first slot inside the area wins. Slot 3 is
        ' taken without a check because the WHERE clause guarantees that at least one slot
        ' matches.
        For Each strCol As String In New String() {"沿線/沿線", "駅名/駅", "バス/バス", "徒歩/徒歩", "車/車"}
            Dim strPair() As String = Split(strCol, "/")
            strTarget = strTarget & ",IIF(" & Replace(strIn, "#", "") & ",B_取扱物件." & strPair(0) & ",IIF(" & Replace(strIn, "#", "2") & _
                        ",B_取扱物件." & strPair(0) & "2,B_取扱物件." & strPair(0) & "3)) AS 対象" & strPair(1)
        Next

        ' strTarget starts with a comma, so strFields must be a non-empty field list with no
        ' trailing comma; strFilter is inserted verbatim and must be a valid condition.
        strSQL = "SELECT " & strFields & strTarget & ",緯度経度マスタ.* FROM " & strJoin & "WHERE " & strFilter & _
                 " AND (" & Replace(strIn, "#", "") & " OR " & Replace(strIn, "#", "2") & " OR " & Replace(strIn, "#", "3") & ")"

        '不要物件も同じ条件で抽出
        Return strSQL & " UNION ALL " & Replace(strSQL, "_取扱物件", "_不要物件")

    End Function

End Class
