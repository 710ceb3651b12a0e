' Builds the closing HTML of generated listing pages and the picture-link cell for a property row.
' MakeTblFutter and MakeTblFutterCT both close the open table markup and optionally emit a page
' navigation block. That block is driven by pTbl.intPageCount, the zero-based current page, and
' pTbl.intTotalCount, the zero-based index of the last page. MakeTblFutter then appends a footer
' tag, company info and the closing body and html tags. MakeTblFutterCT instead fills a footer
' template with breadcrumb and back-link markup, and SyosaiTD turns a property's pictures into
' links. All three read the class-level p_intMode and p_intKaiin, so these must be set before any
' call.
Option Explicit On
Imports System.Text

Partial Public Class cLists

#Region "表示テーブルのフッダ（ＣＴ）の作成"
    '**************************************************************************
    '　機能：表示テーブルのフッダ（ＣＴ）の作成
    '　引数：  pTbl ：HTMLを作成するテーブルの構造体
    '　　　　　intTotal
    '　　　　　intMode
    '　戻値：  なし
    '　備考：  
    '**************************************************************************
    Private Function MakeTblFutter(ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE, _
                                   Optional ByVal intPicTotal As Integer = -1, _
                                   Optional ByVal intPicListType As cDefine.PIC_LIST_TYPE = cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, _
                                   Optional ByVal lngCount As Long = 0) As String

        Dim oBuilder As New System.Text.StringBuilder
        Dim i As Integer
        Dim intpoint As Integer
        Dim strTag As String = String.Empty

        ' テーブルをクローズする
        If intPicTotal = -1 Or (intPicTotal > 0 And pTbl.blnAppearMode = True) Then
            ' Closing tags are written when intPicTotal keeps its default of -1, or when it is
            ' positive and blnAppearMode is on; with intPicTotal = 0, or a positive count while
            ' appear mode is off, nothing is closed here.
            oBuilder.AppendLine("          </tbody>")
            oBuilder.AppendLine("        </table>")
            oBuilder.AppendLine("      </div>")       '　div03　\
            oBuilder.AppendLine("    </div>")       '　div02　\
        End If
        If pTbl.blnAppearMode Then
            ' Paging appears only when there is more than one page (intTotalCount >= 1) and either
            ' the colour setting's intPageCutFlg is 1 or there are at least 10 pictures; otherwise
            ' only the page-top link may be written.
            If (HpColor(GetHPColorIndex(p_intMode, p_intKaiin)).intPageCutFlg = 1 And pTbl.intTotalCount >= 1) Or (intPicTotal >= 10 And pTbl.intTotalCount >= 1) Then
                '順送りメニュー
                If pTbl.intTotalCount >= 1 Then
                    oBuilder.AppendLine("    <div id=""navi-footer"">")
                    ' Shows lngCount items, intTotalCount + 1 pages and the current page
                    ' intPageCount + 1; for example intTotalCount 9 and intPageCount 0 render as
                    ' 10 pages, page 1.
                    oBuilder.AppendLine("      物件数：<span class=""yachin"">" & lngCount & "</span> 件 <span class=""yachin"">" & pTbl.intTotalCount + 1 & "</span> ページ中 <span class=""yachin"">" & pTbl.intPageCount + 1 & "</span>　")

                    ' The numbered links start five pages before the current one, clamped at 0:
                    ' current page 7 gives 2, current page 3 gives 0.
                    intpoint = IIf((pTbl.intPageCount - 5) >= 0, pTbl.intPageCount - 5, 0)
                    If pTbl.intTotalCount >= 5 Then
                        ' The first-page link appears only when there are at least six pages. Page
                        ' 0's file has no suffix, so it is strHtmlName & ".html".
                        oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & ".html"" title=""１ページ目へ"">&lt;&lt;</a>　")
                    End If
                    If pTbl.intPageCount >= 1 Then
                        ' The previous page drops the suffix when it is page 0: from page 1 the
                        ' link is name.html, from page 4 it is name_3.html.
                        oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & IIf(((pTbl.intPageCount - 1) = 0), "", "_" & pTbl.intPageCount - 1) & ".html"" title=""前のページへ"">前へ</a>　")
                    End If
                    ' Links run up to five pages past the current one but stop at the last page.
                    ' For example, current page 7 with intTotalCount 9 gives links to pages 2 to
                    ' 9, labelled 3 to 10, and the loop exits at i = 9.
                    For i = intpoint To pTbl.intPageCount + 5
                        oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & IIf(i = 0, "", "_" & i) & ".html"" title=""" & (i + 1) & "ページ目へ"">" & i + 1 & "</a>　")
                        If pTbl.intTotalCount = i Then
                            Exit For
                        End If
                    Next i
                    ' The next link is written only when the current page is not the last one.
                    If pTbl.intTotalCount > pTbl.intPageCount Then
                        oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & "_" & pTbl.intPageCount + 1 & ".html"" title=""次のページへ"">次へ</a>　")
                    End If
                    If pTbl.intTotalCount >= 5 Then
                        ' The last-page file is always suffixed with intTotalCount, because the
                        ' last page can't be page 0 once this block runs.
                        oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & "_" & pTbl.intTotalCount & ".html"" title=""最終ページへ"">&gt;&gt;</a>")
                    End If
                    oBuilder.AppendLine("    </div>")
                End If
            Else
                ' This branch is reached with intPicTotal >= 10 only when there is a single page.
                ' In default mode (-1), lngCount decides instead.
                If intPicTotal >= 10 Or (intPicTotal = -1 And lngCount >= 10) Then
                    ' The extra vbCrLf together with AppendLine leaves a blank line after the
                    ' link.
                    oBuilder.AppendLine("    <p><a href=""#top"">▲ページトップ</a></p>" & vbCrLf)
                End If
            End If
        End If
        ' The footer tag text is wrapped in a description div only when AddTag returns something.
        strTag = AddTag(cDefine.DATA_KIND_IS.KIND_IS_FOOTER, p_intMode, p_intKaiin, 1, 0)
        If Not String.IsNullOrEmpty(strTag) Then
            oBuilder.AppendLine("    <div class=""description"">")
            oBuilder.AppendLine(strTag)
            oBuilder.AppendLine("    </div>")
        End If

        ' Company info goes inside navi-footer only when gHp.intCompanyOn is 1 or more. The
        ' closing tags that follow end the footer, the outer container and the document, so this
        ' output must come last on the page.
        oBuilder.AppendLine("  <div id=""navi-footer"">")
        If gHp.intCompanyOn >= 1 Then
            strTag = MakeCompanyInfo(False, False)
            oBuilder.AppendLine(strTag)
        End If

        oBuilder.AppendLine("  </div>") ' #footer \
        oBuilder.AppendLine("</div>") ' #all \
        oBuilder.AppendLine("</body>")
        oBuilder.AppendLine("</html>")
        MakeTblFutter = oBuilder.ToString

    End Function
    '**************************************************************************
    '　機能：表示テーブルのフッダ（住所別）の作成
    '　引数：  pTbl ：HTMLを作成するテーブルの構造体
    '　　　　　intTotal
    '　　　　　intMode
    '　戻値：  なし
    '　備考：  
    '**************************************************************************
    Private Function MakeTblFutterCT(ByVal pTbl As cDefine.CLASS_MAKE_HP_TABLE, _
                                     Optional ByVal intPicTotal As Integer = -1, _
                                     Optional ByVal intPicListType As cDefine.PIC_LIST_TYPE = cDefine.PIC_LIST_TYPE.MODE_NON_MAKE_TYPE, _
                                     Optional ByVal lngCount As Long = 0) As String

        Dim oBuilder As New System.Text.StringBuilder
        Dim i As Integer
        Dim intpoint As Integer
        Dim strTmpStr As String
        Dim strPageLink As String
        Dim strFileName As String
        Dim uHpmode As cDefine.HP_CATEGORY_COLOR_CLASS
        Dim oFuncFixed As cFixedKey

        ' The colour settings for the current mode and member kind are read once and reused
        ' through the With block below.
        uHpmode = HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
        ' The first constructor argument is False only for non-member pages. The object is used
        ' after the template is filled to replace its remaining fixed keys.
        oFuncFixed = New cFixedKey(IIf(p_intKaiin = cDefine.HP_KAIIN_KIND_IS.HP_KAIIN_KIND_IS_NONOPEN, False, True), False)

        ' テーブルをクローズする
        If intPicTotal = -1 Or (intPicTotal > 0 And pTbl.blnAppearMode = True) Then
            oBuilder.AppendLine("          </tbody>")
            oBuilder.AppendLine("        </table>")
            oBuilder.AppendLine("      </div>")       '　div03　\
            oBuilder.AppendLine("    </div>")       '　div02　\
            ' Unlike MakeTblFutter, this variant also closes the div01 container.
            oBuilder.AppendLine("  </div>")       '　div01　\
        End If

        ' 順送りメニュー作成
        If pTbl.blnAppearMode Then
            ' Same paging rules and page-number arithmetic as in MakeTblFutter; only the markup
            ' nesting differs.
            If (uHpmode.intPageCutFlg = 1 And pTbl.intTotalCount >= 1) Or (intPicTotal >= 10 And pTbl.intTotalCount >= 1) Then
                If pTbl.intTotalCount >= 1 Then
                    oBuilder.AppendLine("    <div id=""navi-footer"">")
                    ' ページメニュー追加
                    If pTbl.intTotalCount >= 1 Then
                        oBuilder.AppendLine("      物件数：<span class=""yachin"">" & lngCount & "</span> 件 <span class=""yachin"">" & pTbl.intTotalCount + 1 & "</span> ページ中 <span class=""yachin"">" & pTbl.intPageCount + 1 & "</span>　")
                        intpoint = IIf((pTbl.intPageCount - 5) >= 0, pTbl.intPageCount - 5, 0)
                        If pTbl.intTotalCount >= 5 Then
                            oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & ".html"" title=""１ページ目へ"">&lt;&lt;</a>　")
                        End If
                        If pTbl.intPageCount >= 1 Then
                            oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & IIf(((pTbl.intPageCount - 1) = 0), "", "_" & pTbl.intPageCount - 1) & ".html"" title=""前のページへ"">前へ</a>　")
                        End If
                        For i = intpoint To pTbl.intPageCount + 5
                            oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & IIf(i = 0, "", "_" & i) & ".html"" title=""" & (i + 1) & "ページ目へ"">" & i + 1 & "</a>　")
                            If pTbl.intTotalCount = i Then
                                Exit For
                            End If
                        Next i
                        If pTbl.intTotalCount > pTbl.intPageCount Then
                            oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & "_" & pTbl.intPageCount + 1 & ".html"" title=""次のページへ"">次へ</a>　")
                        End If
                        If pTbl.intTotalCount >= 5 Then
                            oBuilder.AppendLine("      <a href=""" & pTbl.strHtmlName & "_" & pTbl.intTotalCount & ".html"" title=""最終ページへ"">&gt;&gt;</a>")
                        End If
                    End If
                    oBuilder.AppendLine("    </div>")
                End If
            Else
                If intPicTotal >= 10 Or (intPicTotal = -1 And lngCount >= 10) Then
                    ' Unlike MakeTblFutter, no blank line is added after the page-top link.
                    oBuilder.AppendLine("    <p><a href=""#top"">▲ページトップ</a></p>")
                End If
            End If
        End If

        ' Non-member pages use the strTmpCategoryF_N template and all other member kinds use
        ' strTmpCategoryF_S.
        If p_intKaiin = cDefine.HP_KAIIN_KIND_IS.HP_KAIIN_KIND_IS_NONOPEN Then
            strTmpStr = strTmpCategoryF_N
        Else
            strTmpStr = strTmpCategoryF_S
        End If
        With uHpmode

            ' The update date comes from UpDateNoWrite and the heading from the table's title.
            strTmpStr = Replace(strTmpStr, "[[ %更新日% ]]", UpDateNoWrite())
            strTmpStr = Replace(strTmpStr, "[[ %見出し% ]]", pTbl.strTitle)

            'ページ履歴リンク作成
            strPageLink = "    <div id=""breadcrumb"">[[ %トップページリンク% ]][[ %物件一覧リンク% ]]"
            ' The breadcrumb ends with the fixed strBreadcrumbStationText when
            ' intBreadcrumbStation is 0, and with the page title otherwise. Both link placeholders
            ' are still present at this point.
            strPageLink = strPageLink & IIf(.intBreadcrumbStation = 0, .strBreadcrumbStationText, pTbl.strTitle)

            ' 沿線一覧へのリンク
            If pTbl.intMakeMode >= 1 Then
                ' Each breadcrumb placeholder becomes an anchor whose href is that same
                ' placeholder again. Once the breadcrumb is inserted into the template, the later
                ' replacements fill the hrefs in the breadcrumb and the template in one pass.
                ' Doing those replacements before inserting the breadcrumb would leave its hrefs
                ' unresolved.
                strPageLink = Replace(strPageLink, "[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]"" target=""" & .strGoTopTarget & """>" & .strGoTopTitle & "</a>&nbsp;&gt;&nbsp;")
                strPageLink = Replace(strPageLink, "[[ %物件一覧リンク% ]]", "<a href=""[[ %物件一覧リンク% ]]"" target=""" & .strIchiranTarget & """>" & .strIchiranTitle & "</a>&nbsp;&gt;&nbsp;")

            Else
                ' When intMakeMode is below 1, the list link uses the area target and title
                ' instead of the list ones.
                strPageLink = Replace(strPageLink, "[[ %トップページリンク% ]]", "<a href=""[[ %トップページリンク% ]]"" target=""" & .strGoTopTarget & """>" & .strGoTopTitle & "</a>&nbsp;&gt;&nbsp;")
                strPageLink = Replace(strPageLink, "[[ %物件一覧リンク% ]]", "<a href=""[[ %物件一覧リンク% ]]"" target=""" & .strAreaTarget & """>" & .strAreaTitle & "</a>&nbsp;&gt;&nbsp;")
            End If
            strTmpStr = Replace(strTmpStr, "[[ %ページ履歴リンク% ]]", strPageLink)

            '	一覧へのリンク作成
            If pTbl.intMakeMode >= 1 Then
                ' The anchor is chosen in priority order: search group, plain search, intSyuIndex
                ' >= 5 (gHp.strTokuID), price change, new, and otherwise "Train" & lngTrain, so
                ' lngTrain 12 gives "#Train12".
                strFileName = .strIchiranFileName
                If pTbl.blnSearchMode Then
                    If pTbl.blnSearchGrMode Then
                        ' The replacement closes the href value and opens a title attribute. With
                        ' a template holding href="[[ %物件一覧リンク% ]]", the result is
                        ' href="file#searchgr" title="title", and the same holds for the
                        ' breadcrumb anchors.
                        strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#searchgr"" title=""" & .strIchiranTitle)
                    Else
                        strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#Search"" title=""" & .strIchiranTitle)
                    End If
                ElseIf pTbl.intSyuIndex >= 5 Then
                    strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#" & gHp.strTokuID & """ title=""" & .strIchiranTitle)
                ElseIf pTbl.blnKakakuMode Then
                    strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#" & gHp.strPriceChangeID & """ title=""" & .strIchiranTitle)
                ElseIf pTbl.blnNewMode Then
                    strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#" & gHp.strNewID & """ title=""" & .strIchiranTitle)
                Else
                    strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#" & "Train" & pTbl.lngTrain & """ title=""" & .strIchiranTitle)
                End If
                strTmpStr = Replace(strTmpStr, "[[ %トップページリンク% ]]", .strGoTopFileName & """ title=""" & .strGoTopTitle)
            Else
                ' The area branch has no price, new or train anchors, so its default link goes to
                ' the file without a fragment. Its top link points to strGoAreaFileName.
                strFileName = .strAreaFileName
                If pTbl.blnSearchMode Then
                    If pTbl.blnSearchGrMode Then
                        strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#searchgr"" title=""" & .strAreaTitle)
                    Else
                        strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#Search"" title=""" & .strAreaTitle)
                    End If
                ElseIf pTbl.intSyuIndex >= 5 Then
                    strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & "#" & gHp.strTokuID & """ title=""" & .strAreaTitle)
                Else
                    strTmpStr = Replace(strTmpStr, "[[ %物件一覧リンク% ]]", strFileName & """ title=""" & .strAreaTitle)
                End If

                strTmpStr = Replace(strTmpStr, "[[ %トップページリンク% ]]", .strGoAreaFileName & """ title=""" & .strGoAreaTitle)
            End If
        End With

        ' Fixed keys and company info are replaced only after all link placeholders are filled.
        strTmpStr = oFuncFixed.ReplaceKey(strTmpStr, False, "")
        strTmpStr = ReplaceCompanyInfo(strTmpStr)

        ' The navigation HTML goes before the filled template.
        MakeTblFutterCT = oBuilder.ToString & strTmpStr

    End Function

