' Builds the two summary blocks that link to per-type listings of newly registered properties and
' of properties with a recent price change, and stores the HTML fragments in strNewList and
' strPriceChange. Both methods loop over the property types of the current mode (p_intMode 0 for
' sale, otherwise rent) and choose the 公開オプション values allowed for the public or member build
' (p_intKaiin). For each type they append a table cell with a row count and write the detail pages
' through MakeTblHtml, PicLayoutMake and MakeGoogleMap. The new list filters the in-memory
' DtBukken table, while the price-change list queries the database once per type.
Option Strict On

Imports OutputHP.cDefine
Imports OutputHP.cCommon
Imports OutputHP.cProperty
Imports System.Data.OleDb
Imports System.Text

Partial Public Class cLists

    ''' <summary>
    ''' 新着物件リスト
    ''' </summary>
    Private Sub MakeNewList()
        '変数宣言

        Dim strMakeIMGName$
        ' Reused as the image alt text, the link title, the page title and the section heading, so
        ' changing it changes all four.
        Dim strBaseName$ = "新着"


        ' Page name stem; every name except when p_intMakeMode is 1 gets the "area_" prefix, and
        ' the type symbol is appended later, e.g. "area_new" plus the symbol.
        Dim P_HTML$ = CStr(IIf(p_intMakeMode = 1, "", "area_")) + "new"
        ' Member pages are written one folder deeper under B_Html\kaiin, so their image path has
        ' to climb one level with "../".
        Dim P_stBaseDir$ = CStr(IIf(p_intKaiin = 0, "", "../"))

        Dim P_whereKaiin$ = String.Empty
        Dim SB As New StringBuilder
        ' Only ever goes from 0 to 1; it makes sure the opening <tr> is written once, before the
        ' first cell, and tells the end code to close it.
        Dim P_VisibleTypeCount% = 0


        ' Stays empty unless at least one cell is produced, so an empty strNewList means no
        ' section is shown.
        Dim adjunct2$ = String.Empty
        Dim StrPicName$ = String.Empty

        Try


            ' Sale and rent read different extension fields of the same colour entry, so the icon
            ' file differs by mode and by member build.
            If p_intMode = 0 Then
                '売り
                StrPicName = P_stBaseDir + "option/k_" + CStr(IIf(p_intKaiin = 0, "", "kaiin_")) + "pic_new" + HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strNewFileExt
            Else
                '賃貸
                StrPicName = P_stBaseDir + "option/k_" + CStr(IIf(p_intKaiin = 0, "", "kaiin_")) + "pic_new" + HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).strNewFileExt2
            End If


            'CultureInfo クラスのインスタンスを作成する
            Dim cultureInfo As New System.Globalization.CultureInfo("en-US", True)
            '使用するカレンダーをグレゴリオ暦にする
            cultureInfo.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()

            ' The en-US culture with a Gregorian calendar makes the "/" separator and the
            ' two-digit Western year independent of the machine's regional settings.
            Dim P_Syuryou$ = Now.ToString("yy/MM/dd", cultureInfo)
            ' The window includes today. For example, with intNewUpDate = 7 it goes back 6 days,
            ' so the filter covers 7 calendar days, and today is day seven.
            Dim P_Kaishi$ = Now.AddDays((gHp.intNewUpDate - 1) * -1).ToString("yy/MM/dd", cultureInfo)




            Dim P_SyubetuFirst%
            Dim P_SyubetuEnd%

            ' The loop visits every integer from the first constant to the last, so the types
            ' handled depend on how these constants are ordered.
            If p_intMode = 0 Then
                P_SyubetuFirst = C_Syubetu.K_KODATE
                P_SyubetuEnd = C_Syubetu.K_TOCHI
            Else
                P_SyubetuFirst = C_Syubetu.J_ZENBU
                P_SyubetuEnd = C_Syubetu.J_ICHIBU
            End If

            Dim strOrderBy$ = String.Empty

            ' Each pass handles one property type, producing at most one summary cell and that
            ' type's set of detail pages.
            For ii As Integer = P_SyubetuFirst To P_SyubetuEnd

                strMakeIMGName = SyubetuSymbolGet(ii)

                Dim P_MakeFileName$ = String.Empty

                ' The base path carries no extension; the page writers receive it as it is, while
                ' the map pages below add their own suffixes.
                If p_intKaiin = 0 Then
                    P_MakeFileName = VBAddBackslash(AppPath) + "B_Html\" + P_HTML + strMakeIMGName

                Else
                    P_MakeFileName = VBAddBackslash(AppPath) + "B_Html\kaiin\" + P_HTML + strMakeIMGName
                End If

                ' Picks the allowed 公開オプション values. Public builds accept 0 and 3 only when
                ' intRough is 1, accept 1 as well when intMailToRough is also 1, and otherwise
                ' accept only 0. Member builds use 2 in place of 0 and add 0 back unless
                ' intKaiinOnly is 1.
                If HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intRough = 1 Then
                    If HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intMailToRough = 1 Then
                        If p_intKaiin = 1 Then
                            P_whereKaiin = CStr(IIf(gHp.intKaiinOnly = 1, "(公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)"))
                        Else
                            P_whereKaiin = "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=3)"
                        End If
                    Else
                        If p_intKaiin = 1 Then
                            P_whereKaiin = CStr(IIf(gHp.intKaiinOnly = 1, "(公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=2 OR 公開オプション=3)"))
                        Else
                            P_whereKaiin = "(公開オプション=0 OR 公開オプション=3)"
                        End If
                    End If
                Else
                    If p_intKaiin = 1 Then
                        P_whereKaiin = CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)"))
                    Else
                        P_whereKaiin = "公開オプション=0"
                    End If
                End If

                ' 物件分類 3 is always excluded. 登録日 is compared as a quoted yy/MM/dd string against
                ' both ends of the window, so both ends are inclusive.
                Dim P_WhereChk = "物件分類<>3 AND " + P_whereKaiin + " AND 種別=" + CStr(ii) + " AND 登録日>='" + P_Kaishi + "' AND 登録日<='" + P_Syuryou + "'"
                strOrderBy = CStr(IIf(p_intMode = 0, p_SortOrderK2, p_SortOrderJ2))
                ' Without DtBukken nothing is produced for any type, and the section ends up
                ' empty.
                If Not DtBukken Is Nothing Then
                    Dim tmpDR() As DataRow = DtBukken.Select(P_WhereChk, strOrderBy)
                    Dim intCount As Long = 0
                    If tmpDR.Count > 0 Then
                        intCount = tmpDR.Count
                    End If

                    ' Hidden types get neither a cell nor pages. Visible types get their pages
                    ' even when no row matches, but a cell only when at least one does.
                    If (GetHpVisible(ii)) Then
                        If (intCount > 0) Then
                            ' Every cell shares the single row opened here.
                            If P_VisibleTypeCount = 0 Then
                                SB.AppendLine("            <tr>")
                                P_VisibleTypeCount = P_VisibleTypeCount + 1
                            End If

                            Dim strTdClass$ = String.Empty
                            ' For a value in the range other than the five named types, the class
                            ' is left empty.
                            Select Case ii
                                Case C_Syubetu.K_KODATE
                                    strTdClass = "kodate"
                                Case C_Syubetu.K_MANSION
                                    strTdClass = "mansyon"
                                Case C_Syubetu.K_TOCHI
                                    strTdClass = "tochi"
                                Case C_Syubetu.J_ZENBU
                                    strTdClass = "zenbu"
                                Case C_Syubetu.J_ICHIBU
                                    strTdClass = "ichibu"
                            End Select

                            ' For 3 matching rows the cell shows the icon, then a link to P_HTML +
                            ' symbol + ".html", then the type name followed by "(3件)".
                            SB.AppendLine("              <td class=""" & strTdClass & """>")
                            SB.AppendLine("<img src=""" & StrPicName)
                            SB.AppendLine("" & """ alt=" & """" & strBaseName & "物件" + """ />")
                            SB.AppendLine("<a href=""" & P_HTML & strMakeIMGName + ".html"" title=""" & strBaseName & " " + strSyubetuM(ii) + "物件情報" + """ target=""_self"">")
                            SB.AppendLine(strSyubetuM(ii) + "</a> " + "(" & intCount & "件)</td>")

                        End If


                        ' blnNewMode True with blnKakakuMode False marks these pages as the
                        ' new-arrival variant for the page writers; the price-change list reverses
                        ' both flags.
                        Dim Hp = New CLASS_MAKE_HP_TABLE

                        With Hp
                            .strFileName = P_MakeFileName
                            .strHtmlName = P_HTML + strMakeIMGName
                            .strHtmlName2 = P_HTML + strMakeIMGName
                            .strTitle = strBaseName + strSyubetuM(ii) + "物件情報"
                            .intSyuIndex = ii
                            .blnAppearMode = GetHpVisible(ii)
                            .intMakeMode = p_intMakeMode
                            .lngStation = -1
                            .lngTrain = -1
                            .lngAppearTrain = -1
                            .strHtmlName = P_HTML + strMakeIMGName
                            .strAreaName = ""
                            .blnNewMode = True
                            .blnKakakuMode = False
                            .blnSearchMode = False
                            .blnSearchGrMode = False
                            .strDescription = ""
                            .strKeywords = ""
                        End With

                        ' Both writers receive the same filtered and sorted rows, so the table
                        ' page and the picture layout list the same properties in the same order.
                        MakeTblHtml(Hp, tmpDR)
                        PicLayoutMake(tmpDR, P_HTML, strMakeIMGName, HpColor(GetHPColorIndex(p_intMode, p_intKaiin)), Hp)

                        ' The trailing 1 identifies the new-arrival list to MakeGoogleMap; the
                        ' price-change list passes 2.
                        If gHp.intUseGoogleMap = 1 Then
                            If p_intKaiin = 0 Then
                                MakeGoogleMap(tmpDR, VBAddBackslash(AppPath) + "B_Html\" + P_HTML + strMakeIMGName + "-gl.html", P_HTML + strMakeIMGName, Hp, False, 1)
                            Else
                                MakeGoogleMap(tmpDR, VBAddBackslash(AppPath) + "B_Html\kaiin\" + P_HTML + strMakeIMGName + "-gl.html", P_HTML + strMakeIMGName, Hp, False, 1)
                            End If
                            ' The "-lc" map page is written only when the colour entry's picture
                            ' mode passes the MODE_LOCAL check; otherwise only "-gl" exists.
                            If ConfirmPicMake(CType(HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPicMake, PIC_LIST_TYPE), PIC_LIST_TYPE.MODE_LOCAL) Then
                                If p_intKaiin = 0 Then
                                    MakeGoogleMap(tmpDR, VBAddBackslash(AppPath) + "B_Html\" + P_HTML + strMakeIMGName + "-lc.html", P_HTML + strMakeIMGName, Hp, True, 1)
                                Else
                                    MakeGoogleMap(tmpDR, VBAddBackslash(AppPath) + "B_Html\kaiin\" + P_HTML + strMakeIMGName + "-lc.html", P_HTML + strMakeIMGName, Hp, True, 1)
                                End If
                            End If
                        End If

                    End If
                End If
            Next

            ' SB only has content when a cell was appended, so this block runs only if at least
            ' one visible type had rows.
            If Not String.IsNullOrEmpty(SB.ToString) Then

                If P_VisibleTypeCount >= 1 Then
                    SB.AppendLine("            </tr>")
                End If
                SB.AppendLine("          </tbody>")
                SB.AppendLine("        </table>")
                SB.AppendLine("      </div>")
                SB.AppendLine("      <div class=""area-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")

                ' The heading and table opening are built separately and put in front, because
                ' whether they are needed is known only after the loop.
                Dim SB2 As New StringBuilder
                SB2.AppendLine("      <div class=""area-block"">")
                SB2.AppendLine("      <h2><a name=""" + cProperty.gHp.strNewID + """ id=""" + cProperty.gHp.strNewID + """>" & strBaseName & "物件" & CStr(IIf(p_intKaiin = 0, "", "（会員用）")) & "</a></h2>")
                SB2.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""area-navi-table"" summary=""" + strBaseName + "一覧"">")
                SB2.AppendLine("          <tbody>")

                adjunct2 = SB2.ToString & SB.ToString()
            End If

        Catch ex As Exception
            ' The error is only logged; because adjunct2 is set as the last step of the Try,
            ' strNewList becomes empty after any failure.
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        End Try

        ' Written on every path, so the previous result is always replaced.
        strNewList = adjunct2
    End Sub
    ''' <summary>
    ''' 価格変更物件リスト
    ''' </summary>
    Private Sub MakePriceChangeList()

        '変数宣言
        Dim P_Colspan%

        ' The heading and table opening go in here before the loop. They are removed at the end if
        ' no cell was added.
        Dim SB As New StringBuilder
        Dim StrMakeFileName$
        Dim StrPicName$
        Dim strMakeIMGName$

        Dim strBaseName$ = "価格変更"
        Dim P_HTML$ = CStr(IIf(p_intMakeMode = 1, "", "area_")) & "pay-change"
        ' The colour entry is read once and reused for the publication filter and the extra sort
        ' column.
        Dim P_hpColor As HP_CATEGORY_COLOR_CLASS = HpColor(GetHPColorIndex(p_intMode, p_intKaiin))

        Dim P_whereKaiin$ = String.Empty
        ' Set when any visible type has rows; it decides between closing the table and discarding
        ' the whole fragment.
        Dim P_ChangeVisibleTypeCount As Boolean = False
        '初期化
        'CultureInfo クラスのインスタンスを作成する
        Dim cultureInfo As New System.Globalization.CultureInfo("en-US", True)
        '使用するカレンダーをグレゴリオ暦にする
        cultureInfo.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()

        ' Unlike the new list, the icon path is built from p_strLinkTarget and one extension
        ' shared by both modes and both builds.
        StrPicName = p_strLinkTarget + "option/pay-change" + gHp.strPayChangeExt

        SB.AppendLine("      <div class=""area-block"">")
        SB.AppendLine("      <h2><a name=""" + cProperty.gHp.strPriceChangeID + """ id=""" + cProperty.gHp.strPriceChangeID + """>" & strBaseName & "物件" & CStr(IIf(p_intKaiin = 0, "", "（会員用）")) & "</a></h2>")
        SB.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""area-navi-table"" summary=""" + strBaseName + "一覧"">")
        SB.AppendLine("          <tbody>")

        Dim eigh_ken As String = String.Empty
        If gHp.intDateAD = 0 Then
            eigh_ken = Format(Now, "ggyy/MM/dd")
        Else
            eigh_ken = Format(Now, "yyyy/MM/dd")
        End If

        Dim P_SyubetuFirst% = 0
        Dim P_SyubetuEnd% = 0

        ' Same type range as the new list, so both sections list the same types in the same order.
        If p_intMode = 0 Then
            P_SyubetuFirst = C_Syubetu.K_KODATE
            P_SyubetuEnd = C_Syubetu.K_TOCHI
        Else
            P_SyubetuFirst = C_Syubetu.J_ZENBU
            P_SyubetuEnd = C_Syubetu.J_ICHIBU
        End If

        Dim intCount As Long

        For ii As Integer = P_SyubetuFirst To P_SyubetuEnd

            strMakeIMGName = SyubetuSymbolGet(ii)


            If p_intKaiin = 0 Then
                StrMakeFileName = VBAddBackslash(AppPath) & "B_Html\" + P_HTML + strMakeIMGName

            Else
                StrMakeFileName = VBAddBackslash(AppPath) & "B_Html\kaiin\" + P_HTML + strMakeIMGName
            End If

            Dim strItem$ = String.Empty
            Dim strOrderBy$ = String.Empty


            ' GetPreviewItem fills strItem with the column list for this type; that list becomes
            ' the SELECT list below.
            Call GetPreviewItem(strItem, strOrderBy, ii, -1)

            ' The column list is passed through FuncChangeFields and the result is used in both
            ' halves of the UNION.
            Dim strResultItem As String = FuncChangeFields(strItem)

            ' Same 公開オプション rules as the new list; the two blocks must be kept in step or the
            ' sections will disagree on which properties they count.
            If P_hpColor.intRough = 1 Then
                If P_hpColor.intMailToRough = 1 Then
                    If p_intKaiin = 1 Then
                        P_whereKaiin = CStr(IIf(gHp.intKaiinOnly = 1, "(公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=2 OR 公開オプション=3)"))
                    Else
                        P_whereKaiin = "(公開オプション=0 OR 公開オプション=1 OR 公開オプション=3)"
                    End If
                Else
                    If p_intKaiin = 1 Then
                        P_whereKaiin = CStr(IIf(gHp.intKaiinOnly = 1, "(公開オプション=2 OR 公開オプション=3)", "(公開オプション=0 OR 公開オプション=2 OR 公開オプション=3)"))
                    Else
                        P_whereKaiin = "(公開オプション=0 OR 公開オプション=3)"
                    End If
                End If
            Else
                If p_intKaiin = 1 Then
                    P_whereKaiin = CStr(IIf(gHp.intKaiinOnly = 1, "公開オプション=2", "(公開オプション=0 OR 公開オプション=2)"))
                Else
                    P_whereKaiin = "公開オプション=0"
                End If
            End If

            Dim strPrefix As String
            If p_intMode = 0 Then
                strPrefix = "k_"
            ElseIf p_intMode = 1 Then
                strPrefix = "j_"
            End If

            ' The coordinate table is left-joined, so properties without coordinates still appear,
            ' with empty coordinate columns.
            Dim strJoin As String = "B_取扱物件 LEFT JOIN 緯度経度マスタ ON 緯度経度マスタ.物件ID=B_取扱物件.物件番号 "
            ' The selected columns and the mode's sort order are passed to chkJoinTbl, and the
            ' join clause it returns is used in both queries.
            strJoin = chkJoinTbl(strResultItem, CStr(IIf(p_intMode = 0, p_SortOrderK2, p_SortOrderJ2)), strJoin)

            Dim strWhere$ = "SELECT * FROM B_取扱物件"

            ' Both halves use the same filters: a 価格履歴マスタ entry with HP掲載 set on or after the
            ' cutoff, HP公開 true, 物件分類 not 3, and the allowed publication options. The second half
            ' swaps B_取扱物件 for B_不要物件 everywhere in the join, including the ON condition. With
            ' intPayChangeListing = 30 the cutoff is 29 days back, so today counts as one of the
            ' 30 days. ORDER BY applies to the combined result.
            Dim strActualTarget = "SELECT " & strResultItem & CStr(IIf(P_hpColor.strSyuSortItem = "", "", "," & P_hpColor.strSyuSortItem)) & ",緯度経度マスタ.* FROM " & strJoin & _
                        "WHERE 物件番号 IN(SELECT DISTINCT 物件No FROM 価格履歴マスタ WHERE HP掲載=True " & _
                        " AND 日付>='" & Now.AddDays(-1 * (gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultureInfo) & "') AND 物件分類<>3 AND " & "HP公開=True AND " & P_whereKaiin & " AND 種別=" & ii & _
                        " UNION ALL " & _
                        "SELECT " & strResultItem & CStr(IIf(P_hpColor.strSyuSortItem = "", "", "," & P_hpColor.strSyuSortItem)) & ",緯度経度マスタ.* FROM " & Replace(strJoin, "_取扱物件", "_不要物件") & _
                        "WHERE 物件番号 IN(SELECT DISTINCT 物件No FROM 価格履歴マスタ WHERE HP掲載=True " & _
                        " AND 日付>='" & Now.AddDays(-1 * (gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultureInfo) & "') AND 物件分類<>3 AND " & "HP公開=True AND " & P_whereKaiin & " AND 種別=" & ii & _
                        " ORDER BY " & CStr(IIf(p_intMode = 0, p_SortOrderK2, p_SortOrderJ2))

            ' Each type opens and closes its own connection around a single query. The method has
            ' no handler, so errors go to the caller.
            Dim cn As OleDb.OleDbConnection = Nothing
            cn = cDBAccess.OpenDB(False)

            Dim dtTable As DataTable = cDBAccess.GetDataFromSql(cn, strActualTarget)
            cDBAccess.CloseDB(cn)
            Dim tblDr As DataRow() = Nothing

            ' If the query returns no table, this type gets neither a cell nor pages.
            If dtTable IsNot Nothing Then
                ' An empty filter returns every row in the order the SQL ORDER BY produced.
                tblDr = dtTable.Select("")

                If Not tblDr Is Nothing AndAlso tblDr.Count > 0 Then
                    intCount = tblDr.Count
                Else
                    intCount = 0
                End If

                Dim P_Visible As Boolean = False
                ' Visibility comes straight from the per-type gHp flags; any other value in the
                ' range stays hidden.
                Select Case ii
                    Case C_Syubetu.K_KODATE
                        P_Visible = gHp.blnVisible_k
                    Case C_Syubetu.K_MANSION
                        P_Visible = gHp.blnVisible_m
                    Case C_Syubetu.K_TOCHI
                        P_Visible = gHp.blnVisible_t
                    Case C_Syubetu.J_ZENBU
                        P_Visible = gHp.blnVisible_z
                    Case C_Syubetu.J_ICHIBU
                        P_Visible = gHp.blnVisible_i
                End Select


                ' A cell needs both at least one row and a visible type.
                If intCount > 0 And P_Visible = True Then

                    P_ChangeVisibleTypeCount = True

                    ' In either mode this reduces to P_Colspan being 0, so the row is opened only
                    ' once, before the first cell.
                    If ((p_intMode = 0 And P_Colspan = 0) Or (p_intMode = 1 And P_Colspan = 0)) Then

                        SB.AppendLine("            <tr>")
                        P_Colspan += 1
                    End If

                    Dim strTdClass$ = String.Empty
                    Select Case ii
                        Case C_Syubetu.K_KODATE
                            strTdClass = "kodate"
                        Case C_Syubetu.K_MANSION
                            strTdClass = "mansyon"
                        Case C_Syubetu.K_TOCHI
                            strTdClass = "tochi"
                        Case C_Syubetu.J_ZENBU
                            strTdClass = "zenbu"
                        Case C_Syubetu.J_ICHIBU
                            strTdClass = "ichibu"
                    End Select

                    ' Same cell markup as the new list, with the price-change icon and page stem.
                    SB.AppendLine("              <td class=""" & strTdClass & """>")
                    SB.AppendLine("<img src=""" & StrPicName)
                    SB.AppendLine("" & """ alt=" & """" & strBaseName & "物件" + """ />")
                    SB.AppendLine("<a href=""" & P_HTML & strMakeIMGName + ".html"" title=""" & strBaseName & " " + strSyubetuM(ii) + "物件情報" + """ target=""_self"">")
                    SB.AppendLine(strSyubetuM(ii) + "</a> " + "(" & intCount & "件)</td>")
                End If


                ' blnKakakuMode True with blnNewMode False selects the price-change variant.
                ' blnAppearMode carries the visibility flag, so hidden types are still written,
                ' marked as hidden.
                Dim hp As New CLASS_MAKE_HP_TABLE

                With hp
                    .strFileName = StrMakeFileName
                    .strTitle = strBaseName + strSyubetuM(ii) + "物件情報"
                    .intSyuIndex = ii
                    .blnAppearMode = P_Visible
                    .intMakeMode = p_intMakeMode
                    .lngStation = -1
                    .lngTrain = -1
                    .lngAppearTrain = -1
                    .strHtmlName = P_HTML + strMakeIMGName
                    .strHtmlName2 = P_HTML + strMakeIMGName
                    .strAreaName = ""
                    .blnNewMode = False
                    .blnKakakuMode = True
                    .blnSearchMode = False
                    .blnSearchGrMode = False
                    .strDescription = ""
                    .strKeywords = ""
                End With
                ' Pages are written for every type whose query returned a table, even hidden types
                ' or ones with zero rows.
                MakeTblHtml(hp, tblDr)
                PicLayoutMake(tblDr, P_HTML, strMakeIMGName, HpColor(GetHPColorIndex(p_intMode, p_intKaiin)), hp)

                ' The trailing 2 identifies the price-change list to MakeGoogleMap. The "-lc" page
                ' depends on the same MODE_LOCAL check as in the new list.
                If gHp.intUseGoogleMap = 1 Then
                    If p_intKaiin = 0 Then
                        MakeGoogleMap(tblDr, VBAddBackslash(AppPath) & "B_Html\" + P_HTML + strMakeIMGName + "-gl.html", P_HTML + strMakeIMGName, hp, False, 2)
                    Else
                        MakeGoogleMap(tblDr, VBAddBackslash(AppPath) & "B_Html\kaiin\" + P_HTML + strMakeIMGName + "-gl.html", P_HTML + strMakeIMGName, hp, False, 2)
                    End If
                    If ConfirmPicMake(CType(HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPicMake, PIC_LIST_TYPE), PIC_LIST_TYPE.MODE_LOCAL) Then
                        If p_intKaiin = 0 Then
                            MakeGoogleMap(tblDr, VBAddBackslash(AppPath) & "B_Html\" + P_HTML + strMakeIMGName + "-lc.html", P_HTML + strMakeIMGName, hp, True, 2)
                        Else
                            MakeGoogleMap(tblDr, VBAddBackslash(AppPath) & "B_Html\kaiin\" + P_HTML + strMakeIMGName + "-lc.html", P_HTML + strMakeIMGName, hp, True, 2)
                        End If
                    End If
                End If
            End If
        Next

        ' Without any visible cell, the heading written before the loop is discarded, so
        ' strPriceChange becomes empty rather than an empty table.
        If P_ChangeVisibleTypeCount Then

            If P_Colspan >= 1 Then
                SB.AppendLine("            </tr>")
            End If

            SB.AppendLine("          </tbody>")
            SB.AppendLine("        </table>")
            SB.AppendLine("      </div>")
            SB.AppendLine("      <div class=""area-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")

        Else
            SB.Clear()
        End If

        ' Replaced on every call, with either the complete section or an empty string.
        strPriceChange = SB.ToString
    End Sub

End Class
