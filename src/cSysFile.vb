Option Strict Off
Option Explicit On

''' <summary>
''' Loads settings from B_SysDat.ini, B_SysCfg.ini and B_SysHp.ini in the B_system folder under
''' cProperty.AppPath. Each read names a section, a key and the default used when the key is
''' missing. Call order matters: GetSysCfg before GetSysHpBasic on the same object, and
''' GetSysHpBasic on cProperty.gHp before GetSysHpCustom.
''' </summary>
Public Class cSysFile
    ''************************************************************************************************
    ''　機能：システムファイルB_SysDat.iniより情報を取得する
    ''　引数：なし
    ''　戻値：なし
    ''　備考：
    ''************************************************************************************************
    Public Sub GetSysDat(ByRef ghp As cDefine.HP_COLOR_CLASS)

        ' Each method here builds its INI path from cProperty.AppPath at call time and creates its
        ' profile object before the Try. An exception from that constructor is therefore not
        ' caught here and reaches the caller, while exceptions raised by the reads are swallowed
        ' below.
        Dim objProf As New CASTCommon.cPrivateProfile(CASTCommon.cCommon.VBAddBackslash(cProperty.AppPath) & "B_system\B_SysDat.ini")

        Try
            ' The With block keeps one profile object for every read. ApplicationName and KeyName
            ' are state on that object, so each GetString or GetInteger call reads whichever
            ' section and key were set last. A missing KeyName line would reread the previous key
            ' into the next field.
            With objProf
                ' RankName holds the three free-label captions and the date style. Their defaults
                ' are fixed captions, so a file without a RankName section still yields non-empty
                ' labels rather than blanks.
                .ApplicationName = "RankName"
                .KeyName = "BukkenFree1Name"
                ' Because ghp is passed ByRef, each assignment lands in the caller's variable as
                ' it happens rather than being gathered and returned at the end, which is why a
                ' failure part way leaves old and new values mixed.
                ghp.strFree1Name = CStr(.GetString("他法条例"))

                .KeyName = "BukkenFree2Name"
                ghp.strFree2Name = CStr(.GetString("提携ﾛｰﾝ"))

                .KeyName = "BukkenFree3Name"
                ghp.strFree3Name = CStr(.GetString("事前審査"))

                .KeyName = "TodayStyle"
                ' TodayStyle is the only numeric value in this method. GetInteger is given 0 as
                ' the value for a missing key, and CInt converts its result for the Integer field.
                ghp.intTodayStyle = CInt(.GetInteger(0))

            End With

        Catch ex As Exception
            ' Any exception ends reading at the key that raised it. Fields set before it keep
            ' their new values, and later ones keep the caller's values. Nothing is rethrown, so
            ' the caller cannot tell a partial read from a full one.
            If (objProf IsNot Nothing) Then objProf = Nothing
        End Try
    End Sub

    ''************************************************************************************************
    ''　機能：システムファイルB_SysCfg.iniより情報を取得する
    ''　引数：なし
    ''　戻値：なし
    ''　備考：
    ''************************************************************************************************
    Public Sub GetSysCfg(ByRef ghp As cDefine.HP_COLOR_CLASS)

        ' B_SysCfg.ini is read in six section blocks in this order: Printer, Area, Option, Member,
        ' Upload and Internet. The position of each ApplicationName line below decides which block
        ' every following key belongs to.
        Dim objProf As New CASTCommon.cPrivateProfile(CASTCommon.cCommon.VBAddBackslash(cProperty.AppPath) & "B_system\B_SysCfg.ini")

        Try
            With objProf
                ' Every Printer key defaults to an empty string, so a missing Printer section
                ' blanks these company fields rather than keeping their earlier values.
                .ApplicationName = "Printer"

                .KeyName = "Company"
                ' strCompany, strPrTel and strEMail set in this block are reused by GetSysHpBasic
                ' as the defaults for ToiawaseCN, ToiawaseTel and ToiawaseMA. Changing these keys
                ' therefore also changes what those inquiry fields fall back to.
                ghp.strCompany = CStr(.GetString(""))

                .KeyName = "Address"
                ghp.strAddress = CStr(.GetString(""))

                .KeyName = "Tel"
                ghp.strPrTel = CStr(.GetString(""))

                .KeyName = "Fax"
                ghp.strFax = CStr(.GetString(""))

                .KeyName = "URL"
                ghp.strURL = CStr(.GetString(""))

                .KeyName = "Email"
                ' The Email value also reaches GetSysHpCustom, which takes cProperty.gHp.strEMail
                ' as the default for SeigenHyojiAdress. That path sees this value only when the
                ' object filled here is cProperty.gHp itself.
                ghp.strEMail = CStr(.GetString(""))

                .KeyName = "License"
                ghp.strLicense = CStr(.GetString(""))

                .KeyName = "Member1"
                ' Member1 to Member5 go into five separate fields with no joining. The Text(n)
                ' entries of the Member section further down work differently: they are
                ' concatenated into one string.
                ghp.strMember1 = CStr(.GetString(""))
                .KeyName = "Member2"
                ghp.strMember2 = CStr(.GetString(""))
                .KeyName = "Member3"
                ghp.strMember3 = CStr(.GetString(""))
                .KeyName = "Member4"
                ghp.strMember4 = CStr(.GetString(""))
                .KeyName = "Member5"
                ghp.strMember5 = CStr(.GetString(""))

                .KeyName = "PhURL"
                ' An empty PhURL is meaningful. GetSysHpBasic treats an empty strPhURL as unset
                ' and builds one from strSyousai, so leaving this key out of the file lets Syousai
                ' decide the address.
                ghp.strPhURL = CStr(.GetString(""))

                ' Each key is read from the section most recently set in ApplicationName. Moving a
                ' key across one of these assignments changes which section it comes from.
                .ApplicationName = "Area"
                ' The Area section holds a train line name, a station name and a walk mode flag.
                ' Both names default to empty and WalkMode defaults to 0.
                .KeyName = "TrainNm"
                ghp.strTrainNm = CStr(.GetString(""))

                .KeyName = "StationNm"
                ghp.strStationNm = CStr(.GetString(""))

                .KeyName = "WalkMode"
                ghp.intWalkMode = CInt(.GetInteger(0))

                .ApplicationName = "Option"
                ' BukkenAddMode opens the Option block. Every numeric Option key defaults to 0
                ' except KakuninYotei.
                .KeyName = "BukkenAddMode"
                ghp.intBukkenAddMode = CInt(.GetInteger(0))

                .KeyName = "AddText"
                ghp.strAddText = CStr(.GetString(""))

                ' These key names carry the "str" and "int" prefixes literally, and the INI
                ' entries must be spelled the same way.
                .KeyName = "strTikunenNoInput"
                ghp.strTikunenNoInput = CStr(.GetString(""))

                .KeyName = "intTikunenNoInput"
                ghp.intTikunenNoInput = CInt(.GetInteger(0))

                .KeyName = "KakuninYotei"
                ' KakuninYotei defaults to 14. Apart from UseFtpClient further down, it is the
                ' only numeric default in this method that is not 0.
                ghp.intKakuninYotei = CInt(.GetInteger(14))

                .KeyName = "BCodeMode"
                ghp.intBCodeMode = CInt(.GetInteger(0))

                .KeyName = "TCodeMode"
                ghp.intTCodeMode = CInt(.GetInteger(0))

                .ApplicationName = "Member"
                ' Member holds up to ten free text lines, Text(0) to Text(9). The parenthesised
                ' index is part of the literal key name, so the INI entries must be written
                ' exactly as Text(0), Text(1) and so on.
                .KeyName = "Text(0)"
                ' Text(0) to Text(4) each get "<br />" appended only when non-empty, so blank
                ' entries leave no empty lines. This line starts the string afresh and discards
                ' any earlier strMemberText. GetString is called twice per key, and both calls
                ' read the same entry.
                ghp.strMemberText = .GetString("") & CStr(IIf(String.IsNullOrEmpty(.GetString("")), String.Empty, "<br />"))
                ' IIf evaluates both of its value arguments before choosing, which costs nothing
                ' here because both are constant strings. The break depends only on whether the
                ' entry is empty, so an entry holding only spaces still counts as non-empty and
                ' gets a break.
                .KeyName = "Text(1)"
                ghp.strMemberText = ghp.strMemberText & .GetString("") & CStr(IIf(String.IsNullOrEmpty(.GetString("")), String.Empty, "<br />"))
                .KeyName = "Text(2)"
                ghp.strMemberText = ghp.strMemberText & .GetString("") & CStr(IIf(String.IsNullOrEmpty(.GetString("")), String.Empty, "<br />"))
                .KeyName = "Text(3)"
                ghp.strMemberText = ghp.strMemberText & .GetString("") & CStr(IIf(String.IsNullOrEmpty(.GetString("")), String.Empty, "<br />"))
                .KeyName = "Text(4)"
                ghp.strMemberText = ghp.strMemberText & .GetString("") & CStr(IIf(String.IsNullOrEmpty(.GetString("")), String.Empty, "<br />"))
                .KeyName = "Text(5)"
                ' Text(5) to Text(9) are appended with no separator, so they join directly onto
                ' each other and onto the last of Text(0)-(4). Example: Text(0)="A", Text(1)="",
                ' Text(2)="B", Text(5)="C", Text(6)="D" gives "A<br />B<br />CD".
                ghp.strMemberText = ghp.strMemberText & .GetString("")
                ' Text(6) to Text(9) are appended the same plain way as Text(5). An empty or
                ' missing entry adds nothing, so it simply drops out of the joined text.
                .KeyName = "Text(6)"
                ghp.strMemberText = ghp.strMemberText & .GetString("")
                .KeyName = "Text(7)"
                ghp.strMemberText = ghp.strMemberText & .GetString("")
                .KeyName = "Text(8)"
                ghp.strMemberText = ghp.strMemberText & .GetString("")
                .KeyName = "Text(9)"
                ghp.strMemberText = ghp.strMemberText & .GetString("")

                ' The Upload keys hold a file path, a client flag, an outside command and a
                ' command line. All are plain strings except the UseFtpClient flag.
                .ApplicationName = "Upload"
                .KeyName = "FilePath"
                ghp.strUpFilePath = CStr(.GetString(""))

                .KeyName = "UseFtpClient"
                ' UseFtpClient defaults to 1, while most flags in this file default to 0.
                ghp.intUseFtpClient = CInt(.GetInteger(1))

                .KeyName = "OuterFtpCmdHp"
                ' The key OuterFtpCmdHp fills strFtpCmd. The field name does not follow the key,
                ' so search by the key string when tracing where this INI entry ends up.
                ghp.strFtpCmd = CStr(.GetString(""))

                .KeyName = "CommandLine"
                ghp.strCmdLine = CStr(.GetString(""))

                ' Internet is the last section read, and HostName is its only key. An exception on
                ' any earlier key means HostName keeps the value the caller passed in.
                .ApplicationName = "Internet"
                .KeyName = "HostName"
                ghp.strHostName = CStr(.GetString(""))
            End With

        Catch ex As Exception
            ' As in GetSysDat, an exception stops the read at the failing key and is not passed
            ' on; fields after it keep their earlier values.
            If objProf IsNot Nothing Then objProf = Nothing
        End Try
    End Sub
    ''************************************************************************************************
    ''　機能：システムファイルB_SysHp.iniから基本の出力情報を取得する
    ''　引数：なし
    ''　戻値：なし
    ''　備考：
    ''************************************************************************************************
    Public Sub GetSysHpBasic(ByRef ghp As cDefine.HP_COLOR_CLASS)

        ' B_SysHp.ini is shared with GetSysHpCustom. This method reads only the Homepage section,
        ' while GetSysHpCustom reads the category sections and then switches back to Homepage for
        ' its loan values.
        Dim objProf As New CASTCommon.cPrivateProfile(CASTCommon.cCommon.VBAddBackslash(cProperty.AppPath) & "B_system\B_SysHp.ini")

        Try
            With objProf

                '-------------------------------------------------------------------------------------
                ' [Homepage]

                .ApplicationName = "Homepage"

                ' Homepage is the only section set in this method, so every key below, including
                ' the inquiry and map keys near the end, must sit under Homepage to take effect.
                .KeyName = "Syousai"
                ' Syousai must be read before the PhURL fallback just below, because that fallback
                ' builds its address from the value assigned on this line.
                ghp.strSyousai = CStr(.GetString(""))

                ' strPhURL arrives from GetSysCfg's PhURL and is derived here only when empty or
                ' Nothing. The text is appended with no separator added, so Syousai "abc/" gives
                ' "abc/i/top.html". After this step strPhURL is never empty, and the ToiawaseURL
                ' derivation further down relies on that.
                If String.IsNullOrEmpty(ghp.strPhURL) = True Then
                    ghp.strPhURL = ghp.strSyousai & "i/top.html"
                End If

                .KeyName = "MadoriIdx"
                ' Madori, Photo, Movie, PayChange and Member each get an index, a file extension
                ' and a caption. Indexes default to 0 and extensions to .gif. Captions default to
                ' empty, except the PayChange caption.
                ghp.intMadoriIdx = CInt(.GetInteger(0))

                .KeyName = "MadoriExt"
                ghp.strMadoriExt = CStr(.GetString(".gif"))

                .KeyName = "MadoriExplanatory"
                ghp.strMadoriExplanatory = CStr(.GetString(String.Empty))


                .KeyName = "PhotoIdx"
                ghp.intPhotoIdx = CInt(.GetInteger(0))

                .KeyName = "PhotoExt"
                ghp.strPhotoExt = CStr(.GetString(".gif"))

                .KeyName = "PhotoExplanatory"
                ghp.strPhotoExplanatory = CStr(.GetString(String.Empty))

                .KeyName = "MovieIdx"
                ghp.intMovieIdx = CInt(.GetInteger(0))

                .KeyName = "MovieExt"
                ghp.strMovieExt = CStr(.GetString(".gif"))

                .KeyName = "MovieExplanatory"
                ghp.strMovieExplanatory = CStr(.GetString(String.Empty))

                .KeyName = "PayChangeIdx"
                ' PayChange has one extra value, PayChangeDates, read between its index and its
                ' extension. Its list count PayChangeListing and its flag PayChangeFlg are read
                ' much later in the same section.
                ghp.intPayChangeIdx = CInt(.GetInteger(0))

                .KeyName = "PayChangeDates"
                ' The default PayChangeExplanatory caption is written for the default span of 30,
                ' so a changed span needs a changed caption.
                ghp.intPayChangeDates = CInt(.GetInteger(30))

                .KeyName = "PayChangeExt"
                ghp.strPayChangeExt = CStr(.GetString(".gif"))

                .KeyName = "PayChangeExplanatory"
                ghp.strPayChangeExplanatory = CStr(.GetString("1ヶ月以内に価格変更した物件"))

                .KeyName = "MemberIdx"
                ghp.intMemberIdx = CInt(.GetInteger(0))

                .KeyName = "MemberExt"
                ghp.strMemberExt = CStr(.GetString(".gif"))

                .KeyName = "MemberExplanatory"
                ghp.strMemberExplanatory = CStr(.GetString(String.Empty))

                .KeyName = "BukkenPointExplanatory"
                ' The key BukkenPointExplanatory fills strPointExplanatory. The Bukken part of the
                ' key does not appear in the field name.
                ghp.strPointExplanatory = CStr(.GetString(String.Empty))

                .KeyName = "Visible0"
                ' Only the value 1 gives True; 0, 2 or -1 all give False. The same rule holds for
                ' Visible1 to Visible4. A missing key defaults to 1, so a missing entry counts as
                ' visible.
                ghp.blnVisible_k = CBool(IIf(.GetInteger(1) = 1, True, False))

                .KeyName = "Visible1"
                ghp.blnVisible_m = CBool(IIf(.GetInteger(1) = 1, True, False))

                .KeyName = "Visible2"
                ghp.blnVisible_t = CBool(IIf(.GetInteger(1) = 1, True, False))

                .KeyName = "Visible3"
                ghp.blnVisible_z = CBool(IIf(.GetInteger(1) = 1, True, False))

                .KeyName = "Visible4"
                ghp.blnVisible_i = CBool(IIf(.GetInteger(1) = 1, True, False))

                .KeyName = "AttestMode"
                ' AttestMode fills intATTestMode, whose capitalisation differs from the key. Only
                ' the key spelling matters for the INI file.
                ghp.intATTestMode = CInt(.GetInteger(0))

                .KeyName = "RegStrMode"
                ' Key and field names do not always match; here RegStrMode fills intRegistMode.
                ' Only the key name must match the INI entry.
                ghp.intRegistMode = CInt(.GetInteger(0))

                .KeyName = "KaiinOnly"
                ' KaiinOnly, like most flags in this method, is stored as a plain Integer. Values
                ' other than 0 and 1 are kept unchanged, and their effect is decided wherever the
                ' field is read.
                ghp.intKaiinOnly = CInt(.GetInteger(0))

                .KeyName = "ConvMax"
                ' The key ConvMax fills intConvMaxWidth, with a default of 120.
                ghp.intConvMaxWidth = CInt(.GetInteger(120))

                .KeyName = "UTM"
                ghp.intUTM = CInt(.GetInteger(0))

                .KeyName = "NewUpDate"
                ' NewUpDate defaults to 1 and PayChangeListing to 7. Their companion flags,
                ' NewUpFlg and PayChangeFlg, default to 0.
                ghp.intNewUpDate = CInt(.GetInteger(1))

                .KeyName = "NewUpFlg"
                ghp.intNewUpFlg = CInt(.GetInteger(0))

                .KeyName = "PayChangeListing"
                ghp.intPayChangeListing = CInt(.GetInteger(7))

                .KeyName = "PayChangeFlg"
                ghp.intPayChangeFlg = CInt(.GetInteger(0))

                .KeyName = "PayAppear"
                ghp.intPayAppear = CInt(.GetInteger(0))

                .KeyName = "PayAppearBr"
                ghp.intPayAppearBr = CInt(.GetInteger(0))

                .KeyName = "EnsenList"
                ghp.intEnsenList = CInt(.GetInteger(0))

                .KeyName = "AreaList"
                ghp.intAreaList = CInt(.GetInteger(0))

                .KeyName = "SearchList"
                ghp.intSearchList = CInt(.GetInteger(0))

                .KeyName = "Cellular"
                ghp.intCellular = CInt(.GetInteger(0))

                .KeyName = "CompanyOn"
                ghp.intCompanyOn = CInt(.GetInteger(0))

                .KeyName = "Toiawase"
                ' Toiawase fills intToiawaseLink, and ToiawaseForm two keys below fills
                ' intToiawaseFrom. The field spellings differ from the keys, so keep the key
                ' strings unchanged when renaming fields.
                ghp.intToiawaseLink = CInt(.GetInteger(0))

                .KeyName = "EncodeEmail"
                ghp.intEncodeEmail = CInt(.GetInteger(0))

                .KeyName = "ToiawaseForm"
                ghp.intToiawaseFrom = CInt(.GetInteger(0))

                .KeyName = "ListNoMake"
                ghp.intListNoMake = CInt(.GetInteger(0))

                .KeyName = "KiboEnsenSynchronization"
                ' KiboEnsenSynchronization is stored in intKiboEnsenList, another key whose field
                ' name does not match.
                ghp.intKiboEnsenList = CInt(.GetInteger(0))

                .KeyName = "VisiblePhotoComment"
                ghp.intVisiblePhotoComment = CInt(.GetInteger(0))

                .KeyName = "DescriptionTrain"
                ghp.intDescriptionTrain = CInt(.GetInteger(0))

                .KeyName = "TopPageLink"
                ghp.intTopPageLink = CInt(.GetInteger(0))

                .KeyName = "PhTop"
                ' PhTop defaults to top.html. It is read independently of the i/top.html path
                ' built into the PhURL fallback above, so changing one does not affect the other.
                ghp.strPhTop = CStr(.GetString("top.html"))

                .KeyName = "AreaName"
                ' AreaName, TokuName, SearchName and SrchGrName are captions with fixed defaults.
                ' Of these, only AreaName is reused elsewhere in this class, as the tail of a
                ' category link title.
                ghp.strAreaName = CStr(.GetString("エリア別一覧"))

                .KeyName = "TokuName"
                ghp.strTokuName = CStr(.GetString("各種物件"))

                .KeyName = "SearchName"
                ghp.strSearchName = CStr(.GetString("検索条件物件"))

                .KeyName = "SrchGrName"
                ' SrchGrName shares its default with SearchName, so the two labels are the same
                ' unless one is set.
                ghp.strSrchGrName = CStr(.GetString("検索条件物件"))

                .KeyName = "NewID"
                ghp.strNewID = CStr(.GetString("New"))

                .KeyName = "PriceChangeID"
                ' PriceChangeID and NewID share the default "New", so the two markers are the same
                ' unless one is set.
                ghp.strPriceChangeID = CStr(.GetString("New"))

                .KeyName = "TokuID"
                ' TokuID defaults to Toku. Together with NewID and PriceChangeID it forms a set of
                ' short marker strings that are stored as plain text.
                ghp.strTokuID = CStr(.GetString("Toku"))

                .KeyName = "Design"
                ghp.intDesign = CInt(.GetInteger(0))

                .KeyName = "Title"
                ghp.strTitle = CStr(.GetString(""))

                .KeyName = "KeyWord"
                ghp.strKeyWord = CStr(.GetString(""))

                .KeyName = "Rimawari"
                ' The Rimawari default is three notes joined into one string, with <br> tags
                ' between them. An INI entry replaces the whole text, so an override must contain
                ' its own tags to keep the line breaks.
                ghp.strRimawari = CStr(.GetString("＊利回りは、1年間の賃料収入を購入価格で除して求めたものです。" & _
                                               "<br>＊表示の賃料収入が将来にわたり確実に得られる保証はございません。" & _
                                               "<br>＊利回りは、公租公課・共益費等、当該物件を維持するために必要な費用を控除する前の収入で計算しています。"))

                .KeyName = "PhPageCut"
                ' PhPageCut defaults to 5, and PicCount and MadoriCount default to 2 each. These
                ' counts are stored as read, with no range check here.
                ghp.intPhPageCut = CInt(.GetInteger(5))

                .KeyName = "PicCount"
                ghp.intPicCount = CInt(.GetInteger(2))

                .KeyName = "MadoriCount"
                ghp.intMadoriCount = CInt(.GetInteger(2))

                .KeyName = "PhTopComents1"
                ' The two top-page comments default to empty. PhTopComents1 and PhTopComents2 fill
                ' strPhComents1 and strPhComents2, dropping the Top part of the key.
                ghp.strPhComents1 = CStr(.GetString(""))

                .KeyName = "PhTopComents2"
                ghp.strPhComents2 = CStr(.GetString(""))

                .KeyName = "ReachAlt"
                ' ReachAlt and SyodanAlt are fixed sentences used as alternative text. An INI
                ' entry replaces each one whole.
                ghp.strReachAlt = CStr(.GetString("御成約頂きました。"))

                .KeyName = "SyodanAlt"
                ghp.strSyodanAlt = CStr(.GetString("只今商談中の物件です。"))

                .KeyName = "PhDescriptionPageMake"
                ghp.intPhDescriptionPageMake = CInt(.GetInteger(0))

                .KeyName = "DescriptionComents"
                ghp.strDescription = CStr(.GetString(""))

                .KeyName = "MapAttension"
                ' MapAttension defaults to a fixed notice sentence. The key is spelled
                ' MapAttension in the file and must stay that way.
                ghp.strMapAttension = CStr(.GetString("位置情報に関するご注意：現在位置情報は精査中の為、正確ではない場合があります。あくまで参考程度の情報となります。"))


                .KeyName = "UseGoogleMap"
                ' The map settings come in two parallel sets. The detail map defaults to zoom 16
                ' at 400 by 400, and the Ph set defaults to zoom 16 at 200 by 200. The show and
                ' pin flags of both sets default to 0.
                ghp.intUseGoogleMap = CInt(.GetInteger(0))

                .KeyName = "GoogleMapNotBus"
                ghp.intGoogleMapNotBus = CInt(.GetInteger(0))

                .KeyName = "ShowDetailsMap"
                ghp.intShowDetailsMap = CInt(.GetInteger(0))

                .KeyName = "ZoomDetailsMap"
                ghp.intZoomDetailsMap = CInt(.GetInteger(16))

                .KeyName = "HeightDetailsMap"
                ghp.intHeightDetailsMap = CInt(.GetInteger(400))

                .KeyName = "WidthDetailsMap"
                ghp.intWidthDetailsMap = CInt(.GetInteger(400))

                .KeyName = "ShowDetailsMapPin"
                ghp.intShowDetailsMapPin = CInt(.GetInteger(0))

                .KeyName = "AddOverView"
                ghp.intAddOverView = CInt(.GetInteger(0))

                .KeyName = "ShowDetailsMapPh"
                ghp.intShowDetailsMapPh = CInt(.GetInteger(0))

                .KeyName = "ZoomDetailsMapPh"
                ghp.intZoomDetailsMapPh = CInt(.GetInteger(16))

                .KeyName = "HeightDetailsMapPh"
                ghp.intHeightDetailsMapPh = CInt(.GetInteger(200))

                .KeyName = "WidthDetailsMapPh"
                ghp.intWidthDetailsMapPh = CInt(.GetInteger(200))

                .KeyName = "ShowDetailsMapPinPh"
                ghp.intShowDetailsMapPinPh = CInt(.GetInteger(0))

                .KeyName = "ShowStreetView"
                ' Street view and route each have a show flag, a position defaulting to 3 and a
                ' size. Street view defaults to 400 high by 300 wide, and the route to 390 high by
                ' 250 wide.
                ghp.intShowStreetView = CInt(.GetInteger(0))

                .KeyName = "PosStreetView"
                ghp.intPosStreetView = CInt(.GetInteger(3))

                .KeyName = "HeightStreetView"
                ghp.intHeightStreetView = CInt(.GetInteger(400))

                .KeyName = "WidthStreetView"
                ghp.intWidthStreetView = CInt(.GetInteger(300))

                .KeyName = "HideStreetView"
                ghp.intHideStreetView = CInt(.GetInteger(0))

                .KeyName = "ShowRoute"
                ghp.intShowRoute = CInt(.GetInteger(0))

                .KeyName = "PosRoute"
                ghp.intPosRoute = CInt(.GetInteger(3))

                .KeyName = "HeightRoute"
                ghp.intHeightRoute = CInt(.GetInteger(390))

                .KeyName = "WidthRoute"
                ghp.intWidthRoute = CInt(.GetInteger(250))

                .KeyName = "Domain"
                ghp.strDomain = CStr(.GetString(""))

                .KeyName = "AddOptionCurrent"
                ghp.strAddOptionCurrent = CStr(.GetString(""))

                .KeyName = "ReDirect"
                ghp.intReDirect = CInt(.GetInteger(0))

                .KeyName = "PayPause"
                ' PayPause defaults to 500, one of the few numeric defaults in this section above
                ' a few dozen.
                ghp.intPayPause = CInt(.GetInteger(500))

                .KeyName = "MemberID"
                ' MemberID and PassWord are read into plain string fields with empty defaults, the
                ' same way as the other text keys.
                ghp.strMemberID = CStr(.GetString(""))

                .KeyName = "PassWord"
                ghp.strPassWord = CStr(.GetString(""))

                .KeyName = "RealStation"
                ghp.intRealStation = CInt(.GetInteger(0))

                .KeyName = "DateAD"
                ghp.intDateAD = CInt(.GetInteger(0))

                .KeyName = "MapBackLink"
                ' MapBackLink defaults to a fixed caption.
                ghp.strMapBackLink = CStr(.GetString("この物件の場所を確認"))

                .KeyName = "GoogleAnalyticsTracking"
                ghp.strGoogleAnalyticsTracking = CStr(.GetString(""))

                .KeyName = "DeleteEditionName"
                ghp.intDeleteEditionName = CInt(.GetInteger(0))

                .KeyName = "UseFlashPage"
                ghp.intUseFlashPage = CInt(.GetInteger(0))

                .KeyName = "MobileAddTag"
                ghp.intMobileAddTag = CInt(.GetInteger(0))

                .KeyName = "LoanCalcOn"
                ghp.intLoanCalcOn = CInt(.GetInteger(0))

                .KeyName = "MakeTouPage"
                ' The key MakeTouPage fills intTouPage, and ToukaiinAdd fills intKaiinAdd. Both
                ' default to 0.
                ghp.intTouPage = CInt(.GetInteger(0))

                .KeyName = "ToukaiinAdd"
                ghp.intKaiinAdd = CInt(.GetInteger(0))

                ' KeyName is set before the fallback is computed. This works because the profile
                ' is read only when GetString runs further down, but any read added between here
                ' and that call would use the ToiawaseURL key.
                .KeyName = "ToiawaseURL"
                ' The scheme prefix is stripped first. Replace removes every occurrence of the
                ' text, not only a leading one. Example: a PhURL of scheme plus
                ' host/dir/i/top.html becomes host/dir/i/top.html.
                Dim strToiawaseURL As String = Replace(Replace(ghp.strPhURL, "https://", ""), "http://", "")
                ' Only the host part is kept. InStr finds the first slash, and Left keeps
                ' everything up to and including it, so host/dir/i/top.html becomes host/. With no
                ' slash at all, the whole string is kept unchanged.
                strToiawaseURL = CStr(IIf(InStr(1, strToiawaseURL, "/") <> 0, Left(strToiawaseURL, InStr(1, strToiawaseURL, "/")), strToiawaseURL))
                ' A slash is appended only when the host part does not already end in one, so
                ' host/ and host both become host/ before the fixed prefix and the fixed form path
                ' are joined around it.
                strToiawaseURL = "https://fc.example/" & strToiawaseURL & CStr(IIf(Right(strToiawaseURL, 1) = "/", "", "/")) & "secure/inquiryform/b/inquiryform.php"
                ' The built address is only the fallback; a ToiawaseURL entry in the file replaces
                ' it whole.
                ghp.strToiawaseURL = CStr(.GetString(strToiawaseURL))

                .KeyName = "ToiawaseNo"
                ghp.intToiawaseNo = CInt(.GetInteger(0))

                .KeyName = "ToiawaseMA"
                ' These three defaults are the [Printer] Email, Company and Tel values from
                ' GetSysCfg, so that method must run first; otherwise the fallbacks are whatever
                ' those fields already held.
                ghp.strMailAddress = CStr(.GetString(ghp.strEMail))

                .KeyName = "ToiawaseCN"
                ghp.strCompName = CStr(.GetString(ghp.strCompany))

                .KeyName = "ToiawaseTel"
                ghp.strTelNo = CStr(.GetString(ghp.strPrTel))

                .KeyName = "ToiawaseReply"
                ' ToiawaseReply defaults to empty, unlike the three inquiry keys above it, which
                ' fall back to GetSysCfg values.
                ghp.strReply = CStr(.GetString(""))

                .KeyName = "ShinchikuIcon"
                ghp.intShinchikuIcon = CInt(.GetInteger(0))

                .KeyName = "Shinchiku"
                ghp.strShinchiku = CStr(.GetString("新築"))

                .KeyName = "YoutubeUse"
                ghp.intYoutubeUse = CInt(.GetInteger(0))

                .KeyName = "YoutubeHeight"
                ' YoutubeHeight and YoutubeWidth default to 315 and 420. Their fields are named
                ' with lng but are assigned through CInt.
                ghp.lngYoutubeHeight = CInt(.GetInteger(315))

                .KeyName = "YoutubeWidth"
                ghp.lngYoutubeWidth = CInt(.GetInteger(420))

                .KeyName = "YoutubeRel"
                ghp.intYoutubeRel = CInt(.GetInteger(0))

                .KeyName = "ZipUpload"
                ' ZipUpload is the last Homepage key read here. An exception on any earlier key
                ' leaves it at its previous value.
                ghp.intZipUpload = CInt(.GetInteger(0)) 'Start 処理方法の変更 2012/08/13

            End With

        Catch ex As Exception
            ' An exception stops the read at the failing key and is not passed on, so later fields
            ' keep their earlier values.
            If objProf IsNot Nothing Then objProf = Nothing
        End Try
    End Sub
    ''************************************************************************************************
    ''　機能：システムファイルB_SysHp.iniから居住用事業用の出力情報を取得する
    ''　引数：   HpColor：カラー情報
    ''**************************************************************************************************
