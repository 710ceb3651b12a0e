Option Explicit On

Imports System.Environment
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient


Partial Public Class cFixedKey
    Implements IDisposable

#Region "指定鍵情報出力"

    ''' <summary>
    ''' Returns the HTML fragment for one listing field named by strKomoku. Most fields yield
    ''' "&amp;nbsp;" when empty so table cells are never blank. Some fields (接道, 諸費用, areas in
    ''' tsubo, unmatched 沿線) yield "" instead, and so does any failure. blnMode True means converted
    ''' output (search list, new icons, code-to-name lookups). strAppearStation selects which of the
    ''' three station slots to show, and blnArea switches to the 対象 columns. intkaiin is passed on
    ''' to the price and price-history helpers.
    ''' </summary>
    Public Function FuncIndicate(ByVal row As DataRow, ByVal strKomoku As String, Optional ByVal blnMode As Boolean = False, Optional ByVal strAppearStation As String = "", Optional ByVal blnArea As Boolean = False, Optional ByVal intkaiin As Integer = 0) As String
        ' rtnstr collects the output. Most label cases build their own string and return straight
        ' from the first Select. The other labels set rtnstr in the column-type Select and reach
        ' the final Return. Because rtnstr starts as "", three cases come back as "" rather than
        ' "&nbsp;": an empty label, a label that no branch assigns, and a column type with no
        ' matching Case.
        Dim rtnstr As String = ""
        Dim strHanI As String = ""
        ' intHantei indexes cProperty.HpColor. It stays 0 unless 種別 falls in 0 to 4, so any other
        ' 種別 uses the first colour entry whatever the member state.
        Dim intHantei As Integer = 0
        Dim intKaiNum As Integer
        Dim strKaiTyokukei As String

        ' The whole body sits inside one Try. Every conversion below (CInt, CDbl, CSng, CDate,
        ' Substring) can throw on bad data, and the catch turns any such failure into "" for this
        ' one field, so the rest of the page still renders.
        Try

            ' An empty label returns "" without reading the row.
            If Not strKomoku = "" Then

                ' This picks the colour set: 種別 0–2 use even indexes and 3–4 use odd ones, shifted
                ' by two for member pages. For example, 種別 3 with p_intKaiin = 1 gives index 3.
                ' Any other 種別 leaves index 0. A non-numeric 種別 throws, and the call returns "".
                Select Case CInt(row("種別").ToString)
                    ' A 種別 of 0, 1 or 2 gives index 0 on public pages and 2 on member pages, given
                    ' p_intKaiin of 0 or 1.
                    Case 0 To 2
                        intHantei = p_intKaiin * 2
                    Case 3 To 4
                        intHantei = 1 + p_intKaiin * 2
                End Select

                ' Members written with a leading dot come from the colour entry picked above.
                ' These are the image link mode, the detail target, the new-listing day windows,
                ' the number-hide flag, the icon break flag and the icon extensions and texts.
                ' They can therefore differ between 種別 groups and between member and public pages,
                ' while cProperty.gHp settings are shared by all of them.
                With cProperty.HpColor(intHantei)

                    ' The first Select matches the label text. Almost every case builds its own
                    ' string and returns. The configurable line and station label cases only
                    ' rewrite strKomoku. Those labels, and any label not listed here, continue
                    ' into the column-type Select further down, which then reads the column named
                    ' by strKomoku.
                    Select Case strKomoku

                        ' Both labels build one line per station slot, from slot 1 to slot 3,
                        ' joined by "<br />". Only 交通(距離) adds the walking distance. For example,
                        ' a full slot-1 line with intWalkMode 0 and line names on reads: line,
                        ' space, station, " バス5分 停歩3分", the distance in brackets, then " 車10分".
                        Case "交通", "交通(距離)"
                            ' A slot is emitted only when its station name is non-blank. A slot
                            ' with stored times but no station contributes nothing.
                            If Not Trim(row("駅名").ToString) = "" Then
                                ' The line name is prefixed only when intDescriptionTrain = 1 and
                                ' the line is not blank. For example, a line and a station with a
                                ' 10-minute walk give "line station 徒歩10分".
                                If cProperty.gHp.intDescriptionTrain = 1 AndAlso Not Trim(row("沿線").ToString) = "" Then
                                    ' rtnstr is still "" at this point because slot 1 is the first
                                    ' text built, so the line name leads the whole string.
                                    rtnstr = Trim(row("沿線").ToString) & " "
                                End If
                                rtnstr = rtnstr & Trim(row("駅名").ToString)
                                ' intWalkMode is a shared setting, and the 経路 and 徒歩_停歩 labels
                                ' test it too. Setting it to anything but 0 therefore removes the
                                ' times from all of these outputs at once.
                                If cProperty.gHp.intWalkMode = 0 Then
                                    ' When a bus time exists, the walking leg is labelled 停歩 (from
                                    ' the stop) instead of 徒歩. When intWalkMode is not 0, all time
                                    ' parts are left out and only the line and station remain.
                                    If Val(row("バス").ToString) > 0 Then rtnstr = rtnstr & " バス" & row("バス").ToString & "分"
                                    ' The bus test only chooses the wording of the walk leg. A
                                    ' positive walk time is printed in either branch.
                                    If Val(row("バス").ToString) > 0 Then
                                        ' For example, バス 5 and 徒歩 3 give " バス5分 停歩3分". Both
                                        ' minute parts start with a space, so they separate
                                        ' cleanly from the station name.
                                        rtnstr = rtnstr & IIf(Val(row("徒歩").ToString) > 0, " 停歩" & CStr(Val(row("徒歩").ToString)) & "分", "").ToString
                                    Else
                                        ' IIf evaluates both of its branches and returns Object,
                                        ' so ToString turns the result back into text. Both
                                        ' branches are plain string building, so evaluating both
                                        ' has no side effect.
                                        rtnstr = rtnstr & IIf(Val(row("徒歩").ToString) > 0, " 徒歩" & CStr(Val(row("徒歩").ToString)) & "分", "").ToString
                                    End If
                                    ' The walking distance is appended only for the (距離) variants,
                                    ' and only when a walk time exists.
                                    If strKomoku = "交通(距離)" And Val(row("徒歩").ToString) > 0 Then rtnstr = rtnstr & "(" & WalkDistanceConv(CInt(Val(row("徒歩").ToString))) & ")"
                                    ' Car minutes do not depend on the bus or walk parts and are
                                    ' appended last when positive. A slot can therefore show walk
                                    ' time and car time together.
                                    rtnstr = rtnstr & IIf(Val(row("車").ToString) > 0, " 車" & CStr(Val(row("車").ToString)) & "分", "").ToString
                                End If
                            End If

                            ' Slot 2 is checked on its own, so it is still shown when slot 1 is
                            ' blank. In that case it becomes the first line, with no break in
                            ' front of it.
                            If Not Trim(row("駅名2").ToString) = "" Then

                                ' A break is added only when an earlier slot produced text, so the
                                ' output never starts with "<br />".
                                rtnstr = rtnstr & IIf(Not rtnstr = "", "<br />", "").ToString

                                ' The line-name switch is checked for each slot, so slot 2 shows
                                ' its line only when 沿線2 itself is filled.
                                If cProperty.gHp.intDescriptionTrain = 1 AndAlso Not Trim(row("沿線2").ToString) = "" Then
                                    rtnstr = rtnstr & Trim(row("沿線2").ToString) & " "
                                End If
                                rtnstr = rtnstr & Trim(row("駅名2").ToString)
                                If cProperty.gHp.intWalkMode = 0 Then
                                    ' Slot 1 prints the bus cell text as stored. Slots 2 and 3
                                    ' print the Val result instead, so a stored "05" shows as 5
                                    ' here.
                                    If Val(row("バス2").ToString) > 0 Then rtnstr = rtnstr & " バス" & CStr(Val(row("バス2").ToString)) & "分"
                                    If Val(row("バス2").ToString) > 0 Then
                                        rtnstr = rtnstr & IIf(Val(row("徒歩2").ToString) > 0, " 停歩" & CStr(Val(row("徒歩2").ToString)) & "分", "").ToString
                                    Else
                                        rtnstr = rtnstr & IIf(Val(row("徒歩2").ToString) > 0, " 徒歩" & CStr(Val(row("徒歩2").ToString)) & "分", "").ToString
                                    End If
                                    If strKomoku = "交通(距離)" And Val(row("徒歩2").ToString) > 0 Then rtnstr = rtnstr & "(" & WalkDistanceConv(CInt(Val(row("徒歩2").ToString))) & ")"
                                    rtnstr = rtnstr & IIf(Val(row("車2").ToString) > 0, " 車" & CStr(Val(row("車2").ToString)) & "分", "").ToString
                                End If
                            End If

                            ' Slot 3 follows the same rules as slot 2. Its break is added only
                            ' when slot 1 or slot 2 already produced text.
                            If Not Trim(row("駅名3").ToString) = "" Then

                                rtnstr = rtnstr & IIf(Not rtnstr = "", "<br />", "").ToString

                                If cProperty.gHp.intDescriptionTrain = 1 AndAlso Not Trim(row("沿線3").ToString) = "" Then
                                    rtnstr = rtnstr & Trim(row("沿線3").ToString) & " "
                                End If
                                rtnstr = rtnstr & Trim(row("駅名3").ToString)
                                If cProperty.gHp.intWalkMode = 0 Then
                                    ' This IIf form gives the same result as the single-line If
                                    ' used for slots 1 and 2: bus text appears only when the
                                    ' minutes are positive.
                                    rtnstr = rtnstr & IIf(Val(row("バス3").ToString) > 0, " バス" & CStr(Val(row("バス3").ToString)) & "分", "").ToString
                                    If Val(row("バス3").ToString) > 0 Then
                                        rtnstr = rtnstr & IIf(Val(row("徒歩3").ToString) > 0, " 停歩" & CStr(Val(row("徒歩3").ToString)) & "分", "").ToString
                                    Else
                                        rtnstr = rtnstr & IIf(Val(row("徒歩3").ToString) > 0, " 徒歩" & CStr(Val(row("徒歩3").ToString)) & "分", "").ToString
                                    End If
                                    If strKomoku = "交通(距離)" And Val(row("徒歩3").ToString) > 0 Then rtnstr = rtnstr & "(" & WalkDistanceConv(CInt(Val(row("徒歩3").ToString))) & ")"
                                    rtnstr = rtnstr & IIf(Val(row("車3").ToString) > 0, " 車" & CStr(Val(row("車3").ToString)) & "分", "").ToString
                                End If
                            End If

                            ' rtnstr is empty here only when all three station names are blank.
                            ' With any station present, at least the station name is output, even
                            ' when intWalkMode hides every time.
                            If rtnstr = "" Then rtnstr = "&nbsp;"

                            Return rtnstr


                        ' Route output carries times only, never the station name, and starts with
                        ' a space when a time exists.
                        Case "経路", "経路(距離)"
                            ' Only slot 1 is read. Slots 2 and 3 never reach route output, and a
                            ' blank 駅名 gives "&nbsp;" even when times are stored.
                            If Not Trim(row("駅名").ToString) = "" Then
                                If cProperty.gHp.intWalkMode = 0 Then
                                    ' AndAlso means the raw cell reaches Val only when its text is
                                    ' non-empty.
                                    If Not String.IsNullOrEmpty(row("バス").ToString) Then
                                        ' rtnstr is still empty here, so assigning rather than
                                        ' appending is enough. For example, バス 5 becomes " バス5分".
                                        rtnstr = IIf(Val(row("バス").ToString) > 0, " バス" & CStr(Val(row("バス").ToString)) & "分", "").ToString
                                    End If

                                    If Not String.IsNullOrEmpty(row("バス").ToString) AndAlso Val(row("バス")) > 0 Then
                                        rtnstr = rtnstr & IIf(Val(row("徒歩").ToString) > 0, " 停歩" & CStr(Val(row("徒歩").ToString)) & "分", "").ToString
                                    Else
                                        ' Without a bus time, a walk of 7 gives " 徒歩7分". With バス 5
                                        ' and 徒歩 3 the branch above gives " バス5分 停歩3分".
                                        rtnstr = rtnstr & IIf(Val(row("徒歩").ToString) > 0, " 徒歩" & CStr(Val(row("徒歩").ToString)) & "分", "").ToString
                                    End If

                                    ' Only 経路(距離) appends the distance, and only for a positive
                                    ' walk. It is placed right after the walk minutes, in
                                    ' brackets, as produced by WalkDistanceConv for the rounded
                                    ' minutes.
                                    If strKomoku = "経路(距離)" And Val(row("徒歩").ToString) > 0 Then rtnstr = rtnstr & "(" & WalkDistanceConv(CInt(Val(row("徒歩").ToString))) & ")"
                                End If
                            End If

                            If rtnstr = "" Then rtnstr = "&nbsp;"

                            Return rtnstr

                        ' Each label maps to exactly one walk column. No station check is made, so
                        ' a walk time stored for a slot without a station still produces a
                        ' distance.
                        Case "距離", "距離2", "距離3"


                            ' "距離", "距離2" and "距離3" read the matching 徒歩 column, for example 距離2
                            ' reads 徒歩2.
                            Dim strBefKomoku As String = Replace(strKomoku, "距離", "徒歩")
                            ' Val parses the text, and CInt then rounds fractional minutes to the
                            ' even integer on halves, so 2.5 becomes 2 and 3.5 becomes 4. A walk
                            ' time that is 0, blank or non-numeric gives "", which becomes
                            ' "&nbsp;" below.
                            rtnstr = IIf(Val(row(strBefKomoku).ToString) > 0, WalkDistanceConv(CInt(Val(row(strBefKomoku).ToString))), "").ToString

                            If rtnstr = "" Then rtnstr = "&nbsp;"

                            Return rtnstr

                        Case "階／階建"


                            ' All four columns go through CInt. A DBNull in any of them, even one
                            ' this 種別 may not need, throws, and the field returns "".
                            rtnstr = GetKaiString(CInt(row("種別")), CInt(row("地上階")), CInt(row("地下階")), CInt(row("階建")))

                            If rtnstr = "" Then rtnstr = "&nbsp;"

                            Return rtnstr

                        ' This is the floor-plan picture cell. It renders at most one thumbnail,
                        ' linked either to the listing's detail page or to the picture file for
                        ' the lightbox. A member-only picture on a public page is swapped for a
                        ' key icon.
                        Case "間取画像"


                            Dim strLinkTar As String = ""
                            Dim strJyuKuma As String = ""
                            Dim strTitle As String = ""
                            Dim arrPhoto As List(Of cDefine.PICTURE_DATA_CLASS) = Nothing
                            ' A new image object is made for each call, so no picture state
                            ' carries over between rows.
                            Dim objImage As New cImageObject
                            Dim intKaiImg As Integer

                            ' The flag passed here is Not blnMode, the inverse of the
                            ' converted-output switch used elsewhere in this function.
                            objImage.InitProperty(CInt(row("種別")), p_intKaiin, Not blnMode)
                            ' Only floor-plan pictures are requested. If GetPhoto returned
                            ' Nothing, the For Each below would throw and the field would return
                            ' "".
                            arrPhoto = objImage.GetPhoto(CLng(row("物件番号")), cDefine.PIC_KIND.Pict_Madori, 0)

                            ' The key icon path is built from this base followed by
                            ' "option/key.gif".
                            strLinkTar = p_strLinkTarget
                            ' intKaiImg is reset before the scan, so a listing with no member-only
                            ' pictures passes 0 to GetDescriptionlink.
                            intKaiImg = 0

                            ' intKaiImg becomes 1 if any picture in the list is member-only. A set
                            ' 会員公開 overrides it to 1 when building the detail-page link.
                            For Each tmp As cDefine.PICTURE_DATA_CLASS In arrPhoto
                                ' A tmp.intKaiin of 1 marks a member-only picture. One such
                                ' picture is enough to flag the whole listing, so the scan stops
                                ' at the first one.
                                If tmp.intKaiin = 1 Then
                                    intKaiImg = 1
                                    Exit For
                                End If
                            Next

                            ' These size variables start at 0 and sit outside the loop. The height
                            ' and width written into the img tag are whatever GetPicWidthHeight
                            ' leaves in them for the picture.
                            Dim intimgHeight As Long
                            Dim intimgWidth As Long
                            ' Only the first picture is rendered, because both branches exit the
                            ' loop. An empty list leaves rtnstr "" and the result "&nbsp;".
                            For Each tmp As cDefine.PICTURE_DATA_CLASS In arrPhoto

                                ' strFilePathAbs is the path passed for measuring, while
                                ' strFilePath is the one that goes into href and src.
                                cCommon.GetPicWidthHeight(tmp.strFilePathAbs, 50, intimgHeight, intimgWidth, False)

                                ' Pictures link to the detail page only when intImageLinkTarget =
                                ' 1 and 物件分類 = 0; otherwise they link straight to the file for the
                                ' lightbox. And does not short-circuit, so 物件分類 is always
                                ' converted, and DBNull there throws.
                                If .intImageLinkTarget = 1 And CInt(row("物件分類")) = 0 Then

                                    ' bln非公開 reflects the listing-wide 会員公開 flag. tmp.intKaiin
                                    ' reflects only this picture. The first decides the link
                                    ' folder, and the second decides whether the key icon is
                                    ' shown.
                                    Dim bln非公開 As Boolean = False
                                    ' A DBNull 会員公開 is treated as not member-only.
                                    If DBNull.Value.Equals(row("会員公開")) Then
                                        bln非公開 = False
                                    Else
                                        bln非公開 = CBool(row("会員公開"))   '会員の時、表示
                                    End If

                                    ' The third argument is 1 when 会員公開 is set and otherwise the
                                    ' scan result. For example, 会員公開 False with one member-only
                                    ' picture gives 1, and with none gives 0. The folder from
                                    ' DetailPageFolder and a trailing "/" follow.
                                    strJyuKuma = cCommon.GetDescriptionlink(p_UraHtmlFlg, CInt(row("公開オプション")), CInt(IIf(bln非公開, 1, intKaiImg))) & cCommon.DetailPageFolder(CLng(row("物件番号"))) & "/"
                                    ' The title shows the formatted 物件番号 when intBCodeMode = 0,
                                    ' and 物件コード otherwise.
                                    strTitle = IIf(cProperty.gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd(row("物件番号").ToString), "物件コード:" & row("物件コード").ToString).ToString & "の詳細ページへ"

                                    ' The detail link is the folder from GetDescriptionlink plus
                                    ' the listing folder, then 物件番号 followed by "dat.html".
                                    rtnstr = "<a href=""" & strJyuKuma & row("物件番号").ToString & "dat.html"" target=""" & .strDesTarget & """ title=""" & strTitle & """>"


                                    ' The key icon replaces the picture when 公開オプション is not 2, the
                                    ' picture is member-only and p_UraHtmlFlg is off.
                                    If CInt(row("公開オプション")) <> 2 And tmp.intKaiin = 1 And Not p_UraHtmlFlg Then    ''鍵の表示
                                        ' When strMemberExplanatory is empty, the alt text falls
                                        ' back to "会員のみ閲覧可能".
                                        rtnstr = rtnstr & "<img src=""" & strLinkTar & "option/key.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory).ToString & """ />"
                                    Else
                                        ' The popup_show and popup wrapper is used only for a real
                                        ' thumbnail. The key icon case gets a bare img inside the
                                        ' anchor.
                                        rtnstr = rtnstr & "<div class=""popup_show""><span class=""popup"">"
                                        ' The size comes from the measurement above. The alt text
                                        ' is the shared strMadoriExplanatory setting, the same for
                                        ' every floor-plan thumbnail.
                                        rtnstr = rtnstr & "<img src=""" & tmp.strFilePath & """ border=""0"" height=""" & intimgHeight & """ width=""" & intimgWidth _
                                           & """ alt=""" & cProperty.gHp.strMadoriExplanatory & """ />"

                                        rtnstr = rtnstr & "</span></div>"
                                    End If
                                    rtnstr = rtnstr & "</a>"

                                    ' Leaving the loop here means the first picture alone decides
                                    ' the output, even when later pictures would be displayed
                                    ' differently.
                                    Exit For
                                Else
                                    ' This first form of the lightbox anchor points at the picture
                                    ' file, opens a new window and has an empty title.
                                    rtnstr = "<a href=""" & tmp.strFilePath & """ rel=""lightbox"" title="""" target=""_blank"">"

                                    If CInt(row("公開オプション")) <> 2 And tmp.intKaiin = 1 And Not p_UraHtmlFlg Then    ''鍵の表示
                                        ' For a member-only picture on a public page, the whole
                                        ' anchor is rebuilt. It now carries the picture comment as
                                        ' its title and the key icon in place of the thumbnail.
                                        rtnstr = "<a href=""" & tmp.strFilePath & """ rel=""lightbox"" title=""" & tmp.strComm & """ target=""_blank""><img src=""" & strLinkTar & "option/key.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory).ToString & """ /></a>"
                                    Else
                                        ' The other case also rebuilds the anchor with the comment
                                        ' as its title, so the title-less anchor built above is
                                        ' replaced in both cases.
                                        rtnstr = "<a href=""" & tmp.strFilePath & """ rel=""lightbox"" title=""" & tmp.strComm & """ target=""_blank"">"
                                        rtnstr = rtnstr & "<div class=""popup_show""><span class=""popup"">"
                                        rtnstr = rtnstr & "<img src=""" & tmp.strFilePath & """ border=""0"" height=""" & intimgHeight & """ width=""" & intimgWidth _
                                            & """ alt=""" & cProperty.gHp.strMadoriExplanatory & """ />"
                                        rtnstr = rtnstr & "</span></div>"
                                        rtnstr = rtnstr & "</a>"
                                    End If

                                    rtnstr = rtnstr & "</a>"

                                    Exit For
                                End If
                            Next

                            Return IIf(rtnstr = "", "&nbsp;", rtnstr).ToString


                        ' The photo cell follows the same steps as the floor-plan cell. It uses
                        ' photo pictures, its own size variables and strPhotoExplanatory as the
                        ' alt text.
                        Case "写真画像"


                            Dim strLinkTar As String = ""
                            Dim strJyuKuma As String = ""
                            Dim strTitle As String = ""
                            Dim arrPhoto As List(Of cDefine.PICTURE_DATA_CLASS) = Nothing
                            Dim objImage As New cImageObject
                            Dim intKaiImg As Integer

                            objImage.InitProperty(CInt(row("種別")), p_intKaiin, Not blnMode)
                            ' Pict_Photo selects photo pictures. The trailing 0 argument is the
                            ' same as in the floor-plan call.
                            arrPhoto = objImage.GetPhoto(CLng(row("物件番号")), cDefine.PIC_KIND.Pict_Photo, 0)

                            strLinkTar = p_strLinkTarget
                            intKaiImg = 0

                            For Each tmp As cDefine.PICTURE_DATA_CLASS In arrPhoto
                                If tmp.intKaiin = 1 Then
                                    intKaiImg = 1
                                    Exit For
                                End If
                            Next

                            Dim intimgHeightP As Long
                            Dim intimgWidthP As Long

                            For Each tmp As cDefine.PICTURE_DATA_CLASS In arrPhoto

                                cCommon.GetPicWidthHeight(tmp.strFilePathAbs, 50, intimgHeightP, intimgWidthP, False)

                                ' As in the floor-plan cell, this test chooses between the
                                ' detail-page link and the direct lightbox link for the first
                                ' picture.
                                If .intImageLinkTarget = 1 And CInt(row("物件分類")) = 0 Then

                                    Dim bln非公開 As Boolean = False
                                    If DBNull.Value.Equals(row("会員公開")) Then
                                        bln非公開 = False
                                    Else
                                        bln非公開 = CBool(row("会員公開"))   '会員の時、表示
                                    End If

                                    ' The link folder follows the floor-plan rule: 1 when 会員公開 is
                                    ' set, otherwise the result of the picture scan.
                                    strJyuKuma = cCommon.GetDescriptionlink(p_UraHtmlFlg, CInt(row("公開オプション")), CInt(IIf(bln非公開, 1, intKaiImg))) & cCommon.DetailPageFolder(CLng(row("物件番号"))) & "/"
                                    strTitle = IIf(cProperty.gHp.intBCodeMode = 0, "物件番号：" & cCommon.GetBukkenNoAdd(row("物件番号").ToString), "物件コード:" & row("物件コード").ToString).ToString & "の詳細ページへ"

                                    rtnstr = "<a href=""" & strJyuKuma & row("物件番号").ToString & "dat.html"" target=""" & .strDesTarget & """ title=""" & strTitle & """>"

                                    ' The key icon replaces the photo under the same three
                                    ' conditions as for floor plans.
                                    If CInt(row("公開オプション")) <> 2 And tmp.intKaiin = 1 And Not p_UraHtmlFlg Then    ''鍵の表示
                                        rtnstr = rtnstr & "<img src=""" & strLinkTar & "option/key.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory).ToString & """ />"
                                    Else
                                        rtnstr = rtnstr & "<div class=""popup_show""><span class=""popup"">"
                                        rtnstr = rtnstr & "<img src=""" & tmp.strFilePath & """ border=""0"" height=""" & intimgHeightP _
                                            & """ width=""" & intimgWidthP & """ alt=""" & cProperty.gHp.strPhotoExplanatory & """ />"
                                        rtnstr = rtnstr & "</span></div>"
                                    End If
                                    rtnstr = rtnstr & "</a>"

                                    Exit For
                                Else
                                    rtnstr = "<a href=""" & tmp.strFilePath & """ rel=""lightbox"" title="""" target=""_blank"">"

                                    If CInt(row("公開オプション")) <> 2 And tmp.intKaiin = 1 And Not p_UraHtmlFlg Then    ''鍵の表示
                                        rtnstr = "<a href=""" & tmp.strFilePath & """ rel=""lightbox"" title=""" & tmp.strComm & """ target=""_blank""><img src=""" & strLinkTar & "option/key.gif"" border=""0"" alt=""" & IIf(cProperty.gHp.strMemberExplanatory = "", "会員のみ閲覧可能", cProperty.gHp.strMemberExplanatory).ToString & """ /></a>"
                                    Else
                                        rtnstr = "<a href=""" & tmp.strFilePath & """ rel=""lightbox"" title=""" & tmp.strComm & """ target=""_blank"">"
                                        rtnstr = rtnstr & "<div class=""popup_show""><span class=""popup"">"
                                        rtnstr = rtnstr & "<img src=""" & tmp.strFilePath & """ border=""0"" height=""" & intimgHeightP _
                                            & """ width=""" & intimgWidthP & """ alt=""" & cProperty.gHp.strPhotoExplanatory & """ />"
                                        rtnstr = rtnstr & "</span></div>"
                                    End If

                                    rtnstr = rtnstr & "</a>"

                                    Exit For
                                End If
                            Next

                            Return IIf(rtnstr = "", "&nbsp;", rtnstr).ToString


                        ' For example, stop name "A", means text "X", time 3 and facility distance
                        ' 120 give "A X3分 120m". Only the stop name is required once the kind is
                        ' also present.
                        Case "バス停最寄施設"


                            ' Both the stop kind and the stop name are required. The means and
                            ' minutes are added only when the minutes are positive and the means
                            ' is given, and the facility distance in metres only when it is
                            ' positive.
                            If Not Trim(row("バス停種別").ToString) = "" And Not Trim(row("バス停名").ToString) = "" Then
                                rtnstr = row("バス停名").ToString
                                ' Both parts print the stored text, not the Val result. The means
                                ' text sits directly before the minutes with no space between
                                ' them.
                                If Val(row("バス停時間").ToString) > 0 And Not Trim(row("バス停手段").ToString) = "" Then rtnstr = rtnstr & " " & row("バス停手段").ToString & row("バス停時間").ToString & "分"
                                If Val(row("最寄施設距離")) > 0 Then rtnstr = rtnstr & " " & row("最寄施設距離").ToString & "m"
                            Else
                                ' A missing kind or stop name gives "&nbsp;" even when a time or
                                ' distance is stored.
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr


                        ' The number cell joins up to two parts: an optional new-listing icon,
                        ' then the listing number or code.
                        Case "物件番号", "物件コード"


                            Dim strTourokubi As String = ""
                            Dim strSinchiku As String = ""
                            Dim strSinchiku7 As String = ""
                            Dim strImgFolder As String = ""
                            Dim strShinBukaiFolderName As String = ""
                            Dim bln非表示 As Boolean = False

                            ' The icon folder prefix is "k_" for 種別 0–2 and "j_" for any other
                            ' value, with "kaiin_" added on member pages. For example, 種別 4 on a
                            ' member page gives "j_kaiin_".
                            If CInt(row("種別")) >= 0 And CInt(row("種別")) <= 2 Then
                                ' The prefix is only part of the icon file name. The icon path
                                ' becomes the base, then "option/", then the prefix, then
                                ' "pic_new" or "pic_new1", then the configured extension.
                                strImgFolder = "k_" & IIf(p_intKaiin = 0, "", "kaiin_").ToString
                            Else
                                ' Any 種別 outside 0 to 2, including negative values, takes the "j_"
                                ' prefix.
                                strImgFolder = "j_" & IIf(p_intKaiin = 0, "", "kaiin_").ToString
                            End If

                            strShinBukaiFolderName = p_strLinkTarget
                            ' m_touMode overrides the configured link base with a path two levels
                            ' up.
                            If m_touMode = True Then
                                strShinBukaiFolderName = "../../"
                            End If

                            ' The hide setting and the new icons apply only in converted mode.
                            ' Outside it, the number is always shown with no icon.
                            If blnMode = True Then
                                ' Any non-zero intBukkenNoHide hides the number.
                                bln非表示 = CBool(.intBukkenNoHide)
                            Else
                                bln非表示 = False
                            End If

                            If blnMode = True Then     'True:変換あり  False:変換なし
                                ' en-US with a Gregorian calendar makes "yy/MM/dd" print Gregorian
                                ' two-digit years with "/" separators, whatever the server
                                ' culture. Both thresholds therefore share one text layout.
                                Dim cultJp As New System.Globalization.CultureInfo("en-US", True)
                                cultJp.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar
                                ' The threshold is today minus (intNewDates - 1) days, so the
                                ' window includes today. For example, intNewDates = 3 accepts
                                ' today and the two days before. With intNewDates = 0 the
                                ' threshold is tomorrow, so only a future 登録日 qualifies.
                                strSinchiku = Now.AddDays(-(.intNewDates - 1)).ToString("yy/MM/dd", cultJp)
                                ' The second window uses intNewDates2 the same way. It only adds
                                ' listings when it reaches further back than the first window,
                                ' because a listing inside the first window never reaches that
                                ' test.
                                strSinchiku7 = Now.AddDays(-(.intNewDates2 - 1)).ToString("yy/MM/dd", cultJp)
                                ' 登録日 is used in its text form, and the comparison below works on
                                ' that text.
                                If Not Trim(row("登録日").ToString) = "" Then
                                    strTourokubi = row("登録日").ToString
                                Else
                                    ' This fallback keeps a blank date from counting as new, since
                                    ' it sorts below normal thresholds.
                                    strTourokubi = "00/01/01"
                                End If
                                ' The new-listing test compares strings, not dates. It only works
                                ' when 登録日 uses the same zero-padded yy/MM/dd layout as the
                                ' thresholds. A blank 登録日 becomes "00/01/01", which sorts below
                                ' any threshold with a later two-digit year.
                                If strTourokubi >= strSinchiku Then
                                    ' The first tier is tested first, so a listing inside both
                                    ' windows gets pic_new and never pic_new1.
                                    rtnstr = "<img src=""" & strShinBukaiFolderName & "option/" & strImgFolder & "pic_new" & .strNewFileExt & """ alt=""" & .strNewExplanatory & """ />"
                                ElseIf strTourokubi >= strSinchiku7 Then
                                    ' This second-tier icon has its own file extension and alt
                                    ' text, separate from the first tier.
                                    rtnstr = "<img src=""" & strShinBukaiFolderName & "option/" & strImgFolder & "pic_new1" & .strNewFileExt2 & """ alt=""" & .strNewExplanatory2 & """ />"
                                End If
                            End If

                            ' When the number is hidden, any new icon is still returned on its
                            ' own.
                            If bln非表示 = False Then
                                ' intNewIconbr = 1 puts a line break between the icon and the
                                ' number, and only when an icon was produced.
                                If .intNewIconbr = 1 And Not rtnstr = "" Then rtnstr = rtnstr + "<br>"
                                ' For 物件番号, the text "B" plus the type symbol plus the number is
                                ' formatted by GetBukkenNoAdd. 物件コード is shown raw. IIf evaluates
                                ' both branches, so both calls run for either label.
                                rtnstr = rtnstr + IIf(strKomoku = "物件番号", cCommon.GetBukkenNoAdd("B" & cCommon.SyubetuSymbolGet(CInt(row("種別"))) & row("物件番号").ToString), row("物件コード")).ToString
                            End If
                            ' With the number hidden and no icon, the result is "" rather than
                            ' "&nbsp;".
                            Return rtnstr

                        Case "間取"
                            ' Both the layout text and 部屋数 > 0 are required. For example, 3 and
                            ' "LDK" give "3LDK", and a 間取予備 of "S" gives "3LDK＋S".
                            If Not Trim(row("間取").ToString) = "" And Val(row("部屋数")) > 0 Then rtnstr = row("部屋数").ToString & row("間取").ToString
                            ' The extra part needs the base layout. A 間取予備 on its own produces
                            ' nothing, and the result is "&nbsp;".
                            If Not rtnstr = "" And Not Trim(row("間取予備").ToString) = "" Then rtnstr = rtnstr & "＋" & row("間取予備").ToString
                            rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr).ToString

                            Return rtnstr

                        ' 接道(全て) and 接道 behave identically.
                        Case "接道(全て)", "接道"
                            Dim strSetsu1 As String = ""
                            Dim strSetsu2 As String = ""
                            Dim strSetsu3 As String = ""
                            Dim strSetsu4 As String = ""
                            Dim strKaigyou As String = ""
                            ' SetsudoCreate is called for all four entries before joining, even
                            ' when only some of them are filled.
                            strSetsu1 = SetsudoCreate(row, 1)
                            strSetsu2 = SetsudoCreate(row, 2)
                            strSetsu3 = SetsudoCreate(row, 3)
                            strSetsu4 = SetsudoCreate(row, 4)
                            strKaigyou = "<br />"

                            ' Non-empty frontage entries are joined with "<br />". If all four are
                            ' empty, the result is "", not "&nbsp;".
                            rtnstr = strSetsu1
                            ' Each later entry is added with a break only when text already
                            ' exists, so empty entries leave no stray breaks. For example, entries
                            ' 1 and 3 filled give entry 1, "<br />", then entry 3.
                            If strSetsu2 <> "" Then
                                If rtnstr <> "" Then
                                    rtnstr &= strKaigyou & strSetsu2
                                Else
                                    rtnstr = strSetsu2
                                End If
                            End If
                            If strSetsu3 <> "" Then
                                If rtnstr <> "" Then
                                    rtnstr &= strKaigyou & strSetsu3
                                Else
                                    rtnstr = strSetsu3
                                End If
                            End If
                            If strSetsu4 <> "" Then
                                If rtnstr <> "" Then
                                    rtnstr &= strKaigyou & strSetsu4
                                Else
                                    rtnstr = strSetsu4
                                End If
                            End If

                            Return rtnstr

                        ' The single-entry labels return SetsudoCreate's text as is, which is ""
                        ' for an empty entry rather than "&nbsp;".
                        Case "接道1"
                            rtnstr = SetsudoCreate(row, 1)
                            Return rtnstr

                        Case "接道2"
                            rtnstr = SetsudoCreate(row, 2)
                            Return rtnstr

                        Case "接道3"
                            rtnstr = SetsudoCreate(row, 3)
                            Return rtnstr

                        Case "接道4"
                            rtnstr = SetsudoCreate(row, 4)
                            Return rtnstr

                        ' Each of the four name and amount pairs becomes one line. The line is the
                        ' name followed directly by ReturnZeroOrNothing's text for the amount,
                        ' with no separator. ReturnZeroOrNothing receives this label and True.
                        Case "諸費用(全て)"
                            Dim str1 As String = ""
                            Dim str2 As String = ""
                            Dim str3 As String = ""
                            Dim str4 As String = ""
                            Dim strKaigyou As String = ""
                            ' An amount is appended only when its name is present. CDbl throws on
                            ' non-numeric amount text, which ends the call with "".
                            If Not Trim(row("諸費用名1").ToString) = "" Then
                                ' A blank name skips the pair entirely, even when an amount is
                                ' stored.
                                str1 = row("諸費用名1").ToString
                                If Not Trim(row("諸費用額1").ToString) = "" Then
                                    str1 = str1 & ReturnZeroOrNothing(CDbl(row("諸費用額1")), strKomoku, True)
                                End If
                            End If

                            If Not Trim(row("諸費用名2").ToString) = "" Then
                                str2 = row("諸費用名2").ToString
                                If Not Trim(row("諸費用額2").ToString) = "" Then
                                    str2 = str2 & ReturnZeroOrNothing(CDbl(row("諸費用額2")), strKomoku, True)
                                End If
                            End If

                            If Not Trim(row("諸費用名3").ToString) = "" Then
                                str3 = row("諸費用名3").ToString
                                If Not Trim(row("諸費用額3").ToString) = "" Then
                                    str3 = str3 & ReturnZeroOrNothing(CDbl(row("諸費用額3")), strKomoku, True)
                                End If
                            End If

                            If Not Trim(row("諸費用名4").ToString) = "" Then
                                str4 = row("諸費用名4").ToString
                                If Not Trim(row("諸費用額4").ToString) = "" Then
                                    str4 = str4 & ReturnZeroOrNothing(CDbl(row("諸費用額4")), strKomoku, True)
                                End If
                            End If
                            ' The join below follows the same rule as the frontage join. The break
                            ' text is assigned only after the four strings are built.
                            strKaigyou = "<br />"

                            ' Non-empty cost entries are joined with "<br />". If all four are
                            ' empty, the result is "", not "&nbsp;".
                            If str1 <> "" Then
                                rtnstr = str1
                            End If

                            If str2 <> "" Then
                                If rtnstr <> "" Then
                                    rtnstr &= strKaigyou & str2
                                Else
                                    rtnstr = str2
                                End If
                            End If
                            If str3 <> "" Then
                                If rtnstr <> "" Then
                                    rtnstr &= strKaigyou & str3
                                Else
                                    rtnstr = str3
                                End If
                            End If
                            If str4 <> "" Then
                                If rtnstr <> "" Then
                                    rtnstr &= strKaigyou & str4
                                Else
                                    rtnstr = str4
                                End If
                            End If


                            Return rtnstr

                        ' The single-cost labels pass their own label, for example "諸費用1", to
                        ' ReturnZeroOrNothing, while the combined label passes "諸費用(全て)". The
                        ' returned text can therefore differ between the two forms.
                        Case "諸費用1"
                            If Not Trim(row("諸費用名1").ToString) = "" Then
                                rtnstr = row("諸費用名1").ToString
                                If Not Trim(row("諸費用額1").ToString) = "" Then
                                    rtnstr = rtnstr & ReturnZeroOrNothing(CDbl(row("諸費用額1")), strKomoku, True)
                                End If
                            End If

                            Return rtnstr

                        Case "諸費用2"
                            If Not Trim(row("諸費用名2").ToString) = "" Then
                                rtnstr = row("諸費用名2").ToString
                                If Not Trim(row("諸費用額2").ToString) = "" Then
                                    rtnstr = rtnstr & ReturnZeroOrNothing(CDbl(row("諸費用額2")), strKomoku, True)
                                End If
                            End If

                            Return rtnstr

                        Case "諸費用3"
                            If Not Trim(row("諸費用名3").ToString) = "" Then
                                rtnstr = row("諸費用名3").ToString
                                If Not Trim(row("諸費用額3").ToString) = "" Then
                                    rtnstr = rtnstr & ReturnZeroOrNothing(CDbl(row("諸費用額3")), strKomoku, True)
                                End If
                            End If

                            Return rtnstr

                        Case "諸費用4"
                            If Not Trim(row("諸費用名4").ToString) = "" Then
                                rtnstr = row("諸費用名4").ToString
                                If Not Trim(row("諸費用額4").ToString) = "" Then
                                    rtnstr = rtnstr & ReturnZeroOrNothing(CDbl(row("諸費用額4")), strKomoku, True)
                                End If
                            End If

                            Return rtnstr

                        ' For example, districts A and B at 500 and 1200 give "小学校区：A 500m<br
                        ' />中学校区：B 1200m". With only B, the output starts with "中学校区：".
                        Case "学区"

                            ' Either district alone is enough. The "<br />" appears only when the
                            ' elementary line came first, and a distance of 0 is left out.
                            If Not Trim(row("小学校区").ToString) = "" Or Not Trim(row("中学校区").ToString) = "" Then
                                If Not Trim(row("小学校区").ToString) = "" Then
                                    rtnstr = "小学校区：" & row("小学校区").ToString
                                    ' Val turns blank or non-numeric text into 0, so such a
                                    ' distance is left out here rather than throwing.
                                    If Not Val(row("小学校距離")) = 0 Then
                                        rtnstr = rtnstr & " " & CStr(Val(row("小学校距離"))) & "m"
                                    End If
                                End If
                                If Not Trim(row("中学校区").ToString) = "" Then
                                    If Not rtnstr = "" Then rtnstr = rtnstr & "<br />"
                                    rtnstr = rtnstr & "中学校区：" & row("中学校区").ToString
                                    If Not Val(row("中学校距離")) = 0 Then
                                        rtnstr = rtnstr & " " & CStr(Val(row("中学校距離"))) & "m"
                                    End If
                                End If
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        ' This has the same layout as 学区, with walking minutes after each
                        ' distance. For example, 1200 m gives "1200m(15分)" and 1250 m gives
                        ' "1250m(16分)".
                        Case "学区(時間)"
                            If Not Trim(row("小学校区").ToString) = "" Or Not Trim(row("中学校区").ToString) = "" Then
                                If Not Trim(row("小学校区").ToString) = "" Then
                                    rtnstr = "小学校区：" & row("小学校区").ToString
                                    If Not Val(row("小学校距離")) = 0 Then
                                        ' Walking time is the distance divided by 80 m per minute,
                                        ' rounded up. For example, 400 m gives 5分 and 401 m gives
                                        ' 6分. CInt reads the raw cell here, so a non-numeric
                                        ' distance throws and the call returns "".
                                        rtnstr = rtnstr & " " & CStr(Val(row("小学校距離"))) & "m(" & CStr(CInt(row("小学校距離")) \ 80 + CInt(IIf(CInt(row("小学校距離")) Mod 80 = 0, 0, 1))) & "分)"
                                    End If
                                End If
                                If Not Trim(row("中学校区").ToString) = "" Then
                                    If Not rtnstr = "" Then rtnstr = rtnstr & "<br />"
                                    rtnstr = rtnstr & "中学校区：" & row("中学校区").ToString
                                    If Not Val(row("中学校距離")) = 0 Then
                                        ' The minutes are integer division by 80 plus one for any
                                        ' remainder, so 80 m gives 1分 and 81 m gives 2分. The Val
                                        ' test above lets non-numeric text through only when Val
                                        ' reads a number from its start, and CInt then throws on
                                        ' it.
                                        rtnstr = rtnstr & " " & CStr(Val(row("中学校距離"))) & "m(" & CStr(CInt(row("中学校距離")) \ 80 + CInt(IIf(CInt(row("中学校距離")) Mod 80 = 0, 0, 1))) & "分)"
                                    End If
                                End If
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        ' There is no "小学校区：" prefix here. Only the district name is shown, with
                        ' the distance and minutes when the distance is non-zero.
                        Case "小学校区(時間)"
                            If Not Trim(row("小学校区").ToString) = "" Then
                                rtnstr = row("小学校区").ToString
                                If Not Val(row("小学校距離")) = 0 Then
                                    rtnstr = rtnstr & " " & CStr(Val(row("小学校距離"))) & "m(" & CStr(CInt(row("小学校距離")) \ 80 + CInt(IIf(CInt(row("小学校距離")) Mod 80 = 0, 0, 1))) & "分)"
                                End If
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr
                        ' This mirrors the elementary label using the 中学校 columns.
                        Case "中学校区(時間)"
                            If Not Trim(row("中学校区").ToString) = "" Then
                                rtnstr = row("中学校区").ToString
                                If Not Val(row("中学校距離")) = 0 Then
                                    rtnstr = rtnstr & " " & CStr(Val(row("中学校距離"))) & "m(" & CStr(CInt(row("中学校距離")) \ 80 + CInt(IIf(CInt(row("中学校距離")) Mod 80 = 0, 0, 1))) & "分)"
                                End If
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        Case "借地期間"

                            ' Years and months join without a separator, for example 30 and 6 give
                            ' "30年6ヶ月". The period uses ヶ月 (a count of months), while 借地期限 below
                            ' uses 月.
                            If Val(row("借地期間年")) > 0 Or Val(row("借地期間月")) > 0 Then
                                ' Either part may be missing. For example, 0 years and 6 months
                                ' give "6ヶ月". Both parts print the stored text, not Val's result.
                                If Val(row("借地期間年")) > 0 Then
                                    rtnstr = row("借地期間年").ToString & "年"
                                End If
                                If Val(row("借地期間月")) > 0 Then
                                    rtnstr = rtnstr & row("借地期間月").ToString & "ヶ月"
                                End If
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        ' Each single-part label shows "&nbsp;" unless its own part is positive.
                        Case "借地期間年"
                            If Val(row("借地期間年")) > 0 Then
                                rtnstr = row("借地期間年").ToString & "年"
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        Case "借地期間月"
                            If Val(row("借地期間月")) > 0 Then
                                rtnstr = row("借地期間月").ToString & "ヶ月"
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        ' This has the same structure as 借地期間, except that the month part ends
                        ' with 月 instead of ヶ月.
                        Case "借地期限"

                            If Val(row("借地期限年")) > 0 Or Val(row("借地期限月")) > 0 Then
                                If Val(row("借地期限年")) > 0 Then
                                    rtnstr = row("借地期限年").ToString & "年"
                                End If
                                If Val(row("借地期限月")) > 0 Then
                                    rtnstr = rtnstr & row("借地期限月").ToString & "月"
                                End If
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        Case "借地期限年"
                            If Val(row("借地期限年")) > 0 Then
                                rtnstr = row("借地期限年").ToString & "年"
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr

                        Case "借地期限月"
                            If Val(row("借地期限月")) > 0 Then
                                rtnstr = row("借地期限月").ToString & "月"
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr


                        ' ReplaceKey receives the comment text, False and the listing number as
                        ' text. An empty result shows "&nbsp;".
                        Case "Webコメント"
                            Dim str As String = ""
                            rtnstr = Me.ReplaceKey(row("Webコメント").ToString, False, row("物件番号").ToString)
                            If rtnstr = "" Then rtnstr = "&nbsp;"
                            Return rtnstr

#Disable Warning BC42016
                        ' The column read is named by the label itself. The emptiness test trims,
                        ' but the stored text is returned untrimmed.
                        Case "特色", "備考"

                            If Not Trim(row(strKomoku).ToString) = "" Then
                                rtnstr = row(strKomoku).ToString
                            Else
                                rtnstr = "&nbsp;"
                            End If

                            Return rtnstr
#Enable Warning BC42016

                        Case "土地面積(坪)"
                            ' The trimmed area text goes to ConvTuboMenseki as stored. The ㎡(坪)
                            ' label below passes the Val-normalised text instead.
                            rtnstr = cCommon.ConvTuboMenseki(Trim(row("土地面積").ToString))
                            ' A tsubo result that is empty or "0" returns "", not "&nbsp;".
                            Return IIf((rtnstr = "" Or rtnstr = "0"), "", rtnstr & "坪").ToString

                        Case "土地面積㎡(坪)"
                            If Val(row("土地面積")) > 0 Then
                                ' Val normalises the stored text, so "12.50" prints as 12.5 m²,
                                ' with the tsubo value in brackets.
                                rtnstr = CStr(Val(row("土地面積"))) & "m<sup>2</sup> ( " & cCommon.ConvTuboMenseki(CStr(Val(row("土地面積")))) & "坪 )"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr


                        Case "建物面積(坪)"
                            rtnstr = cCommon.ConvTuboMenseki(Trim(row("建物面積").ToString))
                            Return IIf((rtnstr = "" Or rtnstr = "0"), "", rtnstr & "坪").ToString

                        Case "建物面積㎡(坪)"
                            If Val(row("建物面積")) > 0 Then
                                ' Building area uses the same layout as land area: square metres,
                                ' then tsubo in brackets.
                                rtnstr = CStr(Val(row("建物面積"))) & "m<sup>2</sup> ( " & cCommon.ConvTuboMenseki(CStr(Val(row("建物面積")))) & "坪 )"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        Case "私道面積(坪)"
                            ' Zero shows "-", and only a negative value falls to "&nbsp;".
                            If Val(row("私道面積")) > 0 Then
                                ' Val normalises the text before conversion, as in the ㎡(坪) form.
                                rtnstr = cCommon.ConvTuboMenseki(Val(row("私道面積")).ToString) & "坪"
                            ElseIf Val(row("私道面積")) = 0 Then
                                rtnstr = "-"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        Case "私道面積㎡(坪)"
                            If Val(row("私道面積")) > 0 Then
                                ' A positive private road area shows square metres and tsubo. Zero
                                ' shows "-", as in the 坪 label.
                                rtnstr = CStr(Val(row("私道面積"))) & "m<sup>2</sup> ( " & cCommon.ConvTuboMenseki(Val(row("私道面積")).ToString) & "坪 )"
                            ElseIf Val(row("私道面積")) = 0 Then
                                rtnstr = "-"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        Case "バルコニ面積(坪)"
                            ' Balcony area follows the 土地面積(坪) rule, returning "" for an empty or
                            ' "0" tsubo result.
                            rtnstr = cCommon.ConvTuboMenseki(Trim(row("バルコニ面積").ToString))
                            Return IIf((rtnstr = "" Or rtnstr = "0"), "", rtnstr & "坪").ToString

                        Case "バルコニ面積㎡(坪)"
                            If Val(row("バルコニ面積")) > 0 Then
                                ' CSng is applied only after Val has confirmed a positive value.
                                rtnstr = CStr(CSng(row("バルコニ面積"))) & "m<sup>2</sup> ( " & cCommon.ConvTuboMenseki(CStr(CSng(row("バルコニ面積")))) & "坪 )"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        ' The age text comes from ConvChikunen on 西暦築年月 with True. A blank build
                        ' date gives "&nbsp;", and any new-build icon then goes below it.
                        Case "築年数"
                            Dim work As String = ""
                            If Trim(row("西暦築年月").ToString) = "" Then
                                work = ""
                            Else
                                work = ConvChikunen(row("西暦築年月").ToString, True)
                            End If
                            ' work is either "" or ConvChikunen's text, so rtnstr is never empty
                            ' after this line.
                            rtnstr = IIf(work = "", "&nbsp;", work).ToString
                            ' A new-build icon goes on a new line below the age text.
                            If Not ShinchikuIcon(row, blnMode) = "" Then
                                ' ShinchikuIcon is called again with the same row and mode to
                                ' build the output, so the icon text is produced twice per cell.
                                ' rtnstr is never "" here, so the break is always used.
                                rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr & "<br />").ToString & ShinchikuIcon(row, blnMode)
                            End If
                            Return rtnstr

                        ' This label shows the Western build date plus the age. A blank date uses
                        ' TikuDateKanjiConv("") with no age appended.
                        Case "西暦築年月(築年数)"
                            Dim retstr As String = "&nbsp;"
                            If Trim(row("西暦築年月").ToString) = "" Then
                                retstr = cCommon.TikuDateKanjiConv("")
                            ElseIf row("西暦築年月").ToString.Length >= 2 AndAlso (row("西暦築年月").ToString.Substring(row("西暦築年月").ToString.Length - 2, 2) = "00") Then
                                ' A value ending in "00" is cut at its first "/", so "Y/00"
                                ' becomes "Y ( age )". A value with that ending but no "/" makes
                                ' Substring throw, and the field returns "".
                                retstr = row("西暦築年月").ToString.Substring(0, row("西暦築年月").ToString.IndexOf("/")) & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )"
                            Else
                                ' Any other value is printed trimmed, followed by the age in
                                ' brackets.
                                retstr = Trim(row("西暦築年月").ToString) & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )"
                            End If

                            rtnstr = retstr
                            If Not ShinchikuIcon(row, blnMode) = "" Then
                                rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr & "<br />").ToString & ShinchikuIcon(row, blnMode)
                            End If
                            Return rtnstr

                        Case "和暦築年月(築年数)"
                            Dim retstr As String = "&nbsp;"
                            ' A blank Japanese-era date uses TikuDateKanjiConv("") without an age,
                            ' even when 西暦築年月 is set.
                            If Not Trim(row("和暦築年月").ToString) = "" Then

                                ' Here any "00" in the Japanese-era text, not only a trailing one,
                                ' cuts the value at the first "/". The age in brackets is still
                                ' computed from 西暦築年月.
                                If row("和暦築年月").ToString.IndexOf("00") <> -1 Then
                                    ' For example, an era value "E/00" becomes "E ( age )". A
                                    ' value containing "00" but no "/" makes Substring throw.
                                    retstr = row("和暦築年月").ToString.Substring(0, row("和暦築年月").ToString.IndexOf("/")) & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )"
                                Else
                                    retstr = row("和暦築年月").ToString & " ( " & ConvChikunen(row("西暦築年月").ToString, True) & " )"
                                End If
                            Else
                                retstr = cCommon.TikuDateKanjiConv("")
                            End If
                            rtnstr = retstr
                            If Not ShinchikuIcon(row, blnMode) = "" Then
                                rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr & "<br />").ToString & ShinchikuIcon(row, blnMode)
                            End If
                            Return rtnstr

                        ' GetRentReport receives the listing number and 公開オプション as integers, the
                        ' mode, intkaiin and False. Empty output becomes "&nbsp;".
                        Case "価格履歴"
                            rtnstr = cCommon.GetRentReport(CInt(row("物件番号")), CInt(row("公開オプション")), blnMode, intkaiin, False)
                            rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr).ToString
                            Return rtnstr

                        Case "地勢"
                            If Not Trim(row("地勢").ToString) = "" Then
                                rtnstr = row("地勢").ToString
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr


                        ' The configured line and station labels are mapped back to the 沿線 and 駅名
                        ' columns, keeping any "2" or "3" suffix. There is no Return here, so
                        ' execution falls through to the type-based Select below, which then reads
                        ' the mapped column.
                        Case cProperty.gHp.strTrainNm, cProperty.gHp.strTrainNm & "2", cProperty.gHp.strTrainNm & "3"
                            ' Replace swaps every occurrence of the configured name. For example,
                            ' with strTrainNm "R", the label "R2" becomes "沿線2". The string branch
                            ' below applies slot matching to "沿線", while "沿線2" and "沿線3" fall to
                            ' its Case Else and print their trimmed column text.
                            strKomoku = Replace(strKomoku, cProperty.gHp.strTrainNm, "沿線")

                        ' In the same way, "駅名" gets slot matching, while "駅名2" and "駅名3" print
                        ' their own column directly.
                        Case cProperty.gHp.strStationNm, cProperty.gHp.strStationNm & "2", cProperty.gHp.strStationNm & "3"
                            strKomoku = Replace(strKomoku, cProperty.gHp.strStationNm, "駅名")

                        ' Free text goes through ReplaceKey in the same way as Webコメント.
                        Case "フリーテキスト"
                            Dim str As String = ""
                            str = Me.ReplaceKey(row("フリーテキスト").ToString, False, row("物件番号").ToString)
                            rtnstr = IIf(str = "", "&nbsp;", str).ToString
                            Return rtnstr

                        Case "セットバック"
                            Dim str As String = ""
                            ' CSng throws on a DBNull area or distance, which ends the call with
                            ' "". "㎡" is rewritten as markup to match the other area fields.
                            str = SetBackConv(row("セットバック区分").ToString, CSng(row("セットバック面積")), CSng(row("セットバック距離")), True, False)
                            str = Replace(str, "㎡", "m<sup>2</sup>")
                            rtnstr = IIf(str = "", "&nbsp;", str).ToString
                            Return rtnstr

                        ' The tsubo text here comes from ConvTuboMensekiRaise, not the
                        ' ConvTuboMenseki used by the other area fields. It is applied to the
                        ' trimmed stored text.
                        Case "セットバック面積(坪)"
                            If Val(row("セットバック面積")) > 0 Then
                                rtnstr = ConvTuboMensekiRaise(Trim(row("セットバック面積").ToString)) & "坪"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        Case "セットバック面積㎡(坪)"
                            If Val(row("セットバック面積")) > 0 Then
                                ' The ㎡ part uses CSng, which runs only after Val has confirmed a
                                ' positive value, as in the balcony label.
                                rtnstr = CStr(CSng(row("セットバック面積"))) & "m<sup>2</sup> ( " & ConvTuboMensekiRaise(CStr(CSng(row("セットバック面積")))) & "坪 )"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        ' These labels come from settings and are evaluated at run time. Select
                        ' Case takes the first match, so a configured name equal to an earlier
                        ' literal label is handled by that earlier case instead.
                        Case cProperty.gHp.strFree1Name
                            ' The three free fields read フリー1 to フリー3 whatever their configured
                            ' display names are.
                            If Not Trim(row("フリー1").ToString) = "" Then
                                rtnstr = row("フリー1").ToString
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        Case cProperty.gHp.strFree2Name
                            If Not Trim(row("フリー2").ToString) = "" Then
                                rtnstr = row("フリー2").ToString
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        Case cProperty.gHp.strFree3Name
                            If Not Trim(row("フリー3").ToString) = "" Then
                                rtnstr = row("フリー3").ToString
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        ' The label tests YoutubeID, not a stored URL. The watch URL built from
                        ' the ID serves both as href and as link text.
                        Case "YoutubeURL"
                            If Not Trim(row("YoutubeID").ToString) = "" Then
                                ' The ID is inserted into the URL and the link text as stored.
                                rtnstr = "<a href=""https://www.youtube.com/watch?v=" & row("YoutubeID").ToString & """ target=""_blank"">https://www.youtube.com/watch?v=" & row("YoutubeID").ToString & "</a>"
                            Else
                                rtnstr = "&nbsp;"
                            End If
                            Return rtnstr

                        ' This uses the same 停歩 and 徒歩 labelling as the traffic field, including
                        ' the leading space. When intWalkMode is not 0, the result is "&nbsp;".
                        Case "徒歩_停歩"
                            ' Only slot 1 is read. The bus column only picks the 停歩 or 徒歩 wording,
                            ' and the bus minutes are not printed.
                            If cProperty.gHp.intWalkMode = 0 Then
                                If Val(row("バス").ToString) > 0 Then
                                    rtnstr = IIf(Val(row("徒歩").ToString) > 0, " 停歩" & CStr(Val(row("徒歩").ToString)) & "分", "").ToString
                                Else
                                    rtnstr = IIf(Val(row("徒歩").ToString) > 0, " 徒歩" & CStr(Val(row("徒歩").ToString)) & "分", "").ToString
                                End If
                            End If
                            Return IIf(rtnstr = "", "&nbsp;", rtnstr).ToString

                    End Select

                    ' Labels not handled above are dispatched on the runtime type of their column.
                    ' This means the same label can render differently depending on whether the
                    ' cell holds DBNull, an integer, text, a float or a date.
                    Select Case row.Item(strKomoku).GetType

                        ' A DBNull cell for バス, 徒歩 or 車 can still print a value, because the times
                        ' come from the slot chosen by station name, not from the null cell. For
                        ' example, 徒歩 null, strAppearStation equal to 駅名2 and 徒歩2 = 7 print "7分".
                        Case Type.GetType("System.DBNull")  ''''null
                            Select Case strKomoku
                                Case "バス", "徒歩"

                                    Dim intBus As Integer = -1
                                    Dim intWalk As Integer = -1

                                    ' When intRealStation = 0 in converted mode, the slot whose
                                    ' station equals strAppearStation supplies the times. An empty
                                    ' strAppearStation means slot 1. blnArea reads the 対象 columns
                                    ' instead. If no slot matches, or slot 1 is chosen but its
                                    ' station is blank, the values stay -1 and print as "－".
                                    If cProperty.gHp.intRealStation = 0 Then
                                        If blnMode Then     '物件検索一覧　変換あり

                                            If blnArea = False Then
                                                ' 駅名 is trimmed before the comparison but
                                                ' strAppearStation is not, so a padded
                                                ' strAppearStation matches no slot.
                                                If Trim(row("駅名").ToString) = strAppearStation Or strAppearStation = "" Then
                                                    If Not Trim(row("駅名").ToString) = "" Then
                                                        ' Val of blank text is 0, so an empty time ends up
                                                        ' as "－", exactly as a missing slot does.
                                                        intBus = CInt(Val(row("バス").ToString))
                                                        intWalk = CInt(Val(row("徒歩").ToString))
                                                    End If
                                                ElseIf Trim(row("駅名2").ToString) = strAppearStation Then
                                                    ' Slot 2 is chosen only on an exact station match,
                                                    ' after slot 1 has failed to match.
                                                    intBus = CInt(Val(row("バス2").ToString))
                                                    intWalk = CInt(Val(row("徒歩2").ToString))
                                                ElseIf Trim(row("駅名3").ToString) = strAppearStation Then
                                                    intBus = CInt(Val(row("バス3").ToString))
                                                    intWalk = CInt(Val(row("徒歩3").ToString))
                                                End If
                                            Else
                                                ' Area mode ignores the slots and strAppearStation
                                                ' and reads the 対象 columns.
                                                intBus = CInt(Val(row("対象バス").ToString))
                                                intWalk = CInt(Val(row("対象徒歩").ToString))
                                            End If
                                        Else    '詳細 一般 fudosanmode  検索キー検索は無視
                                            ' Without conversion, slot 1 is read directly with no
                                            ' station check, even when its station is blank.
                                            intBus = CInt(Val(row("バス").ToString))
                                            intWalk = CInt(Val(row("徒歩").ToString))
                                        End If
                                    Else    '1住所に2駅以上あった場合に、路線駅が同一か（１住所２駅の場合使用）
                                        intBus = CInt(Val(row("バス").ToString))
                                        intWalk = CInt(Val(row("徒歩").ToString))
                                    End If

                                    ' The label picks which number is shown. For example, intBus 0
                                    ' and intWalk 8 give "－" for バス and "8分" for 徒歩.
                                    rtnstr = IIf(strKomoku = "バス", IIf(intBus > 0, intBus & "分", "－"), IIf(intWalk > 0, intWalk & "分", "－")).ToString

                                Case "車"

                                    Dim intCar As Integer = -1

                                    If cProperty.gHp.intRealStation = 0 Then
                                        If blnMode Then     '物件検索一覧　変換あり
                                            If blnArea = False Then
                                                If Trim(row("駅名").ToString) = strAppearStation Or strAppearStation = "" Then
                                                    If Not Trim(row("駅名").ToString) = "" Then
                                                        intCar = CInt(Val(row("車").ToString))
                                                    End If
                                                ElseIf Trim(row("駅名2").ToString) = strAppearStation Then
                                                    intCar = CInt(Val(row("車2").ToString))
                                                ElseIf Trim(row("駅名3").ToString) = strAppearStation Then
                                                    intCar = CInt(Val(row("車3").ToString))
                                                End If
                                            Else
                                                ' Here the raw 対象車 cell goes to Val without
                                                ' ToString.
                                                intCar = CInt(Val(row("対象車")))
                                            End If
                                        Else    '詳細 一般 fudosanmode  検索キー検索は無視
                                            intCar = CInt(Val(row("車").ToString))
                                        End If
                                    Else    '1住所に2駅以上あった場合に、路線駅が同一か（１住所２駅の場合使用）
                                        intCar = CInt(Val(row("車").ToString))
                                    End If

                                    ' In the DBNull branch, 車 falls back to "&nbsp;" while バス and
                                    ' 徒歩 fall back to "－".
                                    rtnstr = IIf(intCar > 0, intCar & "分", "&nbsp;").ToString

                                Case Else
                                    ' Any other null column shows "&nbsp;".
                                    rtnstr = "&nbsp;"
                            End Select

                        ' The integer branch repeats the DBNull branch's slot selection for バス, 徒歩
                        ' and 車, so a time prints the same way whether its own cell is null or
                        ' numeric. A change to the selection in one branch needs the same change
                        ' in the other.
                        Case Type.GetType("System.Int16"), Type.GetType("System.Int32"), Type.GetType("System.Int64")   'integer type
                            Select Case strKomoku
                                Case "バス", "徒歩"

                                    Dim intBus As Integer = -1
                                    Dim intWalk As Integer = -1

                                    ' An intRealStation other than 0 bypasses station matching and
                                    ' uses slot 1 directly.
                                    If cProperty.gHp.intRealStation = 0 Then
                                        If blnMode Then     '物件検索一覧　変換あり
                                            If blnArea = False Then
                                                If Trim(row("駅名").ToString) = strAppearStation Or strAppearStation = "" Then
                                                    If Not Trim(row("駅名").ToString) = "" Then
                                                        intBus = CInt(Val(row("バス").ToString))
                                                        intWalk = CInt(Val(row("徒歩").ToString))
                                                    End If
                                                ElseIf Trim(row("駅名2").ToString) = strAppearStation Then
                                                    intBus = CInt(Val(row("バス2").ToString))
                                                    intWalk = CInt(Val(row("徒歩2").ToString))
                                                ElseIf Trim(row("駅名3").ToString) = strAppearStation Then
                                                    intBus = CInt(Val(row("バス3").ToString))
                                                    intWalk = CInt(Val(row("徒歩3").ToString))
                                                End If
                                            Else
                                                intBus = CInt(Val(row("対象バス").ToString))
                                                intWalk = CInt(Val(row("対象徒歩").ToString))
                                            End If
                                        Else    '詳細 一般 fudosanmode  検索キー検索は無視
                                            intBus = CInt(Val(row("バス").ToString))
                                            intWalk = CInt(Val(row("徒歩").ToString))
                                        End If
                                    Else    '1住所に2駅以上あった場合に、路線駅が同一か（１住所２駅の場合使用）
                                        intBus = CInt(Val(row("バス").ToString))
                                        intWalk = CInt(Val(row("徒歩").ToString))
                                    End If

                                    rtnstr = IIf(strKomoku = "バス", IIf(intBus > 0, intBus & "分", "－"), IIf(intWalk > 0, intWalk & "分", "－")).ToString

                                ' Slots 2 and 3 are read directly, with no station matching. Empty
                                ' values print "&nbsp;", unlike slot 1, which prints "－".
                                Case "バス2", "徒歩2", "バス3", "徒歩3"

                                    Dim intBus2 As Integer = -1
                                    Dim intWalk2 As Integer = -1

                                    Select Case strKomoku
                                        Case "バス2", "徒歩2"
                                            intBus2 = CInt(Val(row("バス2").ToString))
                                            intWalk2 = CInt(Val(row("徒歩2").ToString))
                                        Case "バス3", "徒歩3"
                                            intBus2 = CInt(Val(row("バス3").ToString))
                                            intWalk2 = CInt(Val(row("徒歩3").ToString))
                                    End Select
                                    ' For example, "徒歩2" with 徒歩2 = 6 prints "6分", and a walk of 0
                                    ' prints "&nbsp;".
                                    rtnstr = IIf(strKomoku = "バス2" Or strKomoku = "バス3", IIf(intBus2 > 0, intBus2 & "分", "&nbsp;"), IIf(intWalk2 > 0, intWalk2 & "分", "&nbsp;")).ToString

                                Case "車"
                                    Dim intCar As Integer = -1

                                    If cProperty.gHp.intRealStation = 0 Then
                                        If blnMode Then     '物件検索一覧　変換あり
                                            If blnArea = False Then
                                                If Trim(row("駅名").ToString) = strAppearStation Or strAppearStation = "" Then
                                                    If Not Trim(row("駅名").ToString) = "" Then
                                                        intCar = CInt(Val(row("車").ToString))
                                                    End If
                                                ElseIf Trim(row("駅名2").ToString) = strAppearStation Then
                                                    intCar = CInt(Val(row("車2").ToString))
                                                ElseIf Trim(row("駅名3").ToString) = strAppearStation Then
                                                    intCar = CInt(Val(row("車3").ToString))
                                                End If
                                            Else
                                                intCar = CInt(Val(row("対象車")))
                                            End If
                                        Else    '詳細 一般 fudosanmode  検索キー検索は無視
                                            intCar = CInt(Val(row("車").ToString))
                                        End If
                                    Else    '1住所に2駅以上あった場合に、路線駅が同一か（１住所２駅の場合使用）
                                        intCar = CInt(Val(row("車").ToString))
                                    End If
                                    rtnstr = IIf(intCar > 0, intCar & "分", "&nbsp;").ToString

                                ' 車2 and 車3 read their own column with no station matching.
                                Case "車2", "車3"
                                    Dim intCar As Integer = -1
                                    Select Case strKomoku
                                        Case "車2"
                                            intCar = CInt(Val(row("車2").ToString))
                                        Case "車3"
                                            intCar = CInt(Val(row("車3").ToString))
                                    End Select
                                    rtnstr = IIf(intCar > 0, intCar & "分", "&nbsp;").ToString

                                ' For example, 24 with 種別 2 gives "24区画", and with 種別 1 gives
                                ' "24戸". A count of 0 or less gives "&nbsp;".
                                Case "棟総戸数"
                                    ' 種別 2 counts in 区画 and every other type in 戸.
                                    If CInt(row(strKomoku)) > 0 Then
                                        If CInt(row("種別")) = 2 Then
                                            rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", row(strKomoku).ToString & "区画").ToString
                                        Else
                                            rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", row(strKomoku).ToString & "戸").ToString
                                        End If
                                    Else
                                        rtnstr = "&nbsp;"
                                    End If
                                Case "種別"
                                    ' The type name is looked up by 種別 as an index. A value
                                    ' outside strSyubetuM throws, and the call returns "".
                                    rtnstr = cProperty.strSyubetuM(CInt(row(strKomoku)))
                                ' For example, 3 gives "3階", and 0 or a negative value gives
                                ' "&nbsp;".
                                Case "地上階", "地下階"
                                    rtnstr = IIf(CInt(row(strKomoku)) > 0, row(strKomoku).ToString & "階", "&nbsp;").ToString
                                Case "階建"
                                    rtnstr = IIf(CInt(row(strKomoku)) > 0, row(strKomoku).ToString & "階建", "&nbsp;").ToString

                                ' Other integer columns print the stored number when positive and
                                ' "&nbsp;" otherwise. The 管理費 text also starts with a backslash
                                ' before the formatted number.
                                Case Else 'Int 管理費 駐車場金額
                                    If CInt(row(strKomoku)) > 0 Then
                                        ' Only 管理費 gets thousands separators, for example 12000
                                        ' becomes "12,000". Other integer columns print raw.
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", IIf(strKomoku = "管理費", "\" & Format(Val(row(strKomoku).ToString), "###,##0"), row(strKomoku).ToString)).ToString
                                    Else
                                        rtnstr = "&nbsp;"
                                    End If
                            End Select
                        Case Type.GetType("System.String")  'string type

                            Select Case strKomoku

                                Case "用途地域1", "用途地域2"
                                    ' A blank zoning value shows "&nbsp;" in either mode.
                                    If Not Trim(row(strKomoku).ToString) = "" Then
                                        ' Converted mode turns the stored zoning code into its
                                        ' name through YoutoNmGet.
                                        If blnMode Then
                                            ' The code is trimmed before the lookup, and whatever
                                            ' YoutoNmGet returns is shown as is. An empty return
                                            ' leaves the field as "".
                                            rtnstr = YoutoNmGet(Trim(row(strKomoku).ToString))
                                        Else
                                            rtnstr = Trim(row(strKomoku).ToString)
                                        End If
                                    Else
                                        rtnstr = "&nbsp;"
                                    End If

                                ' Slot matching here compares untrimmed station text, unlike the
                                ' trimmed comparisons in the time branches. When strAppearStation
                                ' matches no slot, slot 1's station is shown.
                                Case "駅名"
                                    If cProperty.gHp.intRealStation = 0 Then
                                        If blnMode Then
                                            If blnArea = False Then
                                                If row("駅名").ToString = strAppearStation Or strAppearStation = "" Then
                                                    rtnstr = IIf(Trim(row("駅名").ToString) = "", "&nbsp;", row("駅名").ToString).ToString
                                                ElseIf row("駅名2").ToString = strAppearStation Then
                                                    rtnstr = IIf(Trim(row("駅名2").ToString) = "", "&nbsp;", row("駅名2").ToString).ToString
                                                ElseIf row("駅名3").ToString = strAppearStation Then
                                                    rtnstr = IIf(Trim(row("駅名3").ToString) = "", "&nbsp;", row("駅名3").ToString).ToString
                                                Else
                                                    rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", row(strKomoku).ToString).ToString
                                                End If
                                            Else
                                                ' In converted area mode the 対象駅 column replaces all
                                                ' three slots.
                                                rtnstr = IIf(Trim(row("対象駅").ToString) = "", "&nbsp;", row("対象駅").ToString).ToString
                                            End If
                                        Else    '詳細 一般 fudosanmode  検索キー検索は無視
                                            rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", row(strKomoku).ToString).ToString
                                        End If
                                    Else    '1住所に2駅以上あった場合に、路線駅が同一か（１住所２駅の場合使用）
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", row(strKomoku).ToString).ToString
                                    End If

                                Case "沿線"
                                    If cProperty.gHp.intRealStation = 0 Then
                                        ' The slot is matched by station name whether or not
                                        ' blnMode is set. If no slot matches, rtnstr stays "" and
                                        ' the function returns "" rather than "&nbsp;".
                                        If blnArea = False Then
                                            If Trim(row("駅名").ToString) = strAppearStation Or strAppearStation = "" Then
                                                rtnstr = IIf(Trim(row("沿線").ToString) = "", "&nbsp;", row("沿線").ToString).ToString
                                            ElseIf Trim(row("駅名2").ToString) = strAppearStation Or strAppearStation = "" Then
                                                rtnstr = IIf(Trim(row("沿線2").ToString) = "", "&nbsp;", row("沿線2").ToString).ToString
                                            ElseIf Trim(row("駅名3").ToString) = strAppearStation Or strAppearStation = "" Then
                                                rtnstr = IIf(Trim(row("沿線3").ToString) = "", "&nbsp;", row("沿線3").ToString).ToString
                                            End If
                                        Else
                                            ' In area mode, blnMode chooses between 対象沿線 and the
                                            ' slot-1 沿線.
                                            If blnMode Then
                                                rtnstr = IIf(Trim(row("対象沿線").ToString) = "", "&nbsp;", row("対象沿線").ToString).ToString
                                            Else    '詳細 一般 fudosanmode  検索キー検索は無視
                                                rtnstr = IIf(Trim(row("沿線").ToString) = "", "&nbsp;", row("沿線").ToString).ToString
                                            End If
                                        End If
                                    Else    '1住所に2駅以上あった場合に、路線駅が同一か（１住所２駅の場合使用）
                                        rtnstr = IIf(Trim(row("沿線").ToString) = "", "&nbsp;", row("沿線").ToString).ToString
                                    End If

                                ' This is the Western date without age. A value ending in "00" is
                                ' cut at the first "/", and a blank value uses
                                ' TikuDateKanjiConv("").
                                Case "西暦築年月"
                                    Dim retstr As String = ""
                                    If Trim(row(strKomoku).ToString) = "" Then
                                        retstr = cCommon.TikuDateKanjiConv("")
                                    ElseIf row("西暦築年月").ToString.Length >= 2 AndAlso (row("西暦築年月").ToString.Substring(row("西暦築年月").ToString.Length - 2, 2) = "00") Then
                                        retstr = row("西暦築年月").ToString.Substring(0, row("西暦築年月").ToString.IndexOf("/"))
                                    Else
                                        retstr = Trim(row(strKomoku).ToString)
                                    End If
                                    rtnstr = IIf(retstr = "", "&nbsp;", retstr).ToString
                                    If Not ShinchikuIcon(row, blnMode) = "" Then
                                        rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr & "<br />").ToString & ShinchikuIcon(row, blnMode)
                                    End If

                                Case "和暦築年月"
                                    Dim retstr As String = ""
                                    If Trim(row(strKomoku).ToString) <> "" Then
                                        ' Any "00" in the text cuts it at the first "/". A value
                                        ' with "00" but no "/" makes Substring throw, and the
                                        ' field returns "".
                                        If row(strKomoku).ToString.Length >= 2 AndAlso row(strKomoku).ToString.IndexOf("00") <> -1 Then
                                            retstr = row(strKomoku).ToString.Substring(0, row(strKomoku).ToString.IndexOf("/"))
                                        Else
                                            retstr = row(strKomoku).ToString
                                        End If
                                    Else
                                        retstr = cCommon.TikuDateKanjiConv("")
                                    End If
                                    rtnstr = IIf(retstr = "", "&nbsp;", retstr).ToString
                                    If Not ShinchikuIcon(row, blnMode) = "" Then
                                        rtnstr = IIf(rtnstr = "", "&nbsp;", rtnstr & "<br />").ToString & ShinchikuIcon(row, blnMode)
                                    End If

                                ' The output is the era name, the two-digit era year and "年", then
                                ' the month and "月", followed by whatever DaysGetSeason returns
                                ' for the last two characters.
                                Case "引渡年月"
                                    Dim jpCul As System.Globalization.DateTimeFormatInfo
                                    Dim retstr As String = ""
                                    If Trim(row("引渡年月").ToString) = "" Then
                                        rtnstr = "&nbsp;"
                                    Else
                                        ' The ja-JP culture with JapaneseCalendar makes "gg" the
                                        ' era name and "yy" the year within the era. CDate throws
                                        ' on unparsable text, which ends the call with "".
                                        jpCul = (New System.Globalization.CultureInfo("ja-JP")).DateTimeFormat
                                        jpCul.Calendar = New System.Globalization.JapaneseCalendar
                                        retstr = row("引渡年月").ToString
                                        ' Only the last two characters of the stored text are
                                        ' passed to DaysGetSeason, for example the day part of a
                                        ' yyyy/MM/dd value.
                                        retstr = CDate(retstr).ToString("ggyy年MM月", jpCul) & DaysGetSeason(Right(retstr, 2))
                                        rtnstr = retstr
                                    End If

                                Case "引渡時期"
                                    Dim jpCul As System.Globalization.DateTimeFormatInfo
                                    Dim retstr As String = ""
                                    Select Case Trim(row(strKomoku).ToString)

                                        ' A blank 引渡時期 is treated the same as 期日指定.
                                        Case "期日指定", ""
                                            If Trim(row("引渡年月").ToString) = "" Then
                                                rtnstr = "&nbsp;"
                                            ElseIf Format(Now, "yyyy/MM/dd") >= row("引渡年月").ToString Then
                                                rtnstr = "即時"
                                            Else
                                                jpCul = (New System.Globalization.CultureInfo("ja-JP")).DateTimeFormat
                                                jpCul.Calendar = New System.Globalization.JapaneseCalendar
                                                retstr = row("引渡年月").ToString
                                                ' A future delivery date gets the same era
                                                ' formatting as 引渡年月.
                                                retstr = CDate(retstr).ToString("ggyy年MM月", jpCul) & DaysGetSeason(Right(retstr, 2))
                                                rtnstr = retstr
                                            End If

                                        ' Any other delivery term text is printed trimmed.
                                        Case Else
                                            rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", Trim(row(strKomoku).ToString)).ToString
                                    End Select

                                Case "小学校区"
                                    ' The distance is appended as stored text, for example a name
                                    ' followed by " 500m".
                                    If Val(row("小学校距離")) <> 0 Then
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", Trim(row(strKomoku).ToString) & " " & row("小学校距離").ToString & "m").ToString
                                    Else
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", Trim(row(strKomoku).ToString)).ToString
                                    End If

                                ' This works like 小学校区, using 中学校距離.
                                Case "中学校区"
                                    If Val(row("中学校距離")) <> 0 Then
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", Trim(row(strKomoku).ToString) & " " & row("中学校距離").ToString & "m").ToString
                                    Else
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", Trim(row(strKomoku).ToString)).ToString
                                    End If

                                Case "登録日"
                                    ' This test does not trim, unlike most emptiness checks in
                                    ' this function.
                                    If row("登録日").ToString <> "" Then
                                        ' The text is parsed with CDate and reprinted as
                                        ' yyyy/MM/dd, and unparsable text throws.
                                        rtnstr = Format(CDate(row("登録日")), "yyyy/MM/dd")
                                    Else
                                        rtnstr = "&nbsp;"
                                    End If

                                ' returnKakunin supplies the date for 確認日. Unlike most labels,
                                ' there is no "&nbsp;" fallback here.
                                Case "確認日"
                                    rtnstr = Format(returnKakunin(row), "yyyy/MM/dd")
                                ' Any other text column prints trimmed, or "&nbsp;" when blank.
                                Case Else


                                    rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", Trim(row(strKomoku).ToString)).ToString
                            End Select

                        Case Type.GetType("System.Double"), Type.GetType("System.Single")   '単精度  倍精度
                            ' Zero or negative values skip the formatting. Only 借地料, 駐車場月額, 私道面積
                            ' and 修繕積立費 then take text from ReturnZeroOrNothing, and everything
                            ' else, 管理費 included, shows "&nbsp;".
                            If CDbl(row(strKomoku)) > 0 Then
                                Select Case strKomoku
                                    ' These four cost fields share one currency format ending in
                                    ' 円. An integer 管理費 column goes through the integer branch
                                    ' above instead and shows a leading backslash.
                                    Case "管理費", "修繕積立費", "借地料", "駐車場月額"
                                        ' The "\" from the currency format is stripped and "円"
                                        ' appended instead.
                                        rtnstr = Replace(FormatDecimalCurrencyEx(row(strKomoku), 2), "\", "") & "円"
                                    Case "価格"
                                        ' Price is shown in 万円 inside a "yachin" span, prefixed by
                                        ' whatever ComfirmYachinChange returns for this listing.
                                        rtnstr = cCommon.ComfirmYachinChange(CInt(row("物件番号")), CInt(row("公開オプション")), blnMode, intkaiin, False) & "<span class=""yachin"">" & cCommon.FormatDecimalCurrency(row(strKomoku), 4) & "万円</span>"
                                    ' For example, 35.5 gives "35.5万円", printed by CStr without
                                    ' separators.
                                    Case "坪単価", "年間収入" '坪単価
                                        rtnstr = CStr(row(strKomoku)) & "万円"
                                    ' For example, 5.2 with note "N" outside converted mode gives
                                    ' "5.2％( N )". In converted mode the same value gives just
                                    ' "5.2％".
                                    Case "利回り" '利回り
                                        ' The current or expected note is added in brackets only
                                        ' outside converted mode.
                                        rtnstr = CStr(row(strKomoku)) & "％" & IIf(Not blnMode And Not Trim(row("現状・予想").ToString) = "", "( " & row("現状・予想").ToString & " )", "").ToString
                                    ' A positive area prints the stored number with markup for
                                    ' square metres. Zero and negative values go to the Else
                                    ' branch below.
                                    Case "私道面積", "バルコニ面積"
                                        rtnstr = CStr(row(strKomoku)) & "m<sup>2</sup>"
                                    Case "土地面積", "建物面積", "セットバック面積"
                                        rtnstr = CStr(row(strKomoku)) & "m<sup>2</sup>"
                                    ' The set-back distance is printed in metres as stored.
                                    Case "セットバック距離"
                                        rtnstr = CStr(row(strKomoku)) & "m"
                                    Case "評価点"
                                        ' The "点" unit is shown only when intDesign = 0.
                                        rtnstr = CStr(row(strKomoku)) & IIf(cProperty.gHp.intDesign = 0, "点", "").ToString
                                    Case "容積率1", "建ぺい率1", "容積率2", "建ぺい率2"
                                        rtnstr = IIf(Trim(row(strKomoku).ToString) = "", "&nbsp;", CStr(row(strKomoku)) & "％").ToString
                                    Case Else
                                        rtnstr = CStr(row(strKomoku))
                                End Select
                            Else
                                Select Case strKomoku
                                    ' For these four labels, a zero or negative value goes to
                                    ' ReturnZeroOrNothing with the label and True. Its text is
                                    ' shown when non-empty, and "&nbsp;" otherwise.
                                    Case "借地料", "駐車場月額", "私道面積", "修繕積立費"
                                        Dim Buffer As String = ""
                                        Buffer = ReturnZeroOrNothing(Val(row(strKomoku)), strKomoku, True)
                                        rtnstr = IIf(Not Buffer = "", Buffer, "&nbsp;").ToString
                                    Case "容積率1", "建ぺい率1", "容積率2", "建ぺい率2"
                                        rtnstr = "&nbsp;"
                                    Case Else
                                        rtnstr = "&nbsp;"
                                End Select
                            End If

                        ' Only 編集日 and 確認予定日 are handled here. Any other date column leaves rtnstr
                        ' as "".
                        Case Type.GetType("System.DateTime")
                            Select Case strKomoku
                                Case "編集日"
                                    ' The edit date includes the time of day after the date.
                                    rtnstr = Format(row(strKomoku), "yyyy/MM/dd hh:mm:ss")
                                Case "確認予定日"
                                    ' The date comes from returnKakuninYotei for the row rather
                                    ' than from this cell.
                                    rtnstr = Format(returnKakuninYotei(row), "yyyy/MM/dd")
                            End Select

                    End Select
                End With
            End If

            ' This return is reached by labels handled in the column-type Select, and by an empty
            ' label, which returns "".
            Return rtnstr

        Catch ex As Exception
            ' Any exception, such as a missing column, CInt or CDbl of DBNull or text, or an
            ' unparsable date, is logged as a warning. The caller then gets an empty string rather
            ' than "&nbsp;".
            cLogger.LogWrite("[FidexKey][FuncIndicate->Catch]", cLogger.MessageType.Warn, ex)
            Return ""
        End Try

    End Function

#End Region

End Class
