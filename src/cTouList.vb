' Generates the building list HTML pages: for each visible property category it writes a PC page
' from text templates and then a smartphone page built inline. StartProcess runs MakeTouList and
' then runs MakeTouListPh only if the form's shared p_blnCancel flag is still false. Either
' generator sets that flag when it catches an exception, so all later work is skipped. MakeTouList
' loads the templates through ReadListTemplate, filters cProperty.DtTou by category, and groups
' buildings by the kana row that GetKanaRow derives from their furigana. It renders each group
' with MakeTouListPage below the Makekanalink navigation bar, and buildings whose furigana starts
' with punctuation are held back and placed last under その他.
Option Explicit On

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.IO

Public Class cTouList


    ''' <summary>
    ''' Template file names, all read from AppPath\B_Temp\TempTou\ by ReadListTemplate. The h files
    ''' are page heads (TK for outer pass 0, TJ for pass 1), the f file is the shared foot, and the
    ''' li files are per-building list templates chosen by category: TK for 0, TM for 1, TT for 2,
    ''' TZ for 3 and TI for 4.
    ''' </summary>
    Private Const TMP_HK As String = "DesignTemplate_h_TK.txt"
    Private Const TMP_HJ As String = "DesignTemplate_h_TJ.txt"
    Private Const TMP_F As String = "DesignTemplate_f_T.txt"
    Private Const TMP_LIST_TK As String = "DesignTemplate_li_TK.txt"
    Private Const TMP_LIST_TM As String = "DesignTemplate_li_TM.txt"
    Private Const TMP_LIST_TT As String = "DesignTemplate_li_TT.txt"
    Private Const TMP_LIST_TI As String = "DesignTemplate_li_TI.txt"
    Private Const TMP_LIST_TZ As String = "DesignTemplate_li_TZ.txt"

    ''' <summary>
    ''' Base name of the PC page file and of the phone page's canonical URL; category 2 gives
    ''' g_bukken2.html. The phone file name g_bukkenph is written out literally elsewhere, so
    ''' renaming this constant does not move it.
    ''' </summary>
    Private Const LIST_PAGENAME As String = "g_bukken"

    ''' <summary>
    ''' Only PATH_T_PICTURE4 is read in this class, and only for the relative image URL. The
    ''' matching disk paths spell out g\4\ directly, so both must change together or File.Exists
    ''' will test a different file than the one the page references.
    ''' </summary>
    Private Const PATH_T_PICTURE4 As String = "4\"
    Private Const PATH_T_PICTURE5 As String = "5\"
    Private Const PATH_T_PICTURE6 As String = "6\"
    Private Const PATH_T_PICTURE7 As String = "7\"
    Private Const PATH_T_PICTURE8 As String = "8\"

    ''' <summary>
    ''' Matches text made only of ASCII punctuation: the ranges !-/, :-@, [-` and {-~, plus ¥. It is
    ''' applied to a single character, so digits and Latin letters do not match; GetKanaRow then
    ''' files them under その他 as well.
    ''' </summary>
    Const REGAX_PATTERN = "^[!-/:-@¥[-`{-~]+$"

    ''' <summary>
    ''' Raw template text loaded by ReadListTemplate. Each page copies a field into a local and
    ''' replaces placeholders in the copy, so the fields keep their placeholders for the next page.
    ''' </summary>
    Private m_TemplateTou_hK As String
    Private m_TemplateTou_hJ As String
    Private m_TemplateTou_f As String
    Private m_TemplateTou_li_TK As String
    Private m_TemplateTou_li_TM As String
    Private m_TemplateTou_li_TT As String
    Private m_TemplateTou_li_TI As String
    Private m_TemplateTou_li_TZ As String

    '変数宣言--------------------------------------------------
    Private _Form1 As fMain

    ''' <summary>
    ''' Entry point: builds the PC pages, then the phone pages only if the PC pass left p_blnCancel
    ''' false, and logs start and end at debug level. Failures are not rethrown; they are left on
    ''' the form as p_Exception with p_blnCancel set, so the caller must inspect those after this
    ''' returns.
    ''' </summary>
    Public Sub StartProcess()
        cLogger.LogWrite("棟一覧作成開始", cLogger.MessageType.Debug, Nothing)

        'PC用ページ作成
        MakeTouList()

        'スマートフォン用ページ作成
        If _Form1.p_blnCancel = False Then MakeTouListPh()

        cLogger.LogWrite("棟一覧作成終了", cLogger.MessageType.Debug, Nothing)
    End Sub

    ''' <summary>
    ''' The form is kept as fMain because both generators read and set its p_blnCancel and
    ''' p_Exception. CType throws InvalidCastException if any other Form type is passed.
    ''' </summary>
    Public Sub New(frm As System.Windows.Forms.Form)
        _Form1 = CType(frm, fMain)
    End Sub

    ''' <summary>
    ''' 棟一覧作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MakeTouList()

        ' Builds one PC list page per visible category and outer pass. Each page is the head
        ' template, the navigation bar, the kana-row sections and the foot template, accumulated
        ' in sb and written as Shift_JIS to AppPath\B_Html\g_bukken{n}.html.
        Dim blnVisible As Boolean

        ' One cFixedKey serves every page in this run: CustomReplaceTou fills the row templates,
        ' and ReplaceKeyTou processes the head and the foot.
        Dim cl_FixedKey As New cFixedKey(False, True)
        Dim cnString As OleDbConnection
        cnString = Nothing

        Dim intStartNo, intSyubetuNo As Integer
        Dim sb As New System.Text.StringBuilder

        Dim strHead, strHeader As String
        Dim strTable As String = String.Empty
        Dim strTemplate, strTemplateFoot As String
        Dim strTemplateList As String = String.Empty
        Dim strTouPageTitle As String = String.Empty
        Dim strTouPageFileName As String
        Dim strSpPageFileName As String = String.Empty
        Dim strToupageTarget As String
        Dim strTouListKeyWord As String = String.Empty
        Dim strTouListDescription As String = String.Empty
        Dim strTouTitle As String = String.Empty
        Dim strGoTopTouFileName As String = String.Empty
        Dim strGoTopTouTarget As String = String.Empty
        Dim strGoTopTouTitle As String = String.Empty
        Dim enHpColor As cDefine.HP_CATEGORY_COLOR_CLASS
        Dim intHimoduke(), intCnt As Integer
        Dim blnDataRead As Boolean
        Dim intIdxKigou, intIdx As Integer
        Dim intWk() As Integer
        Dim arrTitle(), strFuri(), strWk(), strIrai(), strKanaWk, arrLinks(), strSql() As String
        Dim strSyubetuSymbol As String
        Dim strAddress As String
        Dim intHimodukeNo As Integer
        Dim tmpStrPicture() As cDefine.STRUCT_PICTURE
        Dim drKosuu() As DataRow
        Dim drw As DataRow
        Dim intIdxOsonota As Integer

        Try
            '------------------パス設定等
            '------------------テンプレートファイルの読み込み
            ReadListTemplate()

            ' Pass 0 uses HpColor(0) and the TK head and covers categories 0 to 4. Pass 1 uses
            ' HpColor(1) and the TJ head and, through intStartNo, covers only 3 and 4, so those
            ' two categories are generated in both passes.
            For intSyubetu As Integer = 0 To 1

                ' Once p_blnCancel is set, every remaining iteration is skipped without writing a
                ' file, and control still reaches the single Finally block.
                If _Form1.p_blnCancel Then Continue For

                enHpColor = cProperty.HpColor(intSyubetu)

                If intSyubetu = 0 Then
                    intStartNo = 0
                Else
                    intStartNo = 3
                End If

                '物件種別が3の時、その他を抽出するため4まで実行する
                For intSyubetuNo = intStartNo To 4

                    If _Form1.p_blnCancel Then Continue For

                    '------------------テンプレートファイルの種別によってファイル名とテンプレートファイルの読み替え
                    If intSyubetu = 0 Then
                        ' The head is copied fresh from the field for every category because
                        ' strTemplate receives Replace results below. Reusing the previous page's
                        ' string would leave no placeholders to fill.
                        strTemplate = m_TemplateTou_hK     '個別
                    Else
                        strTemplate = m_TemplateTou_hJ     '集合
                    End If

                    '----------------------------------------
                    '■HPの設定
                    '----------------------------------------
                    Select Case intSyubetuNo
                        ' Each category 0 to 4 has its own visibility switch in gHp. A hidden
                        ' category gets no page, and any file left from an earlier run stays in
                        ' place because the delete below is never reached.
                        Case 0
                            blnVisible = cProperty.gHp.blnVisible_k     '土地面積
                        Case 1
                            blnVisible = cProperty.gHp.blnVisible_m     '間取
                        Case 2
                            blnVisible = cProperty.gHp.blnVisible_t     '建物面積
                        Case 3
                            blnVisible = cProperty.gHp.blnVisible_z     '居住中
                        Case 4
                            blnVisible = cProperty.gHp.blnVisible_i     'その他
                    End Select

                    If blnVisible = False Then
                        Continue For
                    End If


                    strSyubetuSymbol = cCommon.SyubetuSymbolGet(intSyubetuNo)

                    ' The path depends only on the category number, so for categories 3 and 4 the
                    ' pass-1 page deletes and replaces the one pass 0 wrote under the same name.
                    strTouPageFileName = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\" & LIST_PAGENAME & CStr(intSyubetuNo) & ".html"

                    '存在する場合は削除
                    If strTouPageFileName <> "" AndAlso File.Exists(strTouPageFileName) Then File.Delete(strTouPageFileName)

                    strToupageTarget = "_blank"

                    With enHpColor
                        ' Page texts come in three groups of HpColor fields: 0 and 3 use the _kz
                        ' set, 1 and 4 the _mi set, and 2 the _t set; within a group only the list
                        ' template differs. Every number from 0 to 4 hits a case, so the _blank
                        ' default above is always overwritten.
                        Select Case intSyubetuNo
                            Case 0, 3
                                '土地種別設定
                                '一覧ページのタイトルは棟一覧専用のタイトルに変更になりました。
                                strTouPageTitle = .strTouPageTitle_kz
                                strToupageTarget = .strToupageTarget_kz
                                '***** KEYWORDS設定 ***** 
                                strTouListKeyWord = .strTouListKeyWord_kz
                                strTouListDescription = .strTouListDescription_kz
                                strTouTitle = .strTouTitle_kz
                                '***** トップページリンク設定 ***** 
                                strGoTopTouFileName = .strGoTopTouFileName_kz
                                strGoTopTouTarget = .strGoTopTouTarget_kz
                                strGoTopTouTitle = .strGoTopTouTitle_kz

                                'テンプレートファイルの読み替え
                                If intSyubetuNo = 0 Then
                                    strTemplateList = m_TemplateTou_li_TK
                                Else
                                    strTemplateList = m_TemplateTou_li_TZ
                                End If
                            Case 1, 4
                                strTouPageTitle = .strTouPageTitle_mi
                                strToupageTarget = .strToupageTarget_mi
                                '***** KEYWORDS設定 ***** 
                                strTouListKeyWord = .strTouListKeyWord_mi
                                strTouListDescription = .strTouListDescription_mi
                                strTouTitle = .strTouTitle_mi
                                '***** トップページリンク設定 ***** 
                                strGoTopTouFileName = .strGoTopTouFileName_mi
                                strGoTopTouTarget = .strGoTopTouTarget_mi
                                strGoTopTouTitle = .strGoTopTouTitle_mi

                                If intSyubetuNo = 1 Then
                                    strTemplateList = m_TemplateTou_li_TM
                                Else
                                    strTemplateList = m_TemplateTou_li_TI
                                End If
                            Case 2
                                '棟種別設定
                                strTouPageTitle = .strTouPageTitle_t
                                strToupageTarget = .strToupageTarget_t
                                '***** KEYWORDS設定 ***** 
                                strTouListKeyWord = .strTouListKeyWord_t
                                strTouListDescription = .strTouListDescription_t
                                strTouTitle = .strTouTitle_t
                                '***** トップページリンク設定 ***** 
                                strGoTopTouFileName = .strGoTopTouFileName_t
                                strGoTopTouTarget = .strGoTopTouTarget_t
                                strGoTopTouTitle = .strGoTopTouTitle_t
                                strTemplateList = m_TemplateTou_li_TT
                        End Select
                    End With

                    ' The page title is wrapped in a toulisttitle div before it replaces the 一覧表名
                    ' placeholder. strTable is reused later to hold the section HTML.
                    strTable = "<div class=""toulisttitle"">" & strTouPageTitle & "</div>"

                    strTemplate = strTemplate.Replace("[[ %一覧表名% ]]", strTable)                             '****タイトル***

                    'ここでスマートフォンの記入を行う
                    strSpPageFileName = cCommon.ConfirmSlash(cProperty.gHp.strSyousai) & "g_bukkenph" & CStr(intSyubetuNo) & ".html"

                    ' The PC head links to the matching phone page under gHp.strSyousai.
                    ' MakeTouListPh writes that file and points its canonical link back at
                    ' g_bukken{n}.html, so the two names must stay in step.
                    strTemplate = strTemplate.Replace("[[ %棟一覧スマートフォンリンク% ]]", strSpPageFileName)       '****スマートフォンＪＳ***

                    'タイトル設定
                    If strTouTitle = "" Then
                        ' With no configured title, the page title is used, followed by the
                        ' company when one is set. Title T with company C gives "T,C"; an empty
                        ' company gives just "T".
                        strTouTitle = strTouPageTitle & If(cProperty.gHp.strCompany = "", "", "," & cProperty.gHp.strCompany)
                    End If

                    ' From here on the page head lives in strHead; strTemplate keeps only the
                    ' title div and the phone link replacements.
                    strHead = strTemplate.Replace("[[ %Title% ]]", strTouTitle)

                    strHead = strHead.Replace("[[ %更新日% ]]", cCommon.UpDateNoWrite())

                    strHead = strHead.Replace("[[ %GoogleAnalytics% ]]", If(cProperty.gHp.strGoogleAnalyticsTracking <> "", cProperty.gHp.strGoogleAnalyticsTracking, ""))

                    'パンくず側にも表記
                    strHeader = "    <div id=""breadcrumb"">[[ %トップページリンク% ]]"
                    strHeader = strHeader & strTouPageTitle
                    ' The breadcrumb is the top-page anchor followed by the page title. The
                    ' anchor's href is itself the トップページリンク placeholder, and String.Replace does
                    ' not rescan inserted text, so the placeholder survives for the replacement
                    ' two lines down.
                    strHeader = strHeader.Replace("[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]"" target=""" & strGoTopTouTarget & """>" & strGoTopTouTitle & "</a>&nbsp;&gt;&nbsp;")
                    strHead = strHead.Replace("[[ %ページ履歴リンク% ]]", strHeader)

                    ' Order matters here. The breadcrumb has to be inserted before this call so
                    ' that the same call also fills the href inside it with strGoTopTouFileName.
                    strHead = strHead.Replace("[[ %トップページリンク% ]]", strGoTopTouFileName)

                    ' The default keywords are the page title, a comma and the global keyword:
                    ' title T with keyword K gives "T,K". If the title is also empty, nothing is
                    ' appended and the placeholder is filled with an empty string.
                    If strTouListKeyWord = "" Then
                        strTouListKeyWord += strTouPageTitle
                        strTouListKeyWord += If(strTouListKeyWord = "", "", "," & cProperty.gHp.strKeyWord)
                    End If
                    strHead = strHead.Replace("[[ %KeyWords% ]]", strTouListKeyWord)

                    ' With no configured description, the company name is embedded in a fixed
                    ' sentence. The placeholder is filled either inside this branch or by the line
                    ' after it, and both use the same value.
                    If strTouListDescription = "" Then
                        strTouListDescription = "不動産物件情報は" & cProperty.gHp.strCompany & "にお任せ下さい。"
                        strHead = strHead.Replace("[[ %Description% ]]", strTouListDescription)
                    End If

                    strHead = strHead.Replace("[[ %Description% ]]", strTouListDescription)

                    ' The generic company and fixed-key replacements run only after every
                    ' page-specific placeholder has been filled; the same pair is applied to the
                    ' foot below.
                    strHead = cCommon.ReplaceCompanyInfo(strHead)

                    strHead = cl_FixedKey.ReplaceKeyTou(strHead, False, 0)

                    sb.AppendLine(strHead)

                    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
                    '＊リスト部　Start
                    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
                    '---------------------------------------------------------------
                    sb.AppendLine(" <div id=""contents"">")
                    ' The navigation bar always lists all eleven anchors. MakeTouListPage creates
                    ' an anchor only for a kana row that received a building, so some links can
                    ' have no target on a given page.
                    strTable = Makekanalink()  'リンク作成
                    sb.AppendLine(strTable)
                    '--------------------------------------------------------------------------------------
                    sb.AppendLine("   <div id=""area-box"">")


                    ' Emptied for each category so that nothing from the previous page carries
                    ' over; the first row of this page recreates the arrays with ReDim Preserve.
                    Erase arrTitle
                    Erase strFuri
                    Erase strIrai
                    Erase tmpStrPicture
                    Erase arrLinks
                    Erase strWk
                    Erase strSql
                    Erase intHimoduke

                    strKanaWk = String.Empty

                    Erase intWk
                    ' intWk collects the 棟番号 of rows whose furigana starts with punctuation, and
                    ' intIdxKigou is its next free index.
                    intIdxKigou = 0

                    'DataTableから種別の適合する行を抽出
                    '同一棟内にある物件を郡と見做す
                    drKosuu = cProperty.DtTou.Select("種別=" & CStr(intSyubetuNo))
                    strTable = ""
                    ' Rows are taken in DtTou order. The grouping below closes a section whenever
                    ' the kana row changes, so the rows must already be ordered by furigana; a
                    ' sequence ｱ, ｶ, ｱ would produce two ア sections. With no rows, strTable stays
                    ' empty and the page gets only the head, the navigation and the foot.
                    If drKosuu.Length > 0 Then


                        'AccessDBのオープン
                        cDBAccess.OpenDB(True)

                        ' blnDataRead becomes true once the first non-symbol row has set
                        ' strKanaWk; until then no section is open.
                        blnDataRead = False

                        '読み込んだデータをセット
                        For Each drw In drKosuu

                            ' On cancel the remaining rows are skipped, but the code after this
                            ' loop still runs and writes the page from whatever was gathered.
                            If _Form1.p_blnCancel Then Continue For


                            ' Only a non-empty furigana is tested for punctuation. Its first
                            ' character is taken after conversion to narrow width, so full-width
                            ' punctuation such as ！ matches as well. An empty furigana skips the
                            ' test, and GetKanaRow files it under その他.
                            If drw("棟物件名フリガナ").ToString <> "" Then
                                '一語目をカタカナに変換
                                strAddress = StrConv(drw("棟物件名フリガナ").ToString, VbStrConv.Katakana)

                                '一語目を半角に変換
                                strAddress = StrConv(drw("棟物件名フリガナ").ToString, 8)

                                '記号かの判定
                                If Regex.IsMatch(strAddress.Substring(0, 1), REGAX_PATTERN) Then
                                    ' A symbol-led row is only remembered by its number and takes
                                    ' no part in grouping; all such rows are appended to the その他
                                    ' section after the loop.
                                    ReDim Preserve intWk(intIdxKigou)
                                    intWk(intIdxKigou) = Val(drw("棟番号"))
                                    intIdxKigou = intIdxKigou + 1
                                    Continue For
                                End If

                                ' The first grouping row opens the first section with its own kana
                                ' row and resets the item counter.
                                If blnDataRead = False Then
                                    strKanaWk = GetKanaRow(drw("棟物件名フリガナ").ToString)
                                    intCnt = 0
                                    blnDataRead = True
                                End If
                            Else
                                If blnDataRead = False Then
                                    strKanaWk = GetKanaRow(drw("棟物件名フリガナ").ToString)
                                    intCnt = 0
                                    blnDataRead = True
                                End If
                            End If

                            ' Same kana row as the open section: the row is stored at index intCnt
                            ' of the parallel arrays, and each array is grown by ReDim Preserve to
                            ' exactly intCnt + 1 elements.
                            If strKanaWk.Equals(GetKanaRow(drw("棟物件名フリガナ").ToString)) Then
                                ReDim Preserve arrTitle(intCnt)
                                ReDim Preserve arrLinks(intCnt)
                                ReDim Preserve strFuri(intCnt)
                                ReDim Preserve strIrai(intCnt)
                                ReDim Preserve strWk(intCnt)
                                ReDim Preserve strSql(intCnt)
                                ReDim Preserve tmpStrPicture(intCnt)
                                ReDim Preserve intHimoduke(intCnt)

                                arrTitle(intCnt) = drw("棟物件名").ToString
                                arrLinks(intCnt) = drw("住所1").ToString
                                strWk(intCnt) = drw("種目").ToString
                                ' The item link and picture are derived from 棟番号. Number 12 gives
                                ' g/syousai/12dat.html, picture URL g/4/12p4.jpg and disk file
                                ' AppPath\B_Html\g\4\12p4.jpg. CInt throws for a non-numeric 棟番号,
                                ' which cancels the run through the Catch block.
                                strFuri(intCnt) = Replace("g\syousai/" & CStr(CInt(drw("棟番号"))) & "dat.html", "\", "/")
                                tmpStrPicture(intCnt).RelativePath = Replace("g\" & PATH_T_PICTURE4 & CStr(CInt(drw("棟番号"))) & "p4.jpg", "\", "/")
                                tmpStrPicture(intCnt).FullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\g\4\" & CStr(CInt(drw("棟番号"))) & "p4.jpg"
                                ' The category's list template is filled from this row. The value
                                ' intHimodukeNo holds after the call is stored per item, and
                                ' MakeTouListPage adds the message box for items where it is 0.
                                ' The following Replace turns an empty dd into a non-breaking
                                ' space so that an empty value still renders a cell.
                                strIrai(intCnt) = cl_FixedKey.CustomReplaceTou(strTemplateList, drw, cnString, intHimodukeNo)
                                'NO853 棟一覧ページに表示している間取の表記が間違っている。
                                strIrai(intCnt) = strIrai(intCnt).Replace("<dd></dd>", "<dd>&nbsp;</dd>")
                                intHimoduke(intCnt) = intHimodukeNo
                            Else
                                'その他をのぞくひらがな行のときはここで行を作成
                                strTable = strTable & MakeTouListPage(strKanaWk, arrTitle, strFuri, tmpStrPicture, strToupageTarget, strIrai, intHimoduke, intSyubetu)

                                ' The kana row has changed: the open section was rendered just
                                ' above, and the arrays are recreated with one element for the
                                ' current row. That row becomes index 0 of the new section, and
                                ' intCnt rises to 1 after the If.
                                intCnt = 0
                                strKanaWk = GetKanaRow(drw("棟物件名フリガナ").ToString)

                                ReDim arrTitle(intCnt)
                                ReDim arrLinks(intCnt)
                                ReDim strFuri(intCnt)
                                ReDim strSql(intCnt)
                                ReDim Preserve strIrai(intCnt)
                                ReDim tmpStrPicture(intCnt)
                                ReDim intHimoduke(intCnt)

                                arrTitle(intCnt) = drw("棟物件名").ToString
                                arrLinks(intCnt) = drw("住所1").ToString
                                strWk(intCnt) = drw("種目").ToString
                                strFuri(intCnt) = Replace("g\syousai/" & CStr(CInt(drw("棟番号"))) & "dat.html", "\", "/")
                                tmpStrPicture(intCnt).RelativePath = Replace("g\" & PATH_T_PICTURE4 & CStr(CInt(drw("棟番号"))) & "p4.jpg", "\", "/")
                                tmpStrPicture(intCnt).FullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\g\4\" & CStr(CInt(drw("棟番号"))) & "p4.jpg"
                                strIrai(intCnt) = cl_FixedKey.CustomReplaceTou(strTemplateList, drw, cnString, intHimodukeNo)
                                'NO853 棟一覧ページに表示している間取の表記が間違っている。
                                strIrai(intCnt) = strIrai(intCnt).Replace("<dd></dd>", "<dd>&nbsp;</dd>")
                                intHimoduke(intCnt) = intHimodukeNo
                            End If

                            intCnt = intCnt + 1

                        Next drw

                        ' After the loop, any set-aside symbol rows join the その他 section;
                        ' otherwise only the still-open section is left to render.
                        If intWk Is Nothing = False AndAlso cCommon.SafeArrayGetDim(intWk) <> 0 Then
                            '棟名称の最初の文字が記号の場合
                            If strKanaWk = "その他" Then
                                ' The open section is already その他, for example from names that
                                ' start with a digit or have no furigana. The symbol rows are
                                ' therefore appended after its intCnt items, and the section is
                                ' rendered once.
                                intIdxOsonota = intCnt
                            Else
                                '棟フリガナ行の作成（記号以外の棟がない場合は書く行がない）
                                If blnDataRead Then strTable = strTable & MakeTouListPage(strKanaWk, arrTitle, strFuri, tmpStrPicture, strToupageTarget, strIrai, intHimoduke, intSyubetu)
                                ' Otherwise the open kana section is rendered first, if one was
                                ' ever opened, and the その他 section starts over at index 0, since
                                ' intIdxOsonota is 0 here.
                                strKanaWk = "その他"
                            End If

                            For intIdx = 0 To UBound(intWk)

                                ' Each set-aside number is looked up again across the whole of
                                ' DtTou, not only this category, and its first matching row is
                                ' used.
                                drKosuu = cProperty.DtTou.Select("棟番号=" & CStr(intWk(intIdx)))

                                ' ReDim Preserve grows every parallel array to the current その他
                                ' index and keeps the items already present. When the symbol rows
                                ' are appended to an open その他 section, this index starts at
                                ' intCnt.
                                ReDim Preserve arrTitle(intIdxOsonota)
                                arrTitle(intIdxOsonota) = drKosuu(0)("棟物件名").ToString
                                ReDim Preserve arrLinks(intIdxOsonota)
                                arrLinks(intIdxOsonota) = drKosuu(0)("住所1").ToString
                                ReDim Preserve strWk(intIdxOsonota)
                                strWk(intIdxOsonota) = drKosuu(0)("種目").ToString
                                ReDim Preserve strFuri(intIdxOsonota)
                                strFuri(intIdxOsonota) = Replace("g\syousai/" & CStr(CInt(drKosuu(0)("棟番号"))) & "dat.html", "\", "/")
                                ReDim Preserve strIrai(intIdxOsonota)
                                strIrai(intIdxOsonota) = cl_FixedKey.CustomReplaceTou(strTemplateList, drKosuu(0), cnString, intHimodukeNo)
                                'NO853 棟一覧ページに表示している間取の表記が間違っている。
                                strIrai(intIdxOsonota) = strIrai(intIdxOsonota).Replace("<dd></dd>", "<dd>&nbsp;</dd>")
                                ReDim Preserve tmpStrPicture(intIdxOsonota)
                                tmpStrPicture(intIdxOsonota).RelativePath = Replace("g\" & PATH_T_PICTURE4 & CStr(CInt(drKosuu(0)("棟番号"))) & "p4.jpg", "\", "/")
                                tmpStrPicture(intIdxOsonota).FullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\g\4\" & CStr(CInt(drKosuu(0)("棟番号"))) & "p4.jpg"
                                ReDim Preserve intHimoduke(intIdxOsonota)
                                intHimoduke(intIdxOsonota) = intHimodukeNo
                                intIdxOsonota = intIdxOsonota + 1

                            Next intIdx

                            ' intWk is cleared before the その他 section is rendered from the arrays.
                            ' intIdxOsonota and the arrays are then reset so that the next
                            ' category starts from index 0.
                            Erase intWk
                            'その他行の作成
                            strTable = strTable & MakeTouListPage(strKanaWk, arrTitle, strFuri, tmpStrPicture, strToupageTarget, strIrai, intHimoduke, intSyubetu)
                            intIdxOsonota = 0

                            ReDim arrTitle(0)
                            ReDim arrLinks(0)
                            ReDim strWk(0)
                            ReDim strFuri(0)
                            ReDim strIrai(0)
                            ReDim tmpStrPicture(0)
                            ReDim intHimoduke(0)
                        Else
                            '棟フリガナ行の作成
                            strTable = strTable & MakeTouListPage(strKanaWk, arrTitle, strFuri, tmpStrPicture, strToupageTarget, strIrai, intHimoduke, intSyubetu)
                        End If
                    End If


                    ' strTable now holds every section of the page in the order the kana rows were
                    ' met, with その他 last whenever symbol rows exist.
                    sb.AppendLine(strTable)
                    '---------------------------------------------------------------

                    '------------------実際のファイル書き込み
                    strTemplateFoot = m_TemplateTou_f

                    strTemplateFoot = strTemplateFoot.Replace("[[ %更新日% ]]", cCommon.UpDateNoWrite())
                    ' The foot reuses strHeader from the head, so the breadcrumb appears at both
                    ' ends of the page. Its href is filled by the top-page replacement on the next
                    ' line.
                    strTemplateFoot = strTemplateFoot.Replace("[[ %ページ履歴リンク% ]]", strHeader)
                    strTemplateFoot = strTemplateFoot.Replace("[[ %トップページリンク% ]]", strGoTopTouFileName)

                    strTemplateFoot = cCommon.ReplaceCompanyInfo(strTemplateFoot)

                    strTemplateFoot = cl_FixedKey.ReplaceKeyTou(strTemplateFoot, False, 0)

                    sb.AppendLine(strTemplateFoot)

                    'キャンセル時の対応　追加
                    'ここまで来たら書き込み
                    cCommon.FileWrite(strTouPageFileName, sb.ToString, Encoding.GetEncoding("Shift_JIS"))

                    'テンポラリクリア
                    sb.Length = 0
                Next
            Next

        Catch ex As Exception
            ' Any exception ends all remaining pages: it is logged, stored on the form, and
            ' p_blnCancel is set, which also stops StartProcess from running the phone pages.
            cLogger.LogWrite("[MakeTouList]" & ex.Message, cLogger.MessageType.Err, ex)
            _Form1.p_Exception = ex
            _Form1.p_blnCancel = True
        Finally
            ' The connection is closed only when it was actually set, since cnString starts as
            ' Nothing; sb is dropped whether the run finished or failed.
            If cnString Is Nothing = False Then
                cDBAccess.CloseDB(cnString)
            End If

            sb = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' テンプレートファイルの読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadListTemplate()

        ' All eight templates are read again on every MakeTouList call, so a template edit takes
        ' effect on the next run. Each path is built from AppPath, B_Temp\TempTou\ and the file
        ' name constant.
        m_TemplateTou_hK = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_HK)
        m_TemplateTou_hJ = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_HJ)
        m_TemplateTou_f = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_F)
        m_TemplateTou_li_TK = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_LIST_TK)
        m_TemplateTou_li_TM = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_LIST_TM)
        m_TemplateTou_li_TT = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_LIST_TT)
        m_TemplateTou_li_TI = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_LIST_TI)
        m_TemplateTou_li_TZ = cCommon.FileRead(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Temp\TempTou\" & TMP_LIST_TZ)

    End Sub

    ''' <summary>
    ''' 棟一覧ページ作成
    ''' </summary>
    ''' <param name="strKana"></param>
    ''' <param name="ArrayTitle"></param>
    ''' <param name="Links"></param>
    ''' <param name="ImageLink"></param>
    ''' <param name="strList"></param>
    ''' <param name="intKosuu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeTouListPage(ByVal strKana As String,
                                     ByRef ArrayTitle() As String,
                                     ByRef Links() As String,
                                     ByRef ImageLink() As cDefine.STRUCT_PICTURE,
                                     ByVal strToupageTarget As String,
                                     ByRef strList() As String,
                                     ByRef intKosuu() As Integer,
                                     ByVal intMode As Integer) As String
        ' Renders one kana-row section: a heading carrying an anchor id, one buildingbox for each
        ' index of ArrayTitle, and a page-top link. All array arguments are parallel and must be
        ' at least as long as ArrayTitle. Links receives the caller's strFuri, so both the heading
        ' and the picture link to the detail page. intMode selects the HpColor entry that holds
        ' the message options.
        Dim i As Integer
        Dim intWidht, intHeight As Long
        Dim sb As New System.Text.StringBuilder
        Dim strSymbol As String = String.Empty
        Dim strOut As String
        Dim strTemp As String = strKana


        ' Maps the half-width row letter returned by GetKanaRow to the anchor id used by
        ' Makekanalink, for example ｶ to ka and その他 to ot. Any other value leaves the id empty.
        If strTemp = "ｱ" Then
            strSymbol = "a"

        ElseIf strTemp = "ｶ" Then
            strSymbol = "ka"

        ElseIf strTemp = "ｻ" Then
            strSymbol = "sa"

        ElseIf strTemp = "ﾀ" Then
            strSymbol = "ta"

        ElseIf strTemp = "ﾅ" Then
            strSymbol = "na"

        ElseIf strTemp = "ﾊ" Then
            strSymbol = "ha"

        ElseIf strTemp = "ﾏ" Then
            strSymbol = "ma"

        ElseIf strTemp = "ﾔ" Then
            strSymbol = "ya"

        ElseIf strTemp = "ﾗ" Then
            strSymbol = "ra"

        ElseIf strTemp = "ﾜ" Then
            strSymbol = "wa"

        ElseIf strTemp = "その他" Then
            strSymbol = "ot"

        End If

        With sb
            .Length = 0
            ' The visible label widens the row letter and adds 行, so ｶ is shown as カ行; その他 is
            ' printed as it is.
            .AppendLine("       <div class=""T-kanaLinkRow"">")
            '===============================================
            '           <a id="digit_k" style="font-size:15px;font-weight:bold;margin-left:10px" >数字行</a>
            '===============================================
            .AppendLine("           <a id=""" & strSymbol & """ style=""font-size:15px;font-weight:bold;margin-left:10px"" >" & If(strKana <> "その他", StrConv(strKana, vbWide) & "行", "その他") & "</a>")
            '---------------------------------------------------
            .AppendLine("       </div>")
            .AppendLine("       <div class=""section"">")

            ' UBound throws if ArrayTitle is Nothing, which ends the run through the caller's
            ' Catch; a one-element array renders one box.
            For i = 0 To UBound(ArrayTitle)
                '========================================================
                '         <div class="buildingbox">
                '========================================================
                .AppendLine("         <div class=""buildingbox"">")
                ' With the message option on, a box whose intKosuu value is 0 is wrapped in
                ' buildingboxmsg together with the configured message. The closing tag comes from
                ' the identical test after the details list, so both conditions must change
                ' together.
                If cProperty.HpColor(intMode).blnTouListMsgFg Then
                    If intKosuu(i) = 0 Then
                        .AppendLine("          <div class=""buildingboxmsg"">")
                        .AppendLine("            <p>" & cProperty.HpColor(intMode).strTouListDispMsg & "</p>")
                    End If

                End If


                '========================================
                '           <h3>
                '             <a href="" target=""></a>
                '           </h3>
                '=========================================
                .AppendLine("           <h3>")
                .AppendLine("             <a href=""" & Links(i) & """ target=""" & CStr(strToupageTarget) & """>" & ArrayTitle(i) & "</a>")
                .AppendLine("           </h3>")

                '=======================================================
                '            <div class="buildingsum-mix">
                '===============================================
                .AppendLine("           <div class=""buildingsum-mix"">")
                ' The picture block is emitted only when the file exists on disk, so a building
                ' without a photo shows just its details list.
                If File.Exists(ImageLink(i).FullPath) Then
                    .AppendLine("           <div class=""buildingsum-l"">")
                    .AppendLine("            <a href=""" & CStr(Links(i)) & """>")
                    ' The value left in the third argument of GetPicWidthHeight goes to the height
                    ' attribute and the fourth to width. MakeTouListPh uses the same pairing with
                    ' work_longY and work_longX; 90 is passed here and 80 on phone pages.
                    Call cCommon.GetPicWidthHeight(ImageLink(i).FullPath, 90, intWidht, intHeight, False)

                    .AppendLine("                <img src=""" & ImageLink(i).RelativePath & """ alt=""" & CStr(ArrayTitle(i)) & """ title=""" & CStr(ArrayTitle(i)) & """ width=""" & intHeight & """ height=""" & intWidht & """>")
                    .AppendLine("            </a>")
                    .AppendLine("           </div>")
                End If
                .AppendLine("          " & vbTab & "<dl class=""buildingsum-r"">")

                ' strList(i) is the list template filled by CustomReplaceTou, placed inside the
                ' buildingsum-r dl.
                .AppendLine(strList(i))

                .AppendLine("          " & vbTab & "</dl>")
                .AppendLine("           </div>")

                '-----------------------------------------------------------------------------------------------------------------
                'メッセージ非表示の場合の対応
                '-----------------------------------------------------------------------------------------------------------------
                If cProperty.HpColor(intMode).blnTouListMsgFg Then
                    If intKosuu(i) = 0 Then
                        .AppendLine("          </div>")
                    End If
                End If
                '========================================================
                '                  </div>
                '========================================================
                .AppendLine("         </div>")
            Next

            '=================================================================
            '             <div class="tou-block-footer"><a href="#IchiTop">▲ページトップ</a></div>
            '=================================================================
            .AppendLine("       </div>")
            .AppendLine("       <div class=""tou-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")
        End With

        strOut = sb.ToString
        sb = Nothing

        Return strOut

    End Function

    ''' <summary>
    ''' 五十音リンクの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Makekanalink() As String
        ' Builds the fixed navigation bar: ten kana row links separated by slashes plus その他, with
        ' hrefs that match the ids MakeTouListPage assigns. It takes no input and returns the same
        ' HTML on every call.
        Dim sb As New StringBuilder
        Dim strOut As String
        With sb
            .Length = 0
            .AppendLine("   <div class=""T-kanaLink"">")
            .Append("     <a href=""#a"">ア行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#ka"">カ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#sa"">サ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#ta"">タ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#na"">ナ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#ha"">ハ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#ma"">マ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#ya"">ヤ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#ra"">ラ行</a>")
            .AppendLine("/ ")
            .Append("     <a href=""#wa"">ワ行</a>")
            .AppendLine("/ ")
            .AppendLine("     <a href=""#ot"">その他</a>")
            .AppendLine("   </div>")
        End With

        strOut = sb.ToString
        sb = Nothing

        Return strOut

    End Function
    ''' <summary>
    ''' 五十音区分のインデックスを返す
    ''' </summary>
    ''' <param name="strKana"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetKanaRow(ByVal strKana As String) As String
        ' Returns the half-width katakana letter that starts the kana row of the first character,
        ' or その他. The input is converted to katakana and then to narrow width, so hiragana and
        ' full-width katakana are treated alike. Voiced marks split off in narrow form, so が
        ' becomes ｶﾞ and lands in the ｶ row.
        Dim i As Integer


        strKana = StrConv(strKana, VbStrConv.Katakana)

        strKana = StrConv(strKana, 8)


        '１文字目が記号の場合
        GetKanaRow = "その他"

        ' The range string holds ten three-character groups such as ｱ-ｵ, so i takes the values 1,
        ' 4, ..., 28. Like tests the first character against each bracketed range, and the first
        ' match wins. For example, とうきょう becomes ﾄｳｷｮｳ, fails [ｱ-ｵ], [ｶ-ｺ] and [ｻ-ｿ], matches
        ' [ﾀ-ﾄ], and returns ﾀ.
        For i = 1 To 28 Step 3
            If strKana Like "[" & Mid("ｱ-ｵｶ-ｺｻ-ｿﾀ-ﾄﾅ-ﾉﾊ-ﾎﾏ-ﾓﾔ-ﾖﾗ-ﾛﾜ-ﾝ", i, 3) & "]*" Then
                ' Characters outside every range, such as ｦ, small kana, ｰ, digits, letters or an
                ' empty string, leave the その他 default in place.
                GetKanaRow = Mid("ｱ-ｵｶ-ｺｻ-ｿﾀ-ﾄﾅ-ﾉﾊ-ﾎﾏ-ﾓﾔ-ﾖﾗ-ﾛﾜ-ﾝ", i, 1)
                Exit For
            End If
        Next
    End Function

    '＜棟一覧作成＞----------------------------------------------------------------------------
    Private Sub MakeTouListPh()
        ' Builds one phone page per visible category and outer pass, writing the head, the item
        ' cards and the footer inline rather than from templates, and saves it to
        ' AppPath\B_Html\g_bukkenph{n}.html. Buildings are not grouped by kana: non-symbol rows
        ' come in table order, followed by the symbol-led ones. Category selection, default texts
        ' and error handling mirror MakeTouList.
        Dim blnVisible As Boolean
        Dim cnString As OleDbConnection
        cnString = Nothing

        Dim intStartNo As Integer
        Dim sb As New System.Text.StringBuilder
        Dim sbItem As New System.Text.StringBuilder

        Dim strListPageTitle As String = String.Empty
        Dim strListFileName As String = String.Empty
        Dim strListFilePath As String
        Dim strKeyWord As String = String.Empty
        Dim strDescription As String = String.Empty
        Dim strTitle As String = String.Empty

        Dim clFixedKey As cFixedKey
        clFixedKey = New cFixedKey(False, True)
        Dim strSyubetuSymbol As String
        ' work_longY and work_longX receive the picture size from GetPicWidthHeight and are used
        ' in the inline style.
        Dim work_longY, work_longX As Long

        Dim enHpColor As cDefine.HP_CATEGORY_COLOR_CLASS
        ' stPicture is reused for every building; both of its paths are overwritten before each
        ' use, so no value leaks from one row to the next.
        Dim stPicture As New cDefine.STRUCT_PICTURE

        Try

            ' As in MakeTouList, pass 0 covers categories 0 to 4 and pass 1 only 3 and 4. The file
            ' name depends only on the category, so pass 1 replaces those two pages. Cancel is
            ' checked per pass and per row, not per category.
            For intSyubetu As Integer = 0 To 1

                If _Form1.p_blnCancel Then Continue For

                If intSyubetu = 0 Then
                    intStartNo = 0
                Else
                    intStartNo = 3
                End If

                enHpColor = cProperty.HpColor(intSyubetu)

                For intCnt As Integer = intStartNo To 4
                    '----------------------------------------
                    '■HPの設定
                    '----------------------------------------
                    Select Case intCnt
                        Case 0
                            blnVisible = cProperty.gHp.blnVisible_k     '土地面積
                        Case 1
                            blnVisible = cProperty.gHp.blnVisible_m     '間取
                        Case 2
                            blnVisible = cProperty.gHp.blnVisible_t     '建物面積
                        Case 3
                            blnVisible = cProperty.gHp.blnVisible_z     '居住中
                        Case 4
                            blnVisible = cProperty.gHp.blnVisible_i     'その他
                    End Select


                    ' A hidden category writes no phone page and leaves any earlier file in place.
                    If blnVisible = False Then
                        Continue For
                    End If

                    ' Each page has two names. strListFileName is the canonical URL, the PC page
                    ' under gHp.strSyousai. strListFilePath is the file written here, which the PC
                    ' head links to as its phone version.
                    strSyubetuSymbol = cCommon.SyubetuSymbolGet(intCnt)


                    '---------------------------------------------------------------------------
                    '  属性に応じた一覧ページの作成を行う
                    '---------------------------------------------------------------------------
                    'ページ名
                    strListFileName = cCommon.ConfirmSlash(cProperty.gHp.strSyousai) & LIST_PAGENAME & CStr(intCnt) & ".html"
                    'ファイル名
                    strListFilePath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\g_bukkenph" & CStr(intCnt) & ".html"

                    '存在する場合は削除
                    If strListFilePath <> "" AndAlso File.Exists(strListFilePath) Then File.Delete(strListFilePath)

                    With enHpColor
                        Select Case intCnt
                            ' Same text groups as MakeTouList: 0 and 3 read the _kz fields, 1 and
                            ' 4 the _mi fields, and 2 the _t fields. Link targets and top-page
                            ' links are not used on phone pages.
                            Case 0, 3
                                '土地種別設定
                                strListPageTitle = .strTouPageTitle_kz

                                strKeyWord = .strTouListKeyWord_kz
                                strDescription = .strTouListDescription_kz

                                '***** タイトル設定 ***** 
                                strTitle = .strTouTitle_kz
                            Case 1, 4
                                '棟種別設定
                                strListPageTitle = .strTouPageTitle_mi

                                strKeyWord = .strTouListKeyWord_mi
                                strDescription = .strTouListDescription_mi

                                '***** タイトル設定 ***** 
                                strTitle = .strTouTitle_mi
                            Case 2
                                '棟種別設定
                                strListPageTitle = .strTouPageTitle_t

                                strKeyWord = .strTouListKeyWord_t
                                strDescription = .strTouListDescription_t

                                '***** タイトル設定 ***** 
                                strTitle = .strTouTitle_t
                        End Select
                    End With

                    'タイトル設定
                    If strTitle = "" Then
                        ' Defaults match the PC page. The title gets ",company" when a company is
                        ' set, the keywords become the title plus the global keyword, and the
                        ' description is the fixed sentence containing the company.
                        strTitle = strListPageTitle & If(cProperty.gHp.strCompany = "", "", "," & cProperty.gHp.strCompany)
                    End If

                    If strKeyWord = "" Then
                        strKeyWord += strListPageTitle
                        strKeyWord += If(strKeyWord = "", "", "," & cProperty.gHp.strKeyWord)
                    End If

                    If strDescription = "" Then
                        strDescription = "不動産物件情報は" & cProperty.gHp.strCompany & "にお任せ下さい。"
                    End If

                    With sb
                        '---------------------------------------------------------------
                        ' 定型部分書込み.html
                        '---------------------------------------------------------------
                        'DocType宣言$Head項目
                        .AppendLine("<!DOCTYPE html>")
                        .AppendLine("<html lang=""ja"">")
                        .AppendLine("<head>")
                        ' The declared charset matches the Shift-JIS encoding passed to FileWrite
                        ' when the page is saved.
                        .AppendLine("<meta charset=""Shift-JIS"">")
                        .AppendLine("<meta http-equiv=""content-script-type"" content=""text/javascript"" />")

                        .AppendLine("<title>" & strTitle & "</title>")

                        .AppendLine("<meta name=""keywords"" content=""" & strKeyWord & """/>")
                        .AppendLine("<meta name=""description"" content=""" & strDescription & """/>")

                        .AppendLine("<meta name=""viewport"" content=""width=device-width, initial-scale=1, maximum-scale=1, user-scalable=no"">")

                        .AppendLine("<link rel=""canonical"" href=""" & strListFileName & """/>")

                        ' The stylesheet paths are relative, so they resolve against B_Html, where
                        ' this page is written; the g\4 picture paths use the same base.
                        .AppendLine("<link href=""g/css/common.css"" rel=""stylesheet"" type=""text/css"" media=""all"" charset=""Shift-JIS"" />")
                        .AppendLine("<link href=""g/css/tou_list.css"" rel=""stylesheet"" type=""text/css"" media=""all"" charset=""Shift-JIS"" />")

                        .AppendLine("</head>")
                        .AppendLine("<body>")

                        .AppendLine("<h1 class=""header1"">" & strListPageTitle & "</h1>")
                        .AppendLine("<div id=""res_navi"">")
                        .AppendLine("</div>")
                        '物件データ作成　Start
                        .AppendLine("<div id=""contents"">")

                        ' These locals live inside the category loop but are not reset by Dim on
                        ' each iteration, because VB keeps a block local's value across
                        ' iterations; intWk and intIdxOsonota are therefore cleared explicitly
                        ' below.
                        Dim intIdx, intIdxOsonota As Integer
                        Dim blnDataRead As Boolean
                        Dim dr() As System.Data.DataRow
                        Dim drw As System.Data.DataRow
                        Dim strAddress As String
                        Dim intWk() As Integer

                        Erase intWk
                        intIdxOsonota = 0

                        '------------------------------------------------------
                        'DataTableから種別の適合する行を抽出
                        '同一棟内にある物件を郡と見做す
                        dr = cProperty.DtTou.Select("種別=" & CStr(intCnt))
                        ' With no rows in the category, the page still gets its head, an empty
                        ' contents div and the footer.
                        If dr.Length > 0 Then

                            'AccessDBのオープン
                            cDBAccess.OpenDB(True)

                            blnDataRead = False
                            '読み込んだデータをセット
                            For Each drw In dr

                                ' A cancel skips the remaining rows, but the symbol rows already
                                ' collected and the rest of the page are still written.
                                If _Form1.p_blnCancel Then Continue For

                                ' Same punctuation test as on the PC page. A match only records
                                ' 棟番号 in intWk, and that row is rendered by the second loop; rows
                                ' with an empty furigana skip the test and are rendered here in
                                ' order.
                                If drw("棟物件名フリガナ").ToString <> "" Then
                                    '一語目をカタカナに変換
                                    strAddress = StrConv(drw("棟物件名フリガナ").ToString, VbStrConv.Katakana)

                                    '一語目を半角に変換
                                    strAddress = StrConv(drw("棟物件名フリガナ").ToString, 8)

                                    '記号かの判定
                                    If Regex.IsMatch(strAddress.Substring(0, 1), REGAX_PATTERN) Then
                                        ReDim Preserve intWk(intIdxOsonota)
                                        intWk(intIdxOsonota) = Val(drw("棟番号"))
                                        intIdxOsonota = intIdxOsonota + 1
                                        Continue For
                                    End If

                                End If

                                '***** 画像イメージパス ***** 
                                stPicture.RelativePath = Replace("g\" & PATH_T_PICTURE4 & CStr(CInt(drw("棟番号"))) & "p4.jpg", "\", "/")
                                stPicture.FullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\g\4\" & CStr(CInt(drw("棟番号"))) & "p4.jpg"

                                ' The size is fetched for every row, but it is used only if the
                                ' picture file exists.
                                Call cCommon.GetPicWidthHeight(stPicture.FullPath, 80, work_longY, work_longX, False)

                                .AppendLine("  <div class=""bukken_box"">")
                                .AppendLine("    <h2 class=""header2""><span class=""bukken_icon"">" & drw("種目").ToString & "</span>" & drw("棟物件名").ToString & "</h2>")
                                ' The whole card links to the phone detail page in a new window;
                                ' 棟番号 12 gives g/syousaiph/12dat.html.
                                .AppendLine("           <a href=""" & Replace("g\syousaiph/" & CStr(CInt(drw("棟番号"))) & "dat.html", "\", "/") & """ target=""_blank"" title=""" & drw("棟物件名").ToString & """>")
                                .AppendLine("      <table>")
                                .AppendLine("        <tbody><tr>")
                                'NO073画像ないときIMG削除
                                If File.Exists(stPicture.FullPath) Then
                                    .AppendLine("          <td class=""images"">")
                                    .AppendLine("            <img src=""" & stPicture.RelativePath & """ alt=""" & drw("棟物件名").ToString & """ title=""" & drw("棟物件名").ToString & """ style=""width:" & work_longX & "px; height:" & work_longY & "px;"" >")
                                    .AppendLine("          </td>")
                                End If
                                .AppendLine("          <td class=""link_arrow"">")
                                .AppendLine("            <dl>")

                                ' The item block is assembled as placeholder text in sbItem and
                                ' then filled from this row by CustomReplaceTou. The closing dl is
                                ' part of sbItem, while the opening dl is written straight to sb.
                                sbItem.AppendLine("              <dt>")
                                '価格(棟)
                                sbItem.AppendLine("                価格：<span class=""price"">[[ %価格(棟)% ]]</span>")
                                sbItem.AppendLine("              </dt>")
                                sbItem.AppendLine("              <dt>")
                                sbItem.AppendLine("                所在地：[[ %住所1% ]]")
                                sbItem.AppendLine("              </dt>")
                                sbItem.AppendLine("              <dt>")
                                sbItem.AppendLine("                交通：[[ %交通% ]]")
                                sbItem.AppendLine("              </dt>")
                                ' The fourth line depends on the category: 0, 1 and 4 show the
                                ' floor plan, 2 the land area, and 3 the building area.
                                Select Case intCnt
                                    Case 0, 1, 4
                                        sbItem.AppendLine("              <dt>")
                                        sbItem.AppendLine("                間取：[[ %間取(棟)% ]]")
                                        sbItem.AppendLine("              </dt>")
                                    Case 2
                                        sbItem.AppendLine("              <dt>")
                                        sbItem.AppendLine("                土地面積：[[ %土地面積(棟)% ]]")
                                        sbItem.AppendLine("              </dt>")
                                    Case 3
                                        sbItem.AppendLine("              <dt>")
                                        sbItem.AppendLine("                建物面積：[[ %建物面積(棟)% ]]")
                                        sbItem.AppendLine("              </dt>")
                                End Select
                                sbItem.AppendLine("              </dl>")

                                .AppendLine(clFixedKey.CustomReplaceTou(sbItem.ToString(), drw, cnString, 0))

                                ' sbItem is emptied after each use; without this, every card would
                                ' repeat the items of all earlier rows.
                                sbItem.Length = 0
                                sbItem.Clear()

                                .AppendLine("            </td>")
                                .AppendLine("        </tr>")
                                .AppendLine("      </tbody></table>")
                                .AppendLine("    </a>")
                                .AppendLine("  </div>")
                            Next
                            '棟名称の最初の文字が記号の場合
                            If intWk Is Nothing = False AndAlso cCommon.SafeArrayGetDim(intWk) <> 0 Then


                                ' Symbol-led buildings are rendered last with the same card
                                ' markup. Each is looked up across all of DtTou by 棟番号, and its
                                ' first matching row is used.
                                For intIdx = 0 To UBound(intWk)

                                    dr = cProperty.DtTou.Select("棟番号=" & CStr(intWk(intIdx)))


                                    '***** 画像イメージパス ***** 
                                    stPicture.RelativePath = Replace("g\" & PATH_T_PICTURE4 & CStr(CInt(dr(0)("棟番号"))) & "p4.jpg", "\", "/")
                                    stPicture.FullPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\g\4\" & CStr(CInt(dr(0)("棟番号"))) & "p4.jpg"

                                    Call cCommon.GetPicWidthHeight(stPicture.FullPath, 80, work_longY, work_longX, False)

                                    .AppendLine("  <div class=""bukken_box"">")
                                    .AppendLine("    <h2 class=""header2""><span class=""bukken_icon"">" & dr(0)("種目").ToString & "</span>" & dr(0)("棟物件名").ToString & "</h2>")
                                    .AppendLine("           <a href=""" & Replace("g\syousaiph/" & CStr(CInt(dr(0)("棟番号"))) & "dat.html", "\", "/") & """ target=""_blank"" title=""" & dr(0)("棟物件名").ToString & """>")
                                    .AppendLine("      <table>")
                                    .AppendLine("        <tbody><tr>")
                                    'NO073画像ないときIMG削除
                                    If File.Exists(stPicture.FullPath) Then
                                        .AppendLine("          <td class=""images"">")
                                        .AppendLine("            <img src=""" & stPicture.RelativePath & """ alt=""" & dr(0)("棟物件名").ToString & """ title=""" & dr(0)("棟物件名").ToString & """ style=""width:" & work_longX & "px; height:" & work_longY & "px;"" >")
                                        .AppendLine("          </td>")
                                    End If
                                    .AppendLine("          <td class=""link_arrow"">")
                                    .AppendLine("            <dl>")

                                    sbItem.AppendLine("              <dt>")
                                    '価格(棟)
                                    sbItem.AppendLine("                価格：<span class=""price"">[[ %価格(棟)% ]]</span>")
                                    sbItem.AppendLine("              </dt>")
                                    sbItem.AppendLine("              <dt>")
                                    sbItem.AppendLine("                所在地：[[ %住所1% ]]")
                                    sbItem.AppendLine("              </dt>")
                                    sbItem.AppendLine("              <dt>")
                                    sbItem.AppendLine("                交通：[[ %交通% ]]")
                                    sbItem.AppendLine("              </dt>")
                                    Select Case intCnt
                                        Case 0, 1, 4
                                            sbItem.AppendLine("              <dt>")
                                            sbItem.AppendLine("                間取：[[ %間取(棟)% ]]")
                                            sbItem.AppendLine("              </dt>")
                                        Case 2
                                            sbItem.AppendLine("              <dt>")
                                            sbItem.AppendLine("                土地面積：[[ %土地面積(棟)% ]]")
                                            sbItem.AppendLine("              </dt>")
                                        Case 3
                                            sbItem.AppendLine("              <dt>")
                                            sbItem.AppendLine("                建物面積：[[ %建物面積(棟)% ]]")
                                            sbItem.AppendLine("              </dt>")
                                    End Select
                                    sbItem.AppendLine("              </dl>")

                                    .AppendLine(clFixedKey.CustomReplaceTou(sbItem.ToString(), dr(0), cnString, 0))

                                    sbItem.Length = 0
                                    sbItem.Clear()

                                    .AppendLine("            </td>")
                                    .AppendLine("        </tr>")
                                    .AppendLine("      </tbody></table>")
                                    .AppendLine("    </a>")
                                    .AppendLine("  </div>")
                                Next
                            End If

                        End If
                        ' Closes the contents div opened before the rows, whether or not any rows
                        ' were found.
                        .AppendLine("</div>")

                        '---------------------------------------------------------------------------
                        '  フッダーの設定
                        '---------------------------------------------------------------------------
                        '<!-- /#contents -->
                        .AppendLine("<div id=""footer"">")
                        .AppendLine("   <div id=""info_block"">")
                        .AppendLine("       <div id=""bottom_company"">")
                        .AppendLine("CopyRight(c) " & Now().Year & " " & cProperty.gHp.strCompany & " Co.,Ltd All Rights Reserved    </div>")
                        .AppendLine("   </div>")
                        .AppendLine("</div>")
                        '<!-- /#footer -->
                        .AppendLine("</body>")
                        .AppendLine("</html>")
                    End With

                    '------------------実際のファイル書き込み.html
                    cCommon.FileWrite(strListFilePath, sb.ToString, Encoding.GetEncoding("Shift-JIS"))
                    ' sb is reused for the next category, so it is emptied right after the write.
                    sb.Length = 0
                    sb.Clear()

                Next

            Next

        Catch ex As Exception
            ' Errors are handled as in MakeTouList: the message is logged with the
            ' [MakeTouListPhone] prefix, the exception is stored on the form, and p_blnCancel is
            ' set.
            cLogger.LogWrite("[MakeTouListPhone]" & ex.Message, cLogger.MessageType.Err, ex)
            _Form1.p_Exception = ex
            _Form1.p_blnCancel = True
        Finally
            If cnString Is Nothing = False Then
                cDBAccess.CloseDB(cnString)
            End If
            sb = Nothing
            sbItem = Nothing

        End Try

    End Sub

End Class
