' Builds the opening HTML of a station or picture-list page as one string, from the XHTML prolog
' and head through the navigation block to the start of the content area. MakeTblHeader reads the
' page description in pTbl together with the class-level mode fields (p_intMode, p_intKaiin,
' p_strLinkTarget and the icon flags) and the shared settings in cProperty. The colour class
' chosen for the current mode and member flag decides which links, icons and view switches appear.
' The caller gets an open document and must append the body rows and the closing tags itself.
Imports System.Text

Partial Public Class cLists

    ''' <summary>
    ''' Returns the header markup for one page. intPicCnt keeps its default of -1 for the station
    ''' list, which opens the station-box layout, and is 1 or more for a picture table; it also
    ''' counts toward showing the pager. intPicListType names the view being built, so that view's
    ''' own switch link is left out. lngCount is printed as the item count.
    ''' </summary>
    Private Function MakeTblHeader(ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE, _
    Optional ByVal intPicCnt As Integer = -1, _
    Optional ByVal intPicListType As cDefine.PIC_LIST_TYPE = cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, _
    Optional ByVal lngCount As Long = 0) As String


        ' strList collects the whole page header, while keywords and description hold the meta
        ' texts until they are complete.
        Dim strList As New System.Text.StringBuilder
        Dim keywords As New System.Text.StringBuilder
        Dim description As New System.Text.StringBuilder
        Dim strAddTagC As String = String.Empty
        Dim strLinkTarget As String
        Dim strCssLinkName As String
        Dim strCssFileName As String
        Dim FixKey As cFixedKey
        Dim intCount As Integer
        Dim uCol_column As cDefine.HP_CATEGORY_COLOR_CLASS
        Dim uColGold As cDefine.HP_CATEGORY_COLOR_CLASS
        Dim strPicMemo As String
        Dim CssClass As cCssFile

        ' The colour class is picked by mode and member flag and supplies the display fields read
        ' through the With block below.
        uCol_column = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))

        ' The member flag passed here is true for any nonzero p_intKaiin; FixKey is used only to
        ' expand the member text in the registration block.
        FixKey = New cFixedKey(IIf(p_intKaiin = 0, False, True), False)
        strLinkTarget = String.Empty

        ' The prefix is "k_" for mode 0 and "j_" for any other mode, and it starts the station
        ' stylesheet and new-icon file names. For example, mode 0 with p_intKaiin=1 gives
        ' "k_kaiin_station.css".
        If p_intMode = 0 Then
            strLinkTarget = "k_"
        Else
            strLinkTarget = "j_"
        End If

        strCssLinkName = String.Empty

        If pTbl.intPageCount > 0 Then
            strCssLinkName = pTbl.strFileName & "_" & pTbl.intPageCount & ".html"
        Else
            strCssLinkName = pTbl.strFileName & ".html"
        End If

        strCssFileName = String.Empty

        ' The CSS helper is set to the member or normal variant, the mode-0 or other data type,
        ' and the station page type; only the file name it returns is kept.
        CssClass = New cCssFile
        With CssClass
            .m_MemberType = IIf(p_intKaiin = 0, cCssFile.ENUM_MEMBER_TYPE.NORMAL_MODE, cCssFile.ENUM_MEMBER_TYPE.MEMBER_MODE)
            .m_DataType = IIf(p_intMode = 0, cCssFile.ENUM_DATA_TYPE.KYOJYU_MODE, cCssFile.ENUM_DATA_TYPE.JIGYOU_MODE)
            .m_PageType = cCssFile.ENUM_PAGE_TYPE.STATION_PAGE
            strCssFileName = .GetCssFileName(False)
        End With
        CssClass = Nothing

        ' Any exception is logged under a system error message, and the method still returns the
        ' markup appended so far, so the caller can get a truncated header without an error.
        Try
            With uCol_column

                '//docTypeの変更　2010/04/30

                ' -------- htmlヘッダ記述 ------------
                strList.AppendLine("<?xml version=""1.0"" encoding=""Shift_JIS""?>")
                strList.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
                strList.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"" lang=""ja"" xml:lang=""ja"">")
                strList.AppendLine("<head>")

                'キーワード
                If pTbl.strAreaName <> "" Then
                    ' Keywords are joined with commas and the description with spaces, in the
                    ' order area, line, station, then special feature. For example, area A, line T
                    ' and station S give "A,T,S" and "A T S".
                    keywords.Append(pTbl.strAreaName)
                    description.Append(pTbl.strAreaName)
                End If
                '路線名＆駅名を明確化　２００９年４月３０日

                If pTbl.lngAppearTrain >= 0 Then
                    keywords.Append(IIf(String.IsNullOrEmpty(keywords.ToString), "", ","))
                    keywords.Append(cProperty.uTrain(pTbl.lngAppearTrain).strName)

                    description.Append(IIf(String.IsNullOrEmpty(description.ToString), "", " "))
                    description.Append(cProperty.uTrain(pTbl.lngAppearTrain).strName)
                End If

                ' A station name is added only when a line is also set, because the station is
                ' looked up inside that line's station list.
                If pTbl.lngAppearTrain >= 0 And pTbl.lngStation >= 0 Then
                    keywords.Append(IIf(String.IsNullOrEmpty(keywords.ToString), "", ","))
                    keywords.Append(cProperty.uTrain(pTbl.lngAppearTrain).uStation(pTbl.lngStation).strName)

                    description.Append(IIf(String.IsNullOrEmpty(description.ToString), "", " "))
                    description.Append(cProperty.uTrain(pTbl.lngAppearTrain).uStation(pTbl.lngStation).strName)
                End If

                ' A kind index of 5 or more refers to a special feature entry at index
                ' intSyuIndex-5, so index 7 reads uTokusenM(2). The list must exist and be
                ' non-empty.
                If cProperty.uTokusen(p_intMode).uTokusenM IsNot Nothing AndAlso _
                    cProperty.uTokusen(p_intMode).uTokusenM.Count > 0 AndAlso _
                    pTbl.intSyuIndex > 4 Then

                    Dim tmp As Integer = pTbl.intSyuIndex - 5
                    keywords.Append(IIf(String.IsNullOrEmpty(keywords.ToString), "", ","))
                    keywords.Append(cProperty.uTokusen(p_intMode).uTokusenM(tmp).strName)

                    description.Append(IIf(String.IsNullOrEmpty(description.ToString), "", " "))
                    description.Append(cProperty.uTokusen(p_intMode).uTokusenM(tmp).strName)

                End If

                'タイトルで作成
                If String.IsNullOrEmpty(keywords.ToString) Then
                    ' When none of the parts above applied, the page title with "物件情報" removed is
                    ' used as the fallback text.
                    keywords.Append(Replace(pTbl.strTitle, "物件情報", ""))
                End If
                If String.IsNullOrEmpty(description.ToString) Then
                    description.Append(Replace(pTbl.strTitle, "物件情報", ""))
                End If

                '物件を追加
                keywords.Append(IIf(String.IsNullOrEmpty(keywords.ToString), "", ",不動産" & IIf(cProperty.gHp.intDeleteEditionName = 0, ",売買", "")))

                ' "物件の" is inserted only after a non-empty description, and the sentence naming
                ' the company is always appended.
                description.Append(IIf(String.IsNullOrEmpty(description.ToString), "", "物件の") & _
                                                "不動産物件情報は" & cProperty.gHp.strCompany & "にお任せください。")
                ' Concatenating with "" turns a Nothing field into an empty string. A non-empty
                ' page-specific description or keyword list then replaces the generated text
                ' completely.
                If String.Concat(pTbl.strDescription, "") <> "" Then
                    description.Clear()
                    description.Append(pTbl.strDescription)
                End If

                If String.Concat(pTbl.strKeywords, "") <> "" Then
                    keywords.Clear()
                    keywords.Append(pTbl.strKeywords)
                End If

                strList.AppendLine("<meta content=""text/html; charset=Shift_JIS"" http-equiv=""Content-Type"" />")
                strList.AppendLine("<meta http-equiv=""Content-Style-Type"" content=""text/css"" />")

                '------keywords
                strList.AppendLine("<meta name=""keywords"" content=""" & keywords.ToString & """ />")
                '------descriptin
                strList.AppendLine("<meta name=""description"" content=""" & description.ToString & """ />")

                strList.AppendLine("<script src=""" & p_strLinkTarget & "option/js/jquery.js"" type=""text/javascript""></script>")
                '2010/09/13 All Plan変更
                If intPicListType = cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE Then
                    ' The popup script from js/ is loaded only for the plain list with no picture
                    ' view.
                    strList.AppendLine("<script src=""" & p_strLinkTarget & "option/js/popup.js"" type=""text/javascript""></script>")
                End If
                strList.AppendLine("<link rel=""stylesheet"" href=""" & p_strLinkTarget & "option/css/lightbox.css"" type=""text/css"" media=""screen"" />")
                strList.AppendLine("<script src=""" & p_strLinkTarget & "option/js/prototype.lite.js"" type=""text/javascript""></script>")
                strList.AppendLine("<script src=""" & p_strLinkTarget & "option/js/moo.fx.js"" type=""text/javascript""></script>")
                ' The lightbox script has a separate member variant, chosen when p_intKaiin is
                ' nonzero.
                If p_intKaiin = 0 Then
                    strList.AppendLine("<script src=""" & p_strLinkTarget & "option/js/litebox-1.0.js"" type=""text/javascript""></script>")
                Else
                    strList.AppendLine("<script src=""" & p_strLinkTarget & "option/js/litebox-1.0-kaiin.js"" type=""text/javascript""></script>")
                End If
                strList.AppendLine("<link href=""" & strLinkTarget & IIf(p_intKaiin = 0, "", "kaiin_") & "station.css"" rel=""stylesheet"" type=""text/css"" />")

                ' ---------- 項目追加 -----------
                If .intAddTagCssC = 1 Then
                    ' The extra stylesheet from the CSS helper is linked only when the colour
                    ' class enables it with intAddTagCssC = 1.
                    strList.AppendLine("<link href=""" & strCssFileName & """ rel=""stylesheet"" type=""text/css"" />")
                End If

                ' The update-schedule script is included only when cProperty.UpDateDay is empty.
                If String.IsNullOrEmpty(cProperty.UpDateDay) Then
                    strList.AppendLine("<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/koushinyotei.js""></script>")
                End If

                If cProperty.gHp.intUTM = 1 Then
                    strList.AppendLine("<script src=""/__utm.js"" type=""text/javascript""></script>")
                End If

                strList.AppendLine("<title>" & pTbl.strTitle & "</title>")

                If cProperty.gHp.strGoogleAnalyticsTracking <> "" Then
                    ' The analytics setting is inserted into the head as raw markup after a CR LF
                    ' pair.
                    strList.AppendLine(vbCr & vbLf & cProperty.gHp.strGoogleAnalyticsTracking)
                End If
                strList.AppendLine("</head>")

                '２００９/８/２６　簡易物件検索用スクリプトの追加
                strList.AppendLine("<body onload=""initLightbox();popup_set();"">")
                strList.AppendLine(vbCr & vbLf & "<script type=""text/javascript"" src=""" & p_strLinkTarget & "option/popup.js""></script>")

                'パース対応用タグの追加　2010/01/13
                strList.AppendLine(cCommon.UpDateWrite(False))

                strList.AppendLine("    <div id=""navi""><a name=""top"" id=""top""></a>")
                strList.AppendLine("      <h1>" & pTbl.strTitle & "</h1>")
                strList.AppendLine("      <div class=""description"">")

                ' The icon legend appears only on the station list (intPicCnt = -1) and only when
                ' icons are not hidden. Each legend entry is added only when its explanatory text
                ' is set.
                If intPicCnt = -1 And .intIconHide = 0 Then
                    strList.AppendLine("        <p>")
                    If uCol_column.strNewExplanatory <> "" Then
                        strList.AppendLine("           <img src=""" & p_strLinkTarget & "option/" & strLinkTarget & IIf(p_intKaiin = 0, "", "kaiin_") & "pic_new" & uCol_column.strNewFileExt & """ alt=""" & uCol_column.strNewExplanatory & """ />･･･" & uCol_column.strNewExplanatory)
                        '2010/12/12 Ｗ物件アイコン変更
                        If (.strNewExplanatory2 <> "") Or (p_PayChangeBukken And cProperty.gHp.strPayChangeExplanatory <> "") Then
                            strList.AppendLine("&nbsp;&nbsp;&nbsp;")
                        End If
                    End If
                    '2010/12/12 Ｗ物件アイコン変更
                    If uCol_column.strNewExplanatory2 <> "" Then
                        ' The second new icon uses the file name "pic_new1" with its own
                        ' extension, next to "pic_new" for the first icon.
                        strList.AppendLine("           <img src=""" & p_strLinkTarget & "option/" & strLinkTarget & IIf(p_intKaiin = 0, "", "kaiin_") & "pic_new1" & .strNewFileExt2 & """ alt=""" & .strNewExplanatory2 & """ />･･･" & .strNewExplanatory2)
                        If p_PayChangeBukken And cProperty.gHp.strPayChangeExplanatory <> "" Then
                            strList.AppendLine("&nbsp;&nbsp;&nbsp;")
                        End If
                    End If
                    If p_PayChangeBukken And cProperty.gHp.strPayChangeExplanatory <> "" Then
                        strList.AppendLine("           <img src=""" & p_strLinkTarget & "option/pay-change" & cProperty.gHp.strPayChangeExt & """ alt=""" & cProperty.gHp.strPayChangeExplanatory & """ />･･･" & cProperty.gHp.strPayChangeExplanatory)
                    End If
                    strList.AppendLine("        </p>")

                    '' 間取りアイコンの変更
                    If .intPicField = 0 Then
                        strList.AppendLine("        <p>" & IIf(String.IsNullOrEmpty(cProperty.gHp.strMadoriExplanatory), "", "<img src=""" & p_strLinkTarget & "option/madori" & cProperty.gHp.strMadoriExt & """ alt=""" & cProperty.gHp.strMadoriExplanatory & """ />･･･" & cProperty.gHp.strMadoriExplanatory & "&nbsp;&nbsp;&nbsp;"))
                        strList.AppendLine("           " & IIf(cProperty.gHp.strPhotoExplanatory = "", "", "<img src=""" & p_strLinkTarget & "option/c" & cProperty.gHp.strPhotoExt & """ alt=""" & cProperty.gHp.strPhotoExplanatory & """ />･･･" & cProperty.gHp.strPhotoExplanatory & "&nbsp;&nbsp;&nbsp;"))

                        If p_intKaiin = 0 And p_blnMemberPicture And cProperty.gHp.strMemberExplanatory <> "" Then
                            strList.AppendLine("           <img src=""" & p_strLinkTarget & "option/key" & cProperty.gHp.strMemberExt & """ alt=""" & cProperty.gHp.strMemberExplanatory & """ />･･･" & cProperty.gHp.strMemberExplanatory & "&nbsp;&nbsp;&nbsp;")
                        End If

                        If p_MovieFile And cProperty.gHp.strMovieExplanatory <> "" Then
                            strList.AppendLine("           <img src=""" & p_strLinkTarget & "option/movie" & cProperty.gHp.strMovieExt & """ alt=""" & cProperty.gHp.strMovieExplanatory & """ />･･･" & cProperty.gHp.strMovieExplanatory)
                        End If

                        strList.AppendLine("        </p>")
                    End If
                End If

                ' When intMakeMode is 1 or more, the back link points to the list page fields;
                ' otherwise it uses the area page fields. The anchor is chosen by the first
                ' matching case: search group, search, special feature (kind 5 or more), then
                ' price change, new, or line.
                If pTbl.intMakeMode >= 1 Then
                    strAddTagC = .strIchiranFileName
                    If .intTopLinkHide <> 1 Then
                        If pTbl.blnSearchMode Then
                            If pTbl.blnSearchGrMode Then
                                ' Two full-width spaces follow the link only when the go-to-top
                                ' link will also be written, which happens when intTopPageLink is
                                ' 0.
                                strList.AppendLine("        <p><a href=""" & strAddTagC & "#searchgr"" target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>" & IIf(cProperty.gHp.intTopPageLink = 0, "　　", "") & "")
                            Else
                                strList.AppendLine("        <p><a href=""" & strAddTagC & "#Search"" target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>" & IIf(cProperty.gHp.intTopPageLink = 0, "　　", "") & "")
                            End If

                        ElseIf pTbl.intSyuIndex >= 5 Then
                            strList.AppendLine("        <p><a href=""" & strAddTagC & "#" & cProperty.gHp.strTokuID & """ target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>" & IIf(cProperty.gHp.intTopPageLink = 0, "　　", "") & "")
                        ElseIf pTbl.blnKakakuMode Then
                            strList.AppendLine("        <p><a href=""" & strAddTagC & "#" & cProperty.gHp.strPriceChangeID & """ target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>")
                        ElseIf pTbl.blnNewMode Then
                            strList.AppendLine("        <p><a href=""" & strAddTagC & "#" & cProperty.gHp.strNewID & """ target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>")
                        Else
                            ' The default anchor is "Train" followed by the line number from pTbl,
                            ' for example "#Train3".
                            strList.AppendLine("        <p><a href=""" & strAddTagC & "#Train" & pTbl.lngTrain & """ target=""" & .strIchiranTarget & """ title=""" & .strIchiranTitle & """>" & .strIchiranTitle & "</a>")
                        End If
                    End If
                    ' The go-to-top link needs both the site-wide switch (intTopPageLink = 0) and
                    ' the colour class switch (intTopLinkHide = 0).
                    If cProperty.gHp.intTopPageLink = 0 And .intTopLinkHide = 0 Then
                        strList.AppendLine("           <a href=""" & .strGoTopFileName & """ target=""" & .strGoTopTarget & """ title=""" & .strGoTopTitle & """>" & .strGoTopTitle & "</a>")
                    End If

                Else
                    ' The area branch has no price-change or new anchors, so those pages link to
                    ' the plain area page.
                    strAddTagC = .strAreaFileName
                    If .intTopLinkHide <> 1 Then
                        If pTbl.blnSearchMode Then
                            If pTbl.blnSearchGrMode Then
                                strList.AppendLine("        <p><a href=""" & strAddTagC & "#searchgr"" target=""" & .strAreaTarget & """ title=""" & .strAreaTitle & """>" & .strAreaTitle & "</a>　　　　　")
                            Else
                                strList.AppendLine("        <p><a href=""" & strAddTagC & "#Search"" target=""" & .strAreaTarget & """ title=""" & .strAreaTitle & """>" & .strAreaTitle & "</a>　　　　　")
                            End If
                        ElseIf pTbl.intSyuIndex >= 5 Then
                            strList.AppendLine("        <p><a href=""" & strAddTagC & "#" & cProperty.gHp.strTokuID & """ target=""" & .strAreaTarget & """ title=""" & .strAreaTitle & """>" & .strAreaTitle & "</a>　　　　　")
                        Else
                            strList.AppendLine("        <p><a href=""" & strAddTagC & """ target=""" & .strAreaTarget & """ title=""" & .strAreaTitle & """>" & .strAreaTitle & "</a>　　　　　")
                        End If
                    End If
                    If cProperty.gHp.intTopPageLink = 0 And .intTopLinkHide = 0 Then
                        strList.AppendLine("           <a href=""" & .strGoTopFileName & """ target=""" & .strGoTopTarget & """ title=""" & .strGoTopTitle & """>" & .strGoTopTitle & "</a>")
                    End If
                End If
                strList.AppendLine("        </p>")

                '物件数の記載ページ数の記載　２００９/８/６
                If (pTbl.blnAppearMode And .intPageCutFlg = 1 Or intPicCnt / 20 >= 1) AndAlso pTbl.intTotalCount >= 1 Then

                    ' Page numbers are zero-based internally and shown plus one. For example,
                    ' intPageCount=7 and intTotalCount=12 print "page 8 of 13".
                    strList.AppendLine("        <p>物件数：<span class=""yachin"">" & lngCount & "</span> 件 <span class=""yachin"">" & pTbl.intTotalCount + 1 & "</span> ページ中 <span class=""yachin"">" & pTbl.intPageCount + 1 & "</span>　")
                    ' The number links start five pages before the current one, but never below
                    ' page 0.
                    intCount = IIf(pTbl.intPageCount - 5 >= 0, pTbl.intPageCount - 5, 0)
                    If pTbl.intTotalCount >= 5 Then     '' 最終ページ 5以上のとき
                        ' The first-page and last-page arrows appear only when the last index is 5
                        ' or more, which means six pages or more.
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName & ".html"" title=""１ページ目へ"">&lt;&lt;</a>　")
                    End If
                    If pTbl.intPageCount >= 1 Then     '' 前のページがあるとき
                        ' Page 0 has no suffix, and every other page n is named
                        ' strHtmlName_n.html. So from page 1 the previous link goes to
                        ' strHtmlName.html.
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName & IIf(pTbl.intPageCount - 1 = 0, "", "_" & pTbl.intPageCount - 1) & ".html"" title=""前のページへ"">前へ</a>　")
                    End If

                    ' The loop runs up to five pages past the current one and stops early at the
                    ' last page. For example, current 7 with last 9 shows links 3 to 10, and
                    ' current 7 with last 12 shows links 3 to 13.
                    For intCount2 As Integer = intCount To pTbl.intPageCount + 5
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName & IIf(intCount2 = 0, "", "_" & intCount2) & ".html"" title=""" & intCount2 + 1 & "ページ目へ"">" & intCount2 + 1 & "</a>　")
                        If pTbl.intTotalCount = intCount2 Then
                            Exit For
                        End If
                    Next

                    If pTbl.intTotalCount > pTbl.intPageCount Then     '' 次のページがまだあるとき
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName & "_" & pTbl.intPageCount + 1 & ".html"" title=""次のページへ"">次へ</a>　")
                    End If

                    If pTbl.intTotalCount >= 5 Then     '' 最終ページ 5以上のとき
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName & "_" & pTbl.intTotalCount & ".html"" title=""最終ページへ"">&gt;&gt;</a>")
                    End If
                    strList.AppendLine("        </p>")

                End If

                ' The registration prompt appears only on non-member pages, and only when both
                ' intATTestMode and intRegistMode are 1.
                If cProperty.gHp.intATTestMode = 1 And cProperty.gHp.intRegistMode = 1 And p_intKaiin = 0 Then
                    strList.AppendLine("        <p>")
                    If cProperty.gHp.strMemberText <> "" Then
                        strList.AppendLine("          " & FixKey.ReplaceKey(cProperty.gHp.strMemberText, False, "") & "<br />")
                    End If
                    strList.AppendLine("          登録はこちらから ⇒ <a href=""" & .strKiboFileName & """ target=""" & .strKiboTarget & """>こちら</a><br />")
                    strList.AppendLine("        <br />")
                    '2010/12/11 PC物件ページ非表示
                    uColGold = cProperty.HpColor(GetHPColorIndex(p_intMode, 1))
                    If intPicListType <> cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE Then
                        If (intPicListType = cDefine.PIC_LIST_TYPE.MODE_LAYOUT And cCommon.ConfirmPicMake(uColGold.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT)) Or _
                        (intPicListType = cDefine.PIC_LIST_TYPE.MODE_PICTURE And cCommon.ConfirmPicMake(uColGold.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE)) Then
                            strList.AppendLine("          既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & pTbl.strHtmlName & ".html" & """>クリック</a><br />")
                        End If
                    Else

                        strList.AppendLine("          既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & pTbl.strHtmlName & ".html" & """>クリック</a><br />")
                    End If

                    strList.AppendLine("        </p>")
                End If

                ' Extra markup from cCommon.AddTag is added only when it returns non-empty text.
                strPicMemo = cCommon.AddTag(1, p_intMode, p_intKaiin, 0, 0)
                If strPicMemo <> "" Then
                    strList.AppendLine(strPicMemo)
                End If

                ' View switch links are shown when intPicMake is nonzero. The base list and the
                ' layout, picture, map and local views use the suffixes "", "l", "p", "-gl" and
                ' "-lc" on strHtmlName2. The view currently being built is left out, and the map
                ' and local views also need intUseGoogleMap to be greater than 0.
                If .intPicMake <> 0 Then
                    strList.AppendLine("        <p>")

                    If intPicListType <> cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE Then
                        Dim strTitle As String = String.Empty

                        ' The base-list link text is the special feature name for kind 5 or more.
                        ' Otherwise it is the station-based name for list mode, where strStationNm
                        ' "X" gives "X別一覧" and an empty value gives "帯一覧", or the area name in
                        ' area mode.
                        If pTbl.intSyuIndex >= 5 Then
                            strTitle = cProperty.gHp.strTokuName
                        Else
                            If pTbl.intMakeMode >= 1 Then
                                If uCol_column.intStationLinkMode = 0 Then
                                    strTitle = IIf(cProperty.gHp.strStationNm = "", "帯一覧", cProperty.gHp.strStationNm & "別一覧")
                                Else
                                    strTitle = IIf(uCol_column.strStationLinkName = "", "帯一覧", uCol_column.strStationLinkName)
                                End If
                            Else
                                strTitle = cProperty.gHp.strAreaName
                            End If
                        End If

                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName2 & ".html"" title=""" & pTbl.strTitle & "を表示します。"">" & strTitle & "</a>　　　")
                    End If
                    If intPicListType <> cDefine.PIC_LIST_TYPE.MODE_LAYOUT And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LAYOUT) Then
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName2 & "l.html"" title=""" & .strLayoutName & """>" & .strLayoutName & "</a>　　　")
                    End If
                    If intPicListType <> cDefine.PIC_LIST_TYPE.MODE_PICTURE And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_PICTURE) Then
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName2 & "p.html"" title=""" & .strPictureName & """>" & .strPictureName & "</a>　　　")
                    End If
                    If intPicListType <> cDefine.PIC_LIST_TYPE.MODE_MAP And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_MAP) And cProperty.gHp.intUseGoogleMap > 0 Then
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName2 & "-gl.html"" title=""" & .strMapName & """>" & .strMapName & "</a>　　　")
                    End If
                    If intPicListType <> cDefine.PIC_LIST_TYPE.MODE_LOCAL And cCommon.ConfirmPicMake(.intPicMake, cDefine.PIC_LIST_TYPE.MODE_LOCAL) And cProperty.gHp.intUseGoogleMap > 0 Then
                        strList.AppendLine("          <a href=""" & pTbl.strHtmlName2 & "-lc.html"" title=""" & .strLocalName & """>" & .strLocalName & "</a>")
                    End If
                    strList.AppendLine("        </p>")

                End If

                strList.AppendLine("      </div>")
                strList.AppendLine("    </div>")
                strList.AppendLine("  </div>")

                ' The content wrapper depends on intPicCnt. A value of -1 opens the station box
                ' plus the row header from FuncLoopHeader, a value of 1 or more opens the image
                ' table, and 0 opens no container. The caller must close whichever one was opened.
                If intPicCnt = -1 Then
                    strList.AppendLine("  <div id=""contents"">")
                    strList.AppendLine("    <div id=""station-box"">")
                    strList.AppendLine("      <div class=""station-block"">")
                    ' The header rows are built from the picture-field flag, the detail position
                    ' of the same colour class and the table description.
                    strList.AppendLine(FuncLoopHeader(.intPicField, cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intDetailPos, pTbl))
                ElseIf intPicCnt >= 1 Then
                    strList.AppendLine("  <div id=""contents"">")
                    strList.AppendLine("    <div id=""image-box"">")
                    strList.AppendLine("      <div class=""image-block"">")
                    strList.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""image-table"">")
                    strList.AppendLine("          <tbody>")
                End If

            End With

        Catch ex As Exception
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        End Try

        Return strList.ToString

    End Function

End Class
