' Builds the HTML header fragment that opens a category-top list page (or one of its layout,
' picture, map or region variants). A template chosen by the member flag and data mode has its
' keywords, description, title and date placeholders filled. A breadcrumb, list links with
' anchors, optional membership guidance, a pager, menu tabs and a tab background image are then
' added or substituted into it. Finally the opening container markup is appended according to
' intPicCnt, and fixed keys and company info are replaced. It reads shared class state (p_intMode,
' p_intKaiin, p_strLinkTarget, the header templates, uTrain, uTokusen, gHp, HpColor) and writes
' none of it.
#Region " インポート定義 "


Imports System.Data.SqlClient
Imports System.Text
Imports OutputHP.cDefine
Imports OutputHP.cProperty
Imports OutputHP.cCommon
Imports OutputHP.cLogger



#End Region

Partial Public Class cLists

#Region " メンバー変数の定義 "


#End Region

    '*******************************************************************
    '機能: カテゴリトップのファイルのヘッダー部分を作成する
    '
    '引数: pTbl                 - カテゴリ別一覧を作成するためのパラメータークラス
    '      Optional intPicCnt   - 写真数を表すカウント
    '                             -1 = 新規作成時
    '                             0  = 各ページのヘッダーループ作成時
    '      Optional intPicListType  - 間取り、写真、地図、エリア、地域一覧判定フラグ　0:カテゴリトップ作成 1:間取り 2:写真 3:地図 4:エリア 5:地域
    '      Optional lngCount    - 物件数
    '
    '返り値: 作成したヘッダーのHTML
    '
    '機能説明: X. ヘッダーのループ定義を出力する
    '          x. ヘッダー内のテキスト置換を行う
    '
    '備考: -
    '
    Private Function MakeTblHeaderCT(ByVal pTbl As CLASS_MAKE_HP_TABLE, _
                                     Optional ByVal intPicCnt As Integer = -1, _
                                     Optional ByVal intPicListType As PIC_LIST_TYPE = PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, _
                                     Optional ByVal lngCount As Long = 0) As String

        ' Keywords and description are built up piece by piece: parts are joined with commas in
        ' the keywords and with spaces in the description.
        Dim strKeywords As String = String.Empty
        Dim strDescription As String = String.Empty
        Dim strTmpRtn As String = String.Empty
        Dim intStartPageCount As Integer        'ページリンク表示用　ページ数　開始
        Dim strTopLink As String                'TOPページへのリンク
        ' Derived from pTbl.strFileName plus the page suffix, e.g. "abc" on page index 2 gives
        ' "abc_2.html", and "abc.html" on page 0.
        Dim strTmpFileName As String = String.Empty     'ページ別一覧リンク用 テンプレートに出力する“XXXX.html”　"引数Pという名のファイル.html"
        Dim i As Integer                        'ループカウント用
        '2014/04/04 筒所共通化対応追加
        Dim objLink As cFixedKey                'HPリンクの置き換えクラスの実体
        Dim udtColor As HP_CATEGORY_COLOR_CLASS
        Dim udtColorKaiin As HP_CATEGORY_COLOR_CLASS    '会員用のカテゴリ設定

        'ループ定義とカテゴリヘッダーの作成
        objLink = New cFixedKey(IIf(p_intKaiin = 0, False, True), False)

        Dim stbRtn As New StringBuilder     '作成するHTMLを格納するオブジェクト
        Dim strColorIndex As String         'カテゴリ別一覧リンクの表示名
        Dim strHPTarget As String           'サイトのURL
        Dim strModePrefix As String         'モード別のファイル接頭辞

        ' udtColor follows the current member flag, while udtColorKaiin always reads the member
        ' settings; the latter only decides whether non-member picture/layout pages link on to the
        ' member page.
        udtColor = HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
        udtColorKaiin = HpColor(GetHPColorIndex(p_intMode, 1))

        If p_intMode = 0 Then
            strModePrefix = "k_"
        Else
            strModePrefix = "j_"
        End If

        'ファイル名成形
        If pTbl.intPageCount <> 0 Then
            strTmpFileName = pTbl.strFileName & "_" & pTbl.intPageCount & ".html"
        Else
            strTmpFileName = pTbl.strFileName & ".html"
        End If

        Try
            'スタイルファイルの取得
            Dim strFName As String = String.Empty
            'Cssファイル名の取得
            Dim objCss As New cCssFile
            With objCss
                .m_MemberType = IIf(p_intKaiin = 0, cCssFile.ENUM_MEMBER_TYPE.NORMAL_MODE, cCssFile.ENUM_MEMBER_TYPE.MEMBER_MODE)
                .m_DataType = IIf(p_intMode = 0, cCssFile.ENUM_DATA_TYPE.KYOJYU_MODE, cCssFile.ENUM_DATA_TYPE.JIGYOU_MODE)
                .m_PageType = cCssFile.ENUM_PAGE_TYPE.STATION_PAGE

                strFName = .GetCssFileName(False)
            End With
            objCss = Nothing

            '固定リンク変換文字列
            Dim objFixdText As HP_CATEGORY_COLOR_CLASS = udtColor


            'ヘッダーの作成
            '-------------------------------------------------
            If p_intKaiin = 0 Then
                ' Only modes 0 and 1 pick a template; for any other mode strTmpRtn stays empty, so
                ' the replacements below find nothing and only the appended markup appears.
                If p_intMode = 0 Then
                    '賃貸用タイトル・KEYWORDS・Description
                    strTmpRtn = strTmpCategoryH_KN
                ElseIf p_intMode = 1 Then
                    '事業用タイトル・KEYWORDS・Description
                    strTmpRtn = strTmpCategoryH_JN
                End If
            Else
                If p_intMode = 0 Then
                    strTmpRtn = strTmpCategoryH_KS
                ElseIf p_intMode = 1 Then
                    strTmpRtn = strTmpCategoryH_JS
                End If
            End If

            '地域名をタイトル・Keywords・Descriptionに設定
            If pTbl.strAreaName <> "" Then
                ' The area name seeds both texts, so any train, station or feature name added
                ' later is appended after it.
                strKeywords = pTbl.strAreaName
                strDescription = pTbl.strAreaName
            End If

            '路線名・駅名をタイトル・Keywords・Descriptionに設定
            If pTbl.lngAppearTrain >= 0 Then
                ' Example: area "A", train "B", station "C" give keywords "A,B,C" and description
                ' "A B C"; the IIf avoids a leading separator when the area is empty.
                strKeywords = strKeywords & IIf(strKeywords = "", "", ",") & uTrain(pTbl.lngAppearTrain).strName
                strDescription = strDescription & IIf(strDescription = "", "", " ") & uTrain(pTbl.lngAppearTrain).strName
            End If
            ' A station name is added only when a train index is also set, since the station is
            ' looked up inside that train's station list.
            If pTbl.lngAppearTrain >= 0 And pTbl.lngStation >= 0 Then
                strKeywords = strKeywords & IIf(strKeywords = "", "", ",") & uTrain(CType(pTbl.lngAppearTrain, Integer)).uStation(CType(pTbl.lngStation, Integer)).strName
                strDescription = strDescription & IIf(strDescription = "", "", " ") & uTrain(CType(pTbl.lngAppearTrain, Integer)).uStation(CType(pTbl.lngStation, Integer)).strName
            End If

            '特集名をタイトル・KeywordsとDescriptionに設定
            Dim intTokusenIndex As Integer
            ' Works as a flag: 0 when there is no feature list for this mode, 1 when it has
            ' entries, which guards the indexed access below.
            If uTokusen(p_intMode).uTokusenM Is Nothing OrElse uTokusen(p_intMode).uTokusenM.Count <= 0 Then
                intTokusenIndex = 0
            Else
                intTokusenIndex = 1
            End If
            ' The Integer flag is combined bitwise with the comparison, and the result is non-zero
            ' only when both hold; feature types start at intSyuIndex 5, so e.g. 7 reads
            ' uTokusenM(2).
            If intTokusenIndex And pTbl.intSyuIndex > 4 Then
                i = pTbl.intSyuIndex - 5
                strKeywords = strKeywords & IIf(strKeywords = "", "", ",") & uTokusen(p_intMode).uTokusenM(i).strName
                strDescription = strDescription & IIf(strDescription = "", "", " ") & uTokusen(p_intMode).uTokusenM(i).strName
            End If

            ' With nothing collected, the page title minus "物件情報" becomes the fallback for both
            ' texts.
            If strKeywords = "" Then
                strKeywords = Replace(pTbl.strTitle, "物件情報", "")
            End If
            If strDescription = "" Then
                strDescription = Replace(pTbl.strTitle, "物件情報", "")
            End If

            ' A non-empty keyword list gets ",不動産", plus ",売買" when intDeleteEditionName is 0;
            ' e.g. "A,B" becomes "A,B,不動産,売買".
            strKeywords = strKeywords & IIf(strKeywords = "", "", ",不動産" & IIf(gHp.intDeleteEditionName = 0, ",売買", ""))
            ' The company sentence is always appended; "物件の" links it to a non-empty prefix, e.g.
            ' "A B" becomes "A B物件の不動産物件情報は…".
            strDescription = strDescription & IIf(strDescription = "", "", "物件の") & "不動産物件情報は" & gHp.strCompany & "にお任せください。"

            ' Explicit values on pTbl override everything computed above; concatenating "" makes
            ' Nothing count as unset.
            If pTbl.strDescription & "" <> "" Then
                strDescription = pTbl.strDescription
            End If

            If pTbl.strKeywords & "" <> "" Then
                strKeywords = pTbl.strKeywords
            End If

            strTmpRtn = Replace(strTmpRtn, "[[ %KeyWords% ]]", strKeywords)
            strTmpRtn = Replace(strTmpRtn, "[[ %Description% ]]", strDescription)
            strTmpRtn = Replace(strTmpRtn, "[[ %Title% ]]", pTbl.strTitle)
            strTmpRtn = Replace(strTmpRtn, "[[ %更新日% ]]", UpDateNoWrite())

            ' Opens the navi block that is closed just before the fixed-key replacement.
            strTmpRtn = strTmpRtn & vbCrLf & "  <div id=""navi"">"

            'カテゴリトップへのリンク
            strTmpRtn = Replace(strTmpRtn, "[[ %見出し% ]]", pTbl.strTitle)

            '2014/04/04 筒所共通化対応追加
            '候補のヘッダー部を作成
            strTopLink = "    <div id=""breadcrumb"">[[ %トップページリンク% ]][[ %物件一覧リンク% ]]"

            ' The last breadcrumb segment is either a configured fixed text (intBreadcrumbStation
            ' = 0) or the page title.
            If udtColor.intBreadcrumbStation = 0 Then
                strTopLink = strTopLink & udtColor.strBreadcrumbStationText
            Else
                strTopLink = strTopLink & pTbl.strTitle
            End If

            ' The anchors keep their href placeholders; they are filled later by the same
            ' replacements that fill the template's own link tokens, so the breadcrumb must be
            ' inserted before those run.
            If pTbl.intMakeMode = 1 Then
                strTopLink = Replace(strTopLink, "[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]"" target=""" & udtColor.strGoTopTarget & """>" & udtColor.strGoTopTitle & "</a>&nbsp;&gt;&nbsp;")
                strTopLink = Replace(strTopLink, "[[ %物件一覧リンク% ]]", "<a href=""[[ %物件一覧リンク% ]]"" target=""" & udtColor.strIchiranTarget & """>" & udtColor.strIchiranTitle & "</a>&nbsp;&gt;&nbsp;")
            Else
                strTopLink = Replace(strTopLink, "[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]"" target=""" & udtColor.strGoTopTarget & """>" & udtColor.strGoTopTitle & "</a>&nbsp;&gt;&nbsp;")
                strTopLink = Replace(strTopLink, "[[ %物件一覧リンク% ]]", "<a href=""[[ %物件一覧リンク% ]]"" target=""" & udtColor.strAreaTarget & """>" & udtColor.strAreaTitle & "</a>&nbsp;&gt;&nbsp;")
            End If

            ' After this step the list and top-page tokens can appear both in the breadcrumb and
            ' in the template, and each later Replace fills every occurrence.
            strTmpRtn = Replace(strTmpRtn, "[[ %ページ履歴リンク% ]]", strTopLink)

            '一覧へのリンク
            If pTbl.intMakeMode = 1 Then
                'エリア別一覧から作成されるリンク
                strHPTarget = udtColor.strIchiranFileName
                ' Anchor priority: search (group or plain), feature (intSyuIndex 5 or more), price
                ' change, new, then the train section. Each value closes the href quote and adds a
                ' title attribute, e.g. "list.html" with train 3 gives href="list.html#Train3"
                ' title="…".
                If pTbl.blnSearchMode = True Then
                    If pTbl.blnSearchGrMode = True Then
                        strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#searchgr"" title=""" & udtColor.strIchiranTitle)
                    Else
                        strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#Search"" title=""" & udtColor.strIchiranTitle)
                    End If
                ElseIf pTbl.intSyuIndex >= 5 Then
                    strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#" & gHp.strTokuID & """ title=""" & udtColor.strIchiranTitle)
                ElseIf pTbl.blnKakakuMode = True Then
                    strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#" & gHp.strPriceChangeID & """ title=""" & udtColor.strIchiranTitle)
                ElseIf pTbl.blnNewMode = True Then
                    strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#" & gHp.strNewID & """ title=""" & udtColor.strIchiranTitle)
                Else
                    strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#Train" & pTbl.lngTrain & """ title=""" & udtColor.strIchiranTitle)
                End If

                ' In the area-list mode the top-page link points at the GoTop file.
                strTmpRtn = Replace(strTmpRtn, "[[ %トップページリンク% ]]", udtColor.strGoTopFileName & """ title=""" & udtColor.strGoTopTitle)

            Else
                'エリア一覧から作成されるリンク
                strHPTarget = udtColor.strAreaFileName
                ' Area-list pages have no price-change or new anchors; outside search and feature
                ' pages the link has no anchor at all.
                If pTbl.blnSearchMode = True Then
                    If pTbl.blnSearchGrMode = True Then
                        strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#searchgr"" title=""" & udtColor.strAreaTitle)
                    Else
                        strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#Search"" title=""" & udtColor.strAreaTitle)
                    End If
                ElseIf pTbl.intSyuIndex >= 5 Then
                    strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & "#" & gHp.strTokuID & """ title=""" & udtColor.strAreaTitle)
                Else
                    strTmpRtn = Replace(strTmpRtn, "[[ %物件一覧リンク% ]]", strHPTarget & """ title=""" & udtColor.strAreaTitle)
                End If

                ' Here the top-page slot links to the GoArea page rather than the site top.
                strTmpRtn = Replace(strTmpRtn, "[[ %トップページリンク% ]]", udtColor.strGoAreaFileName & """ title=""" & udtColor.strGoAreaTitle)
            End If

            '案内文
            If gHp.intATTestMode = 1 And gHp.intRegistMode = 1 And p_intKaiin = 0 Then
                '会員用ページの場合は、空のHPに会員用注釈追加
                If String.IsNullOrEmpty(gHp.strMemberText) = False Then
                    strTmpRtn = strTmpRtn & vbCrLf & "          " & objLink.ReplaceKey(gHp.strMemberText, False, "") & "<br />"
                End If
                '2014/02/25 リリースまでの一時処置 フリーページに対応するまで
                strTmpRtn = strTmpRtn & vbCrLf & "          登録はこちらから ⇒ <a href=""" & udtColor.strKiboFileName & """ target=""" & udtColor.strKiboTarget & """>こちら</a><br />"
                strTmpRtn = strTmpRtn & vbCrLf & "        <br />"

                ' The member-page link is always offered from the category top. From list variants
                ' it is offered only for layout or picture lists that the member settings also
                ' produce; map, area and region lists never get it.
                If intPicListType <> PIC_LIST_TYPE.MODE_NON_MAKE_TYPE Then
                    '会員用の画像一覧が作成されている場合のみ会員ページへ誘導する
                    If (intPicListType = PIC_LIST_TYPE.MODE_LAYOUT And ConfirmPicMake(udtColorKaiin.intPicMake, PIC_LIST_TYPE.MODE_LAYOUT) = True) Or
                      (intPicListType = PIC_LIST_TYPE.MODE_PICTURE And ConfirmPicMake(udtColorKaiin.intPicMake, PIC_LIST_TYPE.MODE_PICTURE) = True) Then
                        ' The member version of the page sits under p_strLinkTarget & "kaiin/"
                        ' with the same HTML name.
                        strTmpRtn = strTmpRtn & vbCrLf & "          既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & pTbl.strHtmlName & ".html"">クリック</a><br />"
                    End If
                Else
                    strTmpRtn = strTmpRtn & vbCrLf & "          既に会員登録がお済の方はこちらから ⇒ <a href=""" & p_strLinkTarget & "kaiin/" & pTbl.strHtmlName & ".html"">クリック</a><br />"
                End If
            End If

            'カテゴリトップで物件数が記載されている場合
            If ((pTbl.blnAppearMode = True And udtColor.intPageCutFlg = 1) Or (intPicCnt / 20) >= 1) AndAlso pTbl.intTotalCount >= 1 Then
                strTmpRtn = strTmpRtn & vbCrLf & "        <br />物件数：<span class=""yachin"">" & lngCount & "</span> 件 <span class=""yachin"">" & pTbl.intTotalCount + 1 & "</span> ページ中 <span class=""yachin"">" & pTbl.intPageCount + 1 & "</span>　"

                '開始ページの抽速
                intStartPageCount = IIf(pTbl.intPageCount - 5 >= 0, pTbl.intPageCount - 5, 0)

                '１ページへのリンク
                If pTbl.intTotalCount >= 5 Then
                    strTmpRtn = strTmpRtn & vbCrLf & "          <a href=""" & pTbl.strHtmlName & ".html"" title=""１ページ目へ"">&lt;&lt;</a>　"
                End If

                '前のページへのリンク
                If pTbl.intPageCount >= 1 Then
                    ' Page 0 has no suffix, so from page 1 the previous link is "name.html", and
                    ' from page 3 it is "name_2.html".
                    strTmpRtn = strTmpRtn & vbCrLf & "          <a href=""" & pTbl.strHtmlName & IIf(pTbl.intPageCount - 1 = 0, "", "_" & pTbl.intPageCount - 1) & ".html"" title=""前のページへ"">前へ</a>　"
                End If

                ' Runs up to five pages past the current one and stops early at the last page;
                ' e.g. current 7 of last index 9 lists pages 2 to 9, and current 2 of last index
                ' 20 lists 0 to 7.
                For i = intStartPageCount To pTbl.intPageCount + 5
                    strTmpRtn = strTmpRtn & vbCrLf & "          <a href=""" & pTbl.strHtmlName & IIf(i = 0, "", "_" & i) & ".html"" title=""" & i + 1 & "ページ目へ"">" & i + 1 & "</a>　"
                    '途中で終わるだけで、最終ページ分は必要なため、下記で条件判定
                    If pTbl.intTotalCount = i Then
                        Exit For
                    End If
                Next

                '次のページへのリンク
                If pTbl.intTotalCount > pTbl.intPageCount Then
                    ' The next link is shown on every page except the last and always carries a
                    ' suffix, since the next page is never page 0.
                    strTmpRtn = strTmpRtn & vbCrLf & "          <a href=""" & pTbl.strHtmlName & "_" & pTbl.intPageCount + 1 & ".html"" title=""次のページへ"">次へ</a>　"
                End If

                '最終ページへのリンク
                If pTbl.intTotalCount >= 5 Then
                    ' The last page is always "name_" plus the last index.
                    strTmpRtn = strTmpRtn & vbCrLf & "          <a href=""" & pTbl.strHtmlName & "_" & pTbl.intTotalCount & ".html"" title=""最終ページへ"">&gt;&gt;</a>"
                End If
            End If

            ' Menu label priority: the feature name, then the station/belt list label when
            ' intMakeMode is 1 or more, otherwise the area name.
            If pTbl.intSyuIndex >= 5 Then
                '特集の場合
                strColorIndex = gHp.strTokuName

            ElseIf pTbl.intMakeMode >= 1 Then
                '選択エリアが帯の場合
                If udtColor.intStationLinkMode = 0 Then
                    ' An empty station name falls back to "帯一覧" whatever the link mode.
                    strColorIndex = IIf(gHp.strStationNm = "", "帯一覧", gHp.strStationNm & "別一覧")
                Else
                    strColorIndex = IIf(gHp.strStationNm = "", "帯一覧", udtColor.strStationLinkName)
                End If

            Else
                '選択エリアが市区の場合
                strColorIndex = gHp.strAreaName
            End If

            ' The category top itself marks menu01 with the _current class; any list variant shows
            ' it as a plain tab.
            If intPicListType <> PIC_LIST_TYPE.MODE_NON_MAKE_TYPE Then
                strTmpRtn = Replace(strTmpRtn, "[[ %カテゴリ別一覧リンク画像% ]]", "          <li class=""menu01""><a href=""" & pTbl.strHtmlName2 & ".html"" title=""" & pTbl.strTitle & "を表示します。"">" & strColorIndex & "</a></li>")
            Else
                strTmpRtn = Replace(strTmpRtn, "[[ %カテゴリ別一覧リンク画像% ]]", "          <li class=""menu01_current""><a href=""" & pTbl.strHtmlName2 & ".html"" title=""" & pTbl.strTitle & "を表示します。"">" & strColorIndex & "</a></li>")
            End If


            'カテゴリ毎のリンク
            'カテゴリ別一覧で写真・間取りが製作されてない場合は「カテゴリ別一覧」へリダイレクト
            'ここで、画像はすべて「間取」にリンクしないと破綻するので「間取」リンク時のみ、
            '画像判定を行わない。
            If intPicListType <> PIC_LIST_TYPE.MODE_LAYOUT And ConfirmPicMake(udtColor.intPicMake, PIC_LIST_TYPE.MODE_LAYOUT) = True Then
                strTmpRtn = Replace(strTmpRtn, "[[ %間取一覧リンク画像% ]]", "          <li class=""menu02""><a href=""" & pTbl.strHtmlName2 & "l.html"" title=""" & udtColor.strLayoutName & """>" & udtColor.strLayoutName & "</a></li>")
            Else
                strTmpRtn = Replace(strTmpRtn, "[[ %間取一覧リンク画像% ]]", "          <li class=""menu02_current""><a href=""" & pTbl.strHtmlName2 & "l.html"" title=""" & udtColor.strLayoutName & """>" & udtColor.strLayoutName & "</a></li>")
            End If

            '--2007_Add--
            'カテゴリ別一覧で写真・間取りが製作されてない場合は「カテゴリ別一覧」へリダイレクト
            If intPicListType <> PIC_LIST_TYPE.MODE_PICTURE And ConfirmPicMake(udtColor.intPicMake, PIC_LIST_TYPE.MODE_PICTURE) = True Then
                strTmpRtn = Replace(strTmpRtn, "[[ %写真一覧リンク画像% ]]", "          <li class=""menu03""><a href=""" & pTbl.strHtmlName2 & "p.html"" title=""" & udtColor.strPictureName & """>" & udtColor.strPictureName & "</a></li>")
            Else
                strTmpRtn = Replace(strTmpRtn, "[[ %写真一覧リンク画像% ]]", "          <li class=""menu03_current""><a href=""" & pTbl.strHtmlName2 & "p.html"" title=""" & udtColor.strPictureName & """>" & udtColor.strPictureName & "</a></li>")
            End If
            '-------------


            strTmpRtn = Replace(strTmpRtn, "[[ %地図一覧リンク画像% ]]", "          <li class=""menu04""><a href=""" & pTbl.strHtmlName2 & "-gl.html"" title=""" & udtColor.strMapName & """>" & udtColor.strMapName & "</a></li>")

            strTmpRtn = Replace(strTmpRtn, "[[ %地域一覧リンク画像% ]]", "          <li class=""menu05""><a href=""" & pTbl.strHtmlName2 & "-lc.html"" title=""" & udtColor.strLocalName & """>" & udtColor.strLocalName & "</a></li>")

            'タブ切り替え
            If intPicListType = PIC_LIST_TYPE.MODE_LAYOUT Then
                strTmpRtn = Replace(strTmpRtn, "[[ %タブ切替連動% ]]", p_strLinkTarget & "option/images/list_back_top02.gif")
            ElseIf intPicListType = PIC_LIST_TYPE.MODE_PICTURE Then
                If ConfirmPicMake(udtColor.intPicMake, PIC_LIST_TYPE.MODE_LAYOUT) Then
                    strTmpRtn = Replace(strTmpRtn, "[[ %タブ切替連動% ]]", p_strLinkTarget & "option/images/list_back_top03.gif")
                Else
                    strTmpRtn = Replace(strTmpRtn, "[[ %タブ切替連動% ]]", p_strLinkTarget & "option/images/list_back_top02.gif")
                End If
            Else
                strTmpRtn = Replace(strTmpRtn, "[[ %タブ切替連動% ]]", p_strLinkTarget & "option/images/list_back_top01.gif")
            End If
            strTmpRtn = strTmpRtn & vbCrLf & "  </div>"

            ' Runs after all placeholders are filled, so keys in the breadcrumb, links and member
            ' text are also converted.
            strTmpRtn = objLink.ReplaceKey(strTmpRtn, False, "")
            '2014/04/04 筒所共通化対応追加 end ----------

            stbRtn.AppendLine(strTmpRtn)

            ' -1 opens the station containers plus the loop header; 1 or more opens the image
            ' table; 0 appends nothing. The opened elements are left unclosed in this fragment.
            If intPicCnt = -1 Then
                '新規作成時のコード群

                '2014/04/04 筒所共通化対応追加
                '必要な「Station Header,Table,Loop」を作成する
                stbRtn.AppendLine("  <div id=""contents"">")
                stbRtn.AppendLine("    <div id=""station-box"">")
                stbRtn.AppendLine("      <div class=""station-block"">")

                ' The HpColor lookup uses the same index as udtColor, so intDetailPos comes from
                ' the same settings entry.
                stbRtn.AppendLine(FuncLoopHeader(udtColor.intPicField, HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intDetailPos, pTbl))
            ElseIf intPicCnt >= 1 Then
                '各画面作成時用のコード
                stbRtn.AppendLine("  <div id=""contents"">")
                stbRtn.AppendLine("    <div id=""image-box"">")
                stbRtn.AppendLine("      <div class=""image-block"">")
                stbRtn.AppendLine("        <table cellpadding=""5"" cellspacing=""0"" class=""image-table"">")
                stbRtn.AppendLine("          <tbody>")

            End If

            '最後に「会社情報固定部品」再置換
            strTmpRtn = ReplaceCompanyInfo(stbRtn.ToString)

            ' Company info is replaced over the full header, including the appended container
            ' markup.
            MakeTblHeaderCT = strTmpRtn

        Catch ex As Exception
            ' Errors are logged and not rethrown, so callers get a string even on failure.
            LogWrite("システムエラー", MessageType.Err, ex)

        End Try


        ' On an exception this returns strTmpRtn as it stood when the error occurred, which may be
        ' a partly filled template rather than the full header.
        MakeTblHeaderCT = strTmpRtn


    End Function


End Class
