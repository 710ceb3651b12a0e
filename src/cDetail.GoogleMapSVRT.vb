' Builds the HTML fragment for a detail page's map section and returns it as one string. The
' fragment holds the Google Maps v3 script tags, a walk/car choice form, the map, street-view and
' route boxes, and an inline initialize() that passes the coordinates and settings to initmap. The
' single method takes every layout and size setting from cProperty.gHp. intPosStreetView and
' intPosRoute pick one of sixteen arrangements of the boxes, and intHideStreetView switches one
' initmap argument. boolCT decides whether the output is a self-contained table or a row inside
' the caller's table, and boolKaiin adds one directory level to every relative path.
Imports System.Text

Partial Public Class cDetail
    Implements IDisposable

    ''' <summary>
    ''' Google Map V3用のスクリプトを生成（ストリートビュー右クリックタイプ）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeSsiGoogleMapV3SVRT(ByVal lat As Double, ByVal lng As Double, ByVal intMapColSpan As Integer, ByVal boolKaiin As Boolean, Optional ByVal boolCT As Boolean = False) As String

        ' Lines are appended in page order and returned once at the end. lat and lng are used only
        ' in the initmap call. intMapColSpan sets the colspan of the map cell and, plus one, the
        ' colspan of the notice cell.
        Dim ssiGMAP As New StringBuilder
        ' This prefix goes in front of both relative paths that are emitted: the page script's src
        ' and the option folder passed to initmap.
        Dim strMapPath As String
        If boolKaiin Then
            ' Member pages sit one folder deeper, so the script path becomes
            ' "../../../option/js/gmap_detail_svrt.js" instead of
            ' "../../option/js/gmap_detail_svrt.js".
            strMapPath = "../"
        Else
            strMapPath = ""
        End If

        ' 右クリックルート検索用
        Dim boolAddRoute As Boolean = False

        ' This is the indentation put in front of most emitted lines. It is ten spaces in CT mode
        ' and eight otherwise, so the nesting stays readable in the generated page.
        Dim strSpace As String

        ' Holds a JavaScript boolean literal, which is written unquoted into the initmap call.
        Dim strShowSV As String
        ' Both 2 and 3 give "true". A value of 3 still takes the Case Else layout below, so this
        ' flag and the layout branch are chosen separately.
        If cProperty.gHp.intPosStreetView = 2 Or cProperty.gHp.intPosStreetView = 3 Then
            strShowSV = "true"
        Else
            strShowSV = "false"
        End If

        ' In CT mode the fragment opens its own table, with a "maps_l" cell before the map cell
        ' and a matching "maps_r" cell after it.
        If boolCT Then
            ssiGMAP.AppendLine("        <pre>地図</pre>")
            ssiGMAP.AppendLine("        <table>")
            ssiGMAP.AppendLine("          <tr>")
            ssiGMAP.AppendLine("            <td class=""maps_l""></td>")
            ssiGMAP.AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
            strSpace = "          "

        Else

            ' Otherwise the fragment is a row for a table the caller has already opened. A title
            ' cell comes first, and the map cell takes intMapColSpan columns.
            ssiGMAP.AppendLine("        <tr>")
            ssiGMAP.AppendLine("          <td class=""shotitle"">地図</td>")
            ssiGMAP.AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
            strSpace = "        "

        End If


        ' The Maps API tag is emitted before the page's own map script, and both come before the
        ' inline script that calls initmap.
        ssiGMAP.AppendLine(strSpace & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
        ssiGMAP.AppendLine(strSpace & "    <script type=""text/javascript"" src=""" & strMapPath & "../../option/js/gmap_detail_svrt.js""></script>")
        ' Adds the visible hint about right-click route search, followed by the travel-mode form.
        ssiGMAP.AppendLine(strSpace & "    <div class=""detail_image_flat"">地図を右クリックでルート検索が可能です。")
        ssiGMAP.AppendLine(strSpace & "      <div>")
        ssiGMAP.AppendLine(strSpace & "        <form>")
        ssiGMAP.AppendLine(strSpace & "          移動方法：")
        ' The two radio inputs share only the name radio1 and have no id. Value 1 is walking and
        ' is checked by default; value 2 is by car.
        ssiGMAP.AppendLine(strSpace & "          <input type=""radio"" name=""radio1"" value=""1"" checked>徒歩")
        ssiGMAP.AppendLine(strSpace & "          <input type=""radio"" name=""radio1"" value=""2"">車")
        ssiGMAP.AppendLine(strSpace & "        </form>")
        ssiGMAP.AppendLine(strSpace & "      </div>")
        ssiGMAP.AppendLine(strSpace & "    </div>")

        ' Each of the sixteen branches emits exactly one element each with the ids map_canvas,
        ' sv_pano and route. Any new layout should keep all three. Only map_canvas gets its size
        ' from settings here. sv_pano and route start at 0px, and their configured sizes reach the
        ' page only as initmap arguments.
        Select Case cProperty.gHp.intPosStreetView

            ' Street view left. Route cases 0 and 1 stack plain block divs; cases 2 and Else use a
            ' two-row table.
            Case 0 ' StreetViewの場所 左

                Select Case cProperty.gHp.intPosRoute

                    Case 0  'RoutePanelの場所 左

                        ' The route panel is first, then the panorama, then the map, all centred
                        ' with auto margins.
                        ssiGMAP.AppendLine(strSpace & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")

                    Case 1  'RoutePanelの場所 上

                        ' The panorama and map come first and the route panel comes last, under
                        ' the map.
                        ssiGMAP.AppendLine(strSpace & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")

                    Case 2  'RoutePanelの場所 右

                        ' A zero-sized table shrinks to its contents and is centred. The map cell
                        ' spans both rows and holds the panorama above the map. In the first
                        ' column, the route cell sits under a borderless spacer.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td rowspan=""2"">")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "        </td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    ' Same grid as case 2, but the map cell comes first, so the spacer and the
                    ' route cell fall into the second column.
                    Case Else ' 2の値に関わらずRoutePanelの場所 右

                        ' Any intPosRoute value other than 0, 1 or 2 ends up here, for example -1
                        ' or 5.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td rowspan=""2"">")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "        </td>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                End Select

            ' Street view on top. This mirrors the street-view-left cases, but the map div now
            ' precedes sv_pano everywhere.
            Case 1 ' StreetViewの場所上

                Select Case cProperty.gHp.intPosRoute

                    Case 0  'RoutePanelの場所 左

                        ' The route panel is above the map, and the panorama follows below the
                        ' map.
                        ssiGMAP.AppendLine(strSpace & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")

                    Case 1  'RoutePanelの場所 上

                        ssiGMAP.AppendLine(strSpace & "    <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                        ssiGMAP.AppendLine(strSpace & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")

                    Case 2  'RoutePanelの場所 右

                        ' The route cell is in row one, column one, with its spacer under it. The
                        ' map cell spans both rows and holds the map above the panorama.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td rowspan=""2"">")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "        </td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case Else ' 2の値に関わらずRoutePanelの場所 右

                        ' The map cell spans both rows in column one. The route cell is beside it
                        ' in row one, and the spacer fills row two.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td rowspan=""2"">")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                        ssiGMAP.AppendLine(strSpace & "        </td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                End Select

            ' Street view right. Every route case here uses a table, and the panorama gets its own
            ' b_pano cell next to the map cell.
            Case 2 ' StreetViewの場所 右

                Select Case cProperty.gHp.intPosRoute

                    Case 0  'RoutePanelの場所 左

                        ' Row one is a spacer and then the route cell. Row two is the panorama and
                        ' then the map, so the route panel sits above the map column.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case 1  'RoutePanelの場所 上

                        ' Row one is the panorama and the map. Row two is a spacer and the route
                        ' cell, which puts the route panel under the map column.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case 2  'RoutePanelの場所 右

                        ' A single row holds the route, the panorama and the map, in that order.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case Else ' 2の値に関わらずRoutePanelの場所 右

                        ' A single row holds the panorama, the map and then the route.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                End Select

            ' Any other intPosStreetView value lands here, including 3. The panorama cell is still
            ' emitted, but after the map cell.
            Case Else ' StreetViewの場所 通常に関わらず 非表示

                Select Case cProperty.gHp.intPosRoute

                    Case 0  'RoutePanelの場所 左

                        ' Row one is the route cell and a spacer. Row two is the map and the
                        ' panorama, so the route panel sits above the map.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case 1  'RoutePanelの場所 上

                        ' Row one is the map and the panorama. Row two is the route cell under the
                        ' map and a spacer under the panorama.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case 2  'RoutePanelの場所 右

                        ' A single row holds the route, the map and the panorama.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                    Case Else ' 2の値に関わらずRoutePanelの場所 右

                        ' A single row holds the map, the panorama and the route, so the route
                        ' panel is rightmost.
                        ssiGMAP.AppendLine(strSpace & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                        ssiGMAP.AppendLine(strSpace & "      <tr>")
                        ssiGMAP.AppendLine(strSpace & "        <td><div id=""map_canvas"" style=""width: " & cProperty.gHp.intWidthDetailsMap & "px; height: " & cProperty.gHp.intHeightDetailsMap & "px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                        ssiGMAP.AppendLine(strSpace & "      </tr>")
                        ssiGMAP.AppendLine(strSpace & "    </table>")

                        boolAddRoute = True

                End Select

        End Select

        ' The script body is wrapped in a commented CDATA section, so the page stays valid when
        ' parsed as XHTML and also runs as plain HTML script.
        ssiGMAP.AppendLine(strSpace & "    <script type=""text/javascript"">")
        ssiGMAP.AppendLine(strSpace & "    //<![CDATA[")
        ' Only initialize() is defined here, and this fragment never calls it. The call it
        ' contains has twelve arguments in fixed order: lat, lng, zoom, street-view width and
        ' height, route width and height, a street-view boolean, the option path, the pin setting,
        ' strShowSV and the overview setting.
        ssiGMAP.AppendLine(strSpace & "      function initialize() {")

        ' A nonzero intHideStreetView gives true as the eighth argument and zero gives false; the
        ' two branches differ in nothing else. For example, a member page with zoom 16 might emit
        ' initmap(35.68, 139.76, 16, 400, 300, 300, 300, true, '../../../option/', 1, false, 0);
        If cProperty.gHp.intHideStreetView <> 0 Then
            ' lat and lng are turned into text with the invariant culture's number format, while the
            ' integer settings go in as bare numbers. The option path is the only quoted argument,
            ' and it uses the same member-page prefix as the script tags.
            ssiGMAP.AppendLine(strSpace & "        initmap(" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & cProperty.gHp.intZoomDetailsMap & ", " & cProperty.gHp.intWidthStreetView & ", " _
                               & cProperty.gHp.intHeightStreetView & ", " & cProperty.gHp.intWidthRoute & ", " & cProperty.gHp.intHeightRoute & ", true, '" & strMapPath & "../../option/', " & cProperty.gHp.intShowDetailsMapPin & ", " _
                               & strShowSV & ", " & cProperty.gHp.intAddOverView & ");")
        Else
            ' Any change to the argument list has to be made in both branches, or the two
            ' street-view modes will call initmap with different signatures.
            ssiGMAP.AppendLine(strSpace & "        initmap(" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & cProperty.gHp.intZoomDetailsMap & ", " & cProperty.gHp.intWidthStreetView & ", " _
                               & cProperty.gHp.intHeightStreetView & ", " & cProperty.gHp.intWidthRoute & ", " & cProperty.gHp.intHeightRoute & ", false, '" & strMapPath & "../../option/', " & cProperty.gHp.intShowDetailsMapPin & ", " _
                               & strShowSV & ", " & cProperty.gHp.intAddOverView & ");")
        End If

        ssiGMAP.AppendLine(strSpace & "      }")
        ' An empty GUnload function is declared, so any call to that Maps v2 unload name on the
        ' page resolves to a no-op.
        ssiGMAP.AppendLine(strSpace & "      function GUnload() { }")
        ssiGMAP.AppendLine(strSpace & "    //]]>")
        ssiGMAP.AppendLine(strSpace & "    </script>")

        ' Closes the map cell that was opened at the start, in either mode.
        ssiGMAP.AppendLine(strSpace & "  </td>")
        If boolCT Then
            ' Matches the "maps_l" cell, so the CT table row has the same number of cells on both
            ' sides of the map.
            ssiGMAP.AppendLine("            <td class=""maps_r""></td>")
        End If
        ' Closes the row that was opened at the start, in either mode.
        ssiGMAP.AppendLine(strSpace & "</tr>")

        If boolCT Then
            ' In CT mode the table is closed and the notice text follows it in a pre block,
            ' outside any table.
            ssiGMAP.AppendLine("        </table>")
            ssiGMAP.AppendLine(strSpace & "<pre>" & cProperty.gHp.strMapAttension & "</pre>")
        Else
            ssiGMAP.AppendLine(strSpace & "<tr>")
            ' The notice row spans the title cell plus the map columns. For example, intMapColSpan
            ' = 3 gives colspan="4", so the notice lines up with the full width of the row above.
            ' strMapAttension is inserted exactly as stored.
            ssiGMAP.AppendLine(strSpace & "  <td class=""notice"" colspan=""" & intMapColSpan + 1 & """>" & cProperty.gHp.strMapAttension & "</td>")
            ssiGMAP.AppendLine(strSpace & "</tr>")
        End If

        ' Returns the whole fragment, so the caller gets either one complete table or two rows for
        ' its own table, depending on boolCT.
        Return ssiGMAP.ToString

    End Function

End Class