#End Region

#Region "写真欄の作成"
    '**************************************************************************
    '　機能：写真欄の作成
    '　引数：  oDR     :Datarow
    '          intMode : 0=非会員用 1=会員用
    '                    0=非会員用 1=会員用
    '　　　　　uHpmode : カテゴリー構造体
    '　備考：  外部リンクの「sl.jpg」のパスは、カテゴリーのフォルダからの相対パス
    '　　　　　指定となる
    '**************************************************************************
    Private Function SyosaiTD(ByVal dr As DataRow, _
                              ByRef uHpmode As cDefine.HP_CATEGORY_COLOR_CLASS) As String

        Dim strMadori As String
        Dim strShasin As String
        Dim strBukken As String
        Dim oImgObj As cImageObject
        Dim lngcnt As Integer
        Dim lngSyukei As Integer
        Dim oPicData As cDefine.PICTURE_DATA_CLASS

        Dim strTmpStr As String = String.Empty
        Dim strPathGoBack As String

        ' Member pages prefix the icon paths with "../", while non-member pages use the paths
        ' unchanged.
        strPathGoBack = IIf(p_intKaiin = cDefine.HP_KAIIN_KIND_IS.HP_KAIIN_KIND_IS_NONOPEN, "", "../")

        oImgObj = New cImageObject

        ' The image object takes the property kind from the 種別 column and the member kind from
        ' p_intKaiin before any photos are fetched.
        oImgObj.intBknKind = dr("種別")
        oImgObj.intMode = p_intKaiin
        lngcnt = 0
        lngSyukei = 0

        strMadori = String.Empty
        strBukken = String.Empty
        strShasin = String.Empty
        Try
            'エラーでデータが取得できないケースもあるため、Classにかえる
            Dim lstMadoriAry As List(Of cDefine.PICTURE_DATA_CLASS)
            ' All picture kinds are requested for the row's property number. A failed conversion
            ' or fetch jumps to the Catch block, leaving strTmpStr empty.
            lstMadoriAry = oImgObj.GetPhoto(CLng(dr("物件番号")), cDefine.PIC_KIND.Pict_All, 0)

            ' 間取りの作成
            For Each oPicData In lstMadoriAry
                ' Floor plans are capped at gHp.intMadoriCount and photos at gHp.intPicCount, each
                ' with its own counter. Items over the cap are skipped without ending the loop.
                If oPicData.intKind = cDefine.PICTURE_KIND_IS.KIND_IS_MADORI Then
                    If lngcnt < gHp.intMadoriCount Then
                        ' A key icon replaces the floor-plan icon only when the row's 公開オプション is
                        ' not 2, the picture is flagged for members (intKaiin = 1) and the page is
                        ' for non-members. Only the icon and alt text differ from the other
                        ' branch.
                        If Not CInt(dr("公開オプション")) = 2 And oPicData.intKaiin = 1 And p_intKaiin = cDefine.HP_KAIIN_KIND_IS.HP_KAIIN_KIND_IS_NONOPEN Then
                            strMadori = strMadori & "<a href=""" & oPicData.strFilePath & """ rel=""lightbox"" title=""" & _
                                            oPicData.strComm & """ target=""_blank""><img src=""" & strPathGoBack & _
                                            "option/key.gif"" border=""0"" alt=""" & _
                                            IIf(gHp.strMemberExplanatory = "", "会員のみ閲覧可能", gHp.strMemberExplanatory) & """ /></a>"
                        Else
                            strMadori = strMadori & "<a href=""" & oPicData.strFilePath & """ rel=""lightbox"" title=""" & _
                                            oPicData.strComm & """ target=""_blank""><img src=""" & strPathGoBack & _
                                            "option/madori" & gHp.strMadoriExt & """ border=""0"" alt=""" & _
                                            gHp.strMadoriExplanatory & """ /></a>"
                        End If
                        lngcnt = lngcnt + 1
                    End If

                    ' 写真の作成
                ElseIf oPicData.intKind = cDefine.PICTURE_KIND_IS.KIND_IS_PICT Then
                    If lngSyukei < gHp.intPicCount Then
                        ' Photos use the same member-only test as floor plans.
                        If Not CInt(dr("公開オプション")) = 2 And oPicData.intKaiin = 1 And p_intKaiin = cDefine.HP_KAIIN_KIND_IS.HP_KAIIN_KIND_IS_NONOPEN Then
                            strShasin = strShasin & "<a href=""" & oPicData.strFilePath & """ rel=""lightbox"" title=""" & _
                                                oPicData.strComm & """ target=""_blank""><img src=""" & strPathGoBack & _
                                                "option/key.gif"" border=""0"" alt=""" & _
                                                IIf(gHp.strMemberExplanatory = "", "会員のみ閲覧可能", gHp.strMemberExplanatory) & """ /></a>"
                        Else
                            strShasin = strShasin & "<a href=""" & oPicData.strFilePath & """ rel=""lightbox"" title=""" & _
                                            oPicData.strComm & """ target=""_blank""><img src=""" & strPathGoBack & _
                                            "option/c" & gHp.strPhotoExt & """ border=""0"" alt=""" & _
                                            gHp.strPhotoExplanatory & """ /></a>"
                        End If
                        lngSyukei = lngSyukei + 1
                    End If

                    ' 動画の作成
                ElseIf oPicData.intKind = cDefine.PICTURE_KIND_IS.KIND_IS_MOVIE Then
                    ' Movies have no count limit, but each one overwrites strBukken, so only the
                    ' last movie in the list ends up in the output.
                    If Not CInt(dr("公開オプション")) = 2 And oPicData.intKaiin = 1 And p_intKaiin = cDefine.HP_KAIIN_KIND_IS.HP_KAIIN_KIND_IS_NONOPEN Then
                        strBukken = "<a href=""" & oPicData.strFilePath & """ target=""_blank""><img src=""" & strPathGoBack & _
                                            "option/key.gif"" border=""0"" alt=""" & _
                                            IIf(gHp.strMemberExplanatory = "", "会員のみ閲覧可能", gHp.strMemberExplanatory) & """ /></a>"
                    Else
                        strBukken = "<a href=""" & oPicData.strFilePath & """ target=""_blank""><img src=""" & strPathGoBack & _
                                                "option/movie" & gHp.strMemberExt & """ border=""0"" alt=""" & _
                                                gHp.strMovieExplanatory & """ /></a>"
                    End If
                End If
            Next

            ' Output order is floor plans, then photos, then the movie, whatever order GetPhoto
            ' returned them in.
            strTmpStr = strMadori & strShasin & strBukken

        Catch ex As Exception
            ' The error is only logged, and the method still returns, falling back to "&nbsp;".
            cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
        Finally
            If Not oImgObj Is Nothing Then
                oImgObj = Nothing
            End If
        End Try

        ' The same fallback also covers a property with no pictures, or one whose pictures were
        ' all over the caps.
        If String.IsNullOrEmpty(strTmpStr) Then
            strTmpStr = "&nbsp;"
        End If

        Return strTmpStr
    End Function

#End Region


End Class
