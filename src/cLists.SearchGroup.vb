' Builds two pieces of a generated listing page for the current p_intMode and p_intKaiin: a
' comma-separated field list and an HTML table of search groups. FuncChangeFields and MakeSrchGr
' both read the same settings through cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin)),
' so their output depends on what those two class fields hold at call time. FuncChangeFields
' normalises a field spec and strips NECESSARY_FIELDS from it and from three setting-driven lists,
' then puts NECESSARY_FIELDS once at the front. MakeSrchGr reads cProperty.DtSrchGr and
' cProperty.DtSrch and lays out groups two per table row. SrchBunruiConv turns a flag-style
' classification number into a parenthesised filter expression.
Option Strict On
Imports System.Text

Partial Public Class cLists

   ' フィールドチェンジ処理
   '----------------------------------------------------------------------------------------------------
   Private Function FuncChangeFields(ByVal strFields As String) As String
      '------------------------------------------------------------------------------------------------
      Dim strFieldsArry() As String              ' フィールド格納用配列
      ' Returns NECESSARY_FIELDS followed by the caller's fields and three setting-driven lists,
      ' each with the necessary fields and empty entries removed. strFieldsArry holds the
      ' necessary fields and serves as the exclusion list for every pass, while strFieldArry is
      ' reloaded for each list in turn.
      Dim strFieldArry() As String           ' フィールド格納用配列
      Dim strMakeFields As String            ' フィールド値（出力）

      Dim strSso_Purpose As String
      Dim strSso_Equipment As String
      Dim strSso_Drawing As String
      Dim strGoogleMap As String

      Dim intStartPoint As Integer

      Dim lngCnt1 As Integer
      Dim lngCnt2 As Integer
      Dim lngCnt3 As Integer

      Dim MapField As cDefine.HP_CATEGORY_COLOR_CLASS '地図情報参照フィールド
      ' Settings chosen by the current p_intMode and p_intKaiin; they supply the station sort, syu
      ' sort and map field lists used below.
      MapField = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
      strSso_Purpose = String.Empty
      strSso_Equipment = String.Empty
      strSso_Drawing = String.Empty
      strMakeFields = strFields
      ' Slashes count as separators: each "/" is overwritten with "," in place, searching again
      ' from the start until none is left, so "A/B,C" becomes "A,B,C". An empty input skips the
      ' loop.
      intStartPoint = InStr(1, strMakeFields, "/")

      Do Until intStartPoint = 0
         Mid(strMakeFields, intStartPoint, 1) = ","
         intStartPoint = InStr(1, strMakeFields, "/")
      Loop

      ' The map field list is used only when it is non-empty and ConfirmField returns True; Or
      ' evaluates both operands, so ConfirmField is still called when the name is empty.
      If MapField.strGoogleMapField = "" Or ConfirmField(MapField.strGoogleMapField).Equals(False) Then '地図情報
         strGoogleMap = ""
      Else
         strGoogleMap = MapField.strGoogleMapField
      End If

      ' フィールド「交通」
      Call CustTargetString(strMakeFields, "交通")               ' フィールド「交通」
      ' フィールド「交通」
      Call CustTargetString(strMakeFields, "交通(距離)")
      ' フィールド「交通」
      Call CustTargetString(strMakeFields, "経路(距離)")
      ' フィールド「距離(徒歩)」
      Call CustTargetString(strMakeFields, "距離")
      ' フィールド「距離2(徒歩)」
      Call CustTargetString(strMakeFields, "距離2")
      ' フィールド「距離3(徒歩)」
      Call CustTargetString(strMakeFields, "距離3")
      ' フィールド「接道」
      Call CustTargetString(strMakeFields, "接道(全て)")         ' フィールド「接道」
      Call CustTargetString(strMakeFields, "接道1")              ' フィールド「接道1」
      Call CustTargetString(strMakeFields, "接道2")              ' フィールド「接道2」
      Call CustTargetString(strMakeFields, "接道3")              ' フィールド「接道3」
      Call CustTargetString(strMakeFields, "接道4")              ' フィールド「接道4」
      Call CustTargetString(strMakeFields, "接道")
      ' フィールド「諸費用」
      Call CustTargetString(strMakeFields, "諸費用(全て)")       ' フィールド「諸費用」
      Call CustTargetString(strMakeFields, "諸費用1")            ' フィールド「諸費用1」
      Call CustTargetString(strMakeFields, "諸費用2")            ' フィールド「諸費用2」
      Call CustTargetString(strMakeFields, "諸費用3")            ' フィールド「諸費用3」
      Call CustTargetString(strMakeFields, "諸費用4")            ' フィールド「諸費用4」
      ' フィールド「借地期間」
      Call CustTargetString(strMakeFields, "借地期間")
      Call CustTargetString(strMakeFields, "借地期限")
      ' フィールド「階／階建」
      Call CustTargetString(strMakeFields, "階／階建")           ' フィールド「階／階建」
      Call CustTargetString(strMakeFields, "間取画像")           ' フィールド「間取画像」
      Call CustTargetString(strMakeFields, "写真画像")           ' フィールド「写真画像」
      Call CustTargetString(strMakeFields, "学区")               ' フィールド「学区」
      Call CustTargetString(strMakeFields, "バス停最寄施設")     ' フィールド「バス停最寄施設」
      Call CustTargetString(strMakeFields, "土地面積(坪)")       ' フィールド「土地面積」
      Call CustTargetString(strMakeFields, "土地面積㎡(坪)")       ' フィールド「土地面積」
      Call CustTargetString(strMakeFields, "建物面積(坪)")       ' フィールド「建物面積」
      Call CustTargetString(strMakeFields, "建物面積㎡(坪)")       ' フィールド「建物面積」
      Call CustTargetString(strMakeFields, "私道面積(坪)")     ' フィールド「私道面積」
      Call CustTargetString(strMakeFields, "私道面積㎡(坪)")     ' フィールド「私道面積」
      Call CustTargetString(strMakeFields, "バルコニ面積(坪)")  ' フィールド「バルコニ面積」
      Call CustTargetString(strMakeFields, "バルコニ面積㎡(坪)")  ' フィールド「バルコニ面積」
      Call CustTargetString(strMakeFields, "築年数")
      Call CustTargetString(strMakeFields, "和暦築年月(築年数)")
      Call CustTargetString(strMakeFields, "西暦築年月(築年数)")
      Call CustTargetString(strMakeFields, "学区(時間)")
      Call CustTargetString(strMakeFields, "小学校区(時間)")
      Call CustTargetString(strMakeFields, "中学校区(時間)")
      Call CustTargetString(strMakeFields, "価格履歴")
      Call CustTargetString(strMakeFields, "セットバック")
      Call CustTargetString(strMakeFields, "セットバック面積㎡(坪)")

      ' The exclusion list: any entry below that exactly equals one of these names is dropped,
      ' because the whole list is prepended once at the end. Comparison is a plain string match,
      ' so an entry with surrounding spaces is not excluded.
      strFieldsArry = Split(NECESSARY_FIELDS, ",")    ' フィールド格納用配列

      If strMakeFields <> "" Then                             ' フィールド情報が取得できた場合
         ' Split of a non-empty string yields at least one element, so UBound is zero or more
         ' here.
         ReDim strFieldArry(UBound(Split(strMakeFields, ",")))
         strFieldArry = Split(strMakeFields, ",")

         '■input関連フィールドの除外
         For lngCnt1 = 0 To UBound(strFieldsArry)
            ' Matches are blanked rather than removed, so indexes stay valid during the nested
            ' scan. The rejoin below skips blanks, which also drops empty items from doubled
            ' commas such as "A,,B".
            For lngCnt2 = 0 To UBound(strFieldArry)
               If strFieldArry(lngCnt2) = strFieldsArry(lngCnt1) Then
                  strFieldArry(lngCnt2) = ""
               End If
            Next
         Next

         strMakeFields = ""

         ' Rejoins the surviving entries with commas only between items. If every entry was a
         ' necessary field, strMakeFields stays empty and adds nothing to the result.
         For lngCnt3 = 0 To UBound(strFieldArry)
            If strFieldArry(lngCnt3) <> "" Then
               strMakeFields = strMakeFields & CStr(IIf(strMakeFields = "", "", ",")) & strFieldArry(lngCnt3)
            End If
         Next
      End If

      '■Sso_Purposeの処理
      '----------------------------------------------------------------------------------------------------
      If MapField.strStationSortItem <> "" Then
         ' The same exclusion pass is applied to the station sort item list, producing
         ' strSso_Purpose.
         ReDim strFieldArry(UBound(Split(MapField.strStationSortItem, ",")))
         strFieldArry = Split(MapField.strStationSortItem, ",")

         '■Sso_Purposeの除外
         For lngCnt1 = 0 To UBound(strFieldsArry)
            For lngCnt2 = 0 To UBound(strFieldArry)
               If strFieldArry(lngCnt2) = strFieldsArry(lngCnt1) Then
                  strFieldArry(lngCnt2) = ""
               End If
            Next
         Next
         strSso_Purpose = ""
         For lngCnt3 = 0 To UBound(strFieldArry)
            If strFieldArry(lngCnt3) <> "" Then
               strSso_Purpose = strSso_Purpose & CStr(IIf(strSso_Purpose = "", "", ",")) & strFieldArry(lngCnt3)
            End If
         Next

      End If

      '■Sso_Equipmentの処理
      '----------------------------------------------------------------------------------------------------
      If MapField.strSyuSortItem <> "" Then
         ' The same exclusion pass is applied to the syu sort item list, producing
         ' strSso_Equipment.
         ReDim strFieldArry(UBound(Split(MapField.strSyuSortItem, ",")))
         strFieldArry = Split(MapField.strSyuSortItem, ",")

         '■Sso_Equipmentの除外
         For lngCnt1 = 0 To UBound(strFieldsArry)
            For lngCnt2 = 0 To UBound(strFieldArry)
               If strFieldArry(lngCnt2) = strFieldsArry(lngCnt1) Then
                  strFieldArry(lngCnt2) = ""
               End If
            Next
         Next
         strSso_Equipment = ""
         For lngCnt3 = 0 To UBound(strFieldArry)
            If strFieldArry(lngCnt3) <> "" Then
               strSso_Equipment = strSso_Equipment & CStr(IIf(strSso_Equipment = "", "", ",")) & strFieldArry(lngCnt3)
            End If
         Next

      End If

      '■strGoogleMap　の処理
      '----------------------------------------------------------------------------------------------------
      If strGoogleMap <> "" Then
         ' The same pass runs on the confirmed map field list, producing strSso_Drawing. It is
         ' skipped when the map field was rejected above, which leaves strSso_Drawing empty.
         ReDim strFieldArry(UBound(Split(strGoogleMap, ",")))
         strFieldArry = Split(strGoogleMap, ",")

         '■strGoogleMap　の除外
         For lngCnt1 = 0 To UBound(strFieldsArry)
            For lngCnt2 = 0 To UBound(strFieldArry)
               If strFieldArry(lngCnt2) = strFieldsArry(lngCnt1) Then
                  strFieldArry(lngCnt2) = ""
               End If
            Next
         Next
         strSso_Drawing = ""
         For lngCnt3 = 0 To UBound(strFieldArry)
            If strFieldArry(lngCnt3) <> "" Then
               strSso_Drawing = strSso_Drawing & CStr(IIf(strSso_Drawing = "", "", ",")) & strFieldArry(lngCnt3)
            End If
         Next

      End If


      ' Each list is appended with a leading comma only when it is non-empty, so no empty items
      ' appear. Duplicates across lists are not merged: a name in both the caller's fields and the
      ' station sort list appears twice. Example: input "X/Z", where X is a necessary field and
      ' the sort and map lists are empty, gives NECESSARY_FIELDS & ",Z".
      strMakeFields = NECESSARY_FIELDS _
         & CStr(IIf(strMakeFields = "", "", "," & strMakeFields)) _
         & CStr(IIf(strSso_Purpose = "", "", "," & strSso_Purpose)) _
         & CStr(IIf(strSso_Equipment = "", "", "," & strSso_Equipment)) _
         & CStr(IIf(strSso_Drawing = "", "", "," & strSso_Drawing))

      Return strMakeFields
   End Function

   ' 検索グループ部抽出
   '----------------------------------------------------------------------------------------------------
   Private Function MakeSrchGr(ByRef srchData As List(Of cDefine.CLASS_SEARCH_GROUP)) As String
      '------------------------------------------------------------------------------------------------
      Dim sb As New StringBuilder
      ' Builds the search-group HTML block. It holds one cell per group of the current mode that
      ' has HP-visible rows in cProperty.DtSrch and at least one entry in srchData, with left
      ' cells styled sClazz2 and right cells sClazz4. srchData is only read.
      Dim sClazz2, sClazz4, imgPath As String
      Dim icnt1, icnt2, icnt3 As Integer
      Dim bolExist As Boolean
      Dim MapField2 As cDefine.HP_CATEGORY_COLOR_CLASS
      ' Same settings lookup as FuncChangeFields; here only strLinkColor is used, to colour the
      ' group headings.
      MapField2 = cProperty.HpColor(GetHPColorIndex(p_intMode, p_intKaiin))
      '出力データがない場合は処理を抜ける
      If cProperty.DtSrchGr Is Nothing Then
         ' Without a group table there is nothing to lay out, so the caller gets an empty string.
         Return String.Empty
      End If
      Try
         ' Groups for the current mode, sorted by 表示順; this order decides which column each group
         ' lands in.
         Dim srchGrpRows As DataRow() = cProperty.DtSrchGr.Select("種別=" & p_intMode, "表示順 ASC")
         Dim sqlWhere As String = String.Empty

         '検索キー
         If p_intMode = 0 Then
            ' Mode 0 counts search rows of 物件種別 0 to 2, and any other mode counts 3 and 4. The
            ' filter only decides whether a group has rows; the links come from srchData.
            sqlWhere = "HP表示=True AND (物件種別=0 OR 物件種別=1 OR 物件種別=2)"
         Else
            sqlWhere = "HP表示=True AND (物件種別=3 OR 物件種別=4)"
         End If
         sClazz2 = "sgr1"
         sClazz4 = "sgr2"
         If p_intKaiin = 1 Then
            ' Member pages (p_intKaiin = 1) reference the images one folder up.
            imgPath = "../"
         Else
            imgPath = ""
         End If


         ' When the mode has no groups, nothing is appended, including the heading and the footer.
         If srchGrpRows.Count > 0 Then
            sb.AppendLine("      <div class=""area-block"">")
            sb.AppendLine("        <h2><a name=""searchgr"" id=""searchgr"">" & cProperty.gHp.strSrchGrName & "</a></h2>")
            sb.AppendLine("          <table cellpadding=""5"" cellspacing=""0"" class=""area-table"">")
            sb.AppendLine("            <tbody>")

            For Each rowGrp As DataRow In srchGrpRows
               Dim rowSrch() As DataRow = cProperty.DtSrch.Select(sqlWhere + " AND " + _
                                          "グループ番号=" & CInt(rowGrp("グループ番号")) & " AND HP表示=TRUE")
               ' A group is emitted only when it has matching rows and srchData holds an entry
               ' with its group number. icnt1 counts emitted groups only, so a skipped group does
               ' not shift the left/right pattern.
               If rowSrch.Count > 0 Then
                  icnt3 = 0
                  bolExist = False
                  For icnt3 = 0 To srchData.Count - 1
                     If CInt(rowGrp("グループ番号")) = srchData(icnt3).lngSrchGrNo Then
                        bolExist = True
                        Exit For
                     End If
                  Next

                  If bolExist Then
                     ' An even count opens a new row with a left cell, and an odd count writes the
                     ' right cell and closes the row. Example: if groups 1, 2 and 3 are all
                     ' emitted, the output is <tr> g1 g2 </tr> <tr> g3, and the padding after the
                     ' loop closes the last row.
                     If icnt1 Mod 2 = 0 Then
                        sb.AppendLine("              <tr>")
                        sb.AppendLine("                <td class=""" & sClazz2 & """ id=""gr_parent" & CInt(rowGrp("グループ番号")) & """ style=""white-space: normal;"" title=""" & CStr(rowGrp("表示名")) & """>")
                        sb.AppendLine("                  <div class=""searchBox searchBoxLeft"">")
                        sb.AppendLine("                    <div class=""searchBoxImg"">")
                        ' The image tag is written only if the jpg exists under AppPath's B_Html
                        ' folder at generation time; its src is page-relative and prefixed with
                        ' imgPath.
                        If Dir(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\option/srch/searchgr" & CInt(rowGrp("グループ番号")) & ".jpg") <> "" Then
                           sb.AppendLine("                        <img src=""" & imgPath & "option/srch/searchgr" & CInt(rowGrp("グループ番号")) & ".jpg"" alt=""" & _
                                         CStr(IIf(CStr(rowGrp("タイトル")) <> "", CStr(rowGrp("タイトル")), "")) & """ width=""72"" height=""72"" border=""0"">")
                        End If
                        sb.AppendLine("                    </div>")
                        sb.AppendLine("                    <h4 style=""font-weight: bold;" & "color: #" & MapField2.strLinkColor & ";" & """><u>")
                        ' The title falls back to &nbsp; so the heading never renders empty; the
                        ' description below does the same.
                        sb.AppendLine("                        " & CStr(IIf(CStr(rowGrp("タイトル")) & "" <> "", CStr(rowGrp("タイトル")), "&nbsp;")) & "")
                        sb.AppendLine("                    </u></h4>")
                        sb.AppendLine("                      " & CStr(IIf(CStr(rowGrp("説明")) <> "", CStr(rowGrp("説明")), "&nbsp;")))
                        sb.AppendLine("                  </div>")
                        ' Hidden container for this group's links. Its gr_menu id carries the same
                        ' group number as the gr_parent cell.
                        sb.AppendLine("                  <div id=""gr_menu" & CInt(rowGrp("グループ番号")) & """ style=""display: none;"">")

                        icnt2 = 0
                        ' Links follow srchData order. icnt2 restarts at 0 for each group, so
                        ' submenu ids repeat across groups.
                        For icnt3 = 0 To srchData.Count - 1
                           If srchData(icnt3).lngSrchGrNo = CInt(rowGrp("グループ番号")) Then
                              sb.AppendLine("                    <a href=""" & srchData(icnt3).strFileName & """ style=""text-decoration: none;"">")
                              sb.AppendLine("                      <div class=""submenu01"" id=""submenu" & icnt2 & """>")
                              ' A per-search icon keyed by lngSrchNo, included only when the png
                              ' exists on disk.
                              If Dir(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\option/srch/" & srchData(icnt3).lngSrchNo & ".png") <> "" Then
                                 sb.AppendLine("                        <img src=""" & imgPath & "option/srch/" & srchData(icnt3).lngSrchNo & ".png"" align=""left"" width=""32"" height=""32"">")
                              End If
                              sb.AppendLine("                      " & srchData(icnt3).strPreview)
                              sb.AppendLine("                      </div>")
                              sb.AppendLine("                    </a>")
                              icnt2 = icnt2 + 1
                           End If
                        Next
                        sb.AppendLine("                  </div>")
                        sb.AppendLine("                </td>")

                     Else
                        ' The right-hand cell uses the same markup as the left branch except for
                        ' its class and the closing </tr>, so a change to one branch must be
                        ' copied to the other.
                        sb.AppendLine("                <td class=""" & sClazz4 & """ id=""gr_parent" & CInt(rowGrp("グループ番号")) & """ style=""white-space: normal;"" title=""" & CStr(rowGrp("表示名")) & """>")
                        sb.AppendLine("                  <div class=""searchBox searchBoxLeft"">")
                        sb.AppendLine("                    <div class=""searchBoxImg"">")
                        If Dir(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\option/srch/searchgr" & CInt(rowGrp("グループ番号")) & ".jpg") <> "" Then
                           sb.AppendLine("                        <img src=""" & imgPath & "option/srch/searchgr" & CInt(rowGrp("グループ番号")) & ".jpg"" alt=""" & _
                                         CStr(IIf(CStr(rowGrp("タイトル")) <> "", CStr(rowGrp("タイトル")), "")) & """ width=""72"" height=""72"" border=""0"">")
                        End If
                        sb.AppendLine("                    </div>")
                        sb.AppendLine("                    <h4 style=""font-weight: bold;" & "color: #" & MapField2.strLinkColor & ";" & """><u>")
                        sb.AppendLine("                        " & CStr(IIf(CStr(rowGrp("タイトル")) <> "", CStr(rowGrp("タイトル")), "&nbsp;")))
                        sb.AppendLine("                    </u></h4>")
                        sb.AppendLine("                      " & CStr(IIf(CStr(rowGrp("説明")) <> "", CStr(rowGrp("説明")), "&nbsp;")))
                        sb.AppendLine("                  </div>")
                        sb.AppendLine("                  <div id=""gr_menu" & CInt(rowGrp("グループ番号")) & """ style=""display: none;"">")

                        icnt2 = 0
                        For icnt3 = 0 To srchData.Count - 1
                           If srchData(icnt3).lngSrchGrNo = CInt(rowGrp("グループ番号")) Then
                              sb.AppendLine("                    <a href=""" & srchData(icnt3).strFileName & """ style=""text-decoration: none;"">")
                              sb.AppendLine("                      <div class=""submenu01"" id=""submenu" & icnt2 & """>")
                              If Dir(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\option/srch/" & srchData(icnt3).lngSrchNo & ".png") <> "" Then
                                 sb.AppendLine("                        <img src=""" & imgPath & "option/srch/" & srchData(icnt3).lngSrchNo & ".png"" align=""left"" width=""32"" height=""32"">")
                              End If
                              sb.AppendLine("                      " & srchData(icnt3).strPreview)
                              sb.AppendLine("                      </div>")
                              sb.AppendLine("                    </a>")
                              icnt2 = icnt2 + 1
                           End If
                        Next
                        sb.AppendLine("                  </div>")
                        sb.AppendLine("                </td>")
                        sb.AppendLine("              </tr>")

                     End If
                     ' The count goes up only after a cell is written, so the next emitted group
                     ' lands in the other column.
                     icnt1 = icnt1 + 1
                  End If
               End If
            Next

            ' An odd count leaves the last row open; an empty sgr2 cell fills it and closes the
            ' row.
            If icnt1 Mod 2 = 1 Then
               If Not String.IsNullOrEmpty(sb.ToString) Then
                  sb.AppendLine("                <td class=""" & sClazz4 & """>")
                  sb.AppendLine("                </td>")
                  sb.AppendLine("              </tr>")
               End If
            End If
            If Not String.IsNullOrEmpty(sb.ToString) Then
               ' Hidden, absolutely positioned container with id srchgr, written after the last
               ' row and before the table closes.
               sb.AppendLine("              <div id=""srchgr"" style=""display: none; position: absolute; width: 220px; max-height: 320px; overflow-x:hidden; top: 608.3636474609375px; left: 333.6363525390625px; ""></div>")
            End If
            sb.AppendLine("  </table>")
            sb.AppendLine("      </div>")
            sb.AppendLine("       <div class=""area-block-footer""><a href=""#IchiTop"">▲ページトップ</a></div>")
         End If
      Catch ex As Exception
         ' An exception is logged and not rethrown, and any partly built HTML is discarded so an
         ' empty string is returned.
         cLogger.LogWrite("システムエラー", cLogger.MessageType.Err, ex)
         sb.Length = 0
      End Try

      Return sb.ToString
   End Function

   ' 物件分類変換
   '----------------------------------------------------------------------------------------------------
   Private Function SrchBunruiConv(ByVal intBunrui As Integer, Optional ByRef UnionFlag As Boolean = False) As String
      '------------------------------------------------------------------------------------------------
      Dim strWHERE As String

      ' Treats intBunrui as a sum of flags, with 4 for 物件分類=2, 2 for 物件分類=1 and 1 for 物件分類=0,
      ' checked from the largest down and joined with OR. UnionFlag is assigned on every path:
      ' True when flag 4 or 2 is present, False otherwise.
      strWHERE = String.Empty

      If intBunrui >= 4 Then
         '物件分類 >= 4
         strWHERE = "物件分類=2"
         ' Subtracting the flag lets the later checks see only the remaining value. Values of 8 or
         ' more are not masked: 8 becomes 4, then 2, then passes the last check, selecting all
         ' three classes.
         intBunrui = intBunrui - 4
         UnionFlag = True
      End If
      If intBunrui >= 2 Then
         '物件分類 >= 2
         If strWHERE <> "" Then
            strWHERE = strWHERE & " OR 物件分類=1"
         Else
            strWHERE = "物件分類=1"
         End If
         intBunrui = intBunrui - 2
         UnionFlag = True
      End If
      If intBunrui >= 1 Then
         '物件分類 >= 1
         If strWHERE <> "" Then
            strWHERE = strWHERE & " OR 物件分類=0"
         Else
            ' Reached only when 1 is the sole flag, so a lone 物件分類=0 condition reports no union.
            ' When other flags are present, UnionFlag stays True.
            UnionFlag = False
            strWHERE = "物件分類=0"
         End If
      End If

      If String.IsNullOrEmpty(strWHERE) Then
         ' Zero or a negative value selects none of the three, so the filter matches every other
         ' 物件分類 value instead.
         strWHERE = "物件分類<>0 AND 物件分類<>1 AND 物件分類<>2"
         UnionFlag = False
      End If

      ' The parentheses keep the ORs grouped when the result is combined with other conditions.
      ' Example: 5 takes flag 4 and leaves 1, giving "(物件分類=2 OR 物件分類=0)" with UnionFlag True.
      Return "(" & strWHERE & ")"
   End Function

End Class
