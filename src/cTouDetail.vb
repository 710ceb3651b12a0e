' Builds one desktop HTML page and one smartphone HTML page for each row of DtTou, walking the
' rows in ascending 棟番号 order. Each page is named <棟番号>dat.html; desktop pages go under
' B_Html\g\syousai and phone pages under B_Html\g\syousaiph. StartProcess runs the desktop pass
' first and runs the phone pass only if the launching form's p_blnCancel is still clear. Each pass
' opens one OleDb connection, passes it to the per-row writer and closes it in a Finally block.
' The desktop writer fills the text templates loaded by ReadDetailTemplate, while the phone writer
' builds its markup in code. Both writers list the matching DtTouBukken rows and run
' FixedKey.CustomReplaceTou before writing the file.
Imports OutputHP.cDefine
Imports OutputHP.cCommon
Imports System.Data.OleDb
Imports System.IO

Public Class cTouDetail

    ''' <summary>
    ''' These are the main page templates, one for each 種別 from 0 to 4. In WriteDetail, 0 uses TK, 1
    ''' uses TM, 2 uses TT, 3 uses TZ and 4 uses TI. ReadDetailTemplate reads all of these files
    ''' from AppPath\B_Temp\TempTou.
    ''' </summary>
    Private Const TMP_TK As String = "DesignTemplate_TK.txt"
    Private Const TMP_TM As String = "DesignTemplate_TM.txt"
    Private Const TMP_TT As String = "DesignTemplate_TT.txt"
    Private Const TMP_TI As String = "DesignTemplate_TI.txt"
    Private Const TMP_TZ As String = "DesignTemplate_TZ.txt"

    ''' <summary>
    ''' Header markup for the listing, chosen by 種別. WriteDetail appends it right after the opening
    ''' table tag, before any row markup.
    ''' </summary>
    Private Const TMP_ITEM_TK As String = "ListItemTemplate_TK.txt"
    Private Const TMP_ITEM_TM As String = "ListItemTemplate_TM.txt"
    Private Const TMP_ITEM_TT As String = "ListItemTemplate_TT.txt"
    Private Const TMP_ITEM_TI As String = "ListItemTemplate_TI.txt"
    Private Const TMP_ITEM_TZ As String = "ListItemTemplate_TZ.txt"

    ''' <summary>
    ''' Row markup with [[ %key% ]] placeholders. WriteDetail copies it once for every listed row
    ''' that is not 物件分類 3 and fills it from that row.
    ''' </summary>
    Private Const TMP_VLUE_TK As String = "ListValueTemplate_TK.txt"
    Private Const TMP_VLUE_TM As String = "ListValueTemplate_TM.txt"
    Private Const TMP_VLUE_TT As String = "ListValueTemplate_TT.txt"
    Private Const TMP_VLUE_TI As String = "ListValueTemplate_TI.txt"
    Private Const TMP_VLUE_TZ As String = "ListValueTemplate_TZ.txt"

    ''' <summary>
    ''' Row markup used only for rows whose 物件分類 is 3. It is used only when the intIncludeUridome
    ''' setting for the 種別 group is nonzero.
    ''' </summary>
    Private Const TMP_URIDOME_TK As String = "UridomeValueTemplate_TK.txt"
    Private Const TMP_URIDOME_TM As String = "UridomeValueTemplate_TM.txt"
    Private Const TMP_URIDOME_TT As String = "UridomeValueTemplate_TT.txt"
    Private Const TMP_URIDOME_TI As String = "UridomeValueTemplate_TI.txt"
    Private Const TMP_URIDOME_TZ As String = "UridomeValueTemplate_TZ.txt"
    ''' <summary>
    ''' Base name of the header image. WriteDetail adds a k_ or j_ prefix and appends
    ''' Bm.strTouHeadExt, or .gif when that setting is empty.
    ''' </summary>
    Private Const PIC_TOU_HEADER As String = "touheader"
    ''' <summary>
    ''' Template texts cached by ReadDetailTemplate, the only code in this class that assigns them.
    ''' WriteDetail only reads them, so ReadDetailTemplate must run first; MakeTouDetail calls it
    ''' before its loop.
    ''' </summary>
    Private m_TemplateTou_TK As String
    Private m_TemplateTou_TM As String
    Private m_TemplateTou_TT As String
    Private m_TemplateTou_TI As String
    Private m_TemplateTou_TZ As String
    Private m_ListItemTemplate_TK As String
    Private m_ListItemTemplate_TM As String
    Private m_ListItemTemplate_TT As String
    Private m_ListItemTemplate_TI As String
    Private m_ListItemTemplate_TZ As String
    Private m_ListValueTemplate_TK As String
    Private m_ListValueTemplate_TM As String
    Private m_ListValueTemplate_TT As String
    Private m_ListValueTemplate_TI As String
    Private m_ListValueTemplate_TZ As String
    Private m_UridomeTemplate_TK As String
    Private m_UridomeTemplate_TM As String
    Private m_UridomeTemplate_TT As String
    Private m_UridomeTemplate_TI As String
    Private m_UridomeTemplate_TZ As String

    ''' <summary>
    ''' Copied from gHp.intDeleteEditionName at the start of each pass. When the value is 0, the
    ''' title, keywords and description gain the word 売買.
    ''' </summary>
    Private m_Custom As Integer

    ''' <summary>
    ''' Read from gHp.intUseGoogleMap once, when the instance is created, so this object does not
    ''' see later changes to that setting. WriteDetail builds a real map block only when this value
    ''' is 1 or more.
    ''' </summary>
    Private m_GoogleMapType As MAKE_GOOGLEMAP_TYPE = gHp.intUseGoogleMap

    ''' <summary>
    ''' The launching form. Both passes use its p_blnCancel flag to stop between rows, and use
    ''' p_Exception to hand an error back.
    ''' </summary>
    Private _Form1 As fMain
    ''' <summary>
    ''' Entry point. The phone pass reads DtTou again on its own and uses nothing returned by the
    ''' desktop pass. It is skipped if the desktop pass failed or the user cancelled.
    ''' </summary>
    Public Sub StartProcess()
        cLogger.LogWrite("棟詳細作成開始", cLogger.MessageType.Debug, Nothing)

        MakeTouDetail()

        If Not _Form1.p_blnCancel Then
            MakeTouDetailPh()
        End If

        cLogger.LogWrite("棟詳細作成終了", cLogger.MessageType.Debug, Nothing)

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="frm">起動元フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal frm As System.Windows.Forms.Form)

        ' The parameter is typed as Form but is stored in an fMain field, so callers must pass an
        ' fMain instance. Any other form type fails on this implicit conversion.
        _Form1 = frm

    End Sub

    '------------------------------------------------------------------------------
    ' 機能      : 棟詳細メイン
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '------------------------------------------------------------------------------

    Public Sub MakeTouDetail()

        ' Desktop pass. A row gets a page only when its 種別 is switched on in gHp: 0 uses
        ' blnVisible_k, 1 blnVisible_m, 2 blnVisible_t, 3 blnVisible_z and 4 blnVisible_i. Output
        ' holds that decision for the current row.
        Dim Output As Boolean
        Dim Cn As OleDbConnection = Nothing

        Try

            Dim strDetailPath As String

            Dim DrTou As DataRow()
            Dim Dr As DataRow

            ' The templates must be loaded before the loop, because WriteDetail copies them for
            ' every page. Reading them on each call means every run uses the current template
            ' files.
            ReadDetailTemplate()

            '全物件削除公開
            m_Custom = gHp.intDeleteEditionName

            ' An empty filter selects every row. The sort string fixes the order in which pages
            ' are written: ascending 棟番号.
            DrTou = DtTou.Select(String.Empty, "棟番号 ASC")

            If DrTou.Length > 0 Then
                ' The connection is opened only when at least one row exists, and every
                ' WriteDetail call in the loop shares it. The Finally block below closes it even
                ' when a row fails.
                Cn = OpenDB(True)

                For Each Dr In DrTou
                    ' The flag is checked once per row, so a cancel stops the pass between pages
                    ' and never leaves a page half built.
                    If Not _Form1.p_blnCancel Then
                        ' The outer Select separates 種別 0 to 2 from the rest, and the inner
                        ' switches read the matching visibility flag. Example: a row with 種別 3
                        ' while gHp.blnVisible_z is False gets no page.
                        Select Case CLng(Dr.Item("種別"))
                            Case 0, 1, 2
                                Select Case CLng(Dr.Item("種別"))
                                    Case 0
                                        Output = gHp.blnVisible_k
                                    Case 1
                                        Output = gHp.blnVisible_m
                                    Case 2
                                        Output = gHp.blnVisible_t
                                End Select
                                If Output Then strDetailPath = WriteDetail(Dr, Cn)
                            Case Else
                                Select Case CLng(Dr.Item("種別"))
                                    Case 3
                                        Output = gHp.blnVisible_z
                                    Case 4
                                        Output = gHp.blnVisible_i
                                End Select
                                If Output Then strDetailPath = WriteDetail(Dr, Cn)
                        End Select
                    End If
                Next
            End If

        Catch Ex As Exception

            ' Any exception ends the whole pass. It is logged, stored on the form, and the cancel
            ' flag is raised, which also makes StartProcess skip the phone pass.
            cLogger.LogWrite("[MakeTouDetail]" & Ex.Message, cLogger.MessageType.Err, Ex)
            _Form1.p_Exception = Ex
            _Form1.p_blnCancel = True

        Finally

            ' Cn is still Nothing when DtTou had no rows, so CloseDB is called only for a
            ' connection that was actually opened.
            If Not Cn Is Nothing Then
                CloseDB(Cn)
            End If

        End Try

    End Sub

    '------------------------------------------------------------------------------
    ' 機能      : 棟詳細ファイル書き込み
    ' 返り値    : strPath - 書込み実施したファイルパス
    ' 機能説明  : 
    ' 備考      : 
    '------------------------------------------------------------------------------

    Private Function WriteDetail(ByRef dr As DataRow, _
                                ByVal Cn As OleDbConnection, Optional ByVal intkaiin As Integer = 0) As String
        ' Builds one desktop page from a DtTou row. It chooses the template and link texts by 種別,
        ' selects the row's DtTouBukken entries, fills the meta data, listing, map, inquiry,
        ' breadcrumb, photo and related-link placeholders, then runs CustomReplaceTou and writes
        ' the file. It returns the local file path. Cn is used only by the final CustomReplaceTou
        ' call.
        Dim blnGoogleMap As Boolean
        Dim intOutputFlag As Integer
        Dim intIncludeUridome As Integer
        Dim intMapNo As Integer
        Dim lngOne As Long
        Dim lngTmp As Long
        Dim strRootPath As String
        Dim drColumn As DataColumn
        Dim drDetail() As DataRow
        Dim strPath As String
        Dim intPicIndex As Integer
        Dim intKeyIndex As Integer
        Dim arr() As String
        Dim intIndex As Integer         '   数値
        ' A single cFixedKey instance handles every value lookup on this page: the per-row
        ' FuncIndicate calls, ReplaceKey, and the closing CustomReplaceTou pass.
        Dim FixedKey As New cFixedKey(False, True)
        Dim Picture() As STRUCT_PICTURE
        Dim strBreadcrumbBuilder As String
        Dim strTemplate As String               '   Template本体格納用
        Dim strWork As String
        Dim arOrderItems1() As String
        Dim strToiawaseNo As String
        Dim strLinkTag As String
        Dim strImageHeight As String
        Dim strImageWidth As String
        Dim strMainImage As String
        Dim strMainImageFull As String
        Dim strDescription As String
        Dim strKey As String
        Dim strSQL As String
        Dim strGoogleMap As String
        Dim strSoukoSpecification As String
        Dim strType As String
        Dim strTouRanking As String
        Dim strOtherImage As String
        Dim strTouTitle As String
        Dim BukkenSortItem As String
        Dim strKeyWords As String
        Dim strDetailPage As String
        Dim strOptionLink As String
        Dim strCateSearch As String
        Dim strRelated As String
        Dim strLinkTitle As String
        Dim strTouList As String
        Dim strTouListIndex As String
        Dim strImageIndex As String
        Dim strPicPath As String
        Dim SortOrder As String
        Dim strKeyImage As String
        Dim strTotal As String
        Dim strTitle As String
        Dim strSubTemp As String
        Dim strPhLink As String
        Dim strPlace As String
        Dim strUridomeList As String
        Dim strUridomeItem As String
        Dim strValueItem As String
        Dim drWork As DataRow

        ' Every text that is later concatenated or passed to Replace starts empty. A 種別 that no
        ' Select branch matches therefore leaves the related pieces blank.
        Dim strGoTopImg As String = String.Empty
        strTotal = String.Empty
        strTitle = String.Empty
        strTouRanking = String.Empty
        strSoukoSpecification = String.Empty
        strType = String.Empty
        strGoogleMap = String.Empty
        strLinkTag = String.Empty
        Dim strUridomeTemplate As String = String.Empty
        strUridomeList = String.Empty
        BukkenSortItem = String.Empty
        SortOrder = String.Empty
        Dim strValueTemplate As String = String.Empty
        strTouList = String.Empty
        strTouListIndex = String.Empty
        strKeyWords = String.Empty
        strCateSearch = String.Empty
        strTemplate = String.Empty
        strRelated = String.Empty
        strImageIndex = String.Empty
        strKeyImage = String.Empty

        ' Chooses the HpColor entry: index 0 for 種別 0 to 2 and index 1 for 3 and 4. intIndex is
        ' reused as a loop counter below, which is harmless because Bm is fetched first.
        If CInt(dr.Item("種別")) < 3 Then
            intIndex = 0
        Else
            intIndex = 1
        End If

        Dim Bm As HP_CATEGORY_COLOR_CLASS = HpColor(intIndex)

        ' Rows are grouped as (0, 3), (1, 4) and 2. Inside a group only the main template differs;
        ' the link texts, sort settings and intIncludeUridome come from the _kz, _mi or _t members
        ' of Bm. For the breadcrumb, strGoTopImg, strTitle and strTotal hold the top link's text,
        ' target and address. strTouRanking, strType and strSoukoSpecification hold the listing
        ' link's text, target and address.
        Select Case CLng(dr.Item("種別"))
            Case 0, 3
                If CLng(dr.Item("種別")) = 0 Then
                    strTemplate = m_TemplateTou_TK
                Else
                    strTemplate = m_TemplateTou_TZ
                End If
                strGoTopImg = Bm.strGoTopTouTitle_kz
                strTitle = Bm.strGoTopTouTarget_kz
                strTotal = Bm.strGoTopTouFileName_kz

                strTouRanking = Bm.strTouIchiranTitle_kz
                strType = Bm.strTouIchiranTarget_kz
                strSoukoSpecification = Bm.strTouIchiranFileName_kz

                BukkenSortItem = Bm.strTouBukkenSortItem_kz
                SortOrder = Bm.strTouBukkenSortOrder_kz
                intIncludeUridome = Bm.intIncludeUridome_kz

            Case 1, 4
                If CLng(dr.Item("種別")) = 1 Then
                    strTemplate = m_TemplateTou_TM
                Else
                    strTemplate = m_TemplateTou_TI
                End If

                strGoTopImg = Bm.strGoTopTouTitle_mi
                strTitle = Bm.strGoTopTouTarget_mi
                strTotal = Bm.strGoTopTouFileName_mi
                strTouRanking = Bm.strTouIchiranTitle_mi
                strType = Bm.strTouIchiranTarget_mi
                strSoukoSpecification = Bm.strTouIchiranFileName_mi

                BukkenSortItem = Bm.strTouBukkenSortItem_mi
                SortOrder = Bm.strTouBukkenSortOrder_mi
                intIncludeUridome = Bm.intIncludeUridome_mi

            Case 2
                strTemplate = m_TemplateTou_TT
                strGoTopImg = Bm.strGoTopTouTitle_t
                strTitle = Bm.strGoTopTouTarget_t
                strTotal = Bm.strGoTopTouFileName_t
                strTouRanking = Bm.strTouIchiranTitle_t
                strType = Bm.strTouIchiranTarget_t
                strSoukoSpecification = Bm.strTouIchiranFileName_t

                BukkenSortItem = Bm.strTouBukkenSortItem_t
                SortOrder = Bm.strTouBukkenSortOrder_t
                intIncludeUridome = Bm.intIncludeUridome_t

        End Select

        'ORDER BY項目を生成
        strSubTemp = ""
        ' Builds the DataTable sort expression, giving every item the same direction. Example: if
        ' SortItemsSplit returns 価格 and 物件番号 and SortOrder is "DESC", strSubTemp becomes "価格
        ' DESC,物件番号 DESC".
        arOrderItems1 = SortItemsSplit(BukkenSortItem, "価格,物件番号")
        For intIndex = 0 To UBound(arOrderItems1)
            strSubTemp = strSubTemp & If(strSubTemp <> "", ",", "") & arOrderItems1(intIndex) & " " & SortOrder
        Next

        'Sql生成
        If gHp.intKaiinAdd = 1 Then
            strSQL = "棟番号=" & CInt(dr.Item("棟番号")) & " AND (公開オプション = 0 OR 公開オプション = 2)"
        Else
            strSQL = "棟番号=" & CInt(dr.Item("棟番号")) & " AND 公開オプション = 0"
        End If

        drDetail = DtTouBukken.Select(strSQL, strSubTemp)

        ' Example: for 棟番号 12 the page is written to AppPath\B_Html\g\syousai\12dat.html. The
        ' relative image and detail links built below assume this folder.
        strPath = VBAddBackslash(AppPath) & "B_Html\g\syousai\" & dr.Item("棟番号").ToString & "dat.html"

        'KeyWordsを作成
        If dr.Item("棟物件名").ToString <> String.Empty Then
            strKeyWords = strKeyWords & If(strKeyWords = "", "", ",") & dr.Item("棟物件名").ToString
        End If
        ' This range check keeps strSyubetuM from being indexed with a 種別 outside 0 to 4.
        If Val(dr.Item("種別")) >= 0 And Val(dr.Item("種別")) <= 4 Then
            strKeyWords = strKeyWords & If(strKeyWords = "", "", ",") & strSyubetuM(CInt(dr.Item("種別")))
        End If
        strKeyWords &= If(dr.Item("沿線").ToString = "", "", If(strKeyWords = "", "", ",") & dr.Item("沿線").ToString)
        If dr.Item("沿線").ToString <> dr.Item("駅名").ToString Then
            strKeyWords &= If(dr.Item("駅名").ToString = "", "", If(strKeyWords = "", "", ",") & dr.Item("駅名").ToString)
        End If

        strKeyWords &= If(dr.Item("住所1").ToString = "", "", If(strKeyWords = "", "", ",") & dr.Item("住所1").ToString)
        ' A 種別 in 0 to 4 always contributes a word, so this tail is skipped only when every
        ' earlier part was empty.
        strKeyWords &= If(strKeyWords = "", "", ",不動産" & If(m_Custom = 0, ",売買", ""))

        ' Place text used in the description and the title: 沿線, followed by 駅名 when the two
        ' differ. Examples: X線 and Y駅 give "X線 Y駅"; Y駅 twice gives "Y駅". Both empty gives "",
        ' which drops the の and 周辺の phrases below.
        strPlace = Trim(dr.Item("沿線").ToString & If(dr.Item("沿線").ToString <> dr.Item("駅名").ToString, " " & dr.Item("駅名").ToString, ""))

        strDescription = strPlace
        strDescription = strDescription & If(strPlace = "", "", "の") & If(m_Custom = 0, "売買", "") & "物件情報をご紹介。"
        strDescription = strDescription & If(strPlace = "", "", strPlace & "周辺の") & "不動産物件情報は" & gHp.strCompany & "にお任せ下さい。"

        ' Example: 種別 1 with an empty strTouHeadExt gives <img
        ' src="../../option/k_touheader.gif">. 種別 3 with ".png" gives j_touheader.png.
        strTouTitle = "<img src=""../../option/" & If(Val(dr.Item("種別")) < 3, "k_", "j_") & PIC_TOU_HEADER & If(Bm.strTouHeadExt = "", ".gif", Bm.strTouHeadExt) & """>"

        strTemplate = strTemplate.Replace("[[ %詳細ページタイトル% ]]", strTouTitle)
        strTemplate = strTemplate.Replace("[[ %KeyWords% ]]", strKeyWords)
        strTemplate = strTemplate.Replace("[[ %Description% ]]", strDescription)
        ' The tracking snippet is inserted exactly as stored. An empty setting simply clears the
        ' placeholder.
        strTemplate = strTemplate.Replace("[[ %GoogleAnalytics% ]]", If(gHp.strGoogleAnalyticsTracking <> "", gHp.strGoogleAnalyticsTracking, ""))

        ' Replace("g\", "\", "/") always evaluates to "g/". The link is therefore the ConfirmSlash
        ' form of gHp.strSyousai plus g/syousaiph/<棟番号>dat.html, which is the file WriteDetailPh
        ' writes.
        strPhLink = ConfirmSlash(gHp.strSyousai) & Replace("g\", "\", "/") & "syousaiph/" & dr.Item("棟番号").ToString & "dat.html"
        strTemplate = strTemplate.Replace("[[ %棟詳細スマートフォンリンク% ]]", strPhLink)

        ' The listing is assembled only when matching DtTouBukken rows exist. The div and table
        ' tags opened here are closed after the row loop. The header, row and 物件分類 3 templates are
        ' chosen together by 種別.
        If drDetail.Length > 0 Then
            strTouList = "<div id=""otherarticle-box"">" & vbCrLf
            strTouList &= "      <div class=""otherarticle-block"">" & vbCrLf
            strTouList &= "              <table cellpadding=""5"" cellspacing=""0"" class=""otherarticle-table"" style=""width: 100%;"">" & vbCrLf

            Select Case CLng(dr.Item("種別"))
                Case 0
                    strTouList &= m_ListItemTemplate_TK
                    strValueTemplate = m_ListValueTemplate_TK
                    strUridomeTemplate = m_UridomeTemplate_TK
                Case 1
                    strTouList &= m_ListItemTemplate_TM
                    strValueTemplate = m_ListValueTemplate_TM
                    strUridomeTemplate = m_UridomeTemplate_TM
                Case 2
                    strTouList &= m_ListItemTemplate_TT
                    strValueTemplate = m_ListValueTemplate_TT
                    strUridomeTemplate = m_UridomeTemplate_TT
                Case 3
                    strTouList &= m_ListItemTemplate_TZ
                    strValueTemplate = m_ListValueTemplate_TZ
                    strUridomeTemplate = m_UridomeTemplate_TZ
                Case 4
                    strTouList &= m_ListItemTemplate_TI
                    strValueTemplate = m_ListValueTemplate_TI
                    strUridomeTemplate = m_UridomeTemplate_TI
            End Select

            ' Rows are handled in the sort order built above. intOutputFlag records what the
            ' listing holds: 1 once a normal row or an included 物件分類 3 row is added, 2 when only
            ' excluded 物件分類 3 rows were seen, and 0 with no rows. Only a value of 1 lets the
            ' listing into the page.
            For Each drWork In drDetail
                ' 物件分類 3 rows use their own template and collect in strUridomeList, which is
                ' appended after all other rows. When intIncludeUridome is 0 they are dropped, and
                ' the ElseIf stops an earlier 1 from being lowered to 2.
                If CInt(drWork.Item("物件分類")) = 3 Then
                    If intIncludeUridome Then
                        strUridomeItem = strUridomeTemplate
                        ' Each placeholder found in the template, such as [[ %価格% ]], is stripped
                        ' to its key (価格) and replaced everywhere in the item with
                        ' FixedKey.FuncIndicate for this row.
                        arr = GetFixedKeyFromText(strUridomeItem)
                        If SafeArrayGetDim(arr) > 0 Then
                            For intKeyIndex = 0 To UBound(arr)
                                strKey = arr(intKeyIndex)
                                strKey = strKey.Replace("[[ %", "")
                                strKey = strKey.Replace("% ]]", "")
                                strUridomeItem = strUridomeItem.Replace(arr(intKeyIndex), FixedKey.FuncIndicate(drWork, strKey, False, "", False, 0))
                            Next
                        End If
                        strUridomeList &= strUridomeItem
                        intOutputFlag = 1
                    ElseIf intOutputFlag <> 1 Then
                        intOutputFlag = 2
                    End If
                Else
                    intOutputFlag = 1
                    ' Rows other than 物件分類 3 start from a fresh copy of the value template. Their
                    ' placeholders are resolved one key at a time in the order GetFixedKeyFromText
                    ' returns them.
                    strValueItem = strValueTemplate
                    arr = GetFixedKeyFromText(strValueItem)
                    For intKeyIndex = 0 To UBound(arr)
                        strKey = arr(intKeyIndex)
                        strKey = strKey.Replace("[[ %", "")
                        strKey = strKey.Replace("% ]]", "")

                        ' The detail-link key becomes markup that depends on 公開オプション and 物件分類.
                        ' Example: 物件番号 345 with 公開オプション 2 gives
                        ' ../../kaiin/syousai/<DetailPageFolder(345)>/345dat.html; 公開オプション 0 gives
                        ' the same address without kaiin/.
                        If strKey = "物件詳細リンク" Then
                            strDetailPage = "../../" & If(CInt(drWork.Item("公開オプション")) = 2, "kaiin/", "") & "syousai/" & DetailPageFolder(CLng(drWork.Item("物件番号"))) & "/" & CStr(drWork.Item("物件番号")) & "dat.html"

                            ' Public rows: 物件分類 0 links through descript.gif, and 1 links through
                            ' the toushoudan image with the configured extension. 物件分類 2 shows the
                            ' touseiyaku image with no link and 御成約頂きました。 as its alt text.
                            If CInt(drWork.Item("公開オプション")) = 0 Then
                                strOptionLink = GetOptionItemlink(False, CInt(drWork.Item("種別")))
                                If CInt(drWork.Item("物件分類")) < 2 Then
                                    ' With intBCodeMode 0, the link title shows B, the 種別 symbol
                                    ' and 物件番号 run through GetBukkenNoAdd. Otherwise it shows the
                                    ' 物件コード. Both end with の詳細ページへ.
                                    strLinkTitle = If(gHp.intBCodeMode = 0, "物件番号：" & GetBukkenNoAdd("B" & SyubetuSymbolGet(CLng(drWork.Item("種別"))) & drWork.Item("物件番号").ToString), "物件コード:" & drWork.Item("物件コード").ToString) & "の詳細ページへ"
                                Else
                                    strLinkTitle = "御成約頂きました。"
                                End If

                                If CInt(drWork.Item("物件分類")) = 0 Then
                                    strLinkTag = "<a href=""" & strDetailPage & """ target=""_blank"" title=""" & strLinkTitle & """><img src=""../../option/descript.gif""></a>" & vbCrLf
                                ElseIf CInt(drWork.Item("物件分類")) = 1 Then
                                    strLinkTag = "<a href=""" & strDetailPage & """ target=""_blank"" title=""" & strLinkTitle & """><img src=""../../option/" & strOptionLink & "toushoudan" & Bm.strTouShoudanExt & """></a>" & vbCrLf
                                ElseIf CInt(drWork.Item("物件分類")) = 2 Then
                                    strLinkTag = "<img src=""../../option/" & strOptionLink & "touseiyaku" & Bm.strTouSeiyakuExt & """ alt = """ & strLinkTitle & """ >" & vbCrLf
                                End If
                            Else
                                ' Member-only rows get the same three variants, each followed by
                                ' lock.gif and the member-only notice. Here 物件番号 goes through CInt
                                ' before it is joined into the number.
                                strOptionLink = GetOptionItemlink(False, CInt(drWork.Item("種別")))
                                If CInt(drWork.Item("物件分類")) < 2 Then
                                    strLinkTitle = If(gHp.intBCodeMode = 0, "物件番号：" & GetBukkenNoAdd("B" & SyubetuSymbolGet(CInt(drWork.Item("種別"))) & CInt(drWork.Item("物件番号"))), "物件コード:" & drWork.Item("物件コード").ToString) & "の詳細ページへ"
                                Else
                                    strLinkTitle = "御成約頂きました。"
                                End If

                                If CInt(drWork.Item("物件分類")) = 0 Then
                                    strLinkTag = "<a href=""" & strDetailPage & """ target=""_blank"" title=""" & strLinkTitle & """><img src=""../../option/descript.gif""></a><br><img src=""../../option/lock.gif"" alt=""会員専用物件"" title=""この物件は会員様専用です。"">" & vbCrLf
                                ElseIf CInt(drWork.Item("物件分類")) = 1 Then
                                    strLinkTag = "<a href=""" & strDetailPage & """ target=""_blank"" title=""" & strLinkTitle & """><img src=""../../option/" & strOptionLink & "toushoudan" & Bm.strTouShoudanExt & """></a><br><img src=""../../option/lock.gif"" alt=""会員専用物件"" title=""この物件は会員様専用です。"">" & vbCrLf
                                ElseIf CInt(drWork.Item("物件分類")) = 2 Then
                                    strLinkTag = "<img src=""../../option/" & strOptionLink & "touseiyaku" & Bm.strTouSeiyakuExt & """ alt = """ & strLinkTitle & """><br><img src=""../../option/lock.gif"" alt=""会員専用物件"" title=""この物件は会員様専用です。"">" & vbCrLf
                                End If
                            End If
                            strValueItem = strValueItem.Replace(arr(intKeyIndex), strLinkTag)

                        ElseIf CInt(drWork.Item("公開オプション")) = 0 Then
                            For Each drColumn In drWork.Table.Columns
                                If strKey = drColumn.ColumnName _
                                OrElse strKey = gHp.strTrainNm _
                                OrElse strKey = gHp.strTrainNm & "2" _
                                OrElse strKey = gHp.strTrainNm & "3" _
                                OrElse strKey = gHp.strStationNm _
                                OrElse strKey = gHp.strStationNm & "2" _
                                OrElse strKey = gHp.strStationNm & "3" _
                                OrElse strKey = "階／階建" _
                                OrElse strKey = "バス停最寄施設" _
                                OrElse strKey = "交通" _
                                OrElse strKey = "交通(距離)" _
                                Or strKey = "価格履歴" _
                                OrElse strKey = "学区" _
                                OrElse strKey = "接道(全て)" _
                                OrElse strKey = "接道1" _
                                OrElse strKey = "接道2" _
                                OrElse strKey = "接道3" _
                                OrElse strKey = "接道4" _
                                OrElse strKey = "諸費用(全て)" _
                                OrElse strKey = "諸費用1" _
                                OrElse strKey = "諸費用2" _
                                OrElse strKey = "諸費用3" _
                                OrElse strKey = "諸費用4" _
                                OrElse strKey = "借地期間" _
                                OrElse strKey = "借地期限" _
                                OrElse strKey = "利回り" _
                                OrElse strKey = "経路" _
                                OrElse strKey = "経路(距離)" _
                                Or strKey = "土地面積(坪)" _
                                OrElse strKey = "土地面積㎡(坪)" _
                                OrElse strKey = "建物面積(坪)" _
                                OrElse strKey = "建物面積㎡(坪)" _
                                OrElse strKey = "私道面積(坪)" _
                                OrElse strKey = "私道面積㎡(坪)" _
                                OrElse strKey = "バルコニ面積(坪)" _
                                OrElse strKey = "バルコニ面積㎡(坪)" _
                                OrElse strKey = "築年数" _
                                OrElse strKey = "和暦築年月(築年数)" _
                                OrElse strKey = "西暦築年月(築年数)" _
                                OrElse strKey = "小学校区(時間)" _
                                OrElse strKey = "中学校区(時間)" _
                                OrElse strKey = "学区(時間)" _
                                OrElse strKey = "フリーテキスト" _
                                OrElse strKey = "セットバック" _
                                OrElse strKey = "徒歩_停歩" _
                                OrElse strKey = "セットバック面積(坪)" _
                                OrElse strKey = "セットバック面積㎡(坪)" Then
                                    strValueItem = strValueItem.Replace(arr(intKeyIndex), FixedKey.FuncIndicate(drWork, strKey, False, "", False, 0))
                                    Exit For
                                End If
                            Next
                        ElseIf strKey = "物件番号" OrElse strKey = "物件コード" Then
                            strValueItem = strValueItem.Replace(arr(intKeyIndex), FixedKey.FuncIndicate(drWork, strKey, False, "", False, 0))
                        Else
                            strValueItem = strValueItem.Replace(arr(intKeyIndex), "&nbsp;")
                        End If

                        ' The map block is decided once per page. Public rows set a stub script
                        ' with empty initialize and GUnload functions until a public row with 緯度
                        ' and 経度 qualifies, which requires maps enabled and gHp.intShowDetailsMap
                        ' above 0. That row's map replaces the stub, and blnGoogleMap keeps it.
                        ' The street-view and route settings pick one of four builders; intMapNo
                        ' is never assigned, so it passes 0.
                        If CInt(drWork.Item("公開オプション")) = 0 AndAlso Not blnGoogleMap Then
                            strGoogleMap = ""
                            strGoogleMap = "        <script type=""text/javascript"">" & vbCrLf & _
                                           "        //<![CDATA[" & vbCrLf & _
                                           "        function initialize() { }" & vbCrLf & _
                                           "        function GUnload() { }" & vbCrLf & _
                                           "        //]]>" & vbCrLf & _
                                           "        </script>"
                            If m_GoogleMapType >= 1 AndAlso gHp.intShowDetailsMap > 0 AndAlso drWork.Item("緯度").ToString <> "" AndAlso drWork.Item("経度").ToString <> "" Then
                                If gHp.intShowStreetView > 0 Then
                                    If gHp.intShowRoute > 0 Then
                                        strGoogleMap = MakeSsiGoogleMapV3SVRT(drWork, intMapNo, False, True)
                                    Else
                                        strGoogleMap = MakeSsiGoogleMapV3SV(drWork, intMapNo, False, True)
                                    End If
                                ElseIf gHp.intShowRoute > 0 Then
                                    strGoogleMap = MakeSsiGoogleMapV3RT(drWork, intMapNo, False, True)
                                Else
                                    strGoogleMap = MakeSsiGoogleMapV3(drWork, intMapNo, False, True)
                                End If
                                blnGoogleMap = True
                            End If
                        End If
                    Next
                    ' Placeholders still left in the row go to FixedKey.ReplaceKey together with
                    ' the row's 物件番号, and then the row is appended.
                    strValueItem = FixedKey.ReplaceKey(strValueItem, False, drWork.Item("物件番号").ToString)
                    strTouList &= strValueItem
                End If
            Next

            ' Included 物件分類 3 rows always come after all other rows, whatever sort order was
            ' configured.
            If intIncludeUridome Then
                strTouList &= strUridomeList
            End If
            strTouList &= "        </table>" & vbCrLf
            strTouList &= "      </div></div>" & vbCrLf
        End If

        ' Example: a listing with only 物件分類 3 rows while intIncludeUridome is 0 gives flag 2. Both
        ' placeholders are then emptied, even though the table tags were built.
        If intOutputFlag = 1 Then
            If strTouList <> "" Then
                strTouListIndex = "<div class=""headline-out""><h2 class=""headline-in"">物件詳細ページ</h2></div>"
            End If
            strTemplate = strTemplate.Replace("[[ %棟物件一覧インデックス% ]]", strTouListIndex)
            strTemplate = strTemplate.Replace("[[ %棟物件一覧% ]]", strTouList)
        Else
            strTemplate = strTemplate.Replace("[[ %棟物件一覧インデックス% ]]", "")
            strTemplate = strTemplate.Replace("[[ %棟物件一覧% ]]", "")
        End If

        ' Any earlier page for this 棟番号 is removed first; FileWrite at the end creates the new
        ' file.
        If File.Exists(strPath) Then
            File.Delete(strPath)
        End If

        ' With no fixed next-update date, the page loads koushinyotei.js. When UpDateDay is set,
        ' the placeholder is just cleared.
        If UpDateDay = "" Then
            strWork = "<script type=""text/javascript"" src=""../../option/koushinyotei.js""></script>"
            strTemplate = strTemplate.Replace("[[ %次回更新予定日javafile% ]]", strWork)
        Else
            strTemplate = strTemplate.Replace("[[ %次回更新予定日javafile% ]]", "")
        End If

        ' gHp.intUTM equal to 1 inserts a script tag for /__utm.js. Any other value clears the
        ' placeholder.
        If gHp.intUTM = 1 Then
            strWork = "<script src=""/__utm.js"" type=""text/javascript""></script>"
            strTemplate = strTemplate.Replace("[[ %CanonetUTM% ]]", strWork)
        Else
            strTemplate = strTemplate.Replace("[[ %CanonetUTM% ]]", "")
        End If

        ' Title example: m_Custom 0, empty 棟物件名, intTCodeMode 0, 棟番号 12 and place "X線 Y駅" give
        ' "売買|<種別 text> No.12 X線 Y駅|<company>". A non-empty 棟物件名 replaces the 種別 and number part.
        ' An intTCodeMode other than 0 shows 棟コード instead of the number.
        strTemplate = strTemplate.Replace("[[ %Title% ]]", If(m_Custom = 0, "売買|", "") & If(dr.Item("棟物件名").ToString <> "", dr.Item("棟物件名").ToString, strSyubetuM(CInt(dr.Item("種別"))) & If(gHp.intTCodeMode = 0, " No." & dr.Item("棟番号").ToString, " 棟コード." & dr.Item("棟コード").ToString)) & " " & If(strPlace <> "", strPlace & "|", "") & gHp.strCompany)

        strWork = UpDateNoWrite()
        strTemplate = strTemplate.Replace("[[ %更新日% ]]", strWork)

        ' The inquiry id is B, the 種別 symbol, Tou, then 棟番号, or 棟コード only when intTCodeMode and
        ' intToiawaseNo are both nonzero. The first Replace stops after one match and fills the
        ' first placeholder with the False variant of ToiawasePHPForm; the second fills any others
        ' with the True variant. Without the form setting, ToiawaseNormalTemplate fills them all.
        If gHp.intToiawaseFrom = 1 Then
            If gHp.intTCodeMode = 0 Then
                strToiawaseNo = "B" & SyubetuSymbolGet(CLng(dr.Item("種別"))) & "Tou" & dr.Item("棟番号").ToString
            ElseIf gHp.intToiawaseNo = 0 Then
                strToiawaseNo = "B" & SyubetuSymbolGet(CLng(dr.Item("種別"))) & "Tou" & dr.Item("棟番号").ToString
            Else
                strToiawaseNo = "B" & SyubetuSymbolGet(CLng(dr.Item("種別"))) & "Tou" & dr.Item("棟コード").ToString
            End If
            strTemplate = Replace(strTemplate, "[[ %問い合わせ% ]]", ToiawasePHPForm(strToiawaseNo, Bm.strInquiryTitle, False), 1, 1)
            strTemplate = Replace(strTemplate, "[[ %問い合わせ% ]]", ToiawasePHPForm(strToiawaseNo, Bm.strInquiryTitle, True))
        Else
            strTemplate = Replace(strTemplate, "[[ %問い合わせ% ]]", ToiawaseNormalTemplate())
        End If

        ' The breadcrumb ends with the 棟物件名, or, when it is empty, with the 種別 text plus the
        ' number or code. Its two link placeholders are filled just below.
        strBreadcrumbBuilder = "    <div id=""breadcrumb"">[[ %トップページリンク% ]][[ %棟一覧リンク% ]]" & If(dr.Item("棟物件名").ToString <> "", dr.Item("棟物件名").ToString, strSyubetuM(CInt(dr.Item("種別"))) & If(gHp.intTCodeMode = 0, " No." & dr.Item("棟番号").ToString, " 棟コード." & dr.Item("棟コード").ToString))

        ' An address that ConfirmAbsolutePath rejects is lifted two levels from the syousai
        ' folder; for example "index.html" becomes "../../index.html". Accepted addresses are used
        ' unchanged. The listing link on the next lines is always used exactly as configured.
        If Not ConfirmAbsolutePath(strTotal) Then
            strWork = "../../" & strTotal
        Else
            strWork = strTotal
        End If

        strBreadcrumbBuilder = strBreadcrumbBuilder.Replace("[[ %トップページリンク% ]]", "<a href=""" & strWork & """ title=""" & strGoTopImg & """ target=""" & strTitle & """>" & strGoTopImg & "</a>&nbsp;&gt;&nbsp;")
        strBreadcrumbBuilder = strBreadcrumbBuilder.Replace("[[ %棟一覧リンク% ]]", "<a href=""" & strSoukoSpecification & """ title=""" & strTouRanking & """ target=""" & strType & """>" & strTouRanking & "</a>&nbsp;&gt;&nbsp;")
        strTemplate = strTemplate.Replace("[[ %ページ履歴リンク% ]]", strBreadcrumbBuilder)

        ' The subject is one of two fixed percent-encoded strings, chosen by intTCodeMode. The
        ' inquiry number follows the same B, 種別 symbol, Tou and number-or-code pattern, run
        ' through EncodeFullsizeString.
        strTemplate = strTemplate.Replace("[[ %問合せ件名% ]]", If(gHp.intTCodeMode = 0, "%93%8f%94%d4%8d%86 ", "%93%8f%83R%81%5b%83h"))
        strTemplate = strTemplate.Replace("[[ %問合せ物件番号% ]]", EncodeFullsizeString("B" & SyubetuSymbolGet(CInt(dr.Item("種別"))) & If(gHp.intTCodeMode = 0, "Tou" & dr.Item("棟番号").ToString, "Tou" & dr.Item("棟コード").ToString)))
        ' strGoogleMap stays empty unless the listing loop reached a public row.
        strTemplate = strTemplate.Replace("[[ %GoogleMap% ]]", strGoogleMap)

        strMainImage = ""
        strMainImageFull = ""
        strImageHeight = ""
        strImageWidth = ""
        strOtherImage = ""
        strRootPath = "../"

        '写真出力
        ReDim Picture(0)
        ' Photo slots 4 to 8 pair with the flags 写真1 to 写真5, and a slot is added only when its
        ' flag is set and the file exists. Example: 棟番号 12 with 写真1 gives ../4/12p4.jpg and
        ' AppPath\B_Html\g\4\12p4.jpg. Both name one file, seen from the syousai folder and from
        ' disk. Because And evaluates both sides, ImageFileCheck runs even when the flag is False.
        For intPicIndex = 4 To 8
            Select Case intPicIndex
                Case 4
                    If CBool(dr.Item("写真1")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                        ReDim Preserve Picture(UBound(Picture) + 1)
                        With Picture(UBound(Picture))
                            .RelativePath = strRootPath & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                        End With
                        Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                    End If
                Case 5
                    If CBool(dr.Item("写真2")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                        ReDim Preserve Picture(UBound(Picture) + 1)
                        With Picture(UBound(Picture))
                            .RelativePath = strRootPath & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                        End With
                        Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                    End If
                Case 6
                    If CBool(dr.Item("写真3")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                        ReDim Preserve Picture(UBound(Picture) + 1)
                        With Picture(UBound(Picture))
                            .RelativePath = strRootPath & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                        End With
                        Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                    End If
                Case 7
                    If CBool(dr.Item("写真4")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                        ReDim Preserve Picture(UBound(Picture) + 1)
                        With Picture(UBound(Picture))
                            .RelativePath = strRootPath & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                        End With
                        Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                    End If
                Case 8
                    If CBool(dr.Item("写真5")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                        ReDim Preserve Picture(UBound(Picture) + 1)
                        With Picture(UBound(Picture))
                            .RelativePath = strRootPath & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                        End With
                        Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                    End If
            End Select
        Next intPicIndex

        ' The first usable photo becomes the main image, sized by GetPicHeightWidthFromRatio with
        ' 255 and 316. lngOne is used as the height and lngTmp as the width. The remaining photos
        ' become thumbnails sized with 148 and 180, in a lightbox group keyed by 棟番号. Example:
        ' photos in slots 4 and 6 make 12p4.jpg the main image and 12p6.jpg a thumbnail.
        If SafeArrayGetDim(Picture) Then
            For intPicIndex = 1 To UBound(Picture)
                If Not Picture(intPicIndex).FullPath = "" And Not Picture(intPicIndex).RelativePath = "" Then
                    If strMainImage = "" Then
                        strMainImage = Picture(intPicIndex).RelativePath
                        strMainImageFull = Picture(intPicIndex).FullPath
                        strPicPath = Picture(intPicIndex).FullPath
                        GetPicHeightWidthFromRatio(strPicPath, 255, 316, lngOne, lngTmp)
                        strKeyImage = "<p style=""width: " & lngTmp & "px;"">"
                        strKeyImage = strKeyImage & "<img src=""" & Picture(intPicIndex).RelativePath & """ height=""" & lngOne & """ width=""" & lngTmp & """ alt=""" & dr.Item("棟物件名").ToString & """ title=""" & dr.Item("棟物件名").ToString & """ ></p> "
                    Else
                        If strOtherImage = "" Then
                            strOtherImage = "<div class=""tou-otherimgblock"">   <ul class=""tou-otherimg"">"
                        End If
                        strPicPath = Picture(intPicIndex).FullPath
                        GetPicHeightWidthFromRatio(strPicPath, 148, 180, lngOne, lngTmp)
                        strOtherImage = strOtherImage & "            <li><a href=""" & Picture(intPicIndex).RelativePath & """ rel=""lightbox[" & dr.Item("棟番号").ToString & "]"" title="""" target=""_blank""><p><img src=""" & Picture(intPicIndex).RelativePath & """ height=""" & lngOne & """ width=""" & lngTmp & """alt=""写真"" title=""写真"" /></p></a></li>" & vbCrLf
                    End If
                End If
            Next
        End If

        strTemplate = strTemplate.Replace("[[ %画像1(棟)% ]]", strKeyImage)

        ' The list is closed and the 物件写真 heading added only when at least one thumbnail exists,
        ' so a page with a single photo shows no extra photo section.
        If strOtherImage <> "" Then
            strOtherImage &= "</ul></div>"
            strImageIndex = "<div class=""headline-out""><h2 class=""headline-in"">物件写真</h2></div>"
        End If
        strTemplate = strTemplate.Replace("[[ %画像インデックス% ]]", strImageIndex)
        strTemplate = strTemplate.Replace("[[ %画像(棟)% ]]", strOtherImage)

        ' Each of the two related links is output only when both its title and its address are
        ' set. GetTarget turns the stored target number into the value of the target attribute.
        With Bm
            If Not .strLinkTitle1 = "" And Not .strLinkAddress1 = "" Then
                strRelated &= "        <dl>" & vbCrLf
                strRelated = strRelated & "          <dt><a href=""" & .strLinkAddress1 & """ target=""" & GetTarget(.intLinkTarget1) & """ title=""" & .strLinkTitle1 & """>" & .strLinkTitle1 & "</a><br>" & vbCrLf
                strRelated = strRelated & "          <dd>" & .strLinkComents1 & "</dd></dt>" & vbCrLf
                strRelated &= "        </dl>" & vbCrLf
            End If
            If Not .strLinkTitle2 = "" And Not .strLinkAddress2 = "" Then
                strRelated &= "        <dl>" & vbCrLf
                strRelated = strRelated & "          <dt><a href=""" & .strLinkAddress2 & """ target=""" & GetTarget(.intLinkTarget2) & """ title=""" & .strLinkTitle2 & """>" & .strLinkTitle2 & "</a><br>" & vbCrLf
                strRelated = strRelated & "          <dd>" & .strLinkComents2 & "</dd></dt>" & vbCrLf
                strRelated &= "        </dl>" & vbCrLf
            End If
        End With

        If strCateSearch <> "" Then
            strRelated &= "        <dl>" & vbCrLf
            strRelated &= "          <dt>&gt;&gt;カテゴリから検索</dt>" & vbCrLf
            strRelated = strRelated & "          <dd>" & strCateSearch & "</dd>" & vbCrLf
            strRelated &= "        </dl>" & vbCrLf
        End If

        ' The wrapping div is added only when some related block was built; otherwise the
        ' placeholder is replaced with an empty string.
        If strRelated <> "" Then
            strRelated = "      <div id=""other_search"">" & vbCrLf & strRelated & "      </div>"
        End If
        strTemplate = strTemplate.Replace("[[ %関連リンク% ]]", strRelated)

        ' Company details are inserted after all page-specific placeholders are filled.
        ' CustomReplaceTou runs last, with the row and the connection, so it works on the finished
        ' text.
        strTemplate = ReplaceCompanyInfo(strTemplate)

        strTemplate = FixedKey.CustomReplaceTou(strTemplate, dr, Cn, 0)

        '出力実行
        FileWrite(strPath, strTemplate, System.Text.Encoding.GetEncoding("Shift_JIS"))

        Return strPath

    End Function

    ''' <summary>
    ''' 詳細Templateを読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadDetailTemplate()

        ' Twenty reads: four per 種别 (main, list header, list row, 物件分類 3 row), all from
        ' AppPath\B_Temp\TempTou. Each call overwrites the earlier values, so a run always uses
        ' the current files.
        m_TemplateTou_TK = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_TK)
        m_ListItemTemplate_TK = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_ITEM_TK)
        m_ListValueTemplate_TK = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_VLUE_TK)
        m_UridomeTemplate_TK = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_URIDOME_TK)

        m_TemplateTou_TM = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_TM)
        m_ListItemTemplate_TM = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_ITEM_TM)
        m_ListValueTemplate_TM = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_VLUE_TM)
        m_UridomeTemplate_TM = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_URIDOME_TM)

        m_TemplateTou_TT = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_TT)
        m_ListItemTemplate_TT = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_ITEM_TT)
        m_ListValueTemplate_TT = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_VLUE_TT)
        m_UridomeTemplate_TT = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_URIDOME_TT)

        m_TemplateTou_TI = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_TI)
        m_ListItemTemplate_TI = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_ITEM_TI)
        m_ListValueTemplate_TI = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_VLUE_TI)
        m_UridomeTemplate_TI = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_URIDOME_TI)

        m_TemplateTou_TZ = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_TZ)
        m_ListItemTemplate_TZ = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_ITEM_TZ)
        m_ListValueTemplate_TZ = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_VLUE_TZ)
        m_UridomeTemplate_TZ = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_URIDOME_TZ)

    End Sub

    ''' <summary>
    ''' Reports whether the photo file for a 棟番号 and a slot exists. GetImagePath never returns an
    ''' empty string, so the result comes from File.Exists. An empty path would fall through to the
    ''' default False.
    ''' </summary>
    Private Function ImageFileCheck(ByVal number As Long, ByVal Index As Long) As Boolean

        Dim strFileName As String

        strFileName = GetImagePath(number, Index)

        If Not strFileName = "" Then
            If File.Exists(strFileName) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Example: number 12 and Index 5 give AppPath\B_Html\g\5\12p5.jpg. Both writers pair this path
    ''' with a relative ../&lt;Index&gt;/ link to the same file.
    ''' </summary>
    Private Function GetImagePath(ByVal number As Long, ByVal Index As Long) As String

        GetImagePath = "B_Html\g\" & Index & "\"

        GetImagePath = VBAddBackslash(AppPath) & GetImagePath & number & "p" & Index & ".jpg"

    End Function


