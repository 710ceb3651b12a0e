' Builds one static XHTML page that shows a set of property rows as markers on a Google map, or,
' when the local-information variant is requested, shows only nearby local-information markers.
' MakeGoogleMap drives the work: it calls MapsAverage for the centre, bounding box and zoom, then
' uses LocalExists and GetLocalCount to write local markers, GetMapDescription to fill the
' property balloons and GetPictureLink to fill the thumbnail list. It writes the result to disk in
' one step at the end. The property filter is repeated in MapsAverage, the marker loop and the
' list loop, so the centre, the markers and the list rows all cover the same set of rows. The
' bounding-box arrays filled by MapsAverage are shared by the local-information calls, so
' MapsAverage must run before any of them.
Imports System.Text
Imports System.DBNull
Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic
Partial Public Class cLists

    ''' <summary>
    ''' Exits early, without touching the existing file, unless the category's intPicMake flags
    ''' allow this page type. Otherwise it writes either the property map page
    ''' (blnOnlyLocalInformation False, linked as "-gl") or the local-information page (True, linked
    ''' as "-lc"). intMakeType picks the back-link label; 1 to 4 give fixed lists and any other
    ''' value gives the area or station list.
    ''' </summary>
    Private Sub MakeGoogleMap(ByVal rows() As DataRow, ByVal strFilePath As String, ByVal strFileName As String, _
                                         ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE, _
                                            Optional ByVal blnOnlyLocalInformation As Boolean = False, _
                                            Optional ByVal intMakeType As Integer = 0)

        ' Centre of the map from MapsAverage. A value of 0 in either coordinate is treated
        ' throughout as "nothing to map" and switches the page to the placeholder.
        Dim dblMedLat As Double
        Dim dblMedLng As Double
        ' Despite the names, MapsAverage fills dblMedMinLat with latitude (0)=max, (1)=min and
        ' dblMedMaxLat with longitude (0)=max, (1)=min. LocalExists, GetLocalCount and
        ' GetLocalInfo all read them in that layout.
        Dim dblMedMinLat(1) As Double
        Dim dblMedMaxLat(1) As Double
        Dim dr() As DataRow = Nothing
        Dim rowAppear() As DataRow = Nothing

        ' Counts in-range local-information entries from both GetLocalCount calls. It stays 0 when
        ' the script block is skipped, and that keeps the local list, tabs and icon legend from
        ' being written.
        Dim localCount As Long
        Dim stlocal As String
        ' Counted only in the marker loop, so it shows 0 in the information cell when the script
        ' block is not written.
        Dim appearCount As Long = 0
        Dim listCount As Long
        Dim i As Integer
        Dim strHtmlLink As String
        Dim tourokuLinks As String
        Dim strKind As String
        Dim strClassName As String
        Dim strCssFile As String
        Dim strTitle As String = ""
        Dim strDescription As String = ""
        Dim strBukkenListName As String = ""
        Dim strDesciptionLink As String = ""
        Dim strOptionItemLink As String
        Dim strDetailTitle As String
        Dim outerLoopStr As String = ""
        Dim syori As Integer
        Dim strLocalScript As String
        Dim DsrField As String
        Dim intPicKaiin As Integer
        Dim imgObj As cImageObject
        Dim lstPicture As List(Of cDefine.PICTURE_DATA_CLASS)
        Dim Bldr As New System.Text.StringBuilder
        Dim fk As cFixedKey
        Dim classColor As cDefine.HP_CATEGORY_COLOR_CLASS
        Dim classAppearColor As cDefine.HP_CATEGORY_COLOR_CLASS


        ' Used only to expand keys in gHp.strMemberText for the registration banner further down.
        fk = New cFixedKey(p_intKaiin <> 0, False)

        '最初に色彩定義の取得を行う
        If p_intMode = 0 Then
            ' The colour table is indexed as member flag times two plus data mode. For example,
            ' p_intKaiin=1 with p_intMode=1 selects HpColor(3). strClassName becomes the CSS
            ' prefix passed to GetMapDescription.
            classColor = HpColor(p_intKaiin * 2)
            strClassName = IIf(p_intKaiin = 0, "", "kaiin-").ToString()
        Else
            classColor = HpColor(p_intKaiin * 2 + 1)
            strClassName = IIf(p_intKaiin = 0, "j-", "j-kaiin-").ToString()
        End If

        '出力の必要があればGoogleMapを作成する。
        If blnOnlyLocalInformation Then
            ' intPicMake is a bit set. Each page variant needs its own bit (MODE_LOCAL or
            ' MODE_MAP), or nothing is produced.
            If (classColor.intPicMake And cDefine.PIC_LIST_TYPE.MODE_LOCAL) <> cDefine.PIC_LIST_TYPE.MODE_LOCAL Then Exit Sub
        Else
            If (classColor.intPicMake And cDefine.PIC_LIST_TYPE.MODE_MAP) <> cDefine.PIC_LIST_TYPE.MODE_MAP Then Exit Sub
        End If

        'region_top.cssを読み込む
        Dim cssFile As New cCssFile()
        ' Only the file name is kept. The stylesheet is linked at the head only when intAddTagCssC
        ' is 1.
        With cssFile
            .m_MemberType = p_intKaiin
            .m_DataType = p_intMode
            .m_PageType = cCssFile.ENUM_PAGE_TYPE.STATION_PAGE
            strCssFile = .GetCssFileName(False)
        End With
        cssFile = Nothing


        '見出しの内容
        If pTbl.lngAppearTrain >= 0 And pTbl.lngStation >= 0 Then
            ' Both indexes must be non-negative to name a station. Otherwise the heading comes
            ' from the special-selection name or from pTbl.strTitle.
            strTitle = uTrain(pTbl.lngAppearTrain).uStation(pTbl.lngStation).strName
            strDescription = uTrain(pTbl.lngAppearTrain).uStation(pTbl.lngStation).strName
        End If

        ' syori is 1 only when this mode has at least one special-selection entry. It guards the
        ' uTokusenM lookup below.
        If uTokusen(p_intMode).uTokusenM Is Nothing _
            OrElse uTokusen(p_intMode).uTokusenM.Count = 0 _
            Then
            syori = 0
        Else
            syori = 1

        End If

        If syori = 1 And pTbl.intSyuIndex > 4 Then
            Dim no As Integer
            ' intSyuIndex values from 5 upward map onto uTokusenM from index 0. For example,
            ' intSyuIndex 7 appends uTokusenM(2).strName, joined with "," in the title and a space
            ' in the description.
            no = pTbl.intSyuIndex - 5
            strTitle &= IIf(strTitle = "", "", ",").ToString() + uTokusen(p_intMode).uTokusenM(no).strName
            strDescription &= IIf(strDescription = "", "", " ").ToString() + uTokusen(p_intMode).uTokusenM(no).strName

        End If

        '見出しが作成されていない場合
        If strTitle = "" Then strTitle = Replace(pTbl.strTitle, "物件情報", "")
        If strDescription = "" Then strDescription = Replace(pTbl.strTitle, "物件情報", "")

        '見出しの最後に、不動産物件情報とつなげる
        strTitle &= IIf(strTitle = "", "", ",不動産" + IIf(gHp.intDeleteEditionName = 0, ",売買", "").ToString()).ToString()

        ' For a heading "X" with intDeleteEditionName 0, the title becomes "X,不動産,売買" and the
        ' description becomes "X物件の不動産物件情報は" followed by the company and the closing phrase. An
        ' empty heading leaves the title empty and starts the description directly with
        ' "不動産物件情報は".
        strDescription = strDescription _
                        & IIf(strDescription = "", "", "物件の").ToString() _
                        & "不動産物件情報は" _
                        & gHp.strCompany _
                        & "にお任せください。"

        'マッピングの中心位置を得る。
        i = MapsAverage(rows, dblMedLat, dblMedLng, dblMedMinLat, dblMedMaxLat)
        ' The zoom level returned by MapsAverage is kept in i for initialize() in the body onload.
        ' The old page is removed before the new text is built; File.Delete does not throw when
        ' the file is absent.
        File.Delete(strFilePath)

        Bldr.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Strict//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd"">")
        Bldr.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"">")


        Bldr.AppendLine("  <head>" & vbCrLf)

        ' The charset declared here matches the UTF-8 encoding passed to FileWrite at the end.
        Bldr.AppendLine("  <meta http-equiv=""content-type"" content=""text/html; charset=utf-8"" />")
        Bldr.AppendLine("  <meta http-equiv=""Pragma"" content=""no-cache"" />")
        Bldr.AppendLine("  <meta http-equiv=""Expires"" content=""0"" />")
        Bldr.AppendLine("  <meta name=""keywords"" content=""" & strTitle & """ />")
        Bldr.AppendLine("  <meta name=""description"" content=""" & strDescription & """ />")

        If p_intMode = 0 Then
            Bldr.AppendLine("  <link href=""k_" & IIf(p_intKaiin = 0, "", "kaiin_").ToString() & "station.css"" rel=""stylesheet"" type=""text/css"" />")
        Else
            Bldr.AppendLine("  <link href=""j_" & IIf(p_intKaiin = 0, "", "kaiin_").ToString() & "station.css"" rel=""stylesheet"" type=""text/css"" />")
        End If


        ' The category stylesheet comes after the fixed station stylesheet, so its rules win where
        ' both set the same property.
        If classColor.intAddTagCssC = 1 Then
            Bldr.AppendLine("  <link href=""" & strCssFile & """ rel=""stylesheet"" type=""text/css"" />")
        End If

        Bldr.AppendLine("  <link href=""" & p_strLinkTarget & "option/" & strClassName & "mtv.css"" " _
                                                                & "rel=""stylesheet"" type=""text/css"" />")

        Bldr.AppendLine("  <link rel=""stylesheet"" href=""" & p_strLinkTarget & "option/css/lightbox.css"" type=""text/css"" media=""screen"" />")

        Bldr.AppendLine("  <script src=""" & p_strLinkTarget & "option/js/prototype.lite.js"" type=""text/javascript""></script>")
        Bldr.AppendLine("  <script src=""" & p_strLinkTarget & "option/js/moo.fx.js"" type=""text/javascript""></script>")
        ' Member pages load the "-kaiin" build of the lightbox script, which backs the
        ' rel="lightbox" links made by GetPictureLink and initLightbox() in onload.
        Bldr.AppendLine("  <script src=""" & p_strLinkTarget & "option/js/litebox-1.0" _
                            & IIf(p_intKaiin = 0, "", "-kaiin").ToString() _
                            & ".js"" type=""text/javascript""></script>")

        Bldr.AppendLine("  <title>" & pTbl.strTitle & "</title>")

        Bldr.AppendLine("  <script type=""text/javascript"" src=""" & p_strLinkTarget & "option/gmap.js""></script>")
        ' The update-schedule script is included only when no update day is set.
        If UpDateDay = "" Then
            Bldr.AppendLine("  <script type=""text/javascript"" src=""" & p_strLinkTarget & "option/koushinyotei.js""></script>")
        End If
        ' The Maps API must load before WindowLoad runs, because WindowLoad builds
        ' google.maps.MarkerImage objects. The gmap_list.js script comes after it.
        Bldr.AppendLine("  <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
        Bldr.AppendLine("  <script type=""text/javascript"" src=""" & p_strLinkTarget & "option/js/gmap_list.js""></script>")

        ' And binds tighter than Or here. Script is written either for a map page with a non-zero
        ' centre and pTbl.blnAppearMode, or for a local page whose bounding box holds at least one
        ' local-information row.
        If (dblMedLat <> 0) And (dblMedLng <> 0) And pTbl.blnAppearMode And blnOnlyLocalInformation = False _
            Or LocalExists(dblMedMinLat(1), dblMedMinLat(0), dblMedMaxLat(1), dblMedMaxLat(0)) And blnOnlyLocalInformation Then

            Bldr.AppendLine("  <script type=""text/javascript"">")
            Bldr.AppendLine("  //<![CDATA[")
            Bldr.AppendLine("  function WindowLoad() {")

            ' Both icons are 32x32 with the anchor at (13,29), which puts the pin tip on the
            ' coordinate. iconObj is the property marker.
            Bldr.AppendLine("    var iconObj = new google.maps.MarkerImage('" & _
                                            p_strLinkTarget & "option/point.gif', new google.maps.Size(32,32), new google.maps.Point(0,0), new google.maps.Point(13,29), new google.maps.Size(32,32));")
            Bldr.AppendLine("    var iconObj1 = new google.maps.MarkerImage('" & _
                                            p_strLinkTarget & "option/point1.gif', new google.maps.Size(32,32), new google.maps.Point(0,0), new google.maps.Point(13,29), new google.maps.Size(32,32));")

            ' Each rank row with 番号 n defines iconObj(n+1). GetLocalCount refers to
            ' iconObj(分類ID+1), so every category used by local information needs a matching rank
            ' row here.
            For Each row As DataRow In DtRank.Rows
                'アイコンファイル名を得る
                strHtmlLink = IO.Path.GetFileName(GetIconLocal(CInt(row("番号").ToString()) + 1, 2))
                Bldr.AppendLine("    var iconObj" & (CInt(row("番号").ToString()) + 1) & " = new google.maps.MarkerImage('" & _
                            p_strLinkTarget & "option/" & strHtmlLink & "', new google.maps.Size(32,32), new google.maps.Point(0,0), new google.maps.Point(13,29), new google.maps.Size(32,32));")
            Next

            '地域情報
            If (blnOnlyLocalInformation) Or (blnOnlyLocalInformation = False And classColor.intLocalLinkArea = 0) Then
                strLocalScript = ""
                ' dr and rowAppear are kept for the local list further down. GetLocalCount
                ' replaces strLocalScript on each call, so each result is appended before the next
                ' call.
                dr = cProperty.DtLocalInfo.Select("分類ID=0")

                localCount += GetLocalCount(dr, strLocalScript, dblMedMinLat, dblMedMaxLat)

                Bldr.AppendLine(strLocalScript)

                ' Rows with 切替フラグ 21 form a second group, counted and drawn the same way as
                ' category 0.
                rowAppear = cProperty.DtLocalInfo.Select("切替フラグ=21")
                localCount += GetLocalCount(rowAppear, strLocalScript, dblMedMinLat, dblMedMaxLat)

                Bldr.AppendLine(strLocalScript)
            End If

            ' Property markers appear only on the map variant. On the local page, appearCount
            ' stays 0.
            If blnOnlyLocalInformation = False Then
                If Not rows Is Nothing Then
                    If rows.Length > 0 Then

                        For Each row As DataRow In rows

                            ' This is the shared filter. The row's 物件番号 must differ from the
                            ' previous row's, so only adjacent duplicates are skipped. GoogleMap公開
                            ' must be non-null and true, and both coordinates must be non-zero. On
                            ' public pages (p_intKaiin=0), 会員公開 must be non-null and false.
                            ' 公開オプション must be 0 or 2. MapsAverage and the list loop must stay
                            ' identical to this.
                            If (outerLoopStr <> row.Item("物件番号").ToString()) And Not System.DBNull.Value.Equals(row("GoogleMap公開")) _
                                                    AndAlso CBool(row("GoogleMap公開")) _
                                                    And Val(row.Item("緯度").ToString()) <> 0 And Val(row.Item("経度").ToString()) <> 0 _
                                                    And (p_intKaiin = 1 Or ((p_intKaiin = 0 And Not System.DBNull.Value.Equals(row("会員公開"))) AndAlso Not CBool(row("会員公開")))) _
                                                    And (CInt(row.Item("公開オプション").ToString()) = 0 Or CInt(row.Item("公開オプション").ToString()) = 2) Then

                                appearCount += 1

                                ' With intBCodeMode 0, the tooltip names the symbol-prefixed
                                ' number, for example "B" + type symbol + 物件番号. Otherwise it names
                                ' 物件コード.
                                strDetailTitle = IIf(gHp.intBCodeMode = 0, _
                                                    "物件番号：" & GetBukkenNoAdd("B" & SyubetuSymbolGet(CInt(row.Item("種別").ToString())) & row.Item("物件番号").ToString()), _
                                                    "物件コード:" & row.Item("物件コード").ToString()).ToString() _
                                                 & "の詳細ページへ"

                                ' Picks which detail folder to link to. A member-only row forces
                                ' 1. Otherwise the first photo, or the first floor plan if there
                                ' is no photo, decides, using the same order as GetPictureLink.
                                intPicKaiin = 0
                                If Not System.DBNull.Value.Equals(row("会員公開")) AndAlso CBool(row("会員公開")) Then
                                    intPicKaiin = 1
                                Else
                                    imgObj = New cImageObject()
                                    lstPicture = Nothing
                                    imgObj.InitProperty(CInt(row("種別")), p_intKaiin, False)
                                    lstPicture = imgObj.GetPhoto(CInt(row("物件番号")), cDefine.PIC_KIND.Pict_Photo, 1)
                                    If lstPicture.Count <= 0 Then
                                        lstPicture = imgObj.GetPhoto(CInt(row("物件番号")), cDefine.PIC_KIND.Pict_Madori, 1)
                                    End If
                                    If lstPicture.Count > 0 Then
                                        intPicKaiin = lstPicture(0).intKaiin
                                    End If
                                End If

                                ' Yields the folder prefix of the detail page. The 物件分類 cases
                                ' below wrap it into balloon HTML.
                                strDesciptionLink = GetDescriptionlink(p_intKaiin <> 0, CInt(row("公開オプション")), intPicKaiin) _
                                                    & DetailPageFolder(CInt(row("物件番号"))) & "/"
                                strOptionItemLink = GetOptionItemlink(p_intKaiin <> 0, CInt(row("種別")))

                                ' Quotes are written as \" because the whole fragment becomes a
                                ' double-quoted JavaScript string argument of SetIcon. Case 0
                                ' links to the detail page, case 1 adds the syodan image above
                                ' that link, and case 2 shows only the reach image with no link.
                                Select Case CInt(row("物件分類"))
                                    Case 0
                                        strDesciptionLink = "<br /><div class=\""center-pos\""><a href=\""" _
                                                            & strDesciptionLink _
                                                            & Format(row.Item("物件番号").ToString()) _
                                                            & "dat.html\"" target=\""" & classColor.strDesTarget _
                                                            & "\"" title=\""" & strDetailTitle _
                                                            & "\""><img src=\""" & p_strLinkTarget _
                                                            & "option/descript.gif\"" /></a></div>"
                                    Case 1
                                        strDesciptionLink = "<br /><div class=\""center-pos\""><img src=\""" _
                                                            & p_strLinkTarget & "option/" & strOptionItemLink _
                                                            & "syodan" & classColor.strSyodanExt _
                                                            & "\"" border=\""0\"" alt=\""" & gHp.strSyodanAlt _
                                                            & "\"" /><br /><br /><a href=\""" _
                                                            & strDesciptionLink _
                                                            & Format(row.Item("物件番号").ToString()) _
                                                            & "dat.html\"" target=\""" & classColor.strDesTarget _
                                                            & "\"" title=\""" & strDetailTitle _
                                                            & "\""><img src=\""" & p_strLinkTarget _
                                                            & "option/descript.gif\"" /></a></div>"
                                    Case 2
                                        strDesciptionLink = "<br /><div class=\""center-pos\""><img src=\""" _
                                                            & p_strLinkTarget & "option/" & strOptionItemLink _
                                                            & "reach" & classColor.strReachExt _
                                                            & "\"" border=\""0\"" alt=\""" & gHp.strReachAlt _
                                                            & "\"" /></div>"
                                End Select

                                ' With intUseGoogleMap 1 the balloon has one part. Otherwise the
                                ' inserted "," closes the first JavaScript string and opens a
                                ' second, so SetIcon receives a summary string and a detail
                                ' string, each followed by the same link block.
                                If gHp.intUseGoogleMap = 1 Then
                                    strDesciptionLink = GetMapDescription(row, strClassName, False) & strDesciptionLink
                                Else
                                    strDesciptionLink = GetMapDescription(row, strClassName, False) _
                                                        & strDesciptionLink _
                                                        & """,""" _
                                                        & GetMapDescription(row, strClassName, True) _
                                                        & strDesciptionLink
                                End If

                                ' Emits SetIcon(number, icon, lat, lng, "html"). The number
                                ' matches the marker_link_ id of the list row written later for
                                ' the same property.
                                Bldr.AppendLine("      SetIcon(" _
                                                    & row.Item("物件番号").ToString _
                                                    & ",iconObj," & row.Item("緯度").ToString _
                                                    & "," _
                                                    & row.Item("経度").ToString _
                                                    & ",""" _
                                                    & strDesciptionLink _
                                                    & """);")

                            End If

                            ' Updated for every row, matched or not, so the duplicate check always
                            ' compares with the row just before.
                            outerLoopStr = row.Item("物件番号").ToString()

                        Next
                    End If
                End If

            End If

            ' Reset so the list loop starts fresh. Otherwise its first row would be skipped
            ' whenever it repeats the last marker's 物件番号.
            outerLoopStr = ""

            ' On the local page, the local list is switched in at once.
            If blnOnlyLocalInformation And localCount > 0 Then
                Bldr.AppendLine("      pullDown(0);")
            End If

            Bldr.AppendLine("  }")
            Bldr.AppendLine("  //]]>")
            Bldr.AppendLine("  </script>")
        End If


        If gHp.strGoogleAnalyticsTracking <> "" Then
            Bldr.AppendLine(gHp.strGoogleAnalyticsTracking)
        End If

        Bldr.AppendLine("  </head>")
        ' initialize gets the centre, the zoom from MapsAverage and gHp.intAddOverView. WindowLoad
        ' then adds the markers and initLightbox wires the thumbnails.
        Bldr.AppendLine("  <body onload=""initialize(" _
                        & dblMedLat & "," & dblMedLng & "," & i & "," & gHp.intAddOverView & ");WindowLoad();initLightbox()"">")

        Bldr.AppendLine("    <table id=""header"">")
        Bldr.AppendLine("      <tr>")
        Bldr.AppendLine(UpDateWrite(True))
        Bldr.AppendLine("      </tr>")
        Bldr.AppendLine("    </table>")
        Bldr.AppendLine("    <table id=""header"">")
        Bldr.AppendLine("      <tr>")
        Bldr.AppendLine("        <td class=""title"">")
        Bldr.AppendLine("          <h1>" & pTbl.strTitle & "</h1>")
        Bldr.AppendLine("        </td>")
        Bldr.AppendLine("      </tr>")
        Bldr.AppendLine("    </table>")

        Bldr.AppendLine("    <table id=""header"">")
        Bldr.AppendLine("      <tr>")
        ' intMakeMode 0 is an area list and 1 is a station list. For station lists, an empty
        ' gHp.strStationNm falls back to "帯一覧", and intStationLinkMode picks between the generic
        ' and the configured label. Any other intMakeMode leaves the label empty.
        If pTbl.intMakeMode = 0 Then
            Select Case intMakeType
                Case 1
                    strBukkenListName = "新着物件一覧"
                Case 2
                    strBukkenListName = "価格変更一覧"
                Case 3
                    strBukkenListName = gHp.strTokuName
                Case 4
                    strBukkenListName = gHp.strSearchName

                Case Else
                    strBukkenListName = classColor.strAreaTitle

            End Select
        ElseIf pTbl.intMakeMode = 1 Then

            Select Case intMakeType
                Case 1
                    strBukkenListName = "新着物件一覧"
                Case 2
                    strBukkenListName = "価格変更一覧"
                Case 3
                    strBukkenListName = gHp.strTokuName
                Case 4
                    strBukkenListName = gHp.strSearchName

                Case Else
                    If classColor.intStationLinkMode = 0 Then
                        strBukkenListName = IIf(gHp.strStationNm = "", "帯一覧", gHp.strStationNm + "別一覧").ToString()
                    Else
                        strBukkenListName = IIf(gHp.strStationNm = "", "帯一覧", classColor.strStationLinkName).ToString()
                    End If
            End Select
        End If
        ' Sibling pages share strFileName and differ by suffix: none for the list, "l" for the
        ' layout, "p" for the picture page, "-gl" for the map and "-lc" for local information.
        Bldr.AppendLine("        <td class=""link""><a href=""" & strFileName & ".html"" title=""" & strBukkenListName & """>" & strBukkenListName & "</a></td>")
        If ConfirmPicMake(classColor.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT) Then
            Bldr.AppendLine("        <td class=""link""><a href=""" & strFileName & "l.html"" title=""" & classColor.strLayoutName & """>" & classColor.strLayoutName & "</a></td>")
        End If
        If ConfirmPicMake(classColor.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE) Then
            Bldr.AppendLine("        <td class=""link""><a href=""" & strFileName & "p.html"" title=""" & classColor.strPictureName & """>" & classColor.strPictureName & "</a></td>")
        End If

        ' Each variant links only to the other one, and only when that one's intPicMake bit is
        ' set.
        If blnOnlyLocalInformation And ConfirmPicMake(classColor.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) Then
            Bldr.AppendLine("        <td class=""link""><a href=""" & strFileName & "-gl.html"" title=""" & classColor.strMapName & """>" & classColor.strMapName & "</a></td>")
        End If

        If blnOnlyLocalInformation = False And ConfirmPicMake(classColor.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) Then
            Bldr.AppendLine("        <td class=""link""><a href=""" & strFileName & "-lc.html"" title=""" & classColor.strLocalName & """>" & classColor.strLocalName & "</a></td>")
        End If
        ' Station pages link to the top page, area pages to the area page. intTopPageLink other
        ' than 0 removes the link.
        If gHp.intTopPageLink = 0 Then
            If pTbl.intMakeMode >= 1 Then
                Bldr.AppendLine("        <td class=""link""><a href=""" & classColor.strGoTopFileName & """ target=""" & classColor.strGoTopTarget & """ title=""" & classColor.strGoTopTitle & """>" & classColor.strGoTopTitle & "</a></td>")
            Else
                Bldr.AppendLine("        <td class=""link""><a href=""" & classColor.strGoAreaFileName & """ target=""" & classColor.strGoAreaTarget & """ title=""" & classColor.strGoAreaTitle & """>" & classColor.strGoAreaTitle & "</a></td>")
            End If
        End If
        Bldr.AppendLine("      </tr>")
        Bldr.AppendLine("    </table>")


        ' The registration banner appears only on public pages, and only when both
        ' gHp.intATTestMode and gHp.intRegistMode are 1.
        If gHp.intATTestMode = 1 _
            And gHp.intRegistMode = 1 _
            And p_intKaiin = 0 _
            Then
            Bldr.AppendLine("    <table id=""header"">")
            Bldr.AppendLine("      <tr>")
            Bldr.AppendLine("        <td class=""title"">")

            Bldr.AppendLine("    <div class=""description"">")
            Bldr.AppendLine("    <p>")

            If gHp.strMemberText <> "" Then Bldr.AppendLine("  " & fk.ReplaceKey(gHp.strMemberText, False, "") & "<br />")
            Bldr.AppendLine("    登録はこちらから ⇒ <a href=""" & classColor.strKiboFileName & """ target=""" & classColor.strKiboTarget & """>こちら</a><br />")
            Bldr.AppendLine("    <br />")


            '2011/04/01
            If classColor.intPicMake <> 0 Then
                If p_intMode = 0 Then
                    ' Entries 2 and 3 of the table are the member categories for data modes 0 and
                    ' 1. The login link is offered only when the member side builds the same
                    ' variant, so it never points at a page that is not produced. When intPicMake
                    ' is 0 the link is always written.
                    classAppearColor = cProperty.HpColor(2)
                Else
                    classAppearColor = cProperty.HpColor(3)
                End If

                If blnOnlyLocalInformation Then
                    If (classAppearColor.intPicMake And cDefine.PIC_LIST_TYPE.MODE_LOCAL) = cDefine.PIC_LIST_TYPE.MODE_LOCAL Then
                        Bldr.AppendLine("    既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & strFileName & IIf(Not blnOnlyLocalInformation, "-gl", "-lc").ToString() & ".html"">クリック</a><br />")
                    End If
                Else
                    If (classAppearColor.intPicMake And cDefine.PIC_LIST_TYPE.MODE_MAP) = cDefine.PIC_LIST_TYPE.MODE_MAP Then
                        Bldr.AppendLine("    既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & strFileName & IIf(Not blnOnlyLocalInformation, "-gl", "-lc").ToString() & ".html"">クリック</a><br />")
                    End If
                End If

            Else
                Bldr.AppendLine("    既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & strFileName & IIf(Not blnOnlyLocalInformation, "-gl", "-lc").ToString() & ".html"">クリック</a><br />")

            End If
            Bldr.AppendLine("    </p>")
            Bldr.AppendLine("    </div>")
            Bldr.AppendLine("        </td>")
            Bldr.AppendLine("      </tr>")
            Bldr.AppendLine("    </table>")

        End If

        'タグ作成 2013 02 26
        stlocal = AddTag(1, p_intMode, p_intKaiin, 0, 0)

        If stlocal <> "" Then
            Bldr.AppendLine("    <div id=""add-tag"">")
            Bldr.AppendLine(stlocal)
            Bldr.AppendLine("    </div>")
        End If

        Bldr.AppendLine("    <table cellspacing=""0"" class=""map-tab"">")
        Bldr.AppendLine("      <tr>")
        ' Member pages are written under kaiin/, as the login links above show, so their relative
        ' paths climb one folder with "../".
        Bldr.AppendLine("        <td width=""100"" valign=""bottom""><a href=""" & IIf(p_intKaiin = 1, "../", "").ToString() & "option/googlemap/googlemap.html""><img src=""" & IIf(p_intKaiin = 1, "../", "").ToString() & "option/maphelp.gif"" border=""0"" alt=""地図の使い方"" /></a></td>")
        ' For example, a map page with 12 properties and 3 local entries shows both counts. A
        ' local page with none shows the "not registered" text instead.
        Bldr.AppendLine("        <td id=""information"">【" & _
                        IIf(blnOnlyLocalInformation = False, "&nbsp;物件情報：&nbsp;<span class=""count"">" & appearCount & "件</span>", "").ToString() _
                        & IIf(localCount > 0, "&nbsp;地域情報：&nbsp;<span class=""count"">" & localCount & "件</span>", IIf(blnOnlyLocalInformation, "&nbsp;地域情報の登録はありません。", "")).ToString() & "&nbsp;】" _
                        & IIf(blnOnlyLocalInformation = False, "&nbsp;<img src=""" & p_strLinkTarget & "option/point.gif"" align=""middle"" alt=""" & gHp.strPointExplanatory & """ />&nbsp;" & gHp.strPointExplanatory, "").ToString() _
                        & "</td>")

        ' Tabs call pullDown(1) for the property list and pullDown(0) for the local list. They
        ' appear only when both lists exist on the map page.
        If localCount > 0 And blnOnlyLocalInformation = False Then
            tourokuLinks = ""
            tourokuLinks = "        <td id=""tab""><a href=""javaScript:pullDown(1)""><img src=""" & p_strLinkTarget & _
                                     "option/tab_bukken.gif"" alt=""物件リストに切替"" /></a>"

            If classColor.intLocalLinkArea = 0 Then
                tourokuLinks = tourokuLinks & "<a href=""javaScript:pullDown(0)""><img src=""" & p_strLinkTarget & _
                                     "option/tab_local.gif"" alt=""地域情報リストに切替"" /></a>"
            End If
            tourokuLinks = tourokuLinks & "</td>"
            Bldr.AppendLine(tourokuLinks)
        End If


        Bldr.AppendLine("      </tr>")
        Bldr.AppendLine("    </table>")
        Bldr.AppendLine("    <table cellspacing=""0"" class=""map-area"">")
        Bldr.AppendLine("      <tr>")
        Bldr.AppendLine("        <td valign=""top"">")

        ' Shows the placeholder when there is no centre, when appear mode is off, or when a local
        ' page found no entries. LocalExists alone can pass while localCount is still 0, so
        ' localCount is checked here too.
        If (dblMedLat = 0) Or (dblMedLng = 0) Or pTbl.blnAppearMode = False Or _
                                    (blnOnlyLocalInformation And localCount <= 0) Then
            Bldr.AppendLine("          <div id=""prepare"">準備中</div>")
        Else
            Bldr.AppendLine("          <div id=""map""></div>")
        End If

        ' The list's second column falls back to 物件名 when the configured field is empty or fails
        ' ConfirmField.
        If classColor.strGoogleMapField = "" Or ConfirmField(classColor.strGoogleMapField) = False Then
            DsrField = "物件名"   '物件名 変更
        Else
            DsrField = classColor.strGoogleMapField
        End If

        Bldr.AppendLine("        </td>")
        Bldr.AppendLine("        <td id=""bukken_list"" valign=""top"">")

        If blnOnlyLocalInformation = False Then

            Bldr.AppendLine("          <table cellspacing=""0"" class=""list-header"">")
            Bldr.AppendLine("            <colgroup>")
            Bldr.AppendLine("              <col width=""50"" /><col width=""100"" /><col width=""70"" />")
            Bldr.AppendLine("            </colgroup>")
            Bldr.AppendLine("            <thead>")
            Bldr.AppendLine("              <tr>")
            Bldr.AppendLine("                <th>画像</th>")
            Bldr.AppendLine("                <th>" & DsrField & "</th>")
            Bldr.AppendLine("                <th>価格</th>")
            Bldr.AppendLine("              </tr>")
            Bldr.AppendLine("            </thead>")
            Bldr.AppendLine("          </table>")
        End If

        Bldr.AppendLine("          <div id=""scroll-box"">")
        Bldr.AppendLine("            <table cellspacing=""0"" class=""list-table"">")
        Bldr.AppendLine("              <col width=""50"" /><col width=""100"" /><col width=""70"" />")

        listCount = 0

        If blnOnlyLocalInformation = False Then
            ' Uses the same guard as the markers, so the list is empty exactly when no markers
            ' were written.
            If dblMedLat <> 0 And dblMedLng <> 0 _
                                And pTbl.blnAppearMode Then
                If Not rows Is Nothing Then
                    If rows.Length > 0 Then
                        ' Formats the configured column value for each row and is disposed after
                        ' the loop.
                        Using vf As New cFixedKey((p_intKaiin <> 0), False)
                            For Each row As DataRow In rows
                                If (outerLoopStr <> row.Item("物件番号").ToString()) And Not System.DBNull.Value.Equals(row("GoogleMap公開")) _
                                                        AndAlso CBool(row("GoogleMap公開")) _
                                                        And Val(row.Item("緯度").ToString()) <> 0 And Val(row.Item("経度").ToString()) <> 0 _
                                                        And (p_intKaiin = 1 Or ((p_intKaiin = 0 And Not System.DBNull.Value.Equals(row("会員公開"))) AndAlso Not CBool(row("会員公開")))) _
                                                        And (CInt(row.Item("公開オプション").ToString()) = 0 Or CInt(row.Item("公開オプション").ToString()) = 2) Then

                                    listCount += 1
                                    'classnameをはじめとするクラスネーム系は自前で作成する

                                    If (listCount Mod 2) = 0 Then
                                        ' strClassName stops holding the CSS prefix here and holds
                                        ' "odd" or "even" for the zebra rows. The prefix is not
                                        ' used after this point.
                                        strClassName = "even"
                                    Else
                                        strClassName = "odd"
                                    End If
                                    ' Returns an empty string when the property has neither a
                                    ' photo nor a floor plan. The cell then gets &nbsp;.
                                    strKind = GetPictureLink(row, classColor)

                                    Bldr.AppendLine("            <tr>")

                                    If strKind <> "" Then
                                        Bldr.AppendLine("              <td class=""" & strClassName & "-center"">" & strKind & "</td>")
                                    Else
                                        Bldr.AppendLine("              <td class=""" & strClassName & "-center"">&nbsp;</td>")
                                    End If

                                    ' The id marker_link_ plus 物件番号 is how the page script ties a
                                    ' list row to its map marker.
                                    Bldr.AppendLine("              <td class=""" & strClassName & "-left"" id=""marker_link_" & row.Item("物件番号").ToString() & """><a href=""javascript:void(0)"" onclick=""this.blur()"">" _
                                                & IIf(gHp.intBCodeMode = 0, "B" & SyubetuSymbolGet(CInt(row.Item("種別"))) & row.Item("物件番号").ToString(), row("物件コード").ToString()).ToString() _
                                                & "：" _
                                                & vf.FuncIndicate(row, DsrField, False, "", False, 0) _
                                                & "</td>")

                                    ' Price is formatted with two decimals and shown in 万円.
                                    Bldr.AppendLine("              <td class=""" & strClassName & "-left"">" _
                                                    & FormatDecimalCurrency(row.Item("価格").ToString(), 2) _
                                                    & "万円</td>")

                                    Bldr.AppendLine("            </tr>")
                                End If
                                outerLoopStr = row.Item("物件番号").ToString()
                            Next
                        End Using
                    End If
                End If

            End If
        End If
        outerLoopStr = ""

        Bldr.AppendLine("            </table>")
        Bldr.AppendLine("          </div>")

        Bldr.AppendLine("        </td>")

        ' Uses the same condition as the local marker block, so the local list exists only when
        ' local markers were written.
        If localCount > 0 And (blnOnlyLocalInformation Or (blnOnlyLocalInformation = False And classColor.intLocalLinkArea = 0)) Then
            '地域情報
            listCount = 0
            Bldr.AppendLine("        <td id=""local_list"" valign=""top"">")
            Bldr.AppendLine("          <table cellspacing=""0"" class=""list-header"">")
            Bldr.AppendLine("            <colgroup>")
            Bldr.AppendLine("              <col width=""50"" /><col width=""170"" />")
            Bldr.AppendLine("            </colgroup>")
            Bldr.AppendLine("          </table>")
            Bldr.AppendLine("          <div id=""scroll-box-local"">")
            Bldr.AppendLine("            <table cellspacing=""0"" class=""list-table"">")
            Bldr.AppendLine("              <col width=""50"" /><col width=""170"" />")

            ' The appended-group rows come first, then category 0. listCount is passed to both
            ' calls.
            If (dblMedLat <> 0) And (dblMedLng <> 0) And pTbl.blnAppearMode Then

                Bldr.AppendLine(GetLocalInfo(rowAppear, dblMedMinLat, dblMedMaxLat, listCount))
                Bldr.AppendLine(GetLocalInfo(dr, dblMedMinLat, dblMedMaxLat, listCount))
            End If

            Bldr.AppendLine("            </table>")
            Bldr.AppendLine("          </div>")
            Bldr.AppendLine("        </td>")

        End If

        Bldr.AppendLine("      </tr>")
        Bldr.AppendLine("      <tr><td id=""attention"" colspan=""2"">" & gHp.strMapAttension & "</td></tr>")
        Bldr.AppendLine("    </table>")

        ' The icon legend is shown only alongside a populated local list.
        If localCount > 0 And (blnOnlyLocalInformation Or (blnOnlyLocalInformation = False And classColor.intLocalLinkArea = 0)) Then
            If (dblMedLat <> 0) And (dblMedLng <> 0) And pTbl.blnAppearMode Then
                Bldr.AppendLine("    <table cellspacing=""0"" class=""icon-descript"">")
                Bldr.AppendLine("      <tr>")
                Bldr.AppendLine("        <td id=""icon-description"">" & m_GoogleLocalInformation & "</td>")
                Bldr.AppendLine("      </tr>")
                Bldr.AppendLine("    </table>")
            End If
        End If

        'タグ作成 2013 02 26
        stlocal = AddTag(1, p_intMode, p_intKaiin, 1, 0)

        ' Writes the second block of extra tags, placed after the map table.
        If stlocal <> "" Then
            Bldr.AppendLine("    <div id=""add-tag"">")
            Bldr.AppendLine(stlocal)
            Bldr.AppendLine("    </div>")
        End If

        Bldr.AppendLine("  </body>")
        Bldr.AppendLine("</html>")

        ' The whole page is written at once. A failure during building leaves no file, since the
        ' old one was already deleted.
        FileWrite(strFilePath, Bldr.ToString, Encoding.GetEncoding("UTF-8"))
    End Sub

    ''' <summary>
    ''' 地図のズームレベルの最大（物件が1点に集まっている場合など）
    ''' </summary>
    Private Const MAP_ZOOM_MAX As Integer = 15

    ''' <summary>
    ''' 地図に載せる物件（マーカーと同じ条件）の緯度・経度の平均（地図の中心）と範囲を求め、
    ''' 範囲が収まるズームレベルを返す
    ''' </summary>
    ''' <param name="rows">物件データ</param>
    ''' <param name="dblLat">中心の緯度（戻り値、対象がなければ0）</param>
    ''' <param name="dblLng">中心の経度（戻り値、対象がなければ0）</param>
    ''' <param name="dblLatMaxMin">緯度の範囲 (0)=最大 (1)=最小（戻り値）</param>
    ''' <param name="dblLngMaxMin">経度の範囲 (0)=最大 (1)=最小（戻り値）</param>
    ''' <returns>initializeに渡すズームレベル</returns>
    Private Function MapsAverage(ByVal rows() As DataRow, ByRef dblLat As Double, ByRef dblLng As Double, _
                                 ByVal dblLatMaxMin() As Double, ByVal dblLngMaxMin() As Double) As Integer
        ' Array parameters are passed ByVal, but arrays are reference types, so the element writes
        ' below reach the caller's arrays.
        Dim lngCount As Long = 0
        Dim dblSumLat As Double = 0
        Dim dblSumLng As Double = 0
        Dim dblRowLat As Double
        Dim dblRowLng As Double
        Dim dblSpan As Double
        Dim strBefore As String = ""

        ' Starts from zero so that no qualifying rows leave a centre of 0,0 and a zero span, which
        ' the caller reads as "nothing to map".
        dblLat = 0
        dblLng = 0
        dblLatMaxMin(0) = 0 : dblLatMaxMin(1) = 0
        dblLngMaxMin(0) = 0 : dblLngMaxMin(1) = 0

        If Not rows Is Nothing Then
            For Each row As DataRow In rows
                'マーカーを置く物件だけを対象とする（MakeGoogleMapの条件と同じ）
                If (strBefore <> row.Item("物件番号").ToString()) And Not System.DBNull.Value.Equals(row("GoogleMap公開")) _
                                        AndAlso CBool(row("GoogleMap公開")) _
                                        And Val(row.Item("緯度").ToString()) <> 0 And Val(row.Item("経度").ToString()) <> 0 _
                                        And (p_intKaiin = 1 Or ((p_intKaiin = 0 And Not System.DBNull.Value.Equals(row("会員公開"))) AndAlso Not CBool(row("会員公開")))) _
                                        And (CInt(row.Item("公開オプション").ToString()) = 0 Or CInt(row.Item("公開オプション").ToString()) = 2) Then

                    dblRowLat = Val(row.Item("緯度").ToString())
                    dblRowLng = Val(row.Item("経度").ToString())

                    '最大・最小
                    If lngCount = 0 Or dblRowLat > dblLatMaxMin(0) Then dblLatMaxMin(0) = dblRowLat
                    ' lngCount = 0 seeds all four bounds from the first qualifying row, so a real
                    ' minimum is never compared against the starting 0.
                    If lngCount = 0 Or dblRowLat < dblLatMaxMin(1) Then dblLatMaxMin(1) = dblRowLat
                    If lngCount = 0 Or dblRowLng > dblLngMaxMin(0) Then dblLngMaxMin(0) = dblRowLng
                    If lngCount = 0 Or dblRowLng < dblLngMaxMin(1) Then dblLngMaxMin(1) = dblRowLng

                    dblSumLat += dblRowLat
                    dblSumLng += dblRowLng
                    lngCount += 1
                End If
                strBefore = row.Item("物件番号").ToString()
            Next
        End If

        '平均＝地図の中心
        If lngCount > 0 Then
            ' Plain average, for example latitudes 35.0 and 35.1 give a centre of 35.05.
            dblLat = dblSumLat / lngCount
            dblLng = dblSumLng / lngCount
        End If

        'ズームレベル：範囲の幅（度）が地図タイル1枚（360度÷2^ズーム）に収まる最大の値
        dblSpan = Max(dblLatMaxMin(0) - dblLatMaxMin(1), dblLngMaxMin(0) - dblLngMaxMin(1))
        ' The wider of the two spans decides. For example, spans 0.1 and 0.2 give 360/0.2 = 1800,
        ' log2 about 10.8, so zoom 10. A single point or no rows gives a span of 0, and the zoom
        ' is MAP_ZOOM_MAX.
        If dblSpan <= 0 Then Return MAP_ZOOM_MAX
        ' Clamped to the range 1..15. A span of 0.001 would give about 18.5 and is cut to 15.
        Return CInt(Max(1, Min(MAP_ZOOM_MAX, Floor(Log(360 / dblSpan, 2)))))
    End Function

    ''' <summary>
    ''' 範囲内に地域情報（DtLocalInfo）が1件でもあるか
    ''' </summary>
    ''' <param name="dblMinLat">緯度の最小</param>
    ''' <param name="dblMaxLat">緯度の最大</param>
    ''' <param name="dblMinLng">経度の最小</param>
    ''' <param name="dblMaxLng">経度の最大</param>
    Private Function LocalExists(ByVal dblMinLat As Double, ByVal dblMaxLat As Double, ByVal dblMinLng As Double, ByVal dblMaxLng As Double) As Boolean
        ' Scans every DtLocalInfo row, whatever its 分類ID or 切替フラグ, and stops at the first one
        ' inside the inclusive box. A true result therefore does not guarantee GetLocalCount finds
        ' anything.
        For Each rowLocal As DataRow In cProperty.DtLocalInfo.Rows
            If Val(rowLocal.Item("緯度").ToString) >= dblMinLat And Val(rowLocal.Item("緯度").ToString) <= dblMaxLat _
                And Val(rowLocal.Item("経度").ToString) >= dblMinLng And Val(rowLocal.Item("経度").ToString) <= dblMaxLng Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 範囲内の地域情報のマーカー（SetIcon）のスクリプトを作成し、その件数を返す
    ''' </summary>
    ''' <param name="rows">地域情報</param>
    ''' <param name="strScript">マーカーのスクリプト（戻り値）</param>
    ''' <param name="dblMinMaxLat">緯度の範囲 (0)=最大 (1)=最小</param>
    ''' <param name="dblMinMaxLog">経度の範囲 (0)=最大 (1)=最小</param>
    ''' <returns>範囲内の地域情報の件数</returns>
    Private Function GetLocalCount(ByVal rows() As DataRow, ByRef strScript As String, ByVal dblMinMaxLat() As Double, ByVal dblMinMaxLog() As Double) As Long
        ' Uses inclusive bounds with index 0 as the maximum and 1 as the minimum, matching
        ' MapsAverage's arrays. DataTable.Select returns an empty array when nothing matches, so
        ' that case gives a count of 0 and an empty script.
        Dim lngCount As Long = 0
        Dim sbScript As New StringBuilder

        For Each rowLocal As DataRow In rows
            '範囲の判定はGetLocalInfo（地域情報リスト）と同じ
            If Val(rowLocal.Item("緯度").ToString) >= dblMinMaxLat(1) And Val(rowLocal.Item("緯度").ToString) <= dblMinMaxLat(0) And Val(rowLocal.Item("経度").ToString) >= dblMinMaxLog(1) And Val(rowLocal.Item("経度").ToString) <= dblMinMaxLog(0) Then
                ' For example, ID 12 produces marker number 999912 with icon iconObj(分類ID+1),
                ' keeping local marker numbers apart from property numbers.
                lngCount += 1
                ' 番号は地域情報リストのid（marker_link_9999 & ID）、アイコンはiconObj & (分類ID + 1)
                sbScript.AppendLine("      SetIcon(9999" & rowLocal.Item("ID").ToString _
                                    & ",iconObj" & (Val(rowLocal.Item("分類ID").ToString) + 1) _
                                    & "," & rowLocal.Item("緯度").ToString _
                                    & "," & rowLocal.Item("経度").ToString _
                                    & ",""" & GetMapLocal(rowLocal) & """);")
            End If
        Next

        ' The trailing line break is trimmed because the caller appends with AppendLine, which
        ' would otherwise leave a blank line.
        strScript = sbScript.ToString.TrimEnd(vbCrLf.ToCharArray)
        Return lngCount
    End Function

    ''' <summary>
    ''' 物件マーカーの吹き出しの内容（スクリプトの文字列に入れるため " は \" にする）
    ''' </summary>
    ''' <param name="row">物件データ</param>
    ''' <param name="strClassName">クラス名の接頭辞（""、kaiin-、j-、j-kaiin-）</param>
    ''' <param name="blnFlg">False＝概要（1枚目）、True＝詳細（タブ表示の2枚目）</param>
    Private Function GetMapDescription(ByVal row As DataRow, ByVal strClassName As String, ByVal blnFlg As Boolean) As String
        ' Returns one HTML table meant to sit inside a double-quoted JavaScript string, which is
        ' why every attribute quote is written as \".
        Dim strMap As String

        ' The class is prefix plus "map-data", for example "j-kaiin-map-data" on a member page in
        ' data mode 1.
        strMap = "<table cellspacing=\""0\"" class=\""" & strClassName & "map-data\"">"
        Using vf As New cFixedKey((p_intKaiin <> 0), False)
            If blnFlg = False Then
                ' Label and value follow intBCodeMode the same way as the marker tooltip.
                strMap &= "<tr><td class=\""title\"">" & IIf(gHp.intBCodeMode = 0, "物件番号", "物件コード").ToString & "</td><td class=\""data\"">" _
                          & QuartEscape(IIf(gHp.intBCodeMode = 0, GetBukkenNoAdd("B" & SyubetuSymbolGet(CInt(row.Item("種別"))) & row.Item("物件番号").ToString()), row.Item("物件コード").ToString()).ToString) & "</td></tr>"
                ' An empty or blank 種目 shows &nbsp; so the cell keeps its height.
                strMap &= "<tr><td class=\""title\"">種目</td><td class=\""data\"">" & IIf(Trim(row.Item("種目").ToString) = "", "&nbsp;", QuartEscape(row.Item("種目").ToString)).ToString & "</td></tr>"
                strMap &= "<tr><td class=\""title\"">価格</td><td class=\""data\"">" & FormatDecimalCurrency(row.Item("価格").ToString(), 2) & "万円</td></tr>"
                strMap &= "<tr><td class=\""title\"">交通</td><td class=\""data\"">" & QuartEscape(vf.FuncIndicate(row, "交通", False, "", False, p_intKaiin)) & "</td></tr>"
            Else
                ' The detail part holds the areas, build date and comment. In the comment, CRLF
                ' becomes <br /> and DeleteCrlf then strips remaining breaks, since a raw line
                ' break cannot appear inside a JavaScript string literal.
                strMap &= "<tr><td class=\""title\"">土地面積</td><td class=\""data\"">" & QuartEscape(vf.FuncIndicate(row, "土地面積㎡(坪)", False, "", False, p_intKaiin)) & "</td></tr>"
                strMap &= "<tr><td class=\""title\"">建物面積</td><td class=\""data\"">" & QuartEscape(vf.FuncIndicate(row, "建物面積㎡(坪)", False, "", False, p_intKaiin)) & "</td></tr>"
                strMap &= "<tr><td class=\""title\"">築年月</td><td class=\""data\"">" & IIf(Trim(row.Item("和暦築年月").ToString) = "", "&nbsp;", QuartEscape(row.Item("和暦築年月").ToString)).ToString & "</td></tr>"
                'コメントの改行は<br />にしてから改行を除く
                strMap &= "<tr><td class=\""title\"">コメント</td><td class=\""data\"">" & cCommon.DeleteCrlf(Replace(QuartEscape(vf.FuncIndicate(row, "Webコメント", False, "", False, p_intKaiin)), vbCrLf, "<br />"), True) & "</td></tr>"
            End If
        End Using
        strMap &= "</table>"

        Return strMap
    End Function

    ''' <summary>
    ''' 地図一覧の物件リストのサムネイル（写真、なければ間取の先頭1枚）とそのリンク
    ''' </summary>
    ''' <param name="row">物件データ</param>
    ''' <param name="hp">カテゴリー構造体（画像のリンク先の設定）</param>
    ''' <returns>リンク付きの画像タグ。画像がなければ空文字</returns>
    Private Function GetPictureLink(ByVal row As DataRow, ByVal hp As cDefine.HP_CATEGORY_COLOR_CLASS) As String
        ' Tries one photo first, then one floor plan. Only the first picture found is used.
        Dim imgObj As New cImageObject
        Dim lstPicture As List(Of cDefine.PICTURE_DATA_CLASS)
        Dim pic As cDefine.PICTURE_DATA_CLASS
        Dim lngHeight As Long
        Dim lngWidth As Long
        Dim intPicKaiin As Integer
        Dim strImg As String
        Dim strLink As String

        imgObj.InitProperty(CInt(row("種別")), p_intKaiin, False)
        lstPicture = imgObj.GetPhoto(CInt(row("物件番号")), cDefine.PIC_KIND.Pict_Photo, 1)
        If lstPicture.Count <= 0 Then
            lstPicture = imgObj.GetPhoto(CInt(row("物件番号")), cDefine.PIC_KIND.Pict_Madori, 1)
        End If
        ' With no picture at all the caller gets an empty string and writes &nbsp; instead.
        If lstPicture.Count <= 0 Then Return ""
        pic = lstPicture(0)

        '会員限定の画像は一般のページでは鍵の表示
        If CInt(row("公開オプション")) <> 2 And pic.intKaiin = 1 And p_intKaiin = 0 Then
            ' On public pages, a member-only picture is replaced by the key image unless 公開オプション
            ' is 2. Its alt text falls back to "会員のみ閲覧可能".
            strImg = "<img src=""" & p_strLinkTarget & "option/key.gif"" border=""0"" alt=""" & IIf(gHp.strMemberExplanatory = "", "会員のみ閲覧可能", gHp.strMemberExplanatory).ToString & """ />"
        Else
            ' Sized from the absolute file path with 50 passed as the target, matching the 50-wide
            ' image column.
            GetPicWidthHeight(pic.strFilePathAbs, 50, lngHeight, lngWidth, False)
            strImg = "<img src=""" & pic.strFilePath & """ border=""0"" height=""" & lngHeight & """ width=""" & lngWidth _
                     & """ alt=""" & IIf(pic.intKind = cDefine.PIC_KIND.Pict_Madori, gHp.strMadoriExplanatory, gHp.strPhotoExplanatory).ToString & """ />"
        End If

        '画像のリンク先：1＝詳細ページ（物件分類0のみ）、それ以外＝画像の拡大表示
        If hp.intImageLinkTarget = 1 And CInt(row("物件分類")) = 0 Then
            ' A member-only row forces the member detail folder, the same way the marker balloons
            ' decide it.
            intPicKaiin = pic.intKaiin
            If Not System.DBNull.Value.Equals(row("会員公開")) AndAlso CBool(row("会員公開")) Then intPicKaiin = 1
            strLink = "<a href=""" & GetDescriptionlink(p_intKaiin <> 0, CInt(row("公開オプション")), intPicKaiin) _
                      & DetailPageFolder(CInt(row("物件番号"))) & "/" & row.Item("物件番号").ToString() & "dat.html"" target=""" & hp.strDesTarget & """>"
        Else
            ' Every other case opens the full image through the lightbox script, with the picture
            ' comment as caption.
            strLink = "<a href=""" & pic.strFilePath & """ rel=""lightbox"" title=""" & pic.strComm & """ target=""_blank"">"
        End If

        ' The image, key or real picture, is always wrapped in exactly one link.
        Return strLink & strImg & "</a>"
    End Function
End Class
