' Builds the HTML fragment that puts a Google Map on a detail page, in three variants: plain map,
' map with route search, and map with Street View. Each generator picks a relative path prefix and
' one of two layouts from its flags, and includes the Maps API and the matching gmap_detail_*.js
' script. It then writes an inline initialize function that passes the coordinates and the display
' settings read from gHp to initmap, and closes with the notice text gHp.strMapAttension. All
' three share the same opening and closing markup, so a layout change has to be made in each one.
' SyubetsuNoGet separately maps a one-letter symbol to a number from 0 to 4.
Imports System.Text


Partial Public Class cDetail : Implements IDisposable

#Region " クラス内 共通利用プロパティ "


#End Region

#Region " 区分コードを数値に変換 "
    ''' <summary>
    ''' 記号から区分コードを取得
    ''' </summary>
    Private Function SyubetsuNoGet(ByVal strSyubetsuSymbol As String) As Long
        ' Starting at 0 means any symbol not listed, including an empty string, gives the same
        ' result as "k". Callers cannot tell an unknown symbol from "k".
        Dim lngRtn As Long = 0

        ' Each of the five symbols maps to its own number, e.g. "z" gives 3. The match is on the
        ' exact string, so a longer string such as "zz" falls through to 0.
        Select Case strSyubetsuSymbol
            Case "k"
                lngRtn = 0
            Case "m"
                lngRtn = 1
            Case "t"
                lngRtn = 2
            Case "z"
                lngRtn = 3
            Case "i"
                lngRtn = 4
        End Select

        Return lngRtn
    End Function

#End Region

#Region " Google map "
    ''' <summary>
    ''' Google Map ソース生成
    ''' </summary>
    ''' <param name="lat">緯度</param>
    ''' <param name="lng">経度</param>
    ''' <param name="intMapColSpan">地図の項目名以外、日の丸のrowspan</param>
    ''' <param name="boolKaiin">会員サイトか否か</param>
    ''' <returns>生成結果Html</returns>
    Private Function MakeSsiGoogleMapV3(lat As Double, lng As Double, intMapColSpan As Integer, boolKaiin As Boolean, Optional boolCT As Boolean = False) As String
        ' The fragment is built line by line, and the indentation strings only affect how the
        ' generated source looks. The returned string is the complete markup for the map section,
        ' ready to be inserted into the page.
        Dim sb As New StringBuilder
        Dim strRel As String
        ' Member pages sit one directory deeper, so an extra "../" is added in front of every
        ' script path. With boolKaiin True, the include becomes
        ' "../../../option/js/gmap_detail_normal.js"; with False it is
        ' "../../option/js/gmap_detail_normal.js".
        If boolKaiin Then
            strRel = "../"
        Else
            strRel = ""
        End If

        Dim strIndent As String
        ' With boolCT the fragment is self-contained: a pre heading, then its own table with
        ' decorative maps_l and maps_r cells on either side of the map cell. Without it, the
        ' fragment starts with a bare row holding a title cell, so the caller must already have a
        ' table open around it.
        If boolCT Then
            sb.AppendLine("        <pre>地図</pre>")
            sb.AppendLine("        <table>")
            sb.AppendLine("          <tr>")
            sb.AppendLine("            <td class=""maps_l""></td>")
            sb.AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
            strIndent = "          "
        Else
            sb.AppendLine("        <tr>")
            sb.AppendLine("          <td class=""shotitle"">地図</td>")
            sb.AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
            strIndent = "        "
        End If

        ' The API script is written before the page-specific script and before any inline code.
        ' Keep this order if the page script refers to the API when it loads.
        sb.AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
        sb.AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & strRel & "../../option/js/gmap_detail_normal.js""></script>")
        sb.AppendLine(strIndent & "    <script type=""text/javascript"">")
        sb.AppendLine(strIndent & "    //<![CDATA[")
        ' Nothing in this fragment calls initialize. The hosting page or the included script has
        ' to call it once the elements below exist.
        sb.AppendLine(strIndent & "      function initialize() {")
        ' Coordinates are written with the invariant culture, so the JavaScript call gets a dot
        ' as the decimal separator whatever the thread culture is.
        ' The argument order must match initmap in gmap_detail_normal.js.
        sb.AppendLine(strIndent & "        initmap(" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & ", " & gHp.intShowDetailsMapPin & ", " & gHp.intAddOverView & ");")
        sb.AppendLine(strIndent & "      }")
        ' An empty GUnload is defined so that any call to it from the page resolves to a no-op
        ' instead of a missing function.
        sb.AppendLine(strIndent & "      function GUnload() { }")
        sb.AppendLine(strIndent & "    //]]>")
        sb.AppendLine(strIndent & "    </script>")
        ' The id map_canvas is the same in all three generators, and the size comes from the gHp
        ' width and height in pixels. Renaming the id would break the lookup by that id in the
        ' included scripts.
        sb.AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
        sb.AppendLine(strIndent & "  </td>")
        If boolCT Then
            sb.AppendLine("            <td class=""maps_r""></td>")
        End If
        ' In boolCT mode this closes the row of the table opened above. Otherwise it closes the
        ' row the caller's table received at the start.
        sb.AppendLine(strIndent & "</tr>")

        If boolCT Then
            sb.AppendLine("        </table>")
            sb.AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
        Else
            sb.AppendLine(strIndent & "<tr>")
            ' The notice spans one more column than the map cell, so it also covers the title
            ' cell. For example, intMapColSpan 3 gives colspan 4. In boolCT mode the notice goes
            ' into a pre after the table instead.
            sb.AppendLine(strIndent & "  <td class=""notice"" colspan=""" & intMapColSpan + 1 & """>" & gHp.strMapAttension & "</td>")
            sb.AppendLine(strIndent & "</tr>")
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Google Map ＆ルート検索 ソース生成
    ''' </summary>
    ''' <param name="lat">緯度</param>
    ''' <param name="lng">経度</param>
    ''' <param name="intMapColSpan">地図の項目名以外、日の丸のrowspan</param>
    ''' <param name="boolKaiin">会員サイトか否か</param>
    ''' <returns>生成結果Html</returns>
    Private Function MakeSsiGoogleMapV3RT(lat As Double, lng As Double, intMapColSpan As Integer, boolKaiin As Boolean, Optional boolCT As Boolean = False) As String
        ' This uses the same outer shell as the plain map, adding a travel-mode form and a route
        ' panel around the map. It loads gmap_detail_rt.js instead.
        Dim sb As New StringBuilder
        Dim strRel As String
        If boolKaiin Then
            strRel = "../"
        Else
            strRel = ""
        End If

        Dim strIndent As String
        If boolCT Then
            sb.AppendLine("        <pre>地図</pre>")
            sb.AppendLine("        <table>")
            sb.AppendLine("          <tr>")
            sb.AppendLine("            <td class=""maps_l""></td>")
            sb.AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
            strIndent = "          "
        Else
            sb.AppendLine("        <tr>")
            sb.AppendLine("          <td class=""shotitle"">地図</td>")
            sb.AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
            strIndent = "        "
        End If

        sb.AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
        sb.AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & strRel & "../../option/js/gmap_detail_rt.js""></script>")
        sb.AppendLine(strIndent & "    <div class=""detail_image_flat"">地図を右クリックでルート検索が可能です。")
        sb.AppendLine(strIndent & "      <div>")
        sb.AppendLine(strIndent & "        <form>")
        sb.AppendLine(strIndent & "          移動方法：")
        ' The two radio buttons share the name radio1, with value 1 for walking (checked by
        ' default) and 2 for car. The route script gets no travel mode through initmap, so these
        ' names and values are the only place it is set.
        sb.AppendLine(strIndent & "          <input type=""radio"" name=""radio1"" value=""1"" checked>徒歩")
        sb.AppendLine(strIndent & "          <input type=""radio"" name=""radio1"" value=""2"">車")
        sb.AppendLine(strIndent & "        </form>")
        sb.AppendLine(strIndent & "      </div>")
        sb.AppendLine(strIndent & "    </div>")
        ' intPosRoute sets where the route panel goes relative to the map. 0 puts it above, 1
        ' below, 2 to the left in a two-cell table, and any other value to the right. Both the
        ' route div and the side-by-side table start at 0 by 0 pixels; the route size is passed to
        ' initmap instead.
        Select Case gHp.intPosRoute
            Case 0
                sb.AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                sb.AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
            Case 1
                sb.AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                sb.AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
            Case 2
                sb.AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                sb.AppendLine(strIndent & "      <tr>")
                sb.AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                sb.AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px""></div></td>")
                sb.AppendLine(strIndent & "      </tr>")
                sb.AppendLine(strIndent & "    </table>")
            Case Else
                sb.AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                sb.AppendLine(strIndent & "      <tr>")
                sb.AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px""></div></td>")
                sb.AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                sb.AppendLine("                </tr>")
                sb.AppendLine(strIndent & "    </table>")
        End Select

        ' In this variant the inline script comes after the map and route elements, unlike the
        ' plain map, where it comes before the canvas.
        sb.AppendLine(strIndent & "    <script type=""text/javascript"">")
        sb.AppendLine(strIndent & "    //<![CDATA[")
        sb.AppendLine(strIndent & "      function initialize() {")
        ' The argument order here is latitude, longitude, zoom, route width, route height, option
        ' folder path, pin flag and overview flag. The path uses the same strRel prefix as the
        ' script include, so for a non-member page it is '../../option/'.
        sb.AppendLine(strIndent & "        initmap(" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & ", " & gHp.intWidthRoute & ", " & gHp.intHeightRoute & ", '" & strRel & "../../option/', " & gHp.intShowDetailsMapPin & ", " & gHp.intAddOverView & ");")
        sb.AppendLine(strIndent & "      }")
        sb.AppendLine(strIndent & "      function GUnload() { }")
        sb.AppendLine(strIndent & "    //]]>")
        sb.AppendLine(strIndent & "    </script>")
        sb.AppendLine(strIndent & "  </td>")
        If boolCT Then
            sb.AppendLine("            <td class=""maps_r""></td>")
        End If
        sb.AppendLine(strIndent & "</tr>")

        If boolCT Then
            sb.AppendLine("        </table>")
            sb.AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
        Else
            sb.AppendLine(strIndent & "<tr>")
            ' The closing notice row is the same as in the plain map. Its colspan of intMapColSpan
            ' + 1 again covers the title cell as well as the map cell.
            sb.AppendLine(strIndent & "  <td class=""notice"" colspan=""" & intMapColSpan + 1 & """>" & gHp.strMapAttension & "</td>")
            sb.AppendLine(strIndent & "</tr>")
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Google Map ＆ストリートビュー ソース生成
    ''' </summary>
    ''' <param name="lat">緯度</param>
    ''' <param name="lng">経度</param>
    ''' <param name="intMapColSpan">地図の項目名以外、日の丸のrowspan</param>
    ''' <param name="boolKaiin">会員サイトか否か</param>
    ''' <returns>生成結果Html</returns>
    Private Function MakeSsiGoogleMapV3SV(lat As Double, lng As Double, intMapColSpan As Integer, boolKaiin As Boolean, Optional boolCT As Boolean = False) As String
        ' This builds the same shell again, with a Street View panorama element next to the map.
        ' It loads gmap_detail_sv.js.
        Dim sb As New StringBuilder
        Dim strRel As String
        If boolKaiin Then
            strRel = "../"
        Else
            strRel = ""
        End If

        Dim strIndent As String
        Dim strSVold As String
        ' strSVold is written into the script as a JavaScript boolean literal. It is "true" only
        ' for 2 and 3. A value such as 4 still gets the side-by-side table layout from Case Else
        ' below, but with strSVold "false".
        If gHp.intPosStreetView = 2 Or gHp.intPosStreetView = 3 Then
            strSVold = "true"
        Else
            strSVold = "false"
        End If

        If boolCT Then
            sb.AppendLine("        <pre>地図</pre>")
            sb.AppendLine("        <table>")
            sb.AppendLine("          <tr>")
            sb.AppendLine("            <td class=""maps_l""></td>")
            sb.AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
            strIndent = "          "
        Else
            sb.AppendLine("        <tr>")
            sb.AppendLine("          <td class=""shotitle"">地図</td>")
            sb.AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
            strIndent = "        "
        End If

        sb.AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
        sb.AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & strRel & "../../option/js/gmap_detail_sv.js""></script>")
        ' intPosStreetView places the panorama relative to the map. 0 puts it above, 1 below, 2 to
        ' the left in a table cell b_pano, and any other value to the right. The panorama starts
        ' at 0 by 0 pixels; its size is passed to initmap.
        Select Case gHp.intPosStreetView
            Case 0
                sb.AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                sb.AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
            Case 1
                sb.AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                sb.AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
            Case 2
                sb.AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                sb.AppendLine(strIndent & "      <tr>")
                sb.AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                sb.AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                sb.AppendLine(strIndent & "      </tr>")
                sb.AppendLine(strIndent & "    </table>")
            Case Else
                sb.AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                sb.AppendLine(strIndent & "      <tr>")
                sb.AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                sb.AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                sb.AppendLine(strIndent & "      </tr>")
                sb.AppendLine(strIndent & "    </table>")
        End Select
        sb.AppendLine(strIndent & "    <script type=""text/javascript"">")
        sb.AppendLine(strIndent & "    //<![CDATA[" & vbCrLf)
        sb.AppendLine(strIndent & "      function initialize() {")
        ' Both calls differ only in the sixth argument, which is true when intHideStreetView is
        ' nonzero. The full order is latitude, longitude, zoom, Street View width, Street View
        ' height, hide flag, pin flag, strSVold and overview flag.
        If gHp.intHideStreetView <> 0 Then
            sb.AppendLine(strIndent & "        initmap(" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & ", " & gHp.intWidthStreetView & ", " & gHp.intHeightStreetView & ", true, " & gHp.intShowDetailsMapPin & ", " & strSVold & ", " & gHp.intAddOverView & ");")
        Else
            sb.AppendLine(strIndent & "        initmap(" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & ", " & gHp.intWidthStreetView & ", " & gHp.intHeightStreetView & ", false, " & gHp.intShowDetailsMapPin & ", " & strSVold & ", " & gHp.intAddOverView & ");")
        End If
        sb.AppendLine(strIndent & "      }")
        sb.AppendLine(strIndent & "      function GUnload() { }")
        sb.AppendLine(strIndent & "    //]]>")
        sb.AppendLine(strIndent & "    </script>")
        sb.AppendLine(strIndent & "  </td>")
        If boolCT Then
            sb.AppendLine("            <td class=""maps_r""></td>")
        End If
        sb.AppendLine(strIndent & "</tr>")

        ' The closing is shared with the other two generators. In boolCT mode the notice is a pre
        ' after the table; otherwise it is a full-width notice row.
        If boolCT Then
            sb.AppendLine("        </table>")
            sb.AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
        Else
            sb.AppendLine(strIndent & "<tr>")
            sb.AppendLine(strIndent & "  <td class=""notice"" colspan=""" & intMapColSpan + 1 & """>" & gHp.strMapAttension & "</td>")
            sb.AppendLine(strIndent & "</tr>")
        End If

        Return sb.ToString
    End Function

#End Region

End Class