#Region "棟詳細画面"

    '------------------------------------------------------------------------------
    ' 機能      : 棟詳細メイン
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '------------------------------------------------------------------------------

    Private Sub MakeTouDetailPh()

        ' Phone pass. It uses the same row order, visibility switches, shared connection, per-row
        ' cancel check and error handling as MakeTouDetail. It needs no templates, because
        ' WriteDetailPh builds its markup in code.
        Dim Output As Boolean
        Dim Cn As OleDbConnection = Nothing

        Try

            Dim strDetailPath As String

            Dim DrTou As DataRow()
            Dim Dr As DataRow

            Dim blnDyn As Boolean

            '全物件削除公開
            m_Custom = gHp.intDeleteEditionName

            If File.Exists(VBAddBackslash(AppPath) & "dyn_srv.ini") Then
                blnDyn = True
            Else
                blnDyn = False
            End If
            ' Reads DtTou again in ascending 棟番号 order, so the phone pages come out in the same
            ' order as the desktop pages.
            DrTou = DtTou.Select(String.Empty, "棟番号 ASC")

            If DrTou.Length > 0 Then
                Cn = OpenDB(True)

                For Each Dr In DrTou
                    ' Like the desktop pass, this stops between rows once p_blnCancel is set,
                    ' whether the form or an earlier error set it.
                    If Not _Form1.p_blnCancel Then
                        Select Case CLng(Dr.Item("種別"))
                            Case 0, 1, 2
                                Select Case CLng(Dr.Item("種別"))
                                    Case 0
                                        Output = gHp.blnVisible_k
                                    Case 1
                                        Output = gHp.blnVisible_m
                                    Case 2
                                        Output = gHp.blnVisible_t
                                End Select
                                If Output Then strDetailPath = WriteDetailPh(Dr, Cn, blnDyn)
                            Case Else
                                Select Case CLng(Dr.Item("種別"))
                                    Case 3
                                        Output = gHp.blnVisible_z
                                    Case 4
                                        Output = gHp.blnVisible_i
                                End Select
                                If Output Then strDetailPath = WriteDetailPh(Dr, Cn, blnDyn)
                        End Select
                    End If
                Next
            End If

        Catch Ex As Exception

            ' Errors here are handled as in the desktop pass: the error is logged, stored in
            ' p_Exception, and p_blnCancel is set.
            cLogger.LogWrite("[MakeTouDetailPh]" & Ex.Message, cLogger.MessageType.Err, Ex)
            _Form1.p_Exception = Ex
            _Form1.p_blnCancel = True

        Finally

            ' The connection is closed only when the row loop opened it.
            If Not Cn Is Nothing Then
                CloseDB(Cn)
            End If

        End Try

    End Sub

    '------------------------------------------------------------------------------
    ' 機能      : 棟詳細ファイル書き込み
    ' 返り値    : strTouUrl - 棟詳細ページのURL
    ' 機能説明  : 
    ' 備考      : 
    '------------------------------------------------------------------------------

    Private Function WriteDetailPh(ByRef dr As DataRow, _
                                ByVal Cn As OleDbConnection, ByVal blnDyn As Boolean, Optional ByVal intkaiin As Integer = 0) As String
        ' Builds the phone page for one DtTou row with a StringBuilder. The page contains a head
        ' with title, keywords, description and a canonical link, then photos, a summary table,
        ' update dates, the listing and an inquiry button. CustomReplaceTou then fills the
        ' remaining placeholders. Filtering, sort order, keywords and place text follow the same
        ' rules as WriteDetail. Returns the desktop page's URL.
        Dim intIncludeUridome As Integer
        Dim lngOne As Long
        Dim lngTmp As Long
        Dim drColumn As DataColumn
        Dim drDetail() As DataRow
        Dim intPicIndex As Integer
        Dim intKeyIndex As Integer
        Dim arr() As String
        Dim intIndex As Integer         '   数値
        Dim FixedKey As New cFixedKey(False, True)
        Dim Picture() As STRUCT_PICTURE
        Dim arOrderItems1() As String
        Dim strToiawaseNo As String
        Dim strTouDate As String
        Dim strDescription As String
        Dim strKey As String
        Dim strTouUrl As String
        Dim strPath As String
        Dim strSQL As String
        Dim strHtml As String
        Dim BukkenSortItem As String = String.Empty
        Dim strTouItem As String
        Dim strKeyWords As String
        Dim strDetailPage As String
        Dim strTitle As String
        Dim strTouNextUpdate As String
        Dim SortOrder As String = String.Empty
        strKeyWords = String.Empty

        Dim sb As New System.Text.StringBuilder
        Dim sbUridome As New System.Text.StringBuilder
        ' A Japanese culture whose calendar is switched to JapaneseCalendar below, so that the gg
        ' format prints the era.
        Dim Ci As New System.Globalization.CultureInfo("ja-JP", True)

        If CInt(dr.Item("種別")) < 3 Then
            intIndex = 0
        Else
            intIndex = 1
        End If

        Dim strTouTime As String
        Dim strTitleName As String
        Dim strSubTemp As String
        Dim strPlace As String
        Dim strUridomeItem As String
        Dim Bm As HP_CATEGORY_COLOR_CLASS = HpColor(intIndex)
        Dim sdb As System.Text.StringBuilder
        Dim drWork As DataRow
        Dim strSubject As String
        Dim strKouseiSub As String

        ' Only the sort settings and intIncludeUridome are needed per group here, because the page
        ' layout does not depend on a template.
        Select Case CLng(dr.Item("種別"))
            Case 0, 3
                BukkenSortItem = Bm.strTouBukkenSortItem_kz
                SortOrder = Bm.strTouBukkenSortOrder_kz
                intIncludeUridome = Bm.intIncludeUridome_kz

            Case 1, 4
                BukkenSortItem = Bm.strTouBukkenSortItem_mi
                SortOrder = Bm.strTouBukkenSortOrder_mi
                intIncludeUridome = Bm.intIncludeUridome_mi

            Case 2
                BukkenSortItem = Bm.strTouBukkenSortItem_t
                SortOrder = Bm.strTouBukkenSortOrder_t
                intIncludeUridome = Bm.intIncludeUridome_t

        End Select

        'ORDER BY項目を生成
        strSubTemp = ""
        arOrderItems1 = SortItemsSplit(BukkenSortItem, "価格,物件番号")
        For intIndex = 0 To UBound(arOrderItems1)
            strSubTemp = strSubTemp & If(strSubTemp <> "", ",", "") & arOrderItems1(intIndex) & " " & SortOrder
        Next

        'Sql生成
        If gHp.intKaiinAdd = 1 Then
            strSQL = "棟番号=" & CInt(dr.Item("棟番号")) & " AND (公開オプション = 0 OR 公開オプション = 2)"
        Else
            strSQL = "棟番号=" & CInt(dr.Item("棟番号")) & " AND 公開オプション = 0"
        End If

        drDetail = DtTouBukken.Select(strSQL, strSubTemp)

        ' The canonical link points at the desktop page, for example the strSyousai base plus
        ' g/syousai/12dat.html. This URL is also the return value.
        strTouUrl = ConfirmSlash(gHp.strSyousai) & Replace("g\", "\", "/") & "syousai/" & dr.Item("棟番号").ToString & "dat.html"

        ' Example: 棟番号 12 gives AppPath\B_Html\g\syousaiph\12dat.html. This folder is why the
        ' photo links below start with ../.
        strPath = VBAddBackslash(AppPath) & "B_Html\g\syousaiph\" & dr.Item("棟番号").ToString & "dat.html"

        'KeyWordsを作成
        If dr.Item("棟物件名").ToString <> String.Empty Then
            strKeyWords = strKeyWords & If(strKeyWords = "", "", ",") & dr.Item("棟物件名").ToString
        End If
        If Val(dr.Item("種別")) >= 0 And Val(dr.Item("種別")) <= 4 Then
            strKeyWords = strKeyWords & If(strKeyWords = "", "", ",") & strSyubetuM(CInt(dr.Item("種別")))
        End If
        strKeyWords &= If(dr.Item("沿線").ToString = "", "", If(strKeyWords = "", "", ",") & dr.Item("沿線").ToString)
        If dr.Item("沿線").ToString <> dr.Item("駅名").ToString Then
            strKeyWords &= If(dr.Item("駅名").ToString = "", "", If(strKeyWords = "", "", ",") & dr.Item("駅名").ToString)
        End If

        strKeyWords &= If(dr.Item("住所1").ToString = "", "", If(strKeyWords = "", "", ",") & dr.Item("住所1").ToString)
        strKeyWords &= If(strKeyWords = "", "", ",不動産" & If(m_Custom = 0, ",売買", ""))

        strPlace = Trim(dr.Item("沿線").ToString & If(dr.Item("沿線").ToString <> dr.Item("駅名").ToString, " " & dr.Item("駅名").ToString, ""))

        strDescription = strPlace
        strDescription = strDescription & If(strPlace = "", "", "の") & If(m_Custom = 0, "売買", "") & "物件情報をご紹介。"
        strDescription = strDescription & If(strPlace = "", "", strPlace & "周辺の") & "不動産物件情報は" & gHp.strCompany & "にお任せ下さい。"

        ' Produces the same text that WriteDetail puts into [[ %Title% ]].
        strTitleName = If(m_Custom = 0, "売買|", "") & If(dr.Item("棟物件名").ToString <> "", dr.Item("棟物件名").ToString, strSyubetuM(CInt(dr.Item("種別"))) & If(gHp.intTCodeMode = 0, " No." & dr.Item("棟番号").ToString, " 棟コード." & dr.Item("棟コード").ToString)) & " " & If(strPlace <> "", strPlace & "|", "") & gHp.strCompany

        Ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        ' intDateAD 0 prints today's date with the era and era year through Ci; any other value
        ' uses the Gregorian year. The time is always HH時mm分. String.Format with a single argument
        ' returns that argument unchanged.
        If gHp.intDateAD = 0 Then
            strTouDate = String.Format(Date.Now.ToString("ggyy年M月d日", Ci))
        Else
            strTouDate = String.Format(Date.Now.ToString("yyyy年M月d日"))
        End If
        strTouTime = String.Format(Date.Now.ToString("HH時mm分"))

        ' With no fixed date, the next update shown is one day after now, in the same era or
        ' Gregorian style. Otherwise the stored UpDateDay text is printed as it is.
        If UpDateDay = "" Then
            If gHp.intDateAD = 0 Then
                strTouNextUpdate = String.Format(DateAdd("d", 1, Now()).ToString("ggyy年M月d日", Ci))
            Else
                strTouNextUpdate = String.Format(DateAdd("d", 1, Now()).ToString("yyyy年M月d日"))
            End If
        Else
            strTouNextUpdate = UpDateDay
        End If

        With sb

            .AppendLine("<!DOCTYPE html>")
            .AppendLine("<html lang=""ja"">")
            .AppendLine("<head>")
            .AppendLine("<meta charset=""Shift-JIS"">")
            .AppendLine("<title>" & strTitleName & "</title>")
            .AppendLine("<meta name=""keywords"" content=""" & strKeyWords & """/>")
            .AppendLine("<meta name=""description"" content=""" & strDescription & """/>")
            .AppendLine("<meta name=""viewport"" content=""width=device-width, initial-scale=1, maximum-scale=1, user-scalable=no"">")
            .AppendLine("<link rel=""canonical"" href=""" & strTouUrl & """/>")
            .AppendLine("<link href=""../css/common.css"" rel=""stylesheet"" type=""text/css"" media=""all"" charset=""Shift-JIS"" />")
            .AppendLine("<link href=""../css/tou_detail.css"" rel=""stylesheet"" type=""text/css"" media=""all"" charset=""Shift-JIS"" />")
            .AppendLine("</head>")
            .AppendLine("<body>")

            ' The heading uses only 棟物件名, so it is empty when that field is empty.
            .AppendLine("<h1 class=""header1"">" & dr.Item("棟物件名").ToString & "</h1>")

            '写真出力
            ReDim Picture(0)
            ' Uses the same slot and file-existence rules as WriteDetail. The ../ root matches the
            ' syousaiph folder.
            For intPicIndex = 4 To 8
                Select Case intPicIndex
                    Case 4
                        If CBool(dr.Item("写真1")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                            ReDim Preserve Picture(UBound(Picture) + 1)
                            With Picture(UBound(Picture))
                                .RelativePath = "../" & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                            End With
                            Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                        End If
                    Case 5
                        If CBool(dr.Item("写真2")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                            ReDim Preserve Picture(UBound(Picture) + 1)
                            With Picture(UBound(Picture))
                                .RelativePath = "../" & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                            End With
                            Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                        End If
                    Case 6
                        If CBool(dr.Item("写真3")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                            ReDim Preserve Picture(UBound(Picture) + 1)
                            With Picture(UBound(Picture))
                                .RelativePath = "../" & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                            End With
                            Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                        End If
                    Case 7
                        If CBool(dr.Item("写真4")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                            ReDim Preserve Picture(UBound(Picture) + 1)
                            With Picture(UBound(Picture))
                                .RelativePath = "../" & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                            End With
                            Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                        End If
                    Case 8
                        If CBool(dr.Item("写真5")) And ImageFileCheck(CLng(dr.Item("棟番号")), intPicIndex) Then
                            ReDim Preserve Picture(UBound(Picture) + 1)
                            With Picture(UBound(Picture))
                                .RelativePath = "../" & intPicIndex & "/" & CLng(dr.Item("棟番号")) & "p" & intPicIndex & ".jpg"
                            End With
                            Picture(UBound(Picture)).FullPath = GetImagePath(CLng(dr.Item("棟番号")), intPicIndex)
                        End If
                End Select
            Next intPicIndex

            ' The heading and images div are always written. Every photo gets the same size
            ' treatment with 280 and 240, and there is no separate main image. The loop starts at
            ' slot 1, so the unused slot 0 is never output.
            .AppendLine("<h3 class=""header3"">物件写真</h3>")
            .AppendLine("<div id=""images"">")

            If SafeArrayGetDim(Picture) Then

                .AppendLine("<ul>")

                For intPicIndex = 1 To UBound(Picture)

                    If Not Picture(intPicIndex).FullPath = "" And Not Picture(intPicIndex).RelativePath = "" Then
                        GetPicHeightWidthFromRatio(Picture(intPicIndex).FullPath, 280, 240, lngOne, lngTmp)
                        .AppendLine("<li><img src=""" & Picture(intPicIndex).RelativePath & """ height=""" & lngOne & """ width=""" & lngTmp & """ alt=""" & dr.Item("棟物件名").ToString & """ title=""" & dr.Item("棟物件名").ToString & """ ></li>")
                    End If
                Next

                .AppendLine("</ul>")
            End If

            .AppendLine("</div>")


            .AppendLine("<h3 class=""header3"">物件概要</h3>")
            .AppendLine("<div class=""contents"">")
            .AppendLine("  <table>")
            .AppendLine("          <tbody>")

            ' The summary rows contain placeholders such as [[ %住所1% ]]. Nothing here replaces
            ' them; the last pass over this page is CustomReplaceTou.
            strTouItem = GetTouItemPh(CInt(dr.Item("種別")))
            .AppendLine(strTouItem)

            .AppendLine("  </tbody></table>")

            .AppendLine("</div>")

            .AppendLine("<h3 class=""header3"">更新情報</h3>")
            .AppendLine("<div class=""contents"">")
            .AppendLine("  <table>")

            ' Update block: today's date and time, then the next update date computed above.
            .AppendLine("    <tbody><tr>")
            .AppendLine("      <td class=""items"">情報更新日</td>")
            .AppendLine("      <td class=""values"">" & strTouDate & " " & strTouTime & "</td>")

            .AppendLine("    </tr>")
            .AppendLine("    <tr>")
            .AppendLine("      <td class=""items"">次回更新予定日</td>")
            .AppendLine("      <td class=""values"">" & strTouNextUpdate & "</td>")

            .AppendLine("    </tr>")

            .AppendLine("  </tbody></table>")
            .AppendLine("</div>")

            ' sdb holds one row's box and is flushed into sb after each row. sbUridome collects
            ' the 物件分類 3 boxes and is appended after all other rows. Excluded 物件分類 3 rows hit
            ' Continue For before any flush, so they add nothing.
            If drDetail.Length > 0 Then
                sdb = New System.Text.StringBuilder

                .AppendLine("<h3 class=""header3"">物件詳細ページ</h3>")
                For Each drWork In drDetail

                    ' An included 物件分類 3 row gets a box labelled 公開終了 with no link. All of its
                    ' value placeholders become ---.
                    If intIncludeUridome <> 0 AndAlso CInt(drWork.Item("物件分類")) = 3 Then
                        sbUridome.AppendLine("<div class=""bukken_box"">")
                        sbUridome.AppendLine("      <table>")
                        sbUridome.AppendLine("        <tbody><tr>")
                        sbUridome.AppendLine("          <td class=""no_link_arrow"">")

                        sbUridome.AppendLine("            <dl>")
                        sbUridome.AppendLine("              <dt>")

                        sbUridome.AppendLine("<span class=""closebukken"">公開終了</span>")
                        sbUridome.AppendLine("              </dt>")

                        sbUridome.AppendLine("              <dt>")

                        strUridomeItem = GetBukkenItemPh(CInt(drWork.Item("種別")))

                        arr = GetFixedKeyFromText(strUridomeItem)

                        For intKeyIndex = 0 To UBound(arr)
                            strUridomeItem = strUridomeItem.Replace(arr(intKeyIndex), "---")
                        Next intKeyIndex


                        sbUridome.AppendLine(strUridomeItem)

                        sbUridome.AppendLine("            </dl>")

                        sbUridome.AppendLine("          </td>")
                        sbUridome.AppendLine("        </tr>")
                        sbUridome.AppendLine("      </tbody></table>")
                        sbUridome.AppendLine("  </div>")
                    Else

                        ' Public rows: 物件分類 0 and 1 link to ../../syousai/<folder>/<物件番号>dat.html,
                        ' while 2 gets no address. 1 and 2 add the 商談中 and 成約 badges. A number or
                        ' code line follows, chosen by intBCodeMode.
                        If CInt(drWork.Item("公開オプション")) = 0 Then
                            If CInt(drWork.Item("物件分類")) = 3 Then
                                Continue For
                            End If
                            sdb.AppendLine("<div class=""bukken_box"">")

                            If CInt(drWork.Item("物件分類")) < 2 Then
                                strTitle = If(gHp.intBCodeMode = 0, "物件番号：" & GetBukkenNoAdd("B" & SyubetuSymbolGet(CLng(drWork.Item("種別"))) & drWork.Item("物件番号").ToString), "物件コード:" & drWork.Item("物件コード").ToString) & "の詳細ページへ"
                                strDetailPage = "../../syousai/" & DetailPageFolder(CLng(drWork.Item("物件番号"))) & "/" & CStr(drWork.Item("物件番号")) & "dat.html"

                                sdb.AppendLine("    <a title=" & strTitle & " target=""_blank"" href=" & strDetailPage & ">")
                                sdb.AppendLine("      <table>")
                                sdb.AppendLine("        <tbody><tr>")
                                sdb.AppendLine("          <td class=""link_arrow"">")
                                sdb.AppendLine("            <dl>")
                            Else
                                strTitle = "御成約頂きました。"
                                sdb.AppendLine("    <a title=" & strTitle & ">")
                                sdb.AppendLine("      <table>")
                                sdb.AppendLine("        <tbody><tr>")
                                sdb.AppendLine("          <td class=""no_link_arrow"">")
                                sdb.AppendLine("            <dl>")
                            End If
                            If CInt(drWork.Item("物件分類")) = 1 Then
                                sdb.AppendLine("              <dt>")
                                sdb.AppendLine("<span class=""shoudanbukken"">商談中</span>")
                                sdb.AppendLine("              </dt>")
                            ElseIf CInt(drWork.Item("物件分類")) = 2 Then
                                sdb.AppendLine("              <dt>")
                                sdb.AppendLine("<span class=""seiyakubukken"">成約</span>")
                                sdb.AppendLine("              </dt>")
                            End If

                            If gHp.intBCodeMode = 0 Then
                                sdb.AppendLine("              <dt>")
                                sdb.AppendLine("                物件番号：" & GetBukkenNoAdd("B" & SyubetuSymbolGet(CLng(drWork.Item("種別"))) & drWork.Item("物件番号").ToString))
                                sdb.AppendLine("              </dt>")
                            Else
                                sdb.AppendLine("              <dt>")
                                sdb.AppendLine("                物件コード：" & drWork.Item("物件コード").ToString)
                                sdb.AppendLine("              </dt>")
                            End If

                            ' Values are filled by FuncIndicate using the same key list as
                            ' WriteDetail. The derived keys match on the first column, and keys
                            ' that match nothing stay in the text for CustomReplaceTou.
                            strUridomeItem = GetBukkenItemPh(CInt(drWork.Item("種別")))

                            arr = GetFixedKeyFromText(strUridomeItem)

                            For intKeyIndex = 0 To UBound(arr)

                                strKey = arr(intKeyIndex)
                                strKey = strKey.Replace("[[ %", "")
                                strKey = strKey.Replace("% ]]", "")

                                For Each drColumn In drWork.Table.Columns
                                    If strKey = drColumn.ColumnName _
                                    OrElse strKey = gHp.strTrainNm _
                                    OrElse strKey = gHp.strTrainNm & "2" _
                                    OrElse strKey = gHp.strTrainNm & "3" _
                                    OrElse strKey = gHp.strStationNm _
                                    OrElse strKey = gHp.strStationNm & "2" _
                                    OrElse strKey = gHp.strStationNm & "3" _
                                    OrElse strKey = "階／階建" _
                                    OrElse strKey = "バス停最寄施設" _
                                    OrElse strKey = "交通" _
                                    OrElse strKey = "交通(距離)" _
                                    Or strKey = "価格履歴" _
                                    OrElse strKey = "学区" _
                                    OrElse strKey = "接道(全て)" _
                                    OrElse strKey = "接道1" _
                                    OrElse strKey = "接道2" _
                                    OrElse strKey = "接道3" _
                                    OrElse strKey = "接道4" _
                                    OrElse strKey = "諸費用(全て)" _
                                    OrElse strKey = "諸費用1" _
                                    OrElse strKey = "諸費用2" _
                                    OrElse strKey = "諸費用3" _
                                    OrElse strKey = "諸費用4" _
                                    OrElse strKey = "借地期間" _
                                    OrElse strKey = "借地期限" _
                                    OrElse strKey = "利回り" _
                                    OrElse strKey = "経路" _
                                    OrElse strKey = "経路(距離)" _
                                    Or strKey = "土地面積(坪)" _
                                    OrElse strKey = "土地面積㎡(坪)" _
                                    OrElse strKey = "建物面積(坪)" _
                                    OrElse strKey = "建物面積㎡(坪)" _
                                    OrElse strKey = "私道面積(坪)" _
                                    OrElse strKey = "私道面積㎡(坪)" _
                                    OrElse strKey = "バルコニ面積(坪)" _
                                    OrElse strKey = "バルコニ面積㎡(坪)" _
                                    OrElse strKey = "築年数" _
                                    OrElse strKey = "和暦築年月(築年数)" _
                                    OrElse strKey = "西暦築年月(築年数)" _
                                    OrElse strKey = "小学校区(時間)" _
                                    OrElse strKey = "中学校区(時間)" _
                                    OrElse strKey = "学区(時間)" _
                                    OrElse strKey = "フリーテキスト" _
                                    OrElse strKey = "セットバック" _
                                    OrElse strKey = "徒歩_停歩" _
                                    OrElse strKey = "セットバック面積(坪)" _
                                    OrElse strKey = "セットバック面積㎡(坪)" Then
                                        strUridomeItem = strUridomeItem.Replace(arr(intKeyIndex), FixedKey.FuncIndicate(drWork, strKey, False, "", False, 0))
                                        Exit For
                                    End If
                                Next

                            Next intKeyIndex

                            sdb.AppendLine(strUridomeItem)

                            sdb.AppendLine("            </dl>")


                            sdb.AppendLine("          </td>")
                            sdb.AppendLine("        </tr>")
                            sdb.AppendLine("      </tbody></table>")
                            sdb.AppendLine("    </a>")

                            sdb.AppendLine("  </div>")
                        Else
                            ' Here 公開オプション is nonzero, and the link goes under kaiin/ only when it
                            ' is exactly 2. These rows get the 会員物件 badge plus any 商談中 or 成約
                            ' badge, and all their values become ---.
                            If CInt(drWork.Item("物件分類")) = 3 Then
                                Continue For
                            End If
                            strTitle = "この物件は会員様専用です。"
                            sdb.AppendLine("<div class=""bukken_box"">")

                            If CInt(drWork.Item("物件分類")) < 2 Then
                                strDetailPage = "../../" & If(CInt(drWork.Item("公開オプション")) = 2, "kaiin/", "") & "syousai/" & DetailPageFolder(CLng(drWork.Item("物件番号"))) & "/" & CStr(drWork.Item("物件番号")) & "dat.html"

                                sdb.AppendLine("    <a title=" & strTitle & " target=""_blank"" href=" & strDetailPage & ">")
                                sdb.AppendLine("      <table>")
                                sdb.AppendLine("        <tbody><tr>")
                                sdb.AppendLine("          <td class=""link_arrow"">")
                                sdb.AppendLine("            <dl>")
                            Else
                                sdb.AppendLine("    <a title=" & strTitle & ">")
                                sdb.AppendLine("      <table>")
                                sdb.AppendLine("        <tbody><tr>")
                                sdb.AppendLine("          <td class=""no_link_arrow"">")
                                sdb.AppendLine("            <dl>")
                            End If

                            sdb.AppendLine("              <dt>")
                            sdb.AppendLine("<span class=""kaiinbukken"">会員物件</span>")
                            sdb.AppendLine("              </dt>")

                            If CInt(drWork.Item("物件分類")) = 1 Then
                                sdb.AppendLine("              <dt>")
                                sdb.AppendLine("<span class=""shoudanbukken"">商談中</span>")
                                sdb.AppendLine("              </dt>")
                            ElseIf CInt(drWork.Item("物件分類")) = 2 Then
                                sdb.AppendLine("              <dt>")
                                sdb.AppendLine("<span class=""seiyakubukken"">成約</span>")
                                sdb.AppendLine("              </dt>")
                            End If

                            strUridomeItem = GetBukkenItemPh(CInt(drWork.Item("種別")))

                            arr = GetFixedKeyFromText(strUridomeItem)

                            For intKeyIndex = 0 To UBound(arr)
                                strUridomeItem = strUridomeItem.Replace(arr(intKeyIndex), "---")
                            Next intKeyIndex

                            sdb.AppendLine(strUridomeItem)

                            sdb.AppendLine("            </dl>")

                            sdb.AppendLine("          </td>")
                            sdb.AppendLine("        </tr>")
                            sdb.AppendLine("      </tbody></table>")
                            sdb.AppendLine("    </a>")

                            sdb.AppendLine("  </div>")
                        End If

                        ' The builder is flushed and reset, so the next row starts from an empty
                        ' sdb.
                        .AppendLine(sdb.ToString)
                        sdb.Length = 0
                        sdb.Clear()
                    End If
                Next
                ' Included 物件分類 3 boxes come after every other row, whatever the sort order.
                If sbUridome.Length > 0 Then
                    .AppendLine(sbUridome.ToString)
                    sbUridome.Clear()
                End If
            End If

            .AppendLine("<div id=""inquiry"">")

            ' With the form setting, the button opens gHp.strToiawaseURL with a number query; the
            ' id follows the same rule as WriteDetail. Otherwise a mailto link to gHp.strEMail
            ' carries a subject built from the 棟番号 or 棟コード label and the id. Its body lists fields
            ' separated by %0d%0a, the percent-encoded CR LF.
            If gHp.intToiawaseFrom = 1 Then
                If gHp.intTCodeMode = 0 Then
                    strToiawaseNo = "B" & SyubetuSymbolGet(CLng(dr.Item("種別"))) & "Tou" & dr.Item("棟番号").ToString
                Else
                    If gHp.intToiawaseNo = 0 Then
                        strToiawaseNo = "B" & SyubetuSymbolGet(CLng(dr.Item("種別"))) & "Tou" & dr.Item("棟番号").ToString
                    Else
                        strToiawaseNo = "B" & SyubetuSymbolGet(CLng(dr.Item("種別"))) & "Tou" & dr.Item("棟コード").ToString
                    End If
                End If
                .AppendLine("<button type=""button"" onclick=""location.href='" & gHp.strToiawaseURL & "?number=" & strToiawaseNo & "&request='"">メールでお問い合わせ</button>")
            Else
                strToiawaseNo = "B" & SyubetuSymbolGet(CInt(dr.Item("種別"))) & If(gHp.intTCodeMode = 0, "Tou" & dr.Item("棟番号").ToString, "Tou" & dr.Item("棟コード").ToString)

                strSubject = "【 氏名 】%0d%0a"
                strSubject = strSubject & "【 Email 】%0d%0a"
                strSubject = strSubject & "【 ご住所 】%0d%0a"
                strSubject = strSubject & "【 お電話番号 】%0d%0a"
                strSubject = strSubject & "【 コメント 】%0d%0a"
                strKouseiSub = If(gHp.intTCodeMode = 0, "棟番号 ", "棟コード ")
                strKouseiSub = strKouseiSub & strToiawaseNo & "の問い合わせ&amp"

                .AppendLine("<button type=""button"" onclick=""location.href='mailto:" & gHp.strEMail & "?subject=" & strKouseiSub & "&body=" & strSubject & "'"">メールでお問い合わせ</button>")
            End If

            .AppendLine("</div>")
            .AppendLine("<div id=""footer"">")
            .AppendLine("   <div id=""info_block"">")
            .AppendLine("       <div id=""bottom_company"">")

            .AppendLine("CopyRight(c) " & Now.Year & " " & gHp.strCompany & " Co.,Ltd All Rights Reserved    </div>")

            .AppendLine("   </div>")
            .AppendLine("</div>")
            .AppendLine("</body>")
            .AppendLine("</html>")

        End With

        Dim TempHtml As String

        TempHtml = sb.ToString()

        ' CustomReplaceTou runs on the finished page, with the row and the connection, before the
        ' page is written.
        strHtml = FixedKey.CustomReplaceTou(TempHtml, dr, Cn, 0)


        '出力実行
        FileWrite(strPath, strHtml, System.Text.Encoding.GetEncoding("Shift-JIS"))

        Return strTouUrl

    End Function

    ''' <summary>
    ''' Returns the value lines for one listing row. The price line comes first, then fields by 種別:
    ''' 0 adds 間取, 土地面積 and 築年月; 1 adds 間取, 所在階, 専有面積 and 現況; 2 adds 土地面積 and 現況; 4 adds 土地面積, 建物面積
    ''' and 現況; 3 adds 土地面積 and 建物面積. Any other 種別 gets the price line only.
    ''' </summary>
    Private Function GetBukkenItemPh(ByVal intSyubetsu As Integer) As String

        Dim sb As New System.Text.StringBuilder()

        With sb

            .AppendLine("              <dt>")
            .AppendLine("                価格：<span class=""price"">[[ %価格% ]]</span>")
            .AppendLine("              </dt>")

            ' The case order has no effect on the result; 4 comes before 3 here, and each value
            ' selects exactly one block.
            Select Case intSyubetsu
                Case 0
                    .AppendLine("              <dt>")
                    .AppendLine("                間取：[[ %間取% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                土地面積：[[ %土地面積㎡(坪)% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                築年月：[[ %和暦築年月% ]]")
                    .AppendLine("              </dt>")

                    'マンション
                Case 1
                    .AppendLine("              <dt>")
                    .AppendLine("                間取：[[ %間取% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                所在階：[[ %地上階% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                専有面積：[[ %建物面積% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                現況：[[ %現況% ]]")
                    .AppendLine("              </dt>")

                    '土地
                Case 2
                    .AppendLine("              <dt>")
                    .AppendLine("                土地面積：[[ %土地面積㎡(坪)% ]]")
                    .AppendLine("              </dt>")
                    .AppendLine("              <dt>")
                    .AppendLine("                現況：[[ %現況% ]]")
                    .AppendLine("              </dt>")

                Case 4
                    .AppendLine("              <dt>")
                    .AppendLine("                土地面積：[[ %土地面積㎡(坪)% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                建物面積：[[ %建物面積㎡(坪)% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                現況：[[ %現況% ]]")
                    .AppendLine("              </dt>")

                    '戸建
                Case 3

                    .AppendLine("              <dt>")
                    .AppendLine("                土地面積：[[ %土地面積㎡(坪)% ]]")
                    .AppendLine("              </dt>")

                    .AppendLine("              <dt>")
                    .AppendLine("                建物面積：[[ %建物面積㎡(坪)% ]]")
                    .AppendLine("              </dt>")

            End Select

        End With

        Return sb.ToString()


    End Function

    ''' <summary>
    ''' Returns the summary table rows. 所在地, 交通, 価格(棟) and 最多価格帯 come first for every 種別, followed
    ''' by a fixed list per 種別 from 0 to 4. Any other 種別 gets only the four common rows. All values
    ''' stay as placeholders for CustomReplaceTou.
    ''' </summary>
    Private Function GetTouItemPh(ByVal intSyubetsu As Integer) As String
        Dim sb As New System.Text.StringBuilder()

        With sb

            .AppendLine("          <tr>")
            .AppendLine("            <td class=""items"">所在地</td>")
            .AppendLine("            <td class=""values"">[[ %住所1% ]]</td>")
            .AppendLine("          </tr>")

            .AppendLine("          <tr>")
            .AppendLine("            <td class=""items"">交通</td>")
            .AppendLine("            <td class=""values"">[[ %交通% ]]</td>")
            .AppendLine("          </tr>")

            .AppendLine("          <tr>")
            .AppendLine("            <td class=""items"">価格</td>")
            .AppendLine("            <td class=""values"">[[ %価格(棟)% ]]</td>")
            .AppendLine("          </tr>")

            .AppendLine("          <tr>")
            .AppendLine("            <td class=""items"">最多価格帯</td>")
            .AppendLine("            <td class=""values"">[[ %最多価格帯% ]]</td>")
            .AppendLine("          </tr>")

            Select Case intSyubetsu
                ' For 種別 0 the rows cover layout, structure, build date, unit counts, areas,
                ' ratios, zoning and rights, and end with 取引態様.
                Case 0
                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">間取</td>")
                    .AppendLine("            <td class=""values"">[[ %間取(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物構造</td>")
                    .AppendLine("            <td class=""values"">[[ %建物構造% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">築年月</td>")
                    .AppendLine("            <td class=""values"">[[ %和暦築年月% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">販売戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %販売戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">総戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %棟総戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地面積</td>")
                    .AppendLine("            <td class=""values"">[[ %土地面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物面積</td>")
                    .AppendLine("            <td class=""values"">[[ %建物面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建ぺい率</td>")
                    .AppendLine("            <td class=""values"">[[ %建ぺい率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">容積率</td>")
                    .AppendLine("            <td class=""values"">[[ %容積率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">用途地域</td>")
                    .AppendLine("            <td class=""values"">[[ %用途地域1% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">地目</td>")
                    .AppendLine("            <td class=""values"">[[ %地目% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">国土法届出</td>")
                    .AppendLine("            <td class=""values"">[[ %国土法届出% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">都市計画</td>")
                    .AppendLine("            <td class=""values"">[[ %都市計画% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建築確認番号</td>")
                    .AppendLine("            <td class=""values"">[[ %建築確認番号% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地権利</td>")
                    .AppendLine("            <td class=""values"">[[ %土地権利% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">取引態様</td>")
                    .AppendLine("            <td class=""values"">[[ %取引態様% ]]</td>")
                    .AppendLine("          </tr>")

                    'マンション
                Case 1
                    ' For 種別 1, the 専有面積 label shows the 建物面積(棟) key. The block ends with four
                    ' management rows that 種別 0 lacks.
                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">間取</td>")
                    .AppendLine("            <td class=""values"">[[ %間取(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物構造</td>")
                    .AppendLine("            <td class=""values"">[[ %建物構造% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">築年月</td>")
                    .AppendLine("            <td class=""values"">[[ %和暦築年月% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">階建</td>")
                    .AppendLine("            <td class=""values"">[[ %階建% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">取引態様</td>")
                    .AppendLine("            <td class=""values"">[[ %取引態様% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">販売戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %販売戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">棟総戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %棟総戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">専有面積</td>")
                    .AppendLine("            <td class=""values"">[[ %建物面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">バルコニー面積</td>")
                    .AppendLine("            <td class=""values"">[[ %バルコニ面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">用途地域</td>")
                    .AppendLine("            <td class=""values"">[[ %用途地域1% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">国土法</td>")
                    .AppendLine("            <td class=""values"">[[ %国土法届出% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建築確認番号</td>")
                    .AppendLine("            <td class=""values"">[[ %建築確認番号% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地権利</td>")
                    .AppendLine("            <td class=""values"">[[ %土地権利% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理組合</td>")
                    .AppendLine("            <td class=""values"">[[ %管理組合% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理形態</td>")
                    .AppendLine("            <td class=""values"">[[ %管理形態% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理人状況</td>")
                    .AppendLine("            <td class=""values"">[[ %管理人状況% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理会社</td>")
                    .AppendLine("            <td class=""values"">[[ %管理会社% ]]</td>")
                    .AppendLine("          </tr>")

                    '土地
                Case 2
                    ' For 種別 2, the labels 販売区画数 and 総区画数 show the same 販売戸数 and 棟総戸数 keys that
                    ' other types label as 戸数.
                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地面積</td>")
                    .AppendLine("            <td class=""values"">[[ %土地面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">販売区画数</td>")
                    .AppendLine("            <td class=""values"">[[ %販売戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">総区画数</td>")
                    .AppendLine("            <td class=""values"">[[ %棟総戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建ぺい率</td>")
                    .AppendLine("            <td class=""values"">[[ %建ぺい率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">容積率</td>")
                    .AppendLine("            <td class=""values"">[[ %容積率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">用途地域</td>")
                    .AppendLine("            <td class=""values"">[[ %用途地域1% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">地目</td>")
                    .AppendLine("            <td class=""values"">[[ %地目% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">国土法届出</td>")
                    .AppendLine("            <td class=""values"">[[ %国土法届出% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">都市計画</td>")
                    .AppendLine("            <td class=""values"">[[ %都市計画% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建築確認番号</td>")
                    .AppendLine("            <td class=""values"">[[ %建築確認番号% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地権利</td>")
                    .AppendLine("            <td class=""values"">[[ %土地権利% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">取引態様</td>")
                    .AppendLine("            <td class=""values"">[[ %取引態様% ]]</td>")
                    .AppendLine("          </tr>")

                Case 4
                    ' 種別 4 has the longest list: building, land, balcony, planning and management
                    ' rows, all drawn from the same placeholder keys as the other types.
                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物面積</td>")
                    .AppendLine("            <td class=""values"">[[ %建物面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物構造</td>")
                    .AppendLine("            <td class=""values"">[[ %建物構造% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">築年月</td>")
                    .AppendLine("            <td class=""values"">[[ %和暦築年月% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">間取</td>")
                    .AppendLine("            <td class=""values"">[[ %間取(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">階建</td>")
                    .AppendLine("            <td class=""values"">[[ %階建% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">販売戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %販売戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">棟総戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %棟総戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地面積</td>")
                    .AppendLine("            <td class=""values"">[[ %土地面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">バルコニー面積</td>")
                    .AppendLine("            <td class=""values"">[[ %バルコニ面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建ぺい率</td>")
                    .AppendLine("            <td class=""values"">[[ %建ぺい率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">容積率</td>")
                    .AppendLine("            <td class=""values"">[[ %容積率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建築確認番号</td>")
                    .AppendLine("            <td class=""values"">[[ %建築確認番号% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地権利</td>")
                    .AppendLine("            <td class=""values"">[[ %土地権利% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">用途地域</td>")
                    .AppendLine("            <td class=""values"">[[ %用途地域1% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">国土法</td>")
                    .AppendLine("            <td class=""values"">[[ %国土法届出% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">都市計画</td>")
                    .AppendLine("            <td class=""values"">[[ %都市計画% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">地目</td>")
                    .AppendLine("            <td class=""values"">[[ %地目% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">取引態様</td>")
                    .AppendLine("            <td class=""values"">[[ %取引態様% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理組合</td>")
                    .AppendLine("            <td class=""values"">[[ %管理組合% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理形態</td>")
                    .AppendLine("            <td class=""values"">[[ %管理形態% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理人状況</td>")
                    .AppendLine("            <td class=""values"">[[ %管理人状況% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">管理会社</td>")
                    .AppendLine("            <td class=""values"">[[ %管理会社% ]]</td>")
                    .AppendLine("          </tr>")

                    '戸建
                Case 3
                    ' 種別 3 has no 間取, balcony or management rows. Its list ends with 取引態様, like
                    ' types 0 and 2.
                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物面積</td>")
                    .AppendLine("            <td class=""values"">[[ %建物面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建物構造</td>")
                    .AppendLine("            <td class=""values"">[[ %建物構造% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">築年月</td>")
                    .AppendLine("            <td class=""values"">[[ %和暦築年月% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地面積</td>")
                    .AppendLine("            <td class=""values"">[[ %土地面積(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">階建</td>")
                    .AppendLine("            <td class=""values"">[[ %階建% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">販売戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %販売戸数% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">棟総戸数</td>")
                    .AppendLine("            <td class=""values"">[[ %棟総戸数% ]]</td>")
                    .AppendLine("          </tr>")


                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建ぺい率</td>")
                    .AppendLine("            <td class=""values"">[[ %建ぺい率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">容積率</td>")
                    .AppendLine("            <td class=""values"">[[ %容積率1(棟)% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">国土法届出</td>")
                    .AppendLine("            <td class=""values"">[[ %国土法届出% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">都市計画</td>")
                    .AppendLine("            <td class=""values"">[[ %都市計画% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">用途地域</td>")
                    .AppendLine("            <td class=""values"">[[ %用途地域1% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">地目</td>")
                    .AppendLine("            <td class=""values"">[[ %地目% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">建築確認番号</td>")
                    .AppendLine("            <td class=""values"">[[ %建築確認番号% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">土地権利</td>")
                    .AppendLine("            <td class=""values"">[[ %土地権利% ]]</td>")
                    .AppendLine("          </tr>")

                    .AppendLine("          <tr>")
                    .AppendLine("            <td class=""items"">取引態様</td>")
                    .AppendLine("            <td class=""values"">[[ %取引態様% ]]</td>")
                    .AppendLine("          </tr>")

            End Select

        End With

        Return sb.ToString()

    End Function

#End Region

End Class