Public Sub GetSysHpCustom(ByRef HpColor As cDefine.HP_CATEGORY_COLOR_CLASS, Optional intMode As Integer = 0, Optional intKaiin As Integer = 0) 'Mod 2011/09/27 #2099
        ' Reads one of four sections of B_SysHp.ini. intMode 0 selects "Kyojyu" and any other
        ' value "Jigyo"; a nonzero intKaiin adds "-kaiin". Exceptions are caught and ignored, so a
        ' failure part way leaves the later fields of HpColor at their previous values.
        Dim objProf As New CASTCommon.cPrivateProfile(CASTCommon.cCommon.VBAddBackslash(cProperty.AppPath) & "B_system\B_SysHp.ini")

        ' Every read below, up to the switch back to Homepage near the end, comes from the single
        ' category section chosen just after this.
        Try
            With objProf

                '-------------------------------------------------------------------------------------
                ' [Kyojyu]

                If (intMode = 0) Then
                    ' Only intKaiin = 0 selects the plain section; any other value, negative ones
                    ' too, selects the "-kaiin" section.
                    .ApplicationName = "Kyojyu" & CStr(IIf(intKaiin = 0, "", "-kaiin"))  'Mod 2011/09/27 #2099
                Else
                    ' The Else branch takes every intMode except 0, including negative values.
                    ' Example: intMode 2 with intKaiin 0 gives Jigyo, and intMode 1 with intKaiin
                    ' 5 gives Jigyo-kaiin.
                    .ApplicationName = "Jigyo" & CStr(IIf(intKaiin = 0, "", "-kaiin"))  'Mod 2011/09/27 #2099
                End If

                .KeyName = "Top"
                ' With a nonzero intKaiin the default gets one extra "../", giving "../../"
                ' instead of "../".
                HpColor.strGoTopFileName = CStr(.GetString(CStr(IIf(intKaiin <> 0, "../", "")) & "../"))

                .KeyName = "Target"
                ' Target keys throughout this method hold link target names. Most default to _top,
                ' while Touroku and DescriptionLinkTarget default to _blank.
                HpColor.strGoTopTarget = CStr(.GetString("_top"))

                .KeyName = "TopLinkTitle"
                ' The Top and GoTopArea link titles share the same default caption, so they read
                ' alike unless each is set separately.
                HpColor.strGoTopTitle = CStr(.GetString("トップページへ"))

                ' strHpKind and strTitleKind are derived from the same two arguments that chose
                ' the section. This keeps the default page names and titles below consistent with
                ' the section being read.
                Dim strHpKind As String = String.Empty
                Dim strTitleKind As String = String.Empty

                ' strHpKind is the suffix for the default page names below. "", "2", "3" and "4"
                ' give b_bukken.html to b_bukken4.html and area.html to area4.html, so the four
                ' sections point at distinct pages unless overridden. strTitleKind prefixes the
                ' default link titles.
                If (intMode = 0) Then
                    ' In summary: mode 0 with kaiin 0 gives an empty suffix and 居住用, and mode 0
                    ' with a nonzero kaiin gives 2 and 会員居住用. Every other mode gives 3 or 4, with
                    ' 事業用 or 会員事業用.
                    If (intKaiin = 0) Then
                        strHpKind = ""
                        strTitleKind = "居住用"
                    Else
                        strHpKind = "2"
                        strTitleKind = "会員居住用"
                    End If

                Else
                    If (intKaiin = 0) Then
                        strHpKind = "3"
                        strTitleKind = "事業用"
                    Else
                        strHpKind = "4"
                        strTitleKind = "会員事業用"
                    End If
                End If

                .KeyName = "Ichiran"
                ' Example: intMode 1 with intKaiin 1 gives strHpKind 4. The default list page is
                ' then b_bukken4.html, and the area page below defaults to area4.html.
                HpColor.strIchiranFileName = CStr(.GetString("b_bukken" & strHpKind & ".html"))

                .KeyName = "IchiranTarget"
                HpColor.strIchiranTarget = CStr(.GetString("_top"))

                .KeyName = "IchiranLinkTitle"
                ' Example: mode 1 with kaiin 0 gives the default title 事業用物件一覧へ, which is the
                ' prefix joined to the fixed tail.
                HpColor.strIchiranTitle = CStr(.GetString(strTitleKind & "物件一覧へ"))

                .KeyName = "AreaIchiran"
                HpColor.strAreaFileName = CStr(.GetString("area" & strHpKind & ".html"))

                .KeyName = "AreaTarget"
                HpColor.strAreaTarget = CStr(.GetString("_top"))

                .KeyName = "AreaIchiranLinkTitle"
                ' The default joins strTitleKind with cProperty.gHp.strAreaName. That value comes
                ' from the shared cProperty.gHp, not from a parameter, so GetSysHpBasic must
                ' already have filled that instance. Example: mode 0, kaiin 0 with the default
                ' AreaName gives "居住用エリア別一覧".
                HpColor.strAreaTitle = CStr(.GetString(strTitleKind & cProperty.gHp.strAreaName))

                .KeyName = "GoTopArea"
                ' Unlike Top, this default stays "../index.htm" whatever intKaiin is.
                HpColor.strGoAreaFileName = CStr(.GetString("../index.htm"))

                .KeyName = "GoTopAreaTarget"
                HpColor.strGoAreaTarget = CStr(.GetString("_top"))

                .KeyName = "GoTopAreaLinkTitle"
                HpColor.strGoAreaTitle = CStr(.GetString("トップページへ"))

                .KeyName = "Touroku"
                ' Touroku is the only page name in this block whose default is empty. Its target
                ' also differs, defaulting to _blank rather than _top.
                HpColor.strKiboFileName = CStr(.GetString(""))

                .KeyName = "TourokuTarget"
                HpColor.strKiboTarget = CStr(.GetString("_blank"))

                .KeyName = "TourokuLinkTitle"
                HpColor.strKiboTitle = CStr(.GetString("希望条件登録フォームへ"))

                .KeyName = "RequestLinkTitle"
                ' The key RequestLinkTitle fills strInquiryTitle.
                HpColor.strInquiryTitle = CStr(.GetString("お問い合わせ"))

                ' Mode 0 reads k_, m_ and t_ keys. Any other mode reads z_ and i_ keys into the
                ' same _kz and _mi fields, and the _t fields are not touched, so they keep
                ' whatever they held.
                If (intMode = 0) Then
                    ' The k_ keys fill the _kz fields. Within each prefix the order is top page,
                    ' top title, top target, list page, list title, list target, page title and
                    ' page target. Every target defaults to _top.
                    .KeyName = "k_TopTou"
                    HpColor.strGoTopTouFileName_kz = CStr(.GetString("../index.htm"))

                    .KeyName = "k_TopLinkTitleTou"
                    HpColor.strGoTopTouTitle_kz = CStr(.GetString("トップページへ"))

                    .KeyName = "k_TargetTou"
                    HpColor.strGoTopTouTarget_kz = CStr(.GetString("_top"))

                    .KeyName = "k_IchiranTou"
                    ' The default list pages sit two levels up and are numbered g_bukken0 to 2 for
                    ' k, m and t here, and 3 and 4 for z and i in the other branch.
                    HpColor.strTouIchiranFileName_kz = CStr(.GetString("../../g_bukken0.html"))

                    .KeyName = "k_IchiranLinkTitleTou"
                    HpColor.strTouIchiranTitle_kz = CStr(.GetString("売戸建一覧へ"))

                    .KeyName = "k_IchiranTargetTou"
                    HpColor.strTouIchiranTarget_kz = CStr(.GetString("_top"))

                    .KeyName = "k_ToupageTitle"
                    HpColor.strTouPageTitle_kz = CStr(.GetString("売戸建一覧"))

                    .KeyName = "k_TouPageTarget"
                    HpColor.strToupageTarget_kz = CStr(.GetString("_top"))

                    '----
                    .KeyName = "m_TopTou"
                    ' The m_ block mirrors k_ key for key and fills the _mi fields. It differs
                    ' only in the list page number and the captions.
                    HpColor.strGoTopTouFileName_mi = CStr(.GetString("../index.htm"))

                    .KeyName = "m_TopLinkTitleTou"
                    HpColor.strGoTopTouTitle_mi = CStr(.GetString("トップページへ"))

                    .KeyName = "m_TargetTou"
                    HpColor.strGoTopTouTarget_mi = CStr(.GetString("_top"))

                    .KeyName = "m_IchiranTou"
                    HpColor.strTouIchiranFileName_mi = CStr(.GetString("../../g_bukken1.html"))

                    .KeyName = "m_IchiranLinkTitleTou"
                    HpColor.strTouIchiranTitle_mi = CStr(.GetString("売マンション一覧へ"))

                    .KeyName = "m_IchiranTargetTou"
                    HpColor.strTouIchiranTarget_mi = CStr(.GetString("_top"))

                    .KeyName = "m_ToupageTitle"
                    HpColor.strTouPageTitle_mi = CStr(.GetString("売マンション一覧"))

                    .KeyName = "m_TouPageTarget"
                    HpColor.strToupageTarget_mi = CStr(.GetString("_top"))

                    '----
                    .KeyName = "t_TopTou"
                    ' In this method the t_ block is the only source of the _t fields, and it
                    ' exists only in this branch.
                    HpColor.strGoTopTouFileName_t = CStr(.GetString("../index.htm"))

                    .KeyName = "t_TopLinkTitleTou"
                    HpColor.strGoTopTouTitle_t = CStr(.GetString("トップページへ"))

                    .KeyName = "t_TargetTou"
                    HpColor.strGoTopTouTarget_t = CStr(.GetString("_top"))

                    .KeyName = "t_IchiranTou"
                    HpColor.strTouIchiranFileName_t = CStr(.GetString("../../g_bukken2.html"))

                    .KeyName = "t_IchiranLinkTitleTou"
                    HpColor.strTouIchiranTitle_t = CStr(.GetString("売土地一覧へ"))

                    .KeyName = "t_IchiranTargetTou"
                    HpColor.strTouIchiranTarget_t = CStr(.GetString("_top"))

                    .KeyName = "t_ToupageTitle"
                    HpColor.strTouPageTitle_t = CStr(.GetString("売土地一覧"))

                    .KeyName = "t_TouPageTarget"
                    HpColor.strToupageTarget_t = CStr(.GetString("_top"))
                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_TouBukkenSortItem"
                    ' The sort item default is a comma-separated list of two field names; the
                    ' matching order key below defaults to "ASC".
                    HpColor.strTouBukkenSortItem_kz = CStr(.GetString("価格,物件番号"))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_TouBukkenSortItem"
                    ' Sort items are read for all three prefixes in turn, and sort orders after
                    ' them, rather than prefix by prefix. The defaults are identical, so the three
                    ' lists sort alike unless the file says otherwise.
                    HpColor.strTouBukkenSortItem_mi = CStr(.GetString("価格,物件番号"))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_TouBukkenSortItem"
                    HpColor.strTouBukkenSortItem_t = CStr(.GetString("価格,物件番号"))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_TouBukkenSortOrder"
                    ' Sort order defaults to ASC for every prefix. The value is stored as text
                    ' with no check here, so any other word in the file is passed on as it stands.
                    HpColor.strTouBukkenSortOrder_kz = CStr(.GetString("ASC"))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_TouBukkenSortOrder"
                    HpColor.strTouBukkenSortOrder_mi = CStr(.GetString("ASC"))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_TouBukkenSortOrder"
                    HpColor.strTouBukkenSortOrder_t = CStr(.GetString("ASC"))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_ToupageKeyword"
                    ' The ToupageKeyword, ToupageDescription and TouTitle keys default to empty
                    ' for every prefix, so those page texts stay blank unless the file supplies
                    ' them.
                    HpColor.strTouListKeyWord_kz = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_ToupageKeyword"
                    HpColor.strTouListKeyWord_mi = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_ToupageKeyword"
                    HpColor.strTouListKeyWord_t = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_ToupageDescription"
                    HpColor.strTouListDescription_kz = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_ToupageDescription"
                    HpColor.strTouListDescription_mi = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_ToupageDescription"
                    HpColor.strTouListDescription_t = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_TouTitle"
                    HpColor.strTouTitle_kz = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_TouTitle"
                    HpColor.strTouTitle_mi = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_TouTitle"
                    HpColor.strTouTitle_t = CStr(.GetString(""))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_IncludeUridome"
                    ' IncludeUridome and the Add flags that follow are read as Integers defaulting
                    ' to 0, one per prefix, with no conversion to Boolean.
                    HpColor.intIncludeUridome_kz = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_IncludeUridome"
                    HpColor.intIncludeUridome_mi = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_IncludeUridome"
                    HpColor.intIncludeUridome_t = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_AddMail"
                    HpColor.intTouPageAddMail_kz = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_AddMail"
                    HpColor.intTouPageAddMail_mi = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_AddMail"
                    HpColor.intTouPageAddMail_t = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_AddKaiin"
                    ' k_AddKaiin, m_AddKaiin and t_AddKaiin fill the intTouPageAddkaiin fields,
                    ' whose spelling differs in letter case from the key.
                    HpColor.intTouPageAddkaiin_kz = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_AddKaiin"
                    HpColor.intTouPageAddkaiin_mi = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_AddKaiin"
                    HpColor.intTouPageAddkaiin_t = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_AddSeiyaku"
                    HpColor.intTouPageAddSeiyaku_kz = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_AddSeiyaku"
                    HpColor.intTouPageAddSeiyaku_mi = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_AddSeiyaku"
                    HpColor.intTouPageAddSeiyaku_t = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['k_IchiranTou']

                    .KeyName = "k_AddUridome"
                    ' AddUridome is separate from IncludeUridome read earlier. Both exist for each
                    ' prefix and both default to 0.
                    HpColor.intTouPageAddUridome_kz = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['m_IchiranTou']

                    .KeyName = "m_AddUridome"
                    HpColor.intTouPageAddUridome_mi = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['t_IchiranTou']

                    .KeyName = "t_AddUridome"
                    HpColor.intTouPageAddUridome_t = CInt(.GetInteger(0))

                    'Start 2009/12/21 #1516
                    '--------------------------------------------------
                    '['k_AddHpUnPublic']

                    .KeyName = "k_AddHpUnPublic"
                    ' AddHpUnPublic closes the mode 0 block. As with the other flags, one read per
                    ' prefix fills the _kz, _mi and _t fields in that order.
                    HpColor.intTouPageAddHpUnPublic_kz = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['m_AddHpUnPublic']

                    .KeyName = "m_AddHpUnPublic"
                    HpColor.intTouPageAddHpUnPublic_mi = CInt(.GetInteger(0))

                    '--------------------------------------------------
                    '['t_AddHpUnPublic']

                    .KeyName = "t_AddHpUnPublic"
                    HpColor.intTouPageAddHpUnPublic_t = CInt(.GetInteger(0))
                    'End 2009/12/21 #1516
                Else
                    ' These z_ and i_ entries share the _kz and _mi fields with k_ and m_, so only
                    ' the mode passed in tells which set those fields hold.
                    .KeyName = "z_TopTou"
                    HpColor.strGoTopTouFileName_kz = CStr(.GetString("../index.htm"))
                    .KeyName = "z_TopLinkTitleTou"
                    HpColor.strGoTopTouTitle_kz = CStr(.GetString("トップページへ"))
                    .KeyName = "z_TargetTou"
                    HpColor.strGoTopTouTarget_kz = CStr(.GetString("_top"))
                    .KeyName = "z_IchiranTou"
                    'Mod Start 2009/02/18 #963
                    HpColor.strTouIchiranFileName_kz = CStr(.GetString("../../g_bukken3.html"))
                    'Mod End 2009/02/18 #963
                    .KeyName = "z_IchiranLinkTitleTou"
                    ' The z_ defaults point at g_bukken3.html and use their own captions. The
                    ' top-page and target defaults match the k_ ones.
                    HpColor.strTouIchiranTitle_kz = CStr(.GetString("建物全部一覧へ"))
                    .KeyName = "z_IchiranTargetTou"
                    HpColor.strTouIchiranTarget_kz = CStr(.GetString("_top"))
                    .KeyName = "z_ToupageTitle"
                    HpColor.strTouPageTitle_kz = CStr(.GetString("建物全部一覧"))
                    .KeyName = "z_TouPageTarget"
                    HpColor.strToupageTarget_kz = CStr(.GetString("_top"))
                    '--------------
                    .KeyName = "i_TopTou"
                    ' The i_ block matches z_ key for key and fills the _mi fields, pointing by
                    ' default at g_bukken4.html.
                    HpColor.strGoTopTouFileName_mi = CStr(.GetString("../index.htm"))
                    .KeyName = "i_TopLinkTitleTou"
                    HpColor.strGoTopTouTitle_mi = CStr(.GetString("トップページへ"))
                    .KeyName = "i_TargetTou"
                    HpColor.strGoTopTouTarget_mi = CStr(.GetString("_top"))
                    .KeyName = "i_IchiranTou"
                    'Mod Start 2009/02/18 #963
                    HpColor.strTouIchiranFileName_mi = CStr(.GetString("../../g_bukken4.html"))
                    'Mod End 2009/02/18 #963
                    .KeyName = "i_IchiranLinkTitleTou"
                    HpColor.strTouIchiranTitle_mi = CStr(.GetString("建物一部一覧へ"))
                    .KeyName = "i_IchiranTargetTou"
                    HpColor.strTouIchiranTarget_mi = CStr(.GetString("_top"))
                    .KeyName = "i_ToupageTitle"
                    HpColor.strTouPageTitle_mi = CStr(.GetString("建物一部一覧"))
                    .KeyName = "i_TouPageTarget"
                    HpColor.strToupageTarget_mi = CStr(.GetString("_top"))
                    '--------------
                    '['z_IchiranTou']

                    .KeyName = "z_TouBukkenSortItem"
                    ' The z_ and i_ tail reads the same per-prefix settings as the mode 0 branch,
                    ' from sort item through AddHpUnPublic, but for two prefixes instead of three.
                    HpColor.strTouBukkenSortItem_kz = CStr(.GetString("価格,物件番号"))

                    '['i_IchiranTou']

                    .KeyName = "i_TouBukkenSortItem"
                    HpColor.strTouBukkenSortItem_mi = CStr(.GetString("価格,物件番号"))
                    '['z_IchiranTou']

                    .KeyName = "z_TouBukkenSortOrder"
                    HpColor.strTouBukkenSortOrder_kz = CStr(.GetString("ASC"))

                    '['i_IchiranTou']

                    .KeyName = "i_TouBukkenSortOrder"
                    HpColor.strTouBukkenSortOrder_mi = CStr(.GetString("ASC"))

                    '['z_IchiranTou']

                    .KeyName = "z_ToupageKeyword"
                    HpColor.strTouListKeyWord_kz = CStr(.GetString(""))

                    '['i_IchiranTou']

                    .KeyName = "i_ToupageKeyword"
                    HpColor.strTouListKeyWord_mi = CStr(.GetString(""))

                    '['z_IchiranTou']

                    .KeyName = "z_ToupageDescription"
                    HpColor.strTouListDescription_kz = CStr(.GetString(""))

                    '['i_IchiranTou']

                    .KeyName = "i_ToupageDescription"
                    HpColor.strTouListDescription_mi = CStr(.GetString(""))

                    '['z_IchiranTou']

                    .KeyName = "z_TouTitle"
                    HpColor.strTouTitle_kz = CStr(.GetString(""))

                    '['i_IchiranTou']

                    .KeyName = "i_TouTitle"
                    HpColor.strTouTitle_mi = CStr(.GetString(""))

                    '['z_IchiranTou']

                    .KeyName = "z_IncludeUridome"
                    HpColor.intIncludeUridome_kz = CInt(.GetInteger(0))

                    '['i_IchiranTou']

                    .KeyName = "i_IncludeUridome"
                    HpColor.intIncludeUridome_mi = CInt(.GetInteger(0))

                    '['z_AddMail']

                    .KeyName = "z_AddMail"
                    HpColor.intTouPageAddMail_kz = CInt(.GetInteger(0))

                    '['i_AddMail']

                    .KeyName = "i_AddMail"
                    HpColor.intTouPageAddMail_mi = CInt(.GetInteger(0))

                    '['z_AddKaiin']

                    .KeyName = "z_AddKaiin"
                    HpColor.intTouPageAddkaiin_kz = CInt(.GetInteger(0))

                    '['i_AddKaiin']

                    .KeyName = "i_AddKaiin"
                    HpColor.intTouPageAddkaiin_mi = CInt(.GetInteger(0))

                    '['z_AddSeiyaku']

                    .KeyName = "z_AddSeiyaku"
                    HpColor.intTouPageAddSeiyaku_kz = CInt(.GetInteger(0))

                    '['i_AddSeiyaku']

                    .KeyName = "i_AddSeiyaku"
                    HpColor.intTouPageAddSeiyaku_mi = CInt(.GetInteger(0))

                    '['z_AddUridome']

                    .KeyName = "z_AddUridome"
                    HpColor.intTouPageAddUridome_kz = CInt(.GetInteger(0))

                    '['i_AddUridome']

                    .KeyName = "i_AddUridome"
                    HpColor.intTouPageAddUridome_mi = CInt(.GetInteger(0))

                    'Start 2009.12.21 #1516
                    '['z_AddHpUnPublic']

                    .KeyName = "z_AddHpUnPublic"
                    HpColor.intTouPageAddHpUnPublic_kz = CInt(.GetInteger(0))

                    '['i_AddHpUnPublic']

                    .KeyName = "i_AddHpUnPublic"
                    HpColor.intTouPageAddHpUnPublic_mi = CInt(.GetInteger(0))
                    'End 2009.12.21 #1516
                End If

                ' From here the keys are common to both modes and are still read from the chosen
                ' category section, so each of the four sections can set them independently.
                .KeyName = "LinkMode"
                HpColor.intLinkMode = CInt(.GetInteger(0))

                .KeyName = "LinkColor"
                ' Colour defaults in this method are six hex digits with no leading "#".
                HpColor.strLinkColor = CStr(.GetString("0000FF"))

                .KeyName = "LinkVisited"
                HpColor.strLinkVisited = CStr(.GetString("800080"))

                .KeyName = "LinkPop"
                ' LinkPop is stored as an Integer defaulting to 0. Any other value in the file is
                ' kept as written.
                HpColor.intLinkPop = CInt(.GetInteger(0))

                .KeyName = "DescriptionLinkTarget"
                HpColor.strDesTarget = CStr(.GetString("_blank"))

                .KeyName = "RelationLink"
                ' RelationLink is followed by two related links, each described by a title, an
                ' address, a comment and a target. The text parts default to empty.
                HpColor.intRelationLink = CInt(.GetInteger(0))

                .KeyName = "LinkTitle1"
                HpColor.strLinkTitle1 = CStr(.GetString(""))

                .KeyName = "LinkTitle2"
                HpColor.strLinkTitle2 = CStr(.GetString(""))

                .KeyName = "LinkAddress1"
                HpColor.strLinkAddress1 = CStr(.GetString(""))

                .KeyName = "LinkAddress2"
                HpColor.strLinkAddress2 = CStr(.GetString(""))

                .KeyName = "LinkComents1"
                HpColor.strLinkComents1 = CStr(.GetString(""))

                .KeyName = "LinkComents2"
                HpColor.strLinkComents2 = CStr(.GetString(""))

                .KeyName = "LinkTarget1"
                ' LinkTarget1 and LinkTarget2 are numeric codes defaulting to 3. They differ from
                ' the text target names such as _top used elsewhere in this method.
                HpColor.intLinkTarget1 = CInt(.GetInteger(3))

                .KeyName = "LinkTarget2"
                HpColor.intLinkTarget2 = CInt(.GetInteger(3))

                .KeyName = "PageCutFlg"
                ' PageCutFlg defaults to 0 and PageCut to 20. The count is read whatever the flag
                ' holds.
                HpColor.intPageCutFlg = CInt(.GetInteger(0))

                .KeyName = "PageCut"
                HpColor.intPageCut = CInt(.GetInteger(20))

                .KeyName = "DetailPos"
                HpColor.intDetailPos = CInt(.GetInteger(0))

                .KeyName = "PicField"
                HpColor.intPicField = CInt(.GetInteger(0))

                .KeyName = "WebComentNonApear"
                ' The key WebComentNonApear fills intWebComent. As elsewhere, the field name does
                ' not repeat the key.
                HpColor.intWebComent = CInt(.GetInteger(0))

                .KeyName = "WebCommentLeft"
                HpColor.intWebCommentLeft = CInt(.GetInteger(0))

                .KeyName = "BukkenNoHide"
                HpColor.intBukkenNoHide = CInt(.GetInteger(0))

                .KeyName = "NewIconbr"
                HpColor.intNewIconbr = CInt(.GetInteger(0))

                .KeyName = "TopLinkHide"
                HpColor.intTopLinkHide = CInt(.GetInteger(0))

                .KeyName = "IconHide"
                HpColor.intIconHide = CInt(.GetInteger(0))

                .KeyName = "PicMake"
                HpColor.intPicMake = CInt(.GetInteger(0))

                .KeyName = "StationLinkMode"
                ' StationLinkMode is followed by five link captions, each with its own fixed
                ' default.
                HpColor.intStationLinkMode = CInt(.GetInteger(0))

                .KeyName = "StationLinkName"
                HpColor.strStationLinkName = CStr(.GetString("物件情報"))

                .KeyName = "LayoutLinkName"
                HpColor.strLayoutName = CStr(.GetString("間取一覧"))

                .KeyName = "PictureLinkName"
                HpColor.strPictureName = CStr(.GetString("写真一覧"))

                .KeyName = "MapLinkName"
                HpColor.strMapName = CStr(.GetString("地図一覧"))

                .KeyName = "LocalLinkName"
                HpColor.strLocalName = CStr(.GetString("地域一覧"))

                .KeyName = "YachinColor1"
                ' Both rent colour defaults are lowercase ff0000, while the strColor tables below
                ' use uppercase digits. Values are stored exactly as given, so the letter case is
                ' whatever the file or the default holds.
                HpColor.strYachinColor1 = CStr(.GetString("ff0000"))

                .KeyName = "YachinColor2"
                HpColor.strYachinColor2 = CStr(.GetString("ff0000"))

                .KeyName = "GoogleMapField"
                ' GoogleMapField defaults to a field name, 物件名, rather than a colour or a flag.
                HpColor.strGoogleMapField = CStr(.GetString("物件名"))

                .KeyName = "Nowrap"
                ' Nowrap and TokuPosition are Integer settings defaulting to 0, read just before
                ' the colour tables begin.
                HpColor.intNowrap = CInt(.GetInteger(0))

                .KeyName = "TokuPosition"
                HpColor.intTokuPosition = CInt(.GetInteger(0))

                ' strColor starts empty, but every branch of the table below assigns it before its
                ' first use.
                Dim strColor As String = String.Empty

                ' strColor is a scratch default reused for several groups and reassigned before
                ' each one, so every read that uses it must stay between its own assignment and
                ' the next. This first value serves IchiranTitle, IchiranTokuTitle and EkiTitle.
                If (intMode = 0) Then
                    If (intKaiin = 0) Then
                        ' Example: intMode 0 with intKaiin 3 takes the inner Else and gives
                        ' 008000, and intMode 1 with intKaiin 0 gives B78000.
                        strColor = "FF962D"
                    Else
                        strColor = "008000"
                    End If
                Else
                    If (intKaiin = 0) Then
                        strColor = "B78000"
                    Else
                        strColor = "004080"
                    End If
                End If

                .KeyName = "IchiranTitle"
                ' IchiranTitle, IchiranTokuTitle and EkiTitle all default to the same section
                ' colour, so they match unless each is set.
                HpColor.strBukTitleForeColor = CStr(.GetString(strColor))

                .KeyName = "IchiranTitleFont"
                ' Keys ending in "Font" fill the BackColor fields and the plain keys fill the
                ' ForeColor fields; the defaults follow that pairing, e.g. IchiranTitle gets the
                ' section colour and IchiranTitleFont gets "FFFFFF".
                HpColor.strBukTitleBackColor = CStr(.GetString("FFFFFF"))

                .KeyName = "IchiranTokuTitle"
                HpColor.strTokuTitleForeColor = CStr(.GetString(strColor))

                .KeyName = "IchiranTokuTitleFont"
                HpColor.strTokuTitleBackColor = CStr(.GetString("FFFFFF"))

                .KeyName = "IchiranTokuLeftTitle"
                ' And requires both comparisons, so only mode 0 with kaiin 0 gets "FFDCB9"; the
                ' other three sections get "FFFFFF".
                HpColor.strTokuLeftForeColor = CStr(.GetString(CStr(IIf(intMode = 0 And intKaiin = 0, "FFDCB9", "FFFFFF"))))

                .KeyName = "IchiranTokuLeftTitleFont"
                ' Both Toku side-title Font entries default to 000000, while the Ichiran title
                ' Font entries default to FFFFFF.
                HpColor.strTokuLeftBackColor = CStr(.GetString("000000"))

                .KeyName = "EkiTitle"
                HpColor.strStTitleForeColor = CStr(.GetString(strColor))

                .KeyName = "ShousaiTitle"
                ' ShousaiTitle sits between two strColor tables but does not use strColor. Its
                ' default is empty.
                HpColor.strSyoTitleForeColor = CStr(.GetString(""))

                ' From here strColor serves IchiranTokuRightTitle and EkiEvenLine; moving EkiTitle
                ' below this point would change its default.
                If (intMode = 0) Then
                    If (intKaiin = 0) Then
                        ' Example: mode 0 with kaiin 0 gives FFFFFF, so IchiranTokuRightTitle and
                        ' EkiEvenLine default to FFFFFF only for that section.
                        strColor = "FFFFFF"
                    Else
                        strColor = "E6E6E6"
                    End If
                Else
                    If (intKaiin = 0) Then
                        strColor = "F2EAE3"
                    Else
                        strColor = "DDEEFF"
                    End If
                End If

                .KeyName = "IchiranTokuRightTitle"
                HpColor.strTokuRightForeColor = CStr(.GetString(strColor))

                .KeyName = "IchiranTokuRightTitleFont"
                HpColor.strTokuRightBackColor = CStr(.GetString("000000"))

                .KeyName = "EkiTitleFont"
                ' EkiTitleFont uses a fixed default, so it is unaffected by where it sits relative
                ' to the strColor tables. Only keys that read strColor depend on that placement.
                HpColor.strStTitleBackColor = CStr(.GetString("FFFFFF"))

                .KeyName = "EkiOddLine"
                ' Odd station lines use the fixed defaults FFFFFF and 000000, while even lines
                ' take the second strColor value. The two row kinds therefore default alike only
                ' in mode 0 with kaiin 0.
                HpColor.strStOddForeColor = CStr(.GetString("FFFFFF"))

                .KeyName = "EkiOddLineFont"
                HpColor.strStOddBackColor = CStr(.GetString("000000"))

                .KeyName = "EkiEvenLine"
                HpColor.strStEvenForeColor = CStr(.GetString(strColor))

                .KeyName = "EkiEvenLineFont"
                HpColor.strStEvenBackColor = CStr(.GetString("000000"))

                .KeyName = "ShousaiTitleFont"
                HpColor.strSyoTitleBackColor = CStr(.GetString("FFFFFF"))

                .KeyName = "ShousaiContents"
                ' ShousaiContents and its Font entry use the fixed defaults FFFFFF and 000000 in
                ' every section.
                HpColor.strSyoContentsForeColor = CStr(.GetString("FFFFFF"))

                .KeyName = "ShousaiContentsFont"
                HpColor.strSyoContentsBackColor = CStr(.GetString("000000"))

                .KeyName = "StationSortItem"
                ' The Station, Syu and Srch lists each take a sort item and an order. They default
                ' to the same pair as the per-prefix list pages: 価格,物件番号 and ASC.
                HpColor.strStationSortItem = CStr(.GetString("価格,物件番号"))

                .KeyName = "StationSortOrder"
                HpColor.strStationSortOrder = CStr(.GetString("ASC"))

                .KeyName = "SyuSortItem"
                HpColor.strSyuSortItem = CStr(.GetString("価格,物件番号"))

                .KeyName = "SyuSortOrder"
                HpColor.strSyuSortOrder = CStr(.GetString("ASC"))

                .KeyName = "SrchSortItem"
                HpColor.strSrchSortItem = CStr(.GetString("価格,物件番号"))

                .KeyName = "SrchSortOrder"
                HpColor.strSrchSortOrder = CStr(.GetString("ASC"))

                .KeyName = "Explanation"
                ' The key Explanation fills strExplanation with a default of 000000, written in
                ' the same six-digit form as the colour values.
                HpColor.strExplanation = CStr(.GetString("000000"))

                .KeyName = "NewMark1Idx"
                ' NewMark1 and NewMark2 each carry an icon index, a file extension, a caption and
                ' a day span, and they are read as two separate groups.
                HpColor.intNewIconIndex = CInt(.GetInteger(0))

                .KeyName = "NewMark1Ext"
                HpColor.strNewFileExt = CStr(.GetString(".gif"))

                .KeyName = "NewMark1Explanatory"
                HpColor.strNewExplanatory = CStr(.GetString("本日入荷およびデータ更新"))

                .KeyName = "NewMark1Dates"
                ' NewMark1Dates and NewMark2Dates default to 1 and 7. The default captions for
                ' NewMark1Explanatory and NewMark2Explanatory are written for these spans, so a
                ' changed default span needs a changed caption.
                HpColor.intNewDates = CInt(.GetInteger(1))

                .KeyName = "NewMark2Idx"
                HpColor.intNewIconIndex2 = CInt(.GetInteger(0))

                .KeyName = "NewMark2Ext"
                HpColor.strNewFileExt2 = CStr(.GetString(".gif"))

                .KeyName = "NewMark2Explanatory"
                HpColor.strNewExplanatory2 = CStr(.GetString("入荷後1週間以内"))

                .KeyName = "NewMark2Dates"
                HpColor.intNewDates2 = CInt(.GetInteger(7))

                .KeyName = "BukkenExt"
                ' BukkenExt, AreaExt, SyodanExt and ReachExt are image extensions that all default
                ' to .gif.
                HpColor.strBukkenExt = CStr(.GetString(".gif"))
                'Start 2009/11/27 1498
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                '['地域アイコン]

                .KeyName = "AreaExt"
                HpColor.strAreaExt = CStr(.GetString(".gif"))

                .KeyName = "SyodanExt"
                HpColor.strSyodanExt = CStr(.GetString(".gif"))

                .KeyName = "ReachExt"
                HpColor.strReachExt = CStr(.GetString(".gif"))
                'End 2009/11/27 1498
                .KeyName = "AddTagCssB"
                ' The three AddTagCss flags default to 0 and are stored as Integers.
                HpColor.intAddTagCssB = CInt(.GetInteger(0))

                .KeyName = "AddTagCssC"
                HpColor.intAddTagCssC = CInt(.GetInteger(0))

                .KeyName = "AddTagCssS"
                HpColor.intAddTagCssS = CInt(.GetInteger(0))

                .KeyName = "BukkenFont"
                ' The Bukken, Station and Description groups follow one pattern: font name, size
                ' 12, bold, italic, background colour and image, update colours, title colour,
                ' border colour, border width and width. The Toulist group further down has only
                ' font and border settings.
                HpColor.strBukkenListFontName = CStr(.GetString("ＭＳ Ｐゴシック"))

                .KeyName = "BukkenFontSize"
                HpColor.intBukkenListFontSize = CInt(.GetInteger(12))

                .KeyName = "BukkenFontBold"
                ' Unlike the Visible flags in GetSysHpBasic, any nonzero value here gives True.
                ' This applies to every Bold, Italic and TouListDispFg entry in this method.
                HpColor.blnBukkenListFontBold = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "BukkenFontItalic"
                HpColor.blnBukkenListFontItalic = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "Bukkenbc"
                ' Bukkenbc is the background colour and Bukkenbg the background image expression,
                ' which defaults to empty.
                HpColor.strBukkenListBackColor = CStr(.GetString("ffffff"))

                .KeyName = "Bukkenbg"
                HpColor.strBukkenListBackGroundExp = CStr(.GetString(String.Empty))

                .KeyName = "BukkenUpdateColor"
                HpColor.strBukkenListUpdateColor = CStr(.GetString("ff0000"))

                .KeyName = "BukkenNextUpdateColor"
                ' Update colours default to ff0000 and next-update colours to 0000ff, alike in the
                ' Bukken, Station and Description groups.
                HpColor.strBukkenListNextUpdateColor = CStr(.GetString("0000ff"))

                .KeyName = "BukkenTitle"
                HpColor.strBukkenListTitleColor = CStr(.GetString("000000"))

                ' Third value of strColor, shared by BukkenBorderColor and StationBorderColor.
                If (intMode = 0) Then
                    If (intKaiin = 0) Then
                        ' Example: mode 0 with kaiin 1 gives 004000. The Jigyo values, B78000 and
                        ' 004080, repeat those of the first table.
                        strColor = "A0A0A0"
                    Else
                        strColor = "004000"
                    End If
                Else
                    If (intKaiin = 0) Then
                        strColor = "B78000"
                    Else
                        strColor = "004080"
                    End If
                End If

                .KeyName = "BukkenBorderColor"
                ' BukkenBorderColor and StationBorderColor both default to this third strColor
                ' value, so the two list borders match unless set.
                HpColor.strBukkenListBorderColor = .GetString(strColor)

                .KeyName = "BukkenWidth"
                ' The list width defaults to 640 and the border width to 3. The width is stored in
                ' an lng field through CInt.
                HpColor.lngBukkenListWidth = CInt(.GetInteger(640))

                .KeyName = "BukkenBorderWidth"
                HpColor.intBukkenListBorderWidth = CInt(.GetInteger(3))


                .KeyName = "StationFont"
                ' The Station fields are spelled Staion, while the keys use Station. Only the key
                ' text must match the file.
                HpColor.strStaionListFontName = CStr(.GetString("ＭＳ Ｐゴシック"))

                .KeyName = "StationFontSize"
                HpColor.intStaionListFontSize = CInt(.GetInteger(12))

                .KeyName = "StationFontBold"
                HpColor.blnStaionListFontBold = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "StationFontItalic"
                HpColor.blnStaionListFontItalic = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "Stationbc"
                HpColor.strStaionListBackColor = CStr(.GetString("ffffff"))

                .KeyName = "Stationbg"
                HpColor.strStaionListBackGroundExp = CStr(.GetString(String.Empty))

                .KeyName = "StationUpdateColor"
                HpColor.strStaionListUpdateColor = CStr(.GetString("ff0000"))

                .KeyName = "StationNextUpdateColor"
                HpColor.strStaionListNextUpdateColor = CStr(.GetString("0000ff"))

                .KeyName = "StationTitle"
                HpColor.strStaionListTitleColor = CStr(.GetString("000000"))

                .KeyName = "StationBorderColor"
                ' StationBorderColor still sees the third strColor value because no table
                ' reassigns strColor between BukkenBorderColor and here.
                HpColor.strStaionListBorderColor = CStr(.GetString(strColor))

                .KeyName = "StationBorderWidth"
                HpColor.intStaionListBorderWidth = CInt(.GetInteger(3))

                .KeyName = "StationWidth"
                HpColor.lngStaionListWidth = CInt(.GetInteger(640))


                .KeyName = "DescriptionFont"
                ' The Description group repeats the Bukken layout with the same font, size and
                ' colour defaults.
                HpColor.strDescriptionFontName = CStr(.GetString("ＭＳ Ｐゴシック"))

                .KeyName = "DescriptionFontSize"
                HpColor.intDescriptionFontSize = CInt(.GetInteger(12))

                .KeyName = "DescriptionFontBold"
                HpColor.blnDescriptionFontBold = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "DescriptionFontItalic"
                HpColor.blnDescriptionFontItalic = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "Descriptionbc"
                HpColor.strDescriptionBackColor = CStr(.GetString("ffffff"))

                .KeyName = "Descriptionbg"
                HpColor.strDescriptionBackGroundExp = CStr(.GetString(String.Empty))

                .KeyName = "DescriptionUpdateColor"
                HpColor.strDescriptionUpdateColor = CStr(.GetString("ff0000"))

                .KeyName = "DescriptionNextUpdateColor"
                HpColor.strDescriptionNextUpdateColor = CStr(.GetString("0000ff"))

                .KeyName = "DescriptionTitle"
                HpColor.strDescriptionTitleColor = CStr(.GetString("000000"))

                .KeyName = "DescriptionBorderColor"
                ' DescriptionBorderColor is the only list border colour with an empty default
                ' rather than a strColor value.
                HpColor.strDescriptionBorderColor = CStr(.GetString(""))

                .KeyName = "DescriptionBorderWidth"
                ' DescriptionBorderWidth defaults to 3 and DescriptionWidth to 640, the same as
                ' the Bukken and Station groups.
                HpColor.intDescriptionBorderWidth = CInt(.GetInteger(3))

                .KeyName = "DescriptionWidth"
                HpColor.lngDescriptionWidth = CInt(.GetInteger(640))

                .KeyName = "ToulistFont"
                ' The Toulist group has no colour keys apart from its border. Its font defaults
                ' match the other groups, and its border width defaults to 2, not 3.
                HpColor.strTouListFontName = CStr(.GetString("ＭＳ Ｐゴシック"))

                .KeyName = "ToulistFontSize"
                HpColor.intTouListFontSize = CInt(.GetInteger(12))

                .KeyName = "ToulistFontBold"
                HpColor.blnTouListFontBold = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "ToulistFontItalic"
                HpColor.blnTouListFontItalic = CBool(IIf(.GetInteger(0) = 0, False, True))

                ' The Toulist border default depends on intMode alone; intKaiin plays no part.
                If (intMode = 0) Then
                    strColor = "864D37"
                Else
                    strColor = "F29257"
                End If

                .KeyName = "ToulistBorderColor"
                ' Example: mode 0 gives 864D37 whether intKaiin is 0 or not, and every other mode
                ' gives F29257.
                HpColor.strTouListBorderColor = CStr(.GetString(strColor))

                .KeyName = "ToulistBorderWidth"
                HpColor.intTouListBorderWidth = CInt(.GetInteger(2))

                .KeyName = "TouDetailFontSize"
                ' TouDetail reads the size before the font name, the reverse of the other groups.
                ' Because each key is read independently, the order makes no difference.
                HpColor.intTouDetailFontSize = CInt(.GetInteger(12))

                .KeyName = "TouDetailFont"
                HpColor.strTouDetailFontName = CStr(.GetString("ＭＳ Ｐゴシック"))

                .KeyName = "TouDetailFontBold"
                HpColor.blnTouDetailFontBold = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "TouDetailFontItalic"
                HpColor.blnTouDetailFontItalic = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "TouListDispFg"
                ' TouListDispFg is a Boolean read alongside a message text, its background and
                ' text colours, and a font size defaulting to 35.
                HpColor.blnTouListMsgFg = CBool(IIf(.GetInteger(0) = 0, False, True))

                .KeyName = "TouListDispMsg"
                HpColor.strTouListDispMsg = CStr(.GetString("お取り扱い物件はございません。"))

                .KeyName = "TouListMsgbc"
                HpColor.strTouListMsgBc = CStr(.GetString("CFCDCD"))

                .KeyName = "TouListMsgtc"
                HpColor.strTouListMsgTc = CStr(.GetString("FAFAFA"))

                .KeyName = "TouListMsgFontSize"
                HpColor.intTouListMsgFontSize = CInt(.GetInteger(35))

                .KeyName = "LimitFontSize"
                ' LimitFontSize defaults to 10, smaller than the 12 used by the list fonts.
                HpColor.intLimitFontSize = CInt(.GetInteger(10))

                .KeyName = "LocalLinkArea"
                HpColor.intLocalLinkArea = CInt(.GetInteger(0))

                .KeyName = "ImageLinkTarget"
                ' ImageLinkTarget is an Integer defaulting to 0, separate from the text target
                ' names used for page links.
                HpColor.intImageLinkTarget = CInt(.GetInteger(0))

                .KeyName = "SeigenSet"
                ' SeigenSet fills intRough and SeigenHyojiSet fills intRoughSet. The Seigen keys
                ' map to fields named Rough, so follow the key strings when tracing this block.
                HpColor.intRough = CInt(.GetInteger(0))

                .KeyName = "SeigenHyojiSet"
                HpColor.intRoughSet = CInt(.GetInteger(0))

                .KeyName = "SeigenHyojiLinkOrMail"
                ' SeigenHyojiLinkOrMail is stored as a number in intLinkOrMail. The address that
                ' goes with it sits in strLinkOrMail below.
                HpColor.intLinkOrMail = CInt(.GetInteger(0))

                .KeyName = "SeigenHyojiMoji"
                HpColor.strHyojiMoji = CStr(.GetString("お問い合わせ"))

                .KeyName = "SeigenHyojiAdress"
                ' The default address is cProperty.gHp.strEMail from the shared instance, not a
                ' value passed to this method.
                HpColor.strLinkOrMail = CStr(.GetString(cProperty.gHp.strEMail))

                .KeyName = "SeigenHyojiTarget"
                HpColor.intTarget = CInt(.GetInteger(0))

                .KeyName = "SeigenHyojiMongon"
                HpColor.strRoughMongon = CStr(.GetString(String.Empty))

                .KeyName = "strSeigenExt"
                ' The key is spelled strSeigenExt, with the str prefix, like strTouHeadExt further
                ' down.
                HpColor.strRoughExt = CStr(.GetString(".gif"))

                .KeyName = "MailToRough"
                ' MailToRough defaults to 0 and is the last of the Seigen settings.
                HpColor.intMailToRough = CInt(.GetInteger(0))

                '--------------------------------------------------
                '['Breadcrumb']
                .KeyName = "BreadcrumbBukkenText"
                ' The breadcrumb texts default to fixed captions. The Station and Description
                ' parts each also have an Integer switch defaulting to 0.
                HpColor.strBreadcrumbBukkenText = CStr(.GetString("物件一覧"))

                .KeyName = "BreadcrumbAreaText"
                HpColor.strBreadcrumbAreaText = CStr(.GetString("エリア別一覧"))

                .KeyName = "BreadcrumbStation"
                HpColor.intBreadcrumbStation = CInt(.GetInteger(0))

                .KeyName = "BreadcrumbStationText"
                HpColor.strBreadcrumbStationText = CStr(.GetString("物件情報"))

                .KeyName = "BreadcrumbDescription"
                HpColor.intBreadcrumbDescription = CInt(.GetInteger(0))

                .KeyName = "BreadcrumbDescriptionText"
                HpColor.strBreadcrumbDescriptionText = CStr(.GetString("物件詳細"))

                '--------------------------------------------------
                '['売建一覧イメージ]

                .KeyName = "strTouHeadExt"
                HpColor.strTouHeadExt = CStr(.GetString(".gif"))

                .KeyName = "TouShoudanExt"
                ' The Tou image extensions all default to .gif. They are the last keys read from
                ' the category section.
                HpColor.strTouShoudanExt = CStr(.GetString(".gif"))

                .KeyName = "TouSeiyakuExt"
                HpColor.strTouSeiyakuExt = CStr(.GetString(".gif"))

                .KeyName = "TouUridomeExt"
                HpColor.strTouUridomeExt = CStr(.GetString(".gif"))

                ' Loan entries are read from [Homepage], not from the category section, so this
                ' switch must follow every category key; any key placed after it is read from
                ' [Homepage].
                .ApplicationName = "Homepage"

                If (intMode = 0) Then
                    .KeyName = "LoanDownPayK"
                    HpColor.intLoanDownPay_kz = CInt(.GetInteger(0))

                    .KeyName = "LoanBonusK"
                    HpColor.intLoanBonus_kz = CInt(.GetInteger(0))

                    .KeyName = "LoanSpanK"
                    ' Each loan set defaults to a down payment of 0, a bonus of 0, a span of 35
                    ' and a rate of 2.4.
                    HpColor.intLoanSpan_kz = CInt(.GetInteger(35))

                    .KeyName = "LoanRateK"
                    ' The rate is kept as the text 2.4 and not converted to a number, so its
                    ' format stays as written in the file.
                    HpColor.strLoanRate_kz = CStr(.GetString("2.4"))

                    .KeyName = "LoanDownPayM"
                    HpColor.intLoanDownPay_mi = CInt(.GetInteger(0))

                    .KeyName = "LoanBonusM"
                    HpColor.intLoanBonus_mi = CInt(.GetInteger(0))

                    .KeyName = "LoanSpanM"
                    HpColor.intLoanSpan_mi = CInt(.GetInteger(35))

                    .KeyName = "LoanRateM"
                    HpColor.strLoanRate_mi = CStr(.GetString("2.4"))

                    .KeyName = "LoanDownPayT"
                    HpColor.intLoanDownPay_t = CInt(.GetInteger(0))

                    .KeyName = "LoanBonusT"
                    HpColor.intLoanBonus_t = CInt(.GetInteger(0))

                    .KeyName = "LoanSpanT"
                    HpColor.intLoanSpan_t = CInt(.GetInteger(35))

                    .KeyName = "LoanRateT"
                    HpColor.strLoanRate_t = CStr(.GetString("2.4"))
                Else
                    .KeyName = "LoanDownPayZ"
                    HpColor.intLoanDownPay_kz = CInt(.GetInteger(0))

                    .KeyName = "LoanBonusZ"
                    HpColor.intLoanBonus_kz = CInt(.GetInteger(0))

                    .KeyName = "LoanSpanZ"
                    HpColor.intLoanSpan_kz = CInt(.GetInteger(35))

                    .KeyName = "LoanRateZ"
                    HpColor.strLoanRate_kz = CStr(.GetString("2.4"))

                    .KeyName = "LoanDownPayI"
                    HpColor.intLoanDownPay_mi = CInt(.GetInteger(0))

                    .KeyName = "LoanBonusI"
                    HpColor.intLoanBonus_mi = CInt(.GetInteger(0))

                    .KeyName = "LoanSpanI"
                    HpColor.intLoanSpan_mi = CInt(.GetInteger(35))

                    .KeyName = "LoanRateI"
                    ' LoanRateI is the last value read. After the branch nothing else is set.
                    HpColor.strLoanRate_mi = CStr(.GetString("2.4"))
                End If

            End With

        Catch ex As Exception
        End Try

    End Sub

End Class
