''' <summary>
''' Collects the program's fixed values as constants: database, executable, folder, file, image and
''' style-sheet names, type letters and numeric codes. It also holds plain data holders that carry
''' website output settings and picture, station, train and page records between other code.
''' Everything is nested in one class, and Const members are implicitly Shared, so callers reach
''' them as cDefine.Name or cDefine.TypeName without creating an instance. The settings and record
''' classes hold no logic; they only carry values that other code fills and reads. Several enums
''' give the same number to more than one member, so code that compares them works by value, not by
''' name. Constant strings are copied into each caller when it is compiled, so a change here reaches
''' other projects only after they are rebuilt.
''' </summary>
Public Class cDefine

    ''' <summary>
    ''' The three database names spell out the "B_db\" folder in their own text rather than building
    ''' on DBPath. Changing DBPath alone therefore leaves these paths pointing at the old folder.
    ''' They are relative paths with backslash separators, so they resolve against the current
    ''' directory unless joined to a base folder.
    ''' </summary>
    Public Const DataBaseNm As String = "B_db\B8ProDB.mdb"
    ''' <summary>
    ''' The work and copy databases differ from the main one only in the text before ".mdb", so all
    ''' three sit in the same folder and must keep distinct names to avoid overwriting each other.
    ''' </summary>
    Public Const WorkDataBaseName As String = "B_db\B8ProDBWorkHp.mdb"
    Public Const CopyDataBaseName As String = "B_db\B8ProDBCopyHp.mdb"
    Public Const DreamNm As String = "B8Pro.exe"
    Public Const DreamMsNm As String = "B8ProMulti.exe"

    Public Const DatabasePassword As String = "<DATABASE_PASSWORD>"

    ''' <summary>
    ''' The "B" at the start of B_db, B_Temp, B_log, B_Html, B_system and the B_Sys names below is
    ''' typed into each constant. It is not taken from this symbol, so changing Edition_Symbol
    ''' renames none of those folders or files.
    ''' </summary>
    Public Const Edition_Symbol As String = "B"

    Public Const SERIES_NAME_PROGRE As String = "＠dream-Progre"

    '-----FTPアップロード時のRootフォルダ作成用
    Public Const pOptionFolder As String = "option/"
    ''' <summary>
    ''' OptionFolder names the same folder as pOptionFolder but ends in a backslash instead of a
    ''' slash. The p-prefixed slash forms (pOptionFolder, pSreachFolder, pMovieFolder) fit FTP and
    ''' web paths, and the backslash forms fit local Windows paths, so renaming one member of a pair
    ''' needs the same change in the other.
    ''' </summary>
    Public Const OptionFolder As String = "option\"

    '-----js用フォルダ作成用
    Public Const pSreachFolder As String = "srch/"

    ''' <summary>
    ''' pMovieFolder pairs with MovieFilePath further down: both name the folder "a", one with a
    ''' slash and one with a backslash.
    ''' </summary>
    Public Const pMovieFolder As String = "a/"    '動画対応

    ''' <summary>
    ''' The PATH_ names carry no trailing separator, unlike DBPath, TempFilePath, HtmlFilePath and
    ''' SysFilePath. For example, HtmlFilePath &amp; PATH_JS gives "B_Html\js", but PATH_JS &amp;
    ''' NEXTUPDATE_JS gives "jskoushinyotei.js". Joining one of these to a file name needs
    ''' Path.Combine or an added separator.
    ''' </summary>
    Public Const PATH_JS As String = "js"
    Public Const PATH_IMAGES As String = "images"
    Public Const PATH_CSS As String = "css"
    Public Const PATH_GOPANO As String = "gopano"
    Public Const DBPath As String = "B_db\"
    Public Const TempFilePath As String = "B_Temp\"
    ''' <summary>
    ''' TouTempFilePath repeats "B_Temp\" literally, so it stays a subfolder of TempFilePath only
    ''' while both texts agree.
    ''' </summary>
    Public Const TouTempFilePath As String = "B_Temp\TempTou\"
    Public Const LogDir As String = "B_log"
    ''' <summary>
    ''' LogPath repeats LogDir's text and adds "\OutputHp" with no trailing separator. A file name
    ''' appended directly would merge into the last folder name, giving "OutputHpx" rather than
    ''' "OutputHp\x".
    ''' </summary>
    Public Const LogPath As String = "B_log\OutputHp"

    Public Const GoogleSymbol As String = "-gl"
    Public Const LocalSymbol As String = "-lc"
    Public Const pGoogleMapScript As String = "gmap.js"

    Public Const NEXTUPDATE_JS As String = "koushinyotei.js"
    Public Const POPUP_JS As String = "popup.js"

    ''' <summary>
    ''' Each of the twelve page names below is HtmlExp concatenated with a base name, which the
    ''' compiler folds into one constant; for example, HtBukNm becomes "b_bukken.html". Editing
    ''' HtmlExp, say to ".htm", changes all twelve at once. It does not change GOPANO_HTML, which
    ''' types its extension out.
    ''' </summary>
    Public Const HtmlExp As String = ".html"
    Public Const HtBukNm As String = "b_bukken" & HtmlExp
    Public Const UraBukNm As String = "b_bukken2" & HtmlExp
    Public Const HtBukNm2 As String = "b_bukken3" & HtmlExp
    Public Const UraBukNm2 As String = "b_bukken4" & HtmlExp
    Public Const ChkBukNmK As String = "bukken_chk" & HtmlExp
    Public Const ChkBukNmJ As String = "bukken_chk2" & HtmlExp
    Public Const ChkBukNmK_Member As String = "bukken_chk3" & HtmlExp
    Public Const ChkBukNmJ_Member As String = "bukken_chk4" & HtmlExp
    Public Const AreaNm As String = "area" & HtmlExp
    Public Const UraAreaNm As String = "area2" & HtmlExp
    Public Const AreaNm2 As String = "area3" & HtmlExp
    Public Const UraAreaNm2 As String = "area4" & HtmlExp

    ''' <summary>
    ''' This name has its extension typed in, so it does not follow HtmlExp.
    ''' </summary>
    Public Const GOPANO_HTML As String = "gopano.html"

    Public Const m_ToufileName As String = "g_bukken"

    Public Const SysCfgFile As String = "B_SysCfg"
    Public Const SysHpFile As String = "B_SysHp"
    Public Const SysDatFile As String = "B_SysDat"
    ''' <summary>
    ''' SysEnvFile is the only one of the four system file names that includes an extension. Code
    ''' that adds an extension to the others must not add one here.
    ''' </summary>
    Public Const SysEnvFile As String = "B_SysEnv.ini"

    Public Const GIF_SYODAN As String = "syodan"
    Public Const GIF_REACH As String = "reach"
    Public Const GIF_PAY_CHANGE As String = "pay-change"
    '新着gifファイル
    Public Const gNewMark1Path As String = "pic_new"
    ''' <summary>
    ''' The two new-mark names have no extension, unlike the ".gif" names that start on the next
    ''' line. A full file name from them needs an extension appended, while the ".gif" constants are
    ''' already complete.
    ''' </summary>
    Public Const gNewMark2Path As String = "pic_new1"
    Public Const pShintikuGif As String = "shintiku.gif"
    Public Const p360Gif As String = "home360.gif"
    Public Const pMemberGif As String = "member.gif"
    Public Const pKeyGif As String = "key.gif"
    Public Const pDescriptGif As String = "descript.gif"
    Public Const pReferenceGif As String = "reference.gif"

    '問い合わせ用名称定マスタ
    Public Const GIF_TOUSHOUDAN As String = "toushoudan"
    Public Const GIF_TOUSEIYAKU As String = "touseiyaku"
    '------------
    Public Const gBukkenbgPath As String = "bukken_bg"

    Public Const gStationbgPath As String = "station_bg"

    Public Const gDescriptionbgPath As String = "description_bg"
    '---------------------------

    Public Const gBukkenIchiran As String = "pic_bukenichiran"

    Public Const gAreaIchiran As String = "pic_areaichiran"

    Public Const gSeigenHyoji As String = "pic_bukken_closed"

    Public Const gTouheadergif As String = "touheader"
    ''' <summary>
    ''' gTouShoudangif and gTouSeiyakugif repeat the text of GIF_TOUSHOUDAN and GIF_TOUSEIYAKU but
    ''' are separate constants. Editing one of a pair leaves the other unchanged.
    ''' </summary>
    Public Const gTouShoudangif As String = "toushoudan"
    Public Const gTouSeiyakugif As String = "touseiyaku"
    Public Const gTouUridomegif As String = "bukkenclosed"

    '動画gifの追加
    Public Const gAniMoviegif As String = "animovie.gif"

    ''' <summary>
    ''' The four style-sheet names include ".css", so they can be used as file names as they stand.
    ''' </summary>
    Public Const BukkenCSSpath As String = "bukken.css"
    Public Const StationCSSpath As String = "station.css"

    Public Const DescriptionCSSpath As String = "description.css"
    Public Const TouListCss As String = "toulist.css"

    Public Const HtmlFilePath As String = "B_Html\"
    ''' <summary>
    ''' MovieFilePath ends in a backslash like HtmlFilePath, so a file name can be appended to it
    ''' directly.
    ''' </summary>
    Public Const MovieFilePath As String = "a\"                 '動画対応

    Public Const SysFilePath As String = "B_system\"
    Public Const PATH_MEMBERS As String = "kaiin"
    Public Const PATH_MAIL As String = "mail"

    Public Const SyouFilePath As String = "syousai"
    Public Const PhHtmlFolder As String = "i"

    ''' <summary>
    ''' TouFolder ends in a backslash, while SyouFilePath, PhHtmlFolder, PATH_MEMBERS and PATH_MAIL
    ''' have none. Joining a name to those needs a separator first.
    ''' </summary>
    Public Const TouFolder As String = "g\"

    ''' <summary>
    ''' These Long codes run 0 to 4. ENM_SYUBETU_MAX also uses 0, 1 and 2 for the same three names,
    ''' but its 3 is SYUBETU_ZAIGOU while here 3 is S_ZENBU. The two sets agree by number only for 0
    ''' to 2.
    ''' </summary>
    Public Const S_KODATE As Long = 0
    Public Const S_MANSYON As Long = 1
    Public Const S_TOCHI As Long = 2
    Public Const S_ZENBU As Long = 3
    Public Const S_ICHIBU As Long = 4


    ''' <summary>
    ''' These letters match the suffixes of the blnVisible_k, _m, _t, _z and _i properties in
    ''' HP_COLOR_CLASS, with I_SYMBOL paired with _i.
    ''' </summary>
    Public Const K_SYMBOL As String = "k"
    Public Const M_SYMBOL As String = "m"
    Public Const T_SYMBOL As String = "t"                       '土地
    Public Const Z_SYMBOL As String = "z"                       '全部

    Public Const I_SYMBOL As String = "i"                       '関連物件ページ用ファイル名

    '「その他オプション」の「動画」グリッド用Tagコンボに対応する定数
    Public Const MODE_KYOJYU As Integer = 0
    ''' <summary>
    ''' These are plain Integer constants, not an enum, so the compiler accepts any Integer where
    ''' they are expected. Values other than 0 and 1 are not rejected here.
    ''' </summary>
    Public Const MODE_JIGYOU As Integer = 1


    ''' <summary>
    ''' The address ends with the query key "v=", so appending a video ID gives that video's watch
    ''' page. The ID must not carry its own "?" or "v=".
    ''' </summary>
    Public Const YouTubeURL As String = "https://www.youtube.com/watch?v="

    ''' <summary>
    ''' Declared as Single, so it holds about seven significant digits. For example, 100 * FUJITUBO
    ''' gives 30.25, and results built from it stay at Single precision unless widened to Double
    ''' first.
    ''' </summary>
    Public Const FUJITUBO As Single = 0.3025

    Public Const PicSpace As Integer = 100
    Public Const PriSpace As Integer = 1000


    'ロックファイル名
    Public Const LockFileName As String = "outputhplock"

    ''' <summary>
    ''' Holds site-wide output settings as auto-implemented properties with no initializers. A new
    ''' instance therefore has Nothing in every String, 0 in every number and False in every Boolean
    ''' until filled. Most on/off options are Integer rather than Boolean, so they can hold values
    ''' other than 0 and 1. A test written as = 1 and one written as &lt;&gt; 0 give different
    ''' results for such values.
    ''' </summary>
    Public Class HP_COLOR_CLASS

        Public Property strCompany As String
        Public Property strAddress As String
        Public Property strPrTel As String
        Public Property strFax As String
        Public Property strURL As String
        Public Property strEMail As String
        Public Property strLicense As String
        Public Property strMember1 As String
        Public Property strMember2 As String
        Public Property strMember3 As String
        Public Property strMember4 As String
        Public Property strMember5 As String
        Public Property strPhURL As String
        Public Property intBCodeMode As Integer
        Public Property intTCodeMode As Integer
        Public Property intATTestMode As Integer
        Public Property intRegistMode As Integer
        Public Property intKaiinOnly As Integer
        Public Property strMemberText As String
        Public Property intMadoriIdx As Integer
        Public Property strMadoriExt As String
        Public Property strMadoriExplanatory As String
        Public Property intPhotoIdx As Integer
        Public Property strPhotoExt As String
        Public Property strPhotoExplanatory As String
        Public Property intMovieIdx As Integer
        Public Property strMovieExt As String
        Public Property strMovieExplanatory As String
        Public Property intPayChangeIdx As Integer
        Public Property intPayChangeDates As Integer
        Public Property strPayChangeExt As String
        Public Property strPayChangeExplanatory As String
        Public Property intMemberIdx As Integer
        Public Property strMemberExt As String
        Public Property strMemberExplanatory As String
        Public Property strPointExplanatory As String
        ''' <summary>
        ''' The five blnVisible_ properties are the only Boolean properties in this class. Each
        ''' suffix matches one of the type letters K_SYMBOL through I_SYMBOL.
        ''' </summary>
        Public Property blnVisible_k As Boolean
        Public Property blnVisible_m As Boolean
        Public Property blnVisible_t As Boolean
        Public Property blnVisible_z As Boolean
        Public Property blnVisible_i As Boolean
        Public Property strSyousai As String
        Public Property strTrainNm As String
        Public Property strStationNm As String
        Public Property intWalkMode As Integer
        Public Property intBukkenAddMode As Integer
        Public Property strAddText As String
        Public Property strTikunenNoInput As String
        Public Property intTikunenNoInput As Integer
        Public Property intKakuninYotei As Integer
        Public Property strFree1Name As String
        Public Property strFree2Name As String
        Public Property strFree3Name As String
        Public Property intConvMaxWidth As Integer
        Public Property intUTM As Integer
        Public Property intNewUpDate As Integer
        Public Property intNewUpFlg As Integer
        Public Property intPayChangeListing As Integer
        Public Property intPayChangeFlg As Integer
        Public Property intPayAppear As Integer
        Public Property intPayAppearBr As Integer
        Public Property intEnsenList As Integer
        Public Property intAreaList As Integer
        Public Property intSearchList As Integer
        Public Property intCellular As Integer
        Public Property intCompanyOn As Integer
        Public Property intToiawaseLink As Integer
        Public Property intEncodeEmail As Integer
        Public Property intToiawaseFrom As Integer
        Public Property intListNoMake As Integer
        Public Property intKiboEnsenList As Integer
        Public Property intVisiblePhotoComment As Integer
        Public Property intDescriptionTrain As Integer
        Public Property intTopPageLink As Integer
        Public Property strPhTop As String
        Public Property strAreaName As String
        Public Property strTokuName As String
        Public Property strSearchName As String
        Public Property strSrchGrName As String
        Public Property strNewID As String
        Public Property strPriceChangeID As String
        Public Property strTokuID As String
        Public Property intDesign As Integer
        Public Property strTitle As String
        Public Property strKeyWord As String
        Public Property strRimawari As String
        Public Property intPhPageCut As Integer
        Public Property intPicCount As Integer
        Public Property intMadoriCount As Integer
        Public Property strPhComents1 As String
        Public Property strPhComents2 As String
        Public Property strReachAlt As String
        Public Property strSyodanAlt As String
        Public Property intPhDescriptionPageMake As Integer
        Public Property strDescription As String
        Public Property strMapAttension As String
        Public Property intUseGoogleMap As Integer
        Public Property intGoogleMapNotBus As Integer
        Public Property intShowDetailsMap As Integer
        Public Property intZoomDetailsMap As Integer
        Public Property intHeightDetailsMap As Integer
        Public Property intWidthDetailsMap As Integer
        Public Property intShowDetailsMapPin As Integer
        Public Property intAddOverView As Integer
        Public Property intShowDetailsMapPh As Integer
        Public Property intZoomDetailsMapPh As Integer
        Public Property intHeightDetailsMapPh As Integer
        Public Property intWidthDetailsMapPh As Integer
        Public Property intShowDetailsMapPinPh As Integer
        Public Property intShowStreetView As Integer
        Public Property intPosStreetView As Integer
        Public Property intHeightStreetView As Integer
        Public Property intWidthStreetView As Integer
        Public Property intHideStreetView As Integer
        Public Property intShowRoute As Integer
        Public Property intPosRoute As Integer
        Public Property intHeightRoute As Integer
        Public Property intWidthRoute As Integer
        Public Property strDomain As String
        Public Property strAddOptionCurrent As String
        Public Property intReDirect As Integer
        Public Property intPayPause As Integer
        Public Property strMemberID As String
        Public Property strPassWord As String
        Public Property intRealStation As Integer
        Public Property intDateAD As Integer
        Public Property strMapBackLink As String
        Public Property strGoogleAnalyticsTracking As String
        Public Property intDeleteEditionName As Integer
        Public Property intUseFlashPage As Integer
        Public Property intMobileAddTag As Integer
        Public Property intLoanCalcOn As Integer
        Public Property intTouPage As Integer
        Public Property intKaiinAdd As Integer
        Public Property strToiawaseURL As String
        Public Property intToiawaseNo As Integer
        Public Property strMailAddress As String
        Public Property strCompName As String
        Public Property strTelNo As String
        Public Property strReply As String
        Public Property intShinchikuIcon As Integer
        Public Property strShinchiku As String
        Public Property intYoutubeUse As Integer
        ''' <summary>
        ''' The YouTube height and width are Long, while other sizes here, such as
        ''' intHeightDetailsMap, are Integer. Arithmetic mixing the two is done in Long.
        ''' </summary>
        Public Property lngYoutubeHeight As Long
        Public Property lngYoutubeWidth As Long
        Public Property intYoutubeRel As Integer
        Public Property intZipUpload As Integer
        Public Property intTodayStyle As Integer
        Public Property strUpFilePath As String
        Public Property intUseFtpClient As Integer
        Public Property strFtpCmd As String
        Public Property strCmdLine As String
        Public Property strHostName As String
    End Class

    ''' <summary>
    ''' Holds page, link, colour and style settings as auto-implemented properties that start as
    ''' Nothing, 0 or False. Colours are plain strings, so nothing here checks their format. Many
    ''' settings come in three parallel copies marked _kz, _mi and _t, and a setting added to one
    ''' copy usually needs adding to the other two.
    ''' </summary>
    Public Class HP_CATEGORY_COLOR_CLASS
        Public Property strGoTopTitle As String
        Public Property strGoTopFileName As String
        Public Property strGoTopTarget As String
        Public Property strIchiranTitle As String
        Public Property strIchiranFileName As String
        Public Property strIchiranTarget As String
        Public Property strAreaTitle As String
        Public Property strAreaFileName As String
        Public Property strAreaTarget As String
        Public Property strGoAreaTitle As String
        Public Property strGoAreaFileName As String
        Public Property strGoAreaTarget As String
        Public Property strKiboTitle As String
        Public Property strKiboFileName As String
        Public Property strKiboTarget As String
        Public Property strInquiryTitle As String
        ''' <summary>
        ''' Each of the _kz, _mi and _t groups repeats the same Title, FileName and Target trio for
        ''' the top link and the list link. Keep the three groups in step when adding or renaming a
        ''' member.
        ''' </summary>
        Public Property strGoTopTouTitle_kz As String
        Public Property strGoTopTouFileName_kz As String
        Public Property strGoTopTouTarget_kz As String
        Public Property strTouIchiranTitle_kz As String
        Public Property strTouIchiranFileName_kz As String
        Public Property strTouIchiranTarget_kz As String
        Public Property strGoTopTouTitle_mi As String
        Public Property strGoTopTouFileName_mi As String
        Public Property strGoTopTouTarget_mi As String
        Public Property strTouIchiranTitle_mi As String
        Public Property strTouIchiranFileName_mi As String
        Public Property strTouIchiranTarget_mi As String
        Public Property strGoTopTouTitle_t As String
        Public Property strGoTopTouFileName_t As String
        Public Property strGoTopTouTarget_t As String
        Public Property strTouIchiranTitle_t As String
        Public Property strTouIchiranFileName_t As String
        Public Property strTouIchiranTarget_t As String
        Public Property strToupageTarget_kz As String
        Public Property strTouPageTitle_kz As String
        Public Property strToupageTarget_mi As String
        Public Property strTouPageTitle_mi As String
        Public Property strToupageTarget_t As String
        Public Property strTouPageTitle_t As String
        Public Property strTouBukkenSortItem_kz As String
        Public Property strTouBukkenSortOrder_kz As String
        Public Property strTouBukkenSortItem_mi As String
        Public Property strTouBukkenSortOrder_mi As String
        Public Property strTouBukkenSortItem_t As String
        Public Property strTouBukkenSortOrder_t As String
        Public Property strTouListKeyWord_kz As String
        Public Property strTouListKeyWord_mi As String
        Public Property strTouListKeyWord_t As String
        Public Property strTouListDescription_kz As String
        Public Property strTouListDescription_mi As String
        Public Property strTouListDescription_t As String
        Public Property strTouTitle_kz As String
        Public Property strTouTitle_mi As String
        Public Property strTouTitle_t As String
        ''' <summary>
        ''' These Integer options repeat across _kz, _mi and _t, six options in three copies. They
        ''' start at 0 when a new instance is made.
        ''' </summary>
        Public Property intIncludeUridome_kz As Integer
        Public Property intIncludeUridome_mi As Integer
        Public Property intIncludeUridome_t As Integer
        Public Property intTouPageAddMail_kz As Integer
        Public Property intTouPageAddMail_mi As Integer
        Public Property intTouPageAddMail_t As Integer
        Public Property intTouPageAddkaiin_kz As Integer
        Public Property intTouPageAddkaiin_mi As Integer
        Public Property intTouPageAddkaiin_t As Integer
        Public Property intTouPageAddSeiyaku_kz As Integer
        Public Property intTouPageAddSeiyaku_mi As Integer
        Public Property intTouPageAddSeiyaku_t As Integer
        Public Property intTouPageAddUridome_kz As Integer
        Public Property intTouPageAddUridome_mi As Integer
        Public Property intTouPageAddUridome_t As Integer
        Public Property intTouPageAddHpUnPublic_kz As Integer
        Public Property intTouPageAddHpUnPublic_mi As Integer
        Public Property intTouPageAddHpUnPublic_t As Integer
        Public Property intLinkMode As Integer
        Public Property strLinkColor As String
        Public Property strLinkVisited As String
        Public Property intLinkPop As Integer
        Public Property strDesTarget As String
        Public Property intRelationLink As Integer
        Public Property strLinkTitle1 As String
        Public Property strLinkTitle2 As String
        Public Property strLinkAddress1 As String
        Public Property strLinkAddress2 As String
        Public Property strLinkComents1 As String
        Public Property strLinkComents2 As String
        Public Property intLinkTarget1 As Integer
        Public Property intLinkTarget2 As Integer
        Public Property intPageCutFlg As Integer
        Public Property intPageCut As Integer
        Public Property intDetailPos As Integer
        Public Property intPicField As Integer
        Public Property intWebComent As Integer
        Public Property intWebCommentLeft As Integer
        Public Property intBukkenNoHide As Integer
        Public Property intNewIconbr As Integer
        Public Property intTopLinkHide As Integer
        Public Property intIconHide As Integer
        Public Property intPicMake As Integer
        Public Property intStationLinkMode As Integer
        Public Property strStationLinkName As String
        Public Property strLayoutName As String
        Public Property strPictureName As String
        Public Property strMapName As String
        Public Property strLocalName As String
        Public Property strYachinColor1 As String
        Public Property strYachinColor2 As String
        Public Property strGoogleMapField As String
        Public Property intNowrap As Integer
        Public Property intTokuPosition As Integer
        Public Property strBukTitleForeColor As String
        Public Property strBukTitleBackColor As String
        Public Property strTokuTitleForeColor As String
        Public Property strTokuTitleBackColor As String
        Public Property strTokuLeftForeColor As String
        Public Property strTokuLeftBackColor As String
        Public Property strTokuRightForeColor As String
        Public Property strTokuRightBackColor As String
        Public Property strStTitleForeColor As String
        Public Property strStTitleBackColor As String
        Public Property strStOddForeColor As String
        Public Property strStOddBackColor As String
        Public Property strStEvenForeColor As String
        Public Property strStEvenBackColor As String
        Public Property strSyoTitleForeColor As String
        Public Property strSyoTitleBackColor As String
        Public Property strSyoContentsForeColor As String
        Public Property strSyoContentsBackColor As String
        Public Property strStationSortItem As String
        Public Property strStationSortOrder As String
        Public Property strSyuSortItem As String
        Public Property strSyuSortOrder As String
        Public Property strSrchSortItem As String
        Public Property strSrchSortOrder As String
        Public Property strExplanation As String
        Public Property intNewIconIndex As Integer
        Public Property strNewFileExt As String
        Public Property strNewExplanatory As String
        Public Property intNewDates As Integer
        Public Property intNewIconIndex2 As Integer
        Public Property strNewFileExt2 As String
        Public Property strNewExplanatory2 As String
        Public Property intNewDates2 As Integer
        Public Property strBukkenExt As String
        Public Property strAreaExt As String
        Public Property strSyodanExt As String
        Public Property strReachExt As String
        Public Property intAddTagCssB As Integer
        Public Property intAddTagCssC As Integer
        Public Property intAddTagCssS As Integer
        ''' <summary>
        ''' Five style groups follow: BukkenList, StaionList, Description, TouList and TouDetail.
        ''' Each repeats the same twelve settings: font size, font name, bold, italic, back colour,
        ''' background, update colour, next-update colour, border width, border colour, title colour
        ''' and width. A new style setting needs adding to all five groups.
        ''' </summary>
        Public Property intBukkenListFontSize As Integer
        Public Property strBukkenListFontName As String
        Public Property blnBukkenListFontBold As Boolean
        Public Property blnBukkenListFontItalic As Boolean
        Public Property strBukkenListBackColor As String
        Public Property strBukkenListBackGroundExp As String
        Public Property strBukkenListUpdateColor As String
        Public Property strBukkenListNextUpdateColor As String
        Public Property intBukkenListBorderWidth As Integer
        Public Property strBukkenListBorderColor As String
        Public Property strBukkenListTitleColor As String
        ''' <summary>
        ''' Widths are Long while font sizes and border widths are Integer.
        ''' </summary>
        Public Property lngBukkenListWidth As Long
        Public Property intStaionListFontSize As Integer
        Public Property strStaionListFontName As String
        Public Property blnStaionListFontBold As Boolean
        Public Property blnStaionListFontItalic As Boolean
        Public Property strStaionListBackColor As String
        Public Property strStaionListBackGroundExp As String
        Public Property strStaionListUpdateColor As String
        Public Property strStaionListNextUpdateColor As String
        Public Property intStaionListBorderWidth As Integer
        Public Property strStaionListBorderColor As String
        Public Property strStaionListTitleColor As String
        Public Property lngStaionListWidth As Long
        Public Property intDescriptionFontSize As Integer
        Public Property strDescriptionFontName As String
        Public Property blnDescriptionFontBold As Boolean
        Public Property blnDescriptionFontItalic As Boolean
        Public Property strDescriptionBackColor As String
        Public Property strDescriptionBackGroundExp As String
        Public Property strDescriptionUpdateColor As String
        Public Property strDescriptionNextUpdateColor As String
        Public Property intDescriptionBorderWidth As Integer
        Public Property strDescriptionBorderColor As String
        Public Property strDescriptionTitleColor As String
        Public Property lngDescriptionWidth As Long
        Public Property intTouListFontSize As Integer
        Public Property strTouListFontName As String
        Public Property blnTouListFontBold As Boolean
        Public Property blnTouListFontItalic As Boolean
        Public Property strTouListBackColor As String
        Public Property strTouListBackGroundExp As String
        Public Property strTouListUpdateColor As String
        Public Property strTouListNextUpdateColor As String
        Public Property intTouListBorderWidth As Integer
        Public Property strTouListBorderColor As String
        Public Property strTouListTitleColor As String
        Public Property lngTouListWidth As Long
        Public Property intTouDetailFontSize As Integer
        Public Property strTouDetailFontName As String
        Public Property blnTouDetailFontBold As Boolean
        Public Property blnTouDetailFontItalic As Boolean
        Public Property strTouDetailBackColor As String
        Public Property strTouDetailBackGroundExp As String
        Public Property strTouDetailUpdateColor As String
        Public Property strTouDetailNextUpdateColor As String
        Public Property intTouDetailBorderWidth As Integer
        Public Property strTouDetailBorderColor As String
        Public Property strTouDetailTitleColor As String
        Public Property lngTouDetailWidth As Long
        Public Property blnTouListMsgFg As Boolean
        Public Property strTouListDispMsg As String
        Public Property strTouListMsgBc As String
        Public Property strTouListMsgTc As String
        Public Property intTouListMsgFontSize As Integer
        Public Property intLimitFontSize As Integer
        Public Property intLocalLinkArea As Integer
        Public Property intImageLinkTarget As Integer
        Public Property intRough As Integer
        Public Property intRoughSet As Integer
        Public Property intLinkOrMail As Integer
        Public Property strHyojiMoji As String
        Public Property strLinkOrMail As String
        Public Property intTarget As Integer
        Public Property strRoughMongon As String
        Public Property strRoughExt As String
        Public Property intMailToRough As Integer
        Public Property strBreadcrumbBukkenText As String
        Public Property strBreadcrumbAreaText As String
        Public Property intBreadcrumbStation As Integer
        Public Property strBreadcrumbStationText As String
        Public Property intBreadcrumbDescription As Integer
        Public Property strBreadcrumbDescriptionText As String
        Public Property strTouHeadExt As String
        Public Property strTouShoudanExt As String
        Public Property strTouSeiyakuExt As String
        Public Property strTouUridomeExt As String
        ''' <summary>
        ''' Down payment, bonus and span are Integer for each of _kz, _mi and _t, so they cannot
        ''' hold fractions. The rate is kept as text and must be parsed before any arithmetic.
        ''' </summary>
        Public Property intLoanDownPay_kz As Integer
        Public Property intLoanDownPay_mi As Integer
        Public Property intLoanDownPay_t As Integer
        Public Property intLoanBonus_kz As Integer
        Public Property intLoanBonus_mi As Integer
        Public Property intLoanBonus_t As Integer
        Public Property intLoanSpan_kz As Integer
        Public Property intLoanSpan_mi As Integer
        Public Property intLoanSpan_t As Integer
        Public Property strLoanRate_kz As String
        Public Property strLoanRate_mi As String
        Public Property strLoanRate_t As String
    End Class

    ''' <summary>
    ''' 0 means no map is made, and it is also the default value of any field of this type.
    ''' </summary>
    Public Enum MAKE_GOOGLEMAP_TYPE

        enmNoneMake = 0
        enmDefaultType = 1
        enmTabType = 2

    End Enum

    ''' <summary>
    ''' The values 0 to 15 combine four bits: 1 for layout, 2 for picture, 4 for map and 8 for
    ''' local. For example, MODE_LAYOUT_MAP_LOCAL is 13 = 8 + 4 + 1, and (13 And 4) &lt;&gt; 0 shows
    ''' that the map part is set. The names list the parts in differing order (MODE_MAP_LAYOUT is 5,
    ''' MODE_LAYOUT_MAP_LOCAL is 13), so go by the value.
    ''' </summary>
    Public Enum PIC_LIST_TYPE

        MODE_NON_MAKE_TYPE = 0
        MODE_LAYOUT = 1
        MODE_PICTURE = 2
        MODE_LAYOUT_PICTURE = 3
        MODE_MAP = 4
        MODE_MAP_LAYOUT = 5
        MODE_MAP_PICTURE = 6
        MODE_MAP_LAYOUT_PICTURE = 7
        MODE_LOCAL = 8
        MODE_LAYOUT_LOCAL = 9
        MODE_PICTURE_LOCAL = 10
        MODE_LAYOUT_PICTURE_LOCAL = 11
        MODE_MAP_LOCAL = 12
        MODE_LAYOUT_MAP_LOCAL = 13
        MODE_PICTURE_MAP_LOCAL = 14
        ''' <summary>
        ''' 15 has all four bits set: layout, picture, map and local.
        ''' </summary>
        MODE_LAYOUT_PICTURE_MAP_LOCAL = 15
        ''' <summary>
        ''' ConfirmPicMake のローカル情報判定用：この値以上はローカル情報のビットを持つ
        ''' </summary>
        MODE_MAP_LAYOUT_PICTURE_LOCAL = 8

    End Enum

    ''' <summary>
    ''' Several names share a value: Pict_Photo and Pict_Exterior are both 2, and Pict_Movie,
    ''' Pict_Pano and Pict_Douga are all 5. Comparisons cannot tell these apart, and converting 2 or
    ''' 5 back to a name may give any of the names that share it.
    ''' </summary>
    Public Enum PIC_KIND

        Pict_All = 0
        Pict_Madori = 1
        Pict_Photo = 2
        Pict_Movie = 5
        Pict_Exterior = 2
        Pict_Pano = 5
        Pict_Douga = 5

    End Enum

    ''' <summary>
    ''' HTML中にリンクする写真のtable用構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure STRUCT_PICTURE
        ''' <summary>
        ''' A Structure, so assigning one variable to another copies both path fields. Changing the
        ''' copy leaves the original's fields unchanged.
        ''' </summary>
        Public RelativePath As String
        Public FullPath As String
    End Structure

    ''' <summary>
    ''' Every field is a String, including the counts, so values must be parsed before any numeric
    ''' comparison. Compared as text, "10" sorts before "9".
    ''' </summary>
    Public Structure STRUCT_BUKKENMAXMIN
        Public MaxKakaku As String
        Public MinKakaku As String
        Public MaxMadori As String
        Public MinMadori As String
        Public MaxTochiMen As String
        Public MinTochiMen As String
        Public MaxTateMen As String
        Public MinTateMen As String
        Public MaxKenpei1 As String
        Public MinKenpei1 As String
        Public MaxKenpei2 As String
        Public MinKenpei2 As String
        Public MaxYouseki1 As String
        Public MinYouseki1 As String
        Public MaxYouseki2 As String
        Public MinYouseki2 As String
        Public MaxBalcony As String
        Public MinBalcony As String
        Public MostPriceRange As String
        Public MostpriceCount As String
        Public HanbaiKosu As String
    End Structure

    ''' <summary>
    ''' Uses public fields on a class, so variables and list entries that hold the same instance
    ''' share changes to it. The fields start as 0 or Nothing.
    ''' </summary>
    Public Class PICTURE_DATA_CLASS

        Public lngBukkenNo As Long
        Public intKind As Integer
        Public intPrev As Integer
        Public intKaiin As Integer
        Public strComm As String
        Public strSimComm As String
        Public strFilePath As String
        Public strFilePathAbs As String
        Public strMovieFilePath As String   '動画登録対応

    End Class

    ''' <summary>
    ''' Carries only intKind, intPrev and strFilePath, the same three names as in
    ''' PICTURE_DATA_CLASS, so a conversion from that class copies just these fields.
    ''' </summary>
    Public Class PICTURE_DATA_MOBILE_CLASS

        Public intKind As Integer
        Public intPrev As Integer
        Public strFilePath As String

    End Class

    Public Class DBFIELD_ITEM_CLASS

        Public lngNo As Long
        Public strName As String
        Public strFileName As String
        Public blnAppear As Boolean

    End Class

    Public Class TOKUSEN_ITEM_CLASS

        ''' <summary>
        ''' The list starts as Nothing. It must be assigned a New List before Add or For Each, or a
        ''' NullReferenceException follows.
        ''' </summary>
        Public uTokusenM As List(Of DBFIELD_ITEM_CLASS)

    End Class

    ''' <summary>
    ''' STATION_INFO and TRAIN_CLASS share the strName, strIndName, lngNo and strReinsNo fields. A
    ''' station adds the two blnHpUp flags, which start False.
    ''' </summary>
    Public Class STATION_INFO

        Public strName As String
        Public strIndName As String
        Public lngNo As Long
        Public strReinsNo As String
        Public blnHpUp As Boolean
        Public blnHpUpJ As Boolean

    End Class

    Public Class TRAIN_CLASS

        ''' <summary>
        ''' The station list starts as Nothing and must be created before stations are added to it.
        ''' </summary>
        Public uStation As List(Of STATION_INFO)
        Public strName As String
        Public strIndName As String
        Public lngNo As Long
        Public strReinsNo As String

    End Class
    '更新履歴一覧作成用物件取得クラス
    Public Class CLASS_MAKE_HP_TABLE

        Public strHtmlName As String                              'メール配信機能追加（ファイル名とメール配信ファイル名を分ける）
        Public strHtmlName2 As String
        Public strFileName As String

        Public strAreaName As String
        Public lngTrain As Long                                             '路線コード
        ''' <summary>
        ''' lngAppearTrain is a separate field from lngTrain and carries the same route-code
        ''' comment. Both start at 0 and nothing here keeps them equal.
        ''' </summary>
        Public lngAppearTrain As Long                                             '路線コード
        Public lngStation As Long                                           '駅コード
        Public strTitle As String
        Public intSyuIndex As Integer                                       '種別
        Public intMakeMode As Integer                                       '今回更新なし物件作成モード
        Public blnAppearMode As Boolean                                     '物件掲載有無(True->出力 False->非出力)
        Public blnNewMode As Boolean                                        '新着物件作成有無(True ->出力 False->非出力)
        Public blnKakakuMode As Boolean                                     '価格変更一覧作成有無(True ->出力 False->非出力)
        ''' <summary>
        ''' The page and total counts start at 0, and this class enforces no relation between them.
        ''' </summary>
        Public intPageCount As Integer
        Public intTotalCount As Integer
        Public blnSearchMode As Boolean                                     '一括登録物件か否か を判定するフラグ m_blnIkkatuTouroku
        Public blnSearchGrMode As Boolean                                   '検索条件グループか否を判定する      m_blnSearch_GR
        Public strKeywords As String                                        'Meta　Keywordsの情報
        Public strDescription As String                                     'Meta Discriptionの情報


    End Class

    Public Class CLASS_SEARCH_GROUP

        Public lngSrchGrNo As Long
        Public strFileName As String
        Public lngSrchNo As Long
        Public strPreview As String

    End Class

    ''' <summary>
    ''' The only member is 0, which is also the default of every field of this type. An unset field
    ''' therefore reads as HP_KAIIN_KIND_IS_NONOPEN.
    ''' </summary>
    Public Enum HP_KAIIN_KIND_IS
        HP_KAIIN_KIND_IS_NONOPEN = 0
    End Enum

    ''' <summary>
    ''' The numbers 1, 2 and 5 match Pict_Madori, Pict_Photo and Pict_Movie in PIC_KIND. The two are
    ''' separate enum types, so converting with CInt before comparing them keeps the match explicit.
    ''' </summary>
    Public Enum PICTURE_KIND_IS
        KIND_IS_MADORI = 1
        KIND_IS_PICT = 2
        KIND_IS_MOVIE = 5
    End Enum

    Public Enum DATA_KIND_IS
        ''' <summary>
        ''' No member is 0, so an unset field of this type holds a value that has no name here.
        ''' </summary>
        KIND_IS_FOOTER = 1
    End Enum

    ''' <summary>
    ''' SYUBETU_MAX is one past the last kind. As a count it equals 4, so 0 To SYUBETU_MAX - 1
    ''' covers the four kinds 0 to 3.
    ''' </summary>
    Public Enum ENM_SYUBETU_MAX
        SYUBETU_KODATE = 0
        SYUBETU_MANSYON = 1
        SYUBETU_TOCHI = 2
        SYUBETU_ZAIGOU = 3
        SYUBETU_MAX = 4
    End Enum

    Public Enum HP_PUBLIC_TYPE
        ''' <summary>
        ''' Only 2 and 3 are named. The default 0 of an unset field matches neither.
        ''' </summary>
        KAIIN_OR_OPEN_TYPE = 2
        KAIIN_AND_OPEN_TYPE = 3
    End Enum

    Public Enum DISPLAY_MODE_BUKKEN_INFO
        ''' <summary>
        ''' NON_DISPLAY is 0, the default of every field of this type, so an unset field reads as
        ''' NON_DISPLAY.
        ''' </summary>
        NON_DISPLAY = 0
    End Enum

End Class
