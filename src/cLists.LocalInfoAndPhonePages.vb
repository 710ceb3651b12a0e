' Builds the HTML for local-information rows and their map popups, plus the mobile property-list
' pages under B_Html\i. phMakeHtml clears the shared mobile fragment strings and fills them one
' section at a time. It checks the form's cancel flag after each section. phMakeBukkenIchiran then
' joins the fragments into the mobile list page and saves it in Shift_JIS. The price-change and
' special-selection builders query B_取扱物件 and B_不要物件 together with UNION ALL, write one link line
' with a row count per list, and pass the rows to phMakeTblHtml for the detail page.
Imports OutputHP.cCommon
Imports OutputHP.cProperty
Imports System.Globalization
Imports System.Text
Imports System.IO
Imports OutputHP.cDBAccess
Imports OutputHP.cList

Partial Public Class cLists


    'モバイル用定数（2010-08-06
    Private Const PhfilePath As String = "B_Html\i"

    'ソート順

    '新着、成約、キープ、特選、こだわり条件の各リストを格納する


    Private Function GetLocalInfo(ByVal rows() As DataRow, ByRef dblMinMaxLat() As Double, ByRef dblMinMaxLog() As Double, ByRef lngCount As Long) As String
        Dim objHtml As StringBuilder

        Dim irowlocal As Integer
        Dim lngIDLocal As Integer
        Dim rowLocal As DataRow
        Dim strTRLocal As String
        Dim strMapLocal As String
        Dim strRankName As String
        Dim strIconPath As String

        objHtml = New StringBuilder

        ' Starts at -1 so the first row inside the box always gets a category heading, unless its
        ' 分類ID is -1.
        lngIDLocal = -1

        irowlocal = 0

        For Each rowLocal In rows
            ' Keeps only rows inside the bounding box, where index 0 of each array is the maximum
            ' and index 1 the minimum. For example, lat(0)=35.7 and lat(1)=35.6 accept a latitude
            ' of 35.65. Val turns an empty or non-numeric value into 0.
            If Val(rowLocal.Item("緯度").ToString) >= dblMinMaxLat(1) And Val(rowLocal.Item("緯度").ToString) <= dblMinMaxLat(0) And Val(rowLocal.Item("経度").ToString) >= dblMinMaxLog(1) And Val(rowLocal.Item("経度").ToString) <= dblMinMaxLog(0) Then

                ' lngCount is ByRef and is not reset here, so the even/odd striping carries on
                ' from the value passed in. The caller gets back that value plus the number of
                ' rows shown.
                lngCount = lngCount + 1

                ' An odd count gives the "odd" style, so with a start of 0 the first row shown is
                ' odd.
                If lngCount Mod 2 = 0 Then
                    strTRLocal = "even"
                Else
                    strTRLocal = "odd"
                End If

                ' A heading is written whenever 分類ID differs from the previous row that passed the
                ' box test. Rows grouped by category therefore get one heading per group;
                ' otherwise a heading repeats each time the category changes back.
                If Not lngIDLocal = CInt(rowLocal.Item("分類ID")) Then

                    strRankName = rowLocal.Item("ランク名称").ToString
                    If strRankName = "" Then
                        strRankName = "未分類"
                    End If

                    ' The icon number is 分類ID + 1, e.g. 分類ID 2 gives point3.gif. Only the file
                    ' name is kept from GetIconLocal's result, and it is joined again under
                    ' option/.
                    strIconPath = IO.Path.GetFileName(GetIconLocal(Val(rowLocal.Item("分類ID").ToString) + 1, 2))

                    objHtml.AppendLine("              <tr><td class=""type-title"" colspan=""2""><img src=""" & Me.p_strLinkTarget & "option/" & strIconPath & """ align=""middle"" alt=""" & strRankName & """ />&nbsp;&nbsp;" & strRankName & "</td></tr>")

                End If
                lngIDLocal = CInt(rowLocal.Item("分類ID"))

                ' GetLocalLink returns an empty string when the row has no photo, and that choice
                ' decides between a thumbnail cell and a blank &nbsp; cell.
                strMapLocal = GetLocalLink(CInt(rowLocal.Item("ID")))

                objHtml.AppendLine("              <tr>")
                If Not strMapLocal = "" Then


                    objHtml.AppendLine("                <td class=""" & strTRLocal & "-center"">" & strMapLocal & "</td>")

                Else

                    objHtml.AppendLine("                <td class=""" & strTRLocal & "-center"">&nbsp;</td>")
                End If

                ' The cell id is marker_link_9999 followed by the row ID, e.g. ID 15 gives
                ' marker_link_999915. The anchor goes nowhere and only blurs itself when clicked.
                objHtml.AppendLine("                <td class=""" & strTRLocal & "-left"" id=""marker_link_9999" & rowLocal.Item("ID").ToString & """><a href=""javascript:void(0)"" onclick=""this.blur()"">" & rowLocal.Item("名称").ToString & "</a></td>")

                objHtml.AppendLine("              </tr>")

            End If

        Next

        Return objHtml.ToString

    End Function

    ''' <summary>
    ''' Builds the popup table for one local-info row with every attribute quote written as a
    ''' backslash-escaped quote, so the result fits inside a double-quoted string literal. A blank
    ''' name or comment shows as &amp;nbsp;.
    ''' </summary>
    Private Function GetMapLocal(ByVal row As DataRow) As String
        Dim lngWidth As Long
        Dim lngHight As Long
        Dim strLocalPic As String
        Dim strMapLocal As String
        strMapLocal = ""

        strMapLocal = "<table cellspacing=\""0\"" class=\""map-data\"">"
        strMapLocal = strMapLocal & "<tr><td class=\""title\"">名称</td><td class=\""data\"">" & IIf(Trim(row.Item("名称").ToString) = "", "&nbsp;", QuartEscape(cCommon.DeleteCrlf(row.Item("名称").ToString, True))).ToString & "</td></tr>"
        ' Quotes are escaped first, then CRLF pairs become <br />, and only then is DeleteCrlf
        ' applied. This keeps the comment's line breaks as tags.
        strMapLocal = strMapLocal & "<tr><td class=\""title\"">コメント</td><td class=\""data\"">" & IIf(Trim(row.Item("コメント").ToString) = "", "&nbsp;", cCommon.DeleteCrlf(Replace(QuartEscape(row.Item("コメント").ToString), vbCrLf, "<br />"), True)).ToString & "</td></tr>"
        ' The photo is looked up on disk by row ID under B_Html\9 but linked through
        ' p_strLinkTarget & "9/", so the published folder has to mirror the local one.
        strLocalPic = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\9\" & row.Item("ID").ToString & ".jpg"
        If File.Exists(strLocalPic) Then
            ' Fills lngHight and lngWidth by reference with a size scaled against 150. Note that
            ' the height variable comes before the width.
            GetPicWidthHeight(strLocalPic, 150, lngHight, lngWidth, False)
            strMapLocal = strMapLocal & "<tr><td class=\""title\"">画像</td><td class=\""data\"">"
            strMapLocal = strMapLocal & "<a href=\""" & Me.p_strLinkTarget & "9/" & row.Item("ID").ToString & ".jpg\"" rel=\""lightbox\"" title=\""\"" target=\""_blank\""><img src=\""" & Me.p_strLinkTarget & "9/" & row.Item("ID").ToString & ".jpg" & "\"" height=\""" & lngHight & "\"" width=\""" & lngWidth & "\"" border=\""0\"" alt=\""拡大してご覧になれます\"" /></a></tr>"
        End If
        strMapLocal = strMapLocal & "</table>"

        Return strMapLocal

    End Function


    ''' <summary>
    ''' Returns a thumbnail scaled against 50 that links to the full photo B_Html\9\&lt;ID&gt;.jpg,
    ''' or an empty string when the file does not exist.
    ''' </summary>
    Private Function GetLocalLink(ByVal lngID As Integer) As String

        Dim strLink As String
        Dim strJpg As String
        Dim strHTML As String
        Dim strMapPhoto As String
        Dim strMapfilepath As String

        Dim lngHeight As Long
        Dim lngWidth As Long

        strLink = ""
        strHTML = ""

        strMapfilepath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\9\" & lngID & ".jpg"
        strMapPhoto = lngID & ".jpg"

        If File.Exists(strMapfilepath) Then
            GetPicWidthHeight(strMapfilepath, 50, lngHeight, lngWidth, False)
            strLink = "<a href=""" & p_strLinkTarget & "9/" & strMapPhoto & """ target=""_blank""><img src=""" & p_strLinkTarget & "9/" & strMapPhoto & """ border=""0"" height=""" & lngHeight & """ width=""" & lngWidth & """ alt=""" & gHp.strPhotoExplanatory & """ /></a>"
        End If

        Return strLink
    End Function

    ''' <summary>
    ''' 地図のマーカーのアイコンのパス（option/point*.gif）
    ''' </summary>
    ''' <param name="intIndex">アイコン番号（地域情報はランクの番号＋1、未分類は1）</param>
    ''' <param name="intKind">1＝物件（point.gif）、2＝地域情報（point＋番号.gif）</param>
    ''' <returns>このページからのアイコンのパス</returns>
    Private Function GetIconLocal(ByVal intIndex As Integer, ByVal intKind As Integer) As String
        ' Kind 2 appends the index, e.g. (3, 2) gives option/point3.gif. Any other kind gives
        ' option/point.gif whatever the index.
        Return p_strLinkTarget & "option/point" & IIf(intKind = 2, CStr(intIndex), "").ToString & ".gif"
    End Function

    ''' <summary>
    ''' 地図ページの地域情報のアイコンの説明（ランクマスタ1件ごとにアイコンとランク名称）
    ''' </summary>
    ''' <returns>アイコンの説明のタグ</returns>
    Private Function GetIconDescript() As String
        Dim sbIcon As New StringBuilder

        For Each rowRank As DataRow In cProperty.DtRank.Rows
            ' アイコンはマーカーと同じ iconObj & (番号 + 1) の画像
            sbIcon.Append("<img src=""" & GetIconLocal(CInt(rowRank.Item("番号").ToString) + 1, 2) & """ align=""middle"" alt=""" & rowRank.Item("ランク名称").ToString & """ />&nbsp;" _
                          & rowRank.Item("ランク名称").ToString & "&nbsp;&nbsp;")
        Next

        Return sbIcon.ToString
    End Function

    Private Function QuartEscape(ByVal strQE As String) As String
        Dim strResult As String

        ' First turns already-escaped quotes back into plain quotes, then escapes every quote, so
        ' no quote ends up escaped twice. For example, a"b\"c becomes a\"b\"c.
        strResult = Replace(strQE, "\""", """")
        strResult = Replace(strResult, """", "\""")

        Return strResult
    End Function

    ''' <summary>
    ''' モバイル新着リストタグを作成する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub phMakeHtml()
        'モバイルリスト作成-------------------------------------------------

        strPhNewList = String.Empty
        ' All five shared fragments are cleared at the start of the run. A section that is skipped
        ' by its flag therefore contributes an empty string, not text left over from an earlier
        ' run.
        strPhPriceChange = String.Empty
        strPhTokuList = String.Empty
        strPhSrchList = String.Empty
        strPhEnsenEki = String.Empty

        '新着物件リスト作成
        If gHp.intNewUpFlg = 1 Then
            phMakeNewList()

        End If
        ' The cancel flag is checked after every section. The list page is only rewritten when the
        ' whole run finished without cancelling.
        If Me._Form1.p_blnCancel() = True Then Exit Sub

        '価格変更物件リスト作成
        If gHp.intPayChangeFlg = 1 Then
            phMakePriceChangeList()
        End If
        If Me._Form1.p_blnCancel() = True Then Exit Sub

        ' The station list and the special-selection list are always built, while the new,
        ' price-change and search lists depend on their gHp flags.
        phMakeEkiList()
        If Me._Form1.p_blnCancel() = True Then Exit Sub


        phMakeToku()
        If Me._Form1.p_blnCancel() = True Then Exit Sub


        If gHp.intSearchList = 1 Then
            phMakeSearch()
        End If
        If Me._Form1.p_blnCancel() = True Then Exit Sub

        'モバイル物件一覧リストを作成する-------------
        phMakeBukkenIchiran()

    End Sub

    Private Sub phMakeBukkenIchiran()
        Dim stHP As StringBuilder
        Dim colors As HP_CATEGORY_COLOR_CLASS
        Dim idx As Integer
        Dim strFilePath As String
        Dim strRvTitle As String

        stHP = New StringBuilder

        ' The colour settings of category 0 decide where the special-selection and search blocks
        ' go. intTokuPosition 1 puts them above the station list, 0 puts them below it, and any
        ' other value leaves them out.
        colors = HpColor(GetHPColorIndex(0, 0))

        strRvTitle = UpDateDay
        phTopHtml()

        strFilePath = AppPath & "B_Html\i\bukken.html"
        ' Dir returns "" when the file is absent, so the delete runs only for an existing
        ' bukken.html.
        If Dir(strFilePath) <> "" Then Kill(strFilePath)
        idx = 0

        stHP.AppendLine("<html>")
        stHP.AppendLine("<head>")
        stHP.AppendLine("<title>物件一覧</title>")
        stHP.AppendLine("<meta name=""keywords"" content=""" & cProperty.gHp.strKeyWord & """>")


        stHP.AppendLine("<meta name=""description"" content=""" & cProperty.gHp.strTitle & """>")

        stHP.AppendLine("</head>")
        stHP.AppendLine("<body>")
        stHP.AppendLine("  <br>")
        stHP.AppendLine("  <div align=""left"">物件一覧</div>")

        stHP.AppendLine("  <br>")
        stHP.AppendLine("  <div align=""left""><a href=""" & gHp.strPhTop & """>携帯トップページへ</a></div>")

        stHP.AppendLine("  <br>")

        If strRvTitle = "" Then
            If gHp.intDateAD = 0 Then
                strRvTitle = Format(DateAdd("d", 1, Now), "ggyy年MM月dd日")
            Else
                strRvTitle = Format(DateAdd("d", 1, Now), "yyyy年MM月dd日")
            End If
        End If

        stHP.AppendLine(cCommon.AddTagMobile(0, 0, 0))
        ' The fragments are appended in a fixed order: new arrivals, then price changes, then the
        ' positioned blocks. An empty fragment still adds an empty line.
        stHP.AppendLine(strPhNewList)

        stHP.AppendLine(strPhPriceChange)

        If colors.intTokuPosition = 1 Then
            stHP.AppendLine(strPhTokuList)
            If gHp.intSearchList = 1 Then
                stHP.AppendLine(strPhSrchList)
            End If

        End If

        stHP.AppendLine("    <br>")
        stHP.AppendLine("    <hr color=""#00ff00"">")
        ' With gHp.strTrainNm set to "沿線", the heading reads "沿線別物件情報". A blank value gives
        ' "物件情報".
        stHP.AppendLine("    <div align=""left"">" & IIf(gHp.strTrainNm = "", "物件情報", gHp.strTrainNm & "別物件情報") & "</div>")

        stHP.AppendLine("    <br>")

        stHP.AppendLine(strPhEnsenEki)

        If colors.intTokuPosition = 0 Then
            stHP.AppendLine(strPhTokuList)
            If gHp.intSearchList = 1 Then
                stHP.AppendLine(strPhSrchList)
            End If
        End If

        stHP.AppendLine("    <br>")
        stHP.AppendLine("    <br>")

        stHP.AppendLine(CompanyInfo(cCommon.AddTagMobile(0, 1, 0)))

        stHP.AppendLine("    <br>")
        stHP.AppendLine("    <hr color=""#00ff00"">")
        stHP.AppendLine(cCommon.ReturnUpdateDay())

        stHP.AppendLine("</body>")
        stHP.AppendLine("</html>")

        ' VBAddBackslash guards both path joins, so the page lands in AppPath\B_Html\i whether or
        ' not AppPath ends in a backslash.
        FileWrite(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash(PhfilePath) & FILE_ICHIRAN, stHP.ToString, Encoding.GetEncoding("Shift_JIS"))


    End Sub


    Private Sub phMakePriceChangeList()
        Dim stHP As StringBuilder
        Dim blnChange As Boolean

        Dim Kclm As EkiKcl_Struct_k
        Dim EkiName As EkiName_Struct
        Dim CityName As String
        Dim arrTmp() As String

        Dim strWork1 As String
        Dim lngCount As Long
        Dim cn As OleDb.OleDbConnection
        Dim dt As DataTable
        Dim row As DataRow
        Dim rows() As DataRow
        Dim intPageNO As Integer
        Dim lngMaxPage As Long
        Dim blnVisible As Boolean

        stHP = New StringBuilder

        blnChange = False

        Dim strTitleRed As String = String.Empty

        Dim strName As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim strFilePath As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim strSearchColumn As String = String.Empty

        lngCount = 0

        strTitleRed = "pay-change"
        strName = "価格変更"


        ' An en-US culture on the Gregorian calendar keeps the date literal in the SQL as
        ' yyyy/MM/dd whatever the machine's calendar is.
        Dim cultureEN As New CultureInfo("en-US", True)
        cultureEN.DateTimeFormat.Calendar = New GregorianCalendar

        ' When Func_ChangePayBukkenChk reports no changes, nothing is built and strPhPriceChange
        ' ends up empty.
        blnChange = Func_ChangePayBukkenChk()


        If blnChange Then
            Dim strRvTitle As String = String.Empty
            If gHp.intDateAD = 0 Then
                strRvTitle = Format(Now, "ggyy/MM/dd")
            Else
                strRvTitle = Format(Now, "yyyy/MM/dd")
            End If

            Dim intRows As Integer = 0
            Dim colors As HP_CATEGORY_COLOR_CLASS
            Dim drs As DataRow()

            stHP.AppendLine("    <hr color=""#00ff00"">")
            stHP.AppendLine("    <div align=""left"">" & strName & "物件情報</div>")
            stHP.AppendLine("    <br>")

            ' Categories 0 to 4 each get their own page, pay-change plus the suffix from
            ' SyubetuSymbolGet plus .html.
            For intCount As Integer = 0 To 4
                strSearchColumn = cCommon.SyubetuSymbolGet(intCount)
                strFileName = strTitleRed & strSearchColumn & ".html"
                strFilePath = VBAddBackslash(AppPath) & "B_Html\i\" & strFileName
                ' The date window covers intPayChangeListing days counting today. With 7, prices
                ' changed from six days ago onward qualify. Categories 0–2 sort by p_SortOrderK2
                ' and 3–4 by p_SortOrderJ2.
                strSQL = "SELECT " & PH_NECESSARY_FIELDS & " FROM B_取扱物件 WHERE EXISTS(SELECT * FROM 価格履歴マスタ WHERE B_取扱物件.物件番号=価格履歴マスタ.物件No AND 物件分類<>3 AND HP公開=True AND HP掲載=True AND 公開オプション=0 AND 種別=" & intCount & " AND 日付>='" & Now.AddDays(-1 * (gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultureEN) & "') UNION ALL SELECT " & PH_NECESSARY_FIELDS & " FROM B_不要物件 WHERE EXISTS(SELECT * FROM 価格履歴マスタ WHERE B_不要物件.物件番号=価格履歴マスタ.物件No AND 物件分類<>3 AND HP公開=True AND HP掲載=True AND 公開オプション=0 AND 種別=" & intCount & " AND 日付>='" & Now.AddDays(-1 * (gHp.intPayChangeListing - 1)).ToString("yyyy/MM/dd", cultureEN) & "') ORDER BY " & IIf(intCount <= 2, p_SortOrderK2, p_SortOrderJ2)
                cn = Nothing
                ' A connection is opened and closed for each category. A query that returns
                ' Nothing counts as zero rows.
                cn = cDBAccess.OpenDB(False)
                dt = cDBAccess.GetDataFromSql(cn, strSQL)
                cDBAccess.CloseDB(cn)

                If Not dt Is Nothing Then
                    ' 行の取得
                    drs = dt.Select()

                    If drs.Count > 0 Then
                        intRows = drs.Count
                    Else
                        intRows = 0
                    End If

                Else
                    intRows = 0
                End If

                blnVisible = False
                Select Case intCount
                    Case 0
                        blnVisible = gHp.blnVisible_k
                    Case 1
                        blnVisible = gHp.blnVisible_m
                    Case 2
                        blnVisible = gHp.blnVisible_t
                    Case 3
                        blnVisible = gHp.blnVisible_z
                    Case 4
                        blnVisible = gHp.blnVisible_i
                End Select


                ' A category gets a link and a page only when it has rows and is visible. The
                ' title adds 情報 when the category name ends in 物件 and 物件情報 otherwise.
                If intRows > 0 And blnVisible = True Then
                    stHP.AppendLine("    <div align=""left""><a href=""" & strFileName & """>" & strSyubetuM(intCount) & "</a>（" & intRows & "件）</div>")

                    phMakeTblHtml(strName & strSyubetuM(intCount) & IIf(Right(strSyubetuM(intCount), 2) = "物件", "情報", "物件情報"), drs, blnVisible, strFileName, "", True)


                Else
                    intRows = 0
                End If

            Next intCount


        End If

        strPhPriceChange = stHP.ToString

    End Sub


    Private Sub phMakeToku()

        Dim stHP As StringBuilder
        Dim blnKoudate As Boolean
        Dim blnJigyoubu As Boolean
        Dim strFileName As String = String.Empty
        Dim strFilePath As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim strOption As String = String.Empty
        Dim lngTableNum As Integer
        Dim strColors As HP_CATEGORY_COLOR_CLASS

        stHP = New StringBuilder

        ' When both tables' entry arrays report zero dimensions, the sub returns without writing,
        ' and strPhTokuList stays as phMakeHtml cleared it.
        If SafeArrayGetDim(uTokusen(0).uTokusenM) = 0 And _
           SafeArrayGetDim(uTokusen(1).uTokusenM) = 0 Then
            Exit Sub
        End If
        stHP.AppendLine("    <br>")
        stHP.AppendLine("    <hr color=""#00ff00"">")
        stHP.AppendLine("    <div align=""left"">" & gHp.strTokuName & "</div>")
        stHP.AppendLine("    <br>")

        blnKoudate = False
        blnJigyoubu = False

        ' These flags record whether any residential category (0–2) or business category (3–4) is
        ' visible. They are used later to decide whether a link line may appear.
        If gHp.blnVisible_k Or
           gHp.blnVisible_m Or
           gHp.blnVisible_t Then

            blnKoudate = True
        End If

        If gHp.blnVisible_z Or
           gHp.blnVisible_i Then

            blnJigyoubu = True
        End If

        For lngTableNum = 0 To 1
            strColors = HpColor(GetHPColorIndex(lngTableNum, 0))

            ' Builds an OR filter from the visible categories. For example, k and t visible give
            ' "(種別=0 OR 種別=2)". With none visible the filter stays empty, which skips the whole
            ' table and its heading.
            If lngTableNum = 0 Then
                strOption = ""
                If gHp.blnVisible_k Then
                    strOption = strOption & IIf(strOption = "", "(", " OR ") & "種別=0"
                End If
                If gHp.blnVisible_m Then
                    strOption = strOption & IIf(strOption = "", "(", " OR ") & "種別=1"
                End If
                If gHp.blnVisible_t Then
                    strOption = strOption & IIf(strOption = "", "(", " OR ") & "種別=2"
                End If
                If strOption <> "" Then
                    stHP.AppendLine("    <div align=""left"">■■■ 居住用 ■■■</div>")
                End If

                strOption = strOption & IIf(strOption = "", "", ")")
            Else
                strOption = ""
                If gHp.blnVisible_z Then
                    strOption = strOption & IIf(strOption = "", "(", " OR ") & "種別=3"
                End If
                If gHp.blnVisible_i Then
                    strOption = strOption & IIf(strOption = "", "(", " OR ") & "種別=4"
                End If
                If strOption <> "" Then
                    stHP.AppendLine("    <br>")
                    stHP.AppendLine("    <div align=""left"">■■■ 事業用 ■■■</div>")
                End If

                strOption = strOption & IIf(strOption = "", "", ")")
            End If

            If strOption <> "" And SafeArrayGetDim(uTokusen(lngTableNum).uTokusenM) <> 0 Then

                For idx As Integer = 0 To uTokusen(lngTableNum).uTokusenM.Count - 1

                    ' The file name is ph_ plus the entry's name plus .html. CR and LF are
                    ' stripped because the stored name may carry line breaks.
                    strFileName = "ph_" & uTokusen(lngTableNum).uTokusenM(idx).strFileName & ".html"
                    strFileName = Replace(strFileName, vbCr, "")
                    strFileName = Replace(strFileName, vbLf, "")
                    strFilePath = cCommon.VBAddBackslash(AppPath) & "B_Html\i\" & strFileName


                    ' GetFindTokusenSQL receives the 1-based entry number, using the same position
                    ' for the residential and business tables.
                    Dim strWhere As String = GetFindTokusenSQL(idx + 1)

                    Dim cn As OleDb.OleDbConnection
                    Dim dt As DataTable

                    Dim strTable As String
                    strTable = "B_取扱物件"
                    ' chkJoinTbl returns the FROM expression for the selected fields and sort
                    ' order. The second half of the union reuses it with every _取扱物件 replaced by
                    ' _不要物件.
                    strTable = chkJoinTbl(PH_NECESSARY_FIELDS, IIf(lngTableNum = 0, p_SortOrderK2, p_SortOrderJ2), strTable)
                    strSQL = "SELECT " & PH_NECESSARY_FIELDS _
                           & IIf(strColors.strSyuSortItem = "", "", "," & strColors.strSyuSortItem) _
                           & " FROM " & strTable & " WHERE " & strWhere _
                           & " AND " & strOption & " AND 物件分類<>3 AND 公開オプション=0 AND HP公開=True" _
                           & " UNION ALL SELECT " & PH_NECESSARY_FIELDS _
                           & IIf(strColors.strSyuSortItem = "", "", "," & strColors.strSyuSortItem) _
                           & " FROM " & Replace(strTable, "_取扱物件", "_不要物件") & " WHERE " & strWhere _
                           & " AND " & strOption & " AND 物件分類<>3 AND 公開オプション=0 AND HP公開=True" _
                           & " ORDER BY " & IIf(lngTableNum = 0, p_SortOrderK2, p_SortOrderJ2)

                    cn = Nothing
                    cn = cDBAccess.OpenDB(False)
                    dt = cDBAccess.GetDataFromSql(cn, strSQL)
                    cDBAccess.CloseDB(cn)

                    If Not dt Is Nothing Then
                        ' 行の取得
                        Dim rows() As DataRow = dt.Select()

                        Dim lngRows As Long = 0
                        If rows.Count > 0 Then
                            lngRows = rows.Count
                        End If

                        ' The link line needs three things: the entry is set to appear, it has
                        ' rows, and its group has a visible category. phMakeTblHtml is still
                        ' called for empty or hidden entries, and blnAppear is passed on to it.
                        If uTokusen(lngTableNum).uTokusenM(idx).blnAppear And
                           lngRows > 0 And
                           ((lngTableNum = 0 And blnKoudate = True) Or (lngTableNum = 1 And blnJigyoubu = True)) Then

                            stHP.AppendLine("    <div align=""left""><a href=""" & strFileName & """ target=""_self"">" & uTokusen(lngTableNum).uTokusenM(idx).strName & "</a>（" & lngRows & "件）</div>")

                        End If

                        phMakeTblHtml(uTokusen(lngTableNum).uTokusenM(idx).strName & IIf(Right(uTokusen(lngTableNum).uTokusenM(idx).strName, 2) = "物件", "情報", "物件情報"), rows, uTokusen(lngTableNum).uTokusenM(idx).blnAppear, strFileName, "", True)

                    End If

                Next idx


            End If

        Next lngTableNum

        ' Only the headings and link lines go into the shared fragment; the detail pages are
        ' written by phMakeTblHtml.
        strPhTokuList = stHP.ToString

    End Sub


End Class
