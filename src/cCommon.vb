' Shared helpers for generating static HTML property pages: path and text cleanup, numeric parsing
' with fallbacks, image scaling, update-time and company footers, inquiry links, map embeds,
' price-change tooltips, mobile stylesheets and a lock file. The class keeps no fields; members
' read gHp settings and shared tables such as DtEki, DtAddTag, DsPriceChange and HpColor at call
' time, and GetShintikuNo fills the shared pShintikuNo. ToiawaseForm dispatches to
' ToiawasePHPForm, ToiawaseNormal, GetMailActionTag and ToiawaseKibo, and ComfirmYachinChange
' calls GetRentReport, which formats amounts through FormatDecimalCurrency and VBVarOmit.
' MakeHpLockFile and DelHpLockFile share one lock file under AppPath.
Imports System.Text.RegularExpressions
Imports System.Text

Public Class cCommon
    ''' <summary>
    ''' パスの末尾に\を追加する
    ''' </summary>
    ''' <param name="strPathName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function VBAddBackslash(ByVal strPathName As String) As String
        ' Only the last character is tested. "C:\data" becomes "C:\data\", and "C:\data\" is
        ' returned as it is. An empty string has no last character, so it becomes "\". A string
        ' that already ends in two backslashes keeps both.
        Return strPathName & IIf(Right(strPathName, 1) <> "\", "\", "")
    End Function

    ''' <summary>
    ''' パスの末尾が\なら\を排除
    ''' </summary>
    ''' <param name="strPathName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function VBRemoveBackslash(ByVal strPathName As String) As String
        ' Exactly one trailing backslash is removed: "C:\data\" gives "C:\data", and "C:\data\\"
        ' gives "C:\data\". A path without a trailing backslash is returned unchanged.
        Dim Result As String = IIf(Right(strPathName, 1) = "\", Left(strPathName, Len(strPathName) - 1), strPathName)
        Return Result
    End Function

    ''' <summary>
    ''' パスの末尾に区切り文字を追加する
    ''' </summary>
    ''' <param name="str">対象文字列</param>
    ''' <param name="separator">区切り文字</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddBackslashEndsWith(ByVal str As String, ByVal separator As String) As String

        ' Unlike VBAddBackslash, the separator is a parameter and may be any string, such as "/"
        ' for URLs. ("a/b", "/") gives "a/b/", and ("a/b/", "/") is returned unchanged. EndsWith
        ' with a string argument uses the current culture's comparison rules.
        If (str.EndsWith(separator) = False) Then
            str += separator
        End If

        Return (str)

    End Function

    ''' <summary>
    ''' パスの末尾から区切り文字を排除
    ''' </summary>
    ''' <param name="str">対象文字列</param>
    ''' <param name="separator">区切り文字</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveBackslashEndsWith(ByVal str As String, ByVal separator As String) As String

        If (str.EndsWith(separator)) Then
            ' The cut always removes one character, whatever the separator's length, so ("a/b/",
            ' "/") gives "a/b". A string that does not end in the separator is returned unchanged.
            str = str.Substring(0, str.Length - 1)
        End If

        Return (str)

    End Function

    ''' <summary>
    ''' 半角チェック
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsHalf(ByVal str As String) As Boolean
        ' The whole string must be one or more characters from the class. The class holds ASCII
        ' letters and digits, the punctuation ranges ! to /, : to @, [ to ` and { to ~, and ¥. So
        ' "ab-12" is True. "ab 12" is False, because a space lies outside every range. "" is
        ' False, because + needs at least one character. Any non-ASCII character other than ¥
        ' makes the result False.
        Return Regex.IsMatch(str, "^[a-zA-Z0-9!-/:-@¥[-`{-~]+$")
    End Function
    ''' <summary>
    ''' 読み取り専用ファイルのチェック
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckReadOnlyFile(ByVal path As String) As Boolean
        ' Despite its name, the routine clears the read-only attribute rather than only reporting
        ' it. It returns True when the attributes could be read, and cleared if needed. It returns
        ' False when any step throws, for example for a missing file or a refused attribute
        ' change. A file that was never read-only also returns True.
        Try
            '読み取り専用属性（ReadOnly）を調べ、設定されていたら、
            '読み取り専用属性を解除（ビット反転したものとANDをとる）
            If (System.IO.File.GetAttributes(path) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                '上記のようにReadOnly(読み取り専用)として設定されていた場合、SetAttributes(...)属性を書き込む
                System.IO.File.SetAttributes(path, System.IO.File.GetAttributes(path) And (Not System.IO.FileAttributes.ReadOnly))
            End If
            Return True
        Catch Ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a single-quoted SQL or DataTable filter
    ''' literal: "it's" becomes "it''s". Every other character passes through unchanged.
    ''' </summary>
    Public Shared Function EscapeQuote(ByVal sqlString As String) As String
        sqlString = Replace(sqlString, "'", "''")
        Return sqlString
    End Function

    ''' <summary>
    ''' Drops every single quote instead of escaping it, so "it's" becomes "its". Use EscapeQuote
    ''' when the quote must survive inside a literal.
    ''' </summary>
    Public Shared Function ReplaceQuote(ByVal sqlString As String) As String
        sqlString = Replace(sqlString, "'", "")
        Return sqlString
    End Function

    ''' <summary>
    ''' Carriage returns and line feeds are removed in two separate passes. CRLF pairs, lone CRs and
    ''' lone LFs all disappear, and no space takes their place: "a", CRLF, "b" becomes "ab". With
    ''' blnTrim left at its default of True, the result is then trimmed as well.
    ''' </summary>
    Public Shared Function DeleteCrlf(ByVal strAddr As String, Optional ByVal blnTrim As Boolean = True) As String
        Dim strReplaceAddr As String = String.Empty
        Dim strResult As String = String.Empty

        strReplaceAddr = Replace(strAddr, vbCr, "")
        strReplaceAddr = Replace(strReplaceAddr, vbLf, "")

        ' Trim here is the Visual Basic string function, which removes spaces at both ends. Tabs
        ' are kept, and so are spaces between words.
        If blnTrim = True Then
            strResult = Trim(strReplaceAddr)
        Else
            strResult = strReplaceAddr
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' パラメータから文字列をチェック
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns>文字列（問題がある場合には""）</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValueIsString(ByVal obj As Object) As String
        'オブジェクトをStringにキャストして比較
        If obj.ToString.Trim <> "" Then
            ' Text that is empty or only whitespace yields "". Any other value is returned
            ' untrimmed, so "  a " stays "  a ". DBNull converts to an empty string and therefore
            ' also yields "". The argument must not be Nothing, because ToString is called on it
            ' directly.
            Return obj.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' パラメータからInteger値をチェック
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns>Integer値（問題がある場合には0）</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValueIsInteger(ByVal obj As Object, Optional ByVal isMinus As Boolean = False) As Integer
        ' Only a strictly positive whole number in Integer range is returned as parsed. With
        ' isMinus True, "12" gives 12, while "0", "-5", "1.5", "abc" and "3000000000" all give -1.
        ' With isMinus False, each of those gives 0. ToString is called on the argument, so it
        ' must not be Nothing. A DBNull value converts to "" and takes the default.
        Dim result As Integer
        'オブジェクトをStringにキャストして比較
        If Integer.TryParse(obj.ToString.Trim, result) Then
            ' A parsed value of 0 or below is treated like a parse failure. So with isMinus True
            ' this routine never returns 0, and -1 is the only negative number it can return.
            If result > 0 Then
                Return result
            End If
        End If

        If isMinus = True Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' パラメータからLong値をチェック
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns>Long値（問題がある場合には0）</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValueIsLong(ByVal obj As Object, Optional ByVal isMinus As Boolean = False) As Long
        ' Same rules as CheckValueIsInteger, over the Long range. "3000000000" now parses and is
        ' returned. Zero, negatives and non-numeric text give 0, or -1 when isMinus is True.
        Dim result As Long
        'オブジェクトをStringにキャストして比較
        If Long.TryParse(obj.ToString.Trim, result) Then
            If result > 0 Then
                Return result
            End If
        End If

        If isMinus = True Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' パラメータからSingle値をチェック
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns>Single値（問題がある場合には0）</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValueIsSingle(ByVal obj As Object, Optional ByVal isMinus As Boolean = False) As Single
        ' Single.TryParse accepts a decimal point and group separators of the current culture. So
        ' "1.5" gives 1.5, and "1,000" gives 1000 under a culture that groups with commas. As in
        ' the integer versions, 0, negatives and unparsable text give 0, or -1 when isMinus is
        ' True.
        Dim result As Single
        'オブジェクトをStringにキャストして比較
        If Single.TryParse(obj.ToString.Trim, result) Then
            If result > 0 Then
                Return result
            End If
        End If

        If isMinus = True Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' パラメータからDouble値をチェック
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns>Double値（問題がある場合には0）</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckValueIsDouble(ByVal obj As Object, Optional ByVal isMinus As Boolean = False) As Double
        ' Double counterpart of CheckValueIsSingle, with more precision. A tiny positive value
        ' such as "0.0001" is still above zero and is returned. "0" or "-0.5" falls back to 0, or
        ' to -1 when isMinus is True.
        Dim result As Double
        'オブジェクトをStringにキャストして比較
        If Double.TryParse(obj.ToString.Trim, result) Then
            If result > 0 Then
                Return result
            End If
        End If

        If isMinus = True Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' 写真の幅、高さを取得
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="lngBase"></param>
    ''' <param name="lngHeight"></param>
    ''' <param name="lngWidth"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetPicWidthHeight(ByVal strFileName As String, ByVal lngBase As Long, ByRef lngHeight As Long, ByRef lngWidth As Long, Optional ByVal blnMode As Boolean = False)
        ' Reads the image's pixel size and scales it so the chosen side equals lngBase, keeping
        ' the aspect ratio, and writes the result back through the ByRef arguments. When the name
        ' is empty or the file does not exist, both ByRef values stay exactly as the caller passed
        ' them. The image is opened inside Using, so the file is released before the method
        ' returns.
        If strFileName <> "" AndAlso System.IO.File.Exists(strFileName) Then
            ' GDI+ は区切り文字を変換しないため、この環境の区切り文字に揃えて開く
            Using img As System.Drawing.Image = System.Drawing.Image.FromFile(strFileName.Replace("\"c, System.IO.Path.DirectorySeparatorChar))
                lngWidth = img.Width
                lngHeight = img.Height

                ' The height side is chosen for portrait images (taller than wide) or whenever
                ' blnMode is True; square and landscape images otherwise take the width branch.
                ' Example with lngBase 200: an image 600 wide by 800 tall gives width 200/800*600
                ' = 150 and height 200. An image 800 wide by 600 tall gives height 200/800*600 =
                ' 150 and width 200.
                If lngHeight > lngWidth Or blnMode Then
                    If lngHeight <> 0 Then
                        ' The division is done in floating point and converted back to Long, which
                        ' rounds. Base 100 for an image 333 wide and 1000 tall gives 100/1000*333
                        ' = 33.3, stored as 33. The zero check keeps a reported height of 0 out of
                        ' the division, and the raw dimensions are then returned unscaled.
                        lngWidth = lngBase / lngHeight * lngWidth
                        lngHeight = lngBase
                    End If
                Else
                    ' Width counterpart of the branch above: with a reported width of 0, the size
                    ' is kept as read.
                    If lngWidth <> 0 Then
                        lngHeight = lngBase / lngWidth * lngHeight
                        lngWidth = lngBase
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' 沿線ごとのシンボルリンク用シンボル取得
    ''' </summary>
    ''' <param name="lngSyubetu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SyubetuSymbolGet(ByVal lngSyubetu As Long) As String
        ' Maps the codes 0 to 4 to one lowercase letter each. Any other value, negatives included,
        ' falls through the Select and returns an empty string. Callers that build a name from the
        ' result then get no letter rather than an error.
        Dim strSymbol As String
        strSymbol = ""
        Select Case lngSyubetu
            Case 0
                strSymbol = "k"
            Case 1
                strSymbol = "m"
            Case 2
                strSymbol = "t"
            Case 3
                strSymbol = "z"
            Case 4
                strSymbol = "i"
        End Select
        Return strSymbol
    End Function
    ''' <summary>
    ''' 更新時間（値書込み無し）の書込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpDateNoWrite() As String
        ' Builds the header03 update block: the current date and time, followed by an optional
        ' next-update line. gHp.intDateAD 0 selects the Japanese era calendar, and any other value
        ' selects Gregorian; the next-update line follows the shared UpDateDay value. Unlike
        ' UpDateWrite, this variant writes no container div and no anchor.
        Dim locSB As New StringBuilder()
        Dim strDayDisp As String
        Dim strTimeDisp As String
        Dim strResult As String

        ' A ja-JP culture whose calendar is replaced with JapaneseCalendar makes the gg specifier
        ' print the era name and yy the two-digit year within that era. With the default Gregorian
        ' calendar of ja-JP, the year would be printed in the Gregorian count instead.
        Dim myCalendar As New System.Globalization.CultureInfo("ja-JP", True)
        myCalendar.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        If gHp.intDateAD = 0 Then
            strDayDisp = String.Format(Now.ToString("ggyy年M月d日", myCalendar))
        Else
            ' Without a culture argument, the format uses the current thread culture and its
            ' calendar.
            strDayDisp = String.Format(Now.ToString("yyyy年M月d日"))
        End If
        ' The time is read from Now separately from the date and always uses the 24-hour HH and
        ' mm, whichever date style was chosen.
        strTimeDisp = String.Format(Now.ToString("HH時mm分"))

        With locSB
            .Length = 0
            .AppendLine("    <div id=""header03"">")
            .AppendLine("      <div id=""update"">")
            .AppendLine("        <div class=""update-time"">" & strDayDisp & " " & strTimeDisp & " 更新</div>")
            ' UpDateDay drives three cases. Empty, or Nothing (which Visual Basic compares equal
            ' to ""), writes a call to the page script koushinyotei to fill in the next date. The
            ' literal text "false" omits the next-update line entirely. Any other text is printed
            ' as the next update date.
            If UpDateDay = "" Then
                .AppendLine("        <div class=""update-next"">次回更新予定日：")
                .AppendLine("          <script language=""JavaScript"" type=""text/javascript"">koushinyotei();</script></div>")
            ElseIf UpDateDay = "false" Then
            Else
                .AppendLine("        <div class=""update-next"">次回更新予定日：" & UpDateDay & "</div>")
            End If
            .AppendLine("      </div>")
            .AppendLine("    </div>")
        End With
        strResult = locSB.ToString
        locSB = Nothing

        Return strResult
    End Function

    ''' <summary>
    ''' 絶対パスか否かの判定
    ''' </summary>
    ''' <param name="strURL"></param>
    ''' <returns>結果(True:絶対パス,False:相対パス)</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ConfirmAbsolutePath(ByVal strURL As String) As Boolean
        If strURL <> "" Then
            Dim regexObj As Object = CreateObject("VBSCript.RegExp")
            With regexObj
                .IgnoreCase = True
                .MultiLine = True
                .Global = True
                .Pattern = "https?:\/\/"
                If .Test(strURL) = True Then
                    Return True
                Else
                    Return False
                End If
            End With
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 物件No付加名の取得
    ''' </summary>
    ''' <param name="strBukkenNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBukkenNoAdd(ByVal strBukkenNo As String) As String
        ' gHp.intBukkenAddMode 0 puts gHp.strAddText before the number; any other value puts it
        ' after. With text "No." and number "123", mode 0 gives "No.123" and mode 1 gives
        ' "123No.".
        Dim strResult As String

        If gHp.intBukkenAddMode = 0 Then
            strResult = gHp.strAddText & strBukkenNo
        Else
            strResult = strBukkenNo & gHp.strAddText
        End If

        Return strResult
    End Function

    '''<summary>
    ''' 沿線単位でクリックされうるオブジェクトについて、1件でもHP表示のものがあればそれを表示させる。
    ''' </summary>
    ''' <param name="lngEnsenNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Func_TrainHpUpChk(ByVal lngEnsenNo As Long, ByVal p_intMode As Integer) As Boolean
        ' Looks at the DtEki rows for the given 沿線番号 and returns True as soon as one row has the
        ' chosen flag set. Mode 0 checks HP表示, mode 1 checks HP表示J, and any other mode never sets
        ' hit. A Nothing DtEki, or a line with no rows, returns False. The flag is converted to
        ' Boolean implicitly, so the column must hold a value that converts, such as a Boolean.
        Dim hit As Boolean = False

        If DtEki IsNot Nothing Then
            ' The line number is concatenated into the filter as a number, so it needs no quotes.
            ' DataTable.Select returns an empty array when nothing matches, and the loop then does
            ' nothing.
            Dim drs() As System.Data.DataRow = DtEki.Select("沿線番号=" & lngEnsenNo)
            For Each dr As System.Data.DataRow In drs
                If p_intMode = 0 Then
                    'HP表示１件でもあれば
                    If dr("HP表示") Then
                        hit = True
                        ' Exit For stops at the first hit, because the remaining rows cannot
                        ' change the result.
                        Exit For
                    End If
                ElseIf p_intMode = 1 Then
                    'HP表示J１件でもあれば
                    If dr("HP表示J") Then
                        hit = True
                        Exit For
                    End If
                End If
            Next
        End If
        Return hit
    End Function

    '''<summary>
    ''' 駅単位でクリックされうるオブジェクトについて、HP表示のものがあればそれを表示させる。
    ''' </summary>
    ''' <param name="lngEnsenNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Func_StationHpUpChk(ByVal lngEnsenNo As Long, ByVal lngEkiNo As Long, ByVal p_intMode As Integer) As Boolean
        ' Filters DtEki by both line number and station number and inspects only the first
        ' matching row; later rows for the same pair are ignored. Mode 0 reads HP表示 and mode 1
        ' reads HP表示J. Other modes return False, and so do a Nothing table and a pair with no
        ' rows.
        Dim hit As Boolean = False
        If DtEki IsNot Nothing Then
            Dim drs() As System.Data.DataRow = DtEki.Select("沿線番号=" & lngEnsenNo & " AND 駅番号=" & lngEkiNo)
            If drs.Count > 0 Then
                If p_intMode = 0 Then
                    If drs(0)("HP表示") Then
                        hit = True
                    End If
                ElseIf p_intMode = 1 Then
                    If drs(0)("HP表示J") Then
                        hit = True
                    End If
                End If
            End If
        End If
        Return hit
    End Function

    ''' <summary>
    ''' 面積の変換（㎡をm<sup>2</sup>へ）
    ''' </summary>
    ''' <param name="strMenseki"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ChangeMenseki(ByVal strMenseki As String) As String
        ' Replaces the first ㎡ sign with m<sup>2</sup> and keeps the text on both sides; any later
        ' ㎡ signs stay as they are. When the input has no ㎡ at all, the result is an empty string,
        ' not the original text. Plain numbers therefore do not pass through this routine
        ' unchanged.
        Dim lngRow As Integer
        Dim strReturn As String = String.Empty
        lngRow = InStr(1, strMenseki, "㎡")
        If lngRow <> 0 Then
            ' InStr is 1-based. For "10㎡ net" it returns 3, Left takes "10", and Mid starts at 4
            ' and takes Len 7 - 3 = 4 characters, " net", giving "10m<sup>2</sup> net". For
            ' "25.5㎡" the Mid length is 0, and the result is "25.5m<sup>2</sup>".
            strReturn = Left(strMenseki, lngRow - 1) & "m<sup>2</sup>" & Mid(strMenseki, lngRow + 1, Len(strMenseki) - lngRow)
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' 業者情報の置き換え
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReplaceCompanyInfo(ByVal replaceStr As String) As String
        ' Substitutes ten fixed placeholders, each written exactly as [[ %name% ]] with one space
        ' inside each bracket pair. String.Replace is exact and case-sensitive, so [[%TEL%]]
        ' without the spaces is left in the text. Every occurrence of a placeholder is replaced. A
        ' setting that is Nothing removes its placeholder, because String.Replace treats a null
        ' replacement as empty.
        Dim strResult As String = replaceStr

        strResult = strResult.Replace("[[ %会社名% ]]", gHp.strCompany)
        strResult = strResult.Replace("[[ %住所% ]]", gHp.strAddress)
        strResult = strResult.Replace("[[ %TEL% ]]", gHp.strPrTel)
        strResult = strResult.Replace("[[ %FAX% ]]", gHp.strFax)
        strResult = strResult.Replace("[[ %免許% ]]", gHp.strLicense)
        strResult = strResult.Replace("[[ %会員1% ]]", gHp.strMember1)
        strResult = strResult.Replace("[[ %会員2% ]]", gHp.strMember2)
        strResult = strResult.Replace("[[ %会員3% ]]", gHp.strMember3)
        strResult = strResult.Replace("[[ %会員4% ]]", gHp.strMember4)
        strResult = strResult.Replace("[[ %会員5% ]]", gHp.strMember5)

        Return strResult
    End Function

    ''' <summary>
    ''' 問い合わせフォーム用文字列を全角にする
    ''' </summary>
    ''' <param name="mystr"></param>
    ''' <returns>　</returns>
    ''' <remarks></remarks>
    Public Shared Function EncodeFullsizeString(ByVal mystr As String) As String
        ' Produces the percent-escaped text used in the mailto subject. Characters handled by
        ' ConvHarfKanaString are widened first. Then each character that takes a single UTF-8 byte
        ' (ASCII) is copied as is, and every other character becomes two %xx escapes of its bytes
        ' in the system ANSI code page. An empty input returns an empty string and Nothing returns
        ' Nothing, since neither reaches the loop.
        Dim strReturn As String
        strReturn = mystr

        If mystr <> "" Then
            '半角Kana文字列全角置き換え
            mystr = ConvHarfKanaString(mystr)

            'UTF-8で指定。
            Dim strChar As String        'チェック対象となる１文字
            Dim j As Integer
            Dim tempHexStr As String

            ' strReturn was first set to the input so that empty and Nothing inputs pass through
            ' unchanged; from here it is rebuilt from scratch.
            strReturn = ""
            For j = 1 To Len(mystr)
                strChar = Mid(mystr, j, 1)
                'UTF-8の場合
                If System.Text.Encoding.UTF8.GetByteCount(strChar) = 1 Then
                    strReturn = strReturn & strChar
                Else
                    ' Asc returns a double-byte character as a signed 16-bit value. A lead byte of
                    ' &H80 or more therefore gives a negative Integer, and Hex prints eight digits
                    ' such as FFFF8ABC. Characters 5-6 and 7-8 of that text are the lead and trail
                    ' bytes; they are lowercased, giving %8a%bc. The escape depends on that
                    ' eight-digit form.
                    tempHexStr = StrConv(Hex(Asc(strChar)), VbStrConv.Lowercase)
                    strReturn = strReturn & "%" & Mid(tempHexStr, 5, 2) & "%" & Mid(tempHexStr, 7, 2)
                End If

            Next j
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' 問い合わせフォーム用文字列の半角カナを全角にする
    ''' </summary>
    ''' <param name="mystr"></param>
    ''' <returns>　</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvHarfKanaString(ByVal mystr As String) As String
        ' Walks the string once and collects consecutive characters whose Asc value lies in 166 to
        ' 223 into temphf. Each run is widened with StrConv Wide when a character outside the
        ' range arrives; characters outside the range are copied unchanged in place. Asc reads
        ' single-byte codes in the system ANSI code page, so the range test depends on that code
        ' page. With X and Y in the range, "aXYb" yields "a", then "XY" widened in one call, then
        ' "b".
        Dim wrkchr As String                'チェック対象となる１文字
        Dim temp As String
        Dim temphf As String
        Dim i As Integer

        ConvHarfKanaString = String.Empty
        temphf = String.Empty
        temp = String.Empty
        i = 0

        For i = 1 To Len(mystr)
            wrkchr = Mid(mystr, i, 1)
            Select Case Asc(wrkchr)
                Case 166 To 223
                    temphf = temphf & wrkchr
                Case Else
                    If Len(temphf) > 0 Then
                        ' The run is widened by one StrConv call, and the buffer is reset before
                        ' the current character is copied, so the output keeps the original order.
                        temp = temp & StrConv(temphf, VbStrConv.Wide)
                        temphf = ""
                    End If
                    temp = temp & wrkchr
            End Select
        Next
        ' Flushes a run that reaches the end of the input. Without this step, trailing characters
        ' in the range would be missing from the result.
        If Len(temphf) > 0 Then
            temp = temp & StrConv(temphf, VbStrConv.Wide)
        End If
        ConvHarfKanaString = temp
    End Function

    '''<summary>
    ''' マスタルールに沿うように文字列末尾のスラッシュを調整
    ''' </summary>
    ''' <param name="strURL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ConfirmSlash(ByVal strURL As String) As String
        ' Appends "/" unless the text already ends with one: "dir" gives "dir/", and an empty
        ' string gives "/". Only one character is checked, so "dir//" is returned unchanged.
        If Right(strURL, 1) <> "/" Then
            Return strURL & "/"
        Else
            Return strURL
        End If
    End Function

    ''' <summary>
    ''' パラメータより文字列をフォーマット
    ''' </summary>
    ''' <param name="vValue"></param>
    ''' <param name="intCut"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FormatDecimalCurrency(ByVal vValue As Object, _
                                          Optional ByVal intCut As Integer = 4) As String

        Dim strFormat As String

        ' Val reads only the leading number, with a period as the decimal point, and stops at the
        ' first character it cannot use, including a comma. "1234.5" gives 1234.5, "1,200" gives
        ' 1, and "abc" gives 0. Whole numbers get the grouping pattern with no decimals. A value
        ' with a fraction gets up to four decimals, and the # placeholders drop trailing zeros.
        If Val(vValue) = Fix(Val(vValue)) Then
            strFormat = "###,##0"
        Else
            strFormat = "###,##0.####"
        End If

        ' The value is first truncated by VBVarOmit to intCut places. 1234.56789 with intCut 4 is
        ' cut to 1234.5678 and printed "1,234.5678"; with intCut 2 it is cut to 1234.56 and
        ' printed "1,234.56". The pattern allows four decimals at most, so with intCut above 4
        ' Format rounds the extra digits to four. Group and decimal symbols come from the current
        ' culture.
        FormatDecimalCurrency = Format(VBVarOmit(Val(vValue), intCut), strFormat)

    End Function

    ''' <summary>
    ''' パラメータから小数点表示をする（○位まで表示する）
    ''' </summary>
    ''' <param name="vValue">数値</param>
    ''' <param name="nPos">○桁表示するか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function VBVarOmit(ByVal vValue As Object, _
                                     ByVal nPos As Long) As Object
        ' Truncates a fractional number toward zero to nPos decimal places instead of rounding.
        ' 3.14159 with nPos 2 becomes Fix(314.159) / 100 = 3.14, and -1.239 becomes -123 / 100 =
        ' -1.23. Whole numbers and non-numeric values are returned as passed, keeping their
        ' original type.
        On Error Resume Next

        Dim vReturn As Object

        ' IsNumeric accepts numeric strings as well as numbers, so text such as "2.5" also takes
        ' the arithmetic path.
        If IsNumeric(vValue) Then
            If Val(vValue) = Fix(Val(vValue)) Then
                '小数部無し
                vReturn = vValue
            Else
                '小数部有り
                vReturn = Fix(CDec(vValue) * (10 ^ nPos)) / (10 ^ nPos)
            End If
        Else
            vReturn = vValue
        End If

        VBVarOmit = vReturn
        ' Under On Error Resume Next, a failing step, such as CDec on a value too large for
        ' Decimal, just skips its assignment. This check then replaces whatever was assigned with
        ' the original input. On any error the caller gets vValue back unchanged, and the error is
        ' cleared.
        If Err.Number Then
            VBVarOmit = vValue
            Err.Clear
        End If
    End Function

    ''' <summary>
    ''' Scales the leading number of the text by 0.3025 and truncates the product to two decimals
    ''' through VBVarOmit: "50" gives 15.125, cut to 15.12, and "100" gives 30.25. Text with no
    ''' leading number gives 0. The factor is a Single literal with a tiny error past the fourth
    ''' decimal; truncating to two places hides it in these cases. VBVarOmit returns an Object,
    ''' which becomes a String on return.
    ''' </summary>
    Public Shared Function ConvTuboMenseki(ByVal strMenseki As String) As String
        Return VBVarOmit(Val(strMenseki) * 0.3025F, 2)
    End Function

    ''' <summary>
    ''' 漢字表記の築日付取得
    ''' </summary>
    ''' <param name="strTikuDate">元となる築日付</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TikuDateKanjiConv(ByVal strTikuDate As String) As String
        ' Reads fixed positions of the code. Character 1 is the era letter: S and H get an era
        ' name, and any other letter gets none. Characters 2-3 are the year, character 4 is
        ' skipped, and characters 5-6 are the month. An empty input gives gHp.strTikunenNoInput
        ' when gHp.intTikunenNoInput is 1, and an empty string otherwise.
        Dim strResult As String = String.Empty

        If strTikuDate <> "" Then
            '元号
            Dim genKey As String = Left(strTikuDate, 1)
            ' Only S and H are recognised. Any other first letter adds no era name, but the year
            ' and month parts are still appended.
            If genKey = "S" Then
                strResult = "昭和"
            ElseIf genKey = "H" Then
                strResult = "平成"
            End If
            ' Format on a string returns it unchanged, so these tests compare the raw digit
            ' characters. A leading zero is dropped: year digits 05 print as 5年, and 15 prints as
            ' 15年. A code shorter than six characters makes Mid return empty pieces rather than
            ' raise an error.
            If Format(Mid(strTikuDate, 2, 1)) = "0" Then
                strResult = strResult & Format(Mid(strTikuDate, 3, 1)) & "年"
            Else
                strResult = strResult & Format(Mid(strTikuDate, 2, 2)) & "年"
            End If
            ' Month digits sit at positions 5 and 6, after the skipped fourth character: 03 prints
            ' as 3月, and 11 prints as 11月.
            If Format(Mid(strTikuDate, 5, 1)) = "0" Then
                strResult = strResult & Format(Mid(strTikuDate, 6, 1)) & "月"
            Else
                strResult = strResult & Format(Mid(strTikuDate, 5, 2)) & "月"
            End If
        Else
            If gHp.intTikunenNoInput = 1 Then
                strResult = gHp.strTikunenNoInput
            End If
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' 更新時間の書込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function UpDateWrite(Optional ByVal blnGoogleMap As Boolean = False) As String
        ' Builds the update-time block in one of two shapes. The default shape is a div block that
        ' opens the page container and header. When blnGoogleMap is True, it is a single table
        ' cell with spans, to sit inside a table row. gHp.intDateAD 0 selects the Japanese era
        ' calendar, as in UpDateNoWrite.
        Dim strHTML As String = String.Empty
        Dim strDaytime As String = String.Empty

        Dim myCalendar As New System.Globalization.CultureInfo("ja-JP", True)
        myCalendar.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        If gHp.intDateAD = 0 Then
            ' Date and time come from one format string, so both are taken from the same clock
            ' reading. UpDateNoWrite instead reads Now once for the date and again for the time.
            strDaytime = String.Format(DateTime.Now.ToString("ggyy年M月d日 HH時mm分", myCalendar))
        Else
            strDaytime = String.Format(DateTime.Now.ToString("yyyy年M月d日 HH時mm分"))
        End If


        If Not blnGoogleMap Then
            ' This branch opens three divs (container, header and update) and closes two, so the
            ' container div stays open for the page that includes the fragment. The IchiTop anchor
            ' is placed just before the update time.
            strHTML = "<div id=""container"">"
            strHTML &= vbCrLf & "  <div id=""header"">"
            strHTML &= vbCrLf & "    <div id=""update"">"
            strHTML &= vbCrLf & "      <a name=""IchiTop"" id=""IchiTop""></a><div class=""update-time"">" & strDaytime & " 更新</div>"
            ' Same three UpDateDay cases as UpDateNoWrite: empty runs koushinyotei in the page,
            ' "false" omits the line, and other text is shown literally.
            If UpDateDay = "" Then
                strHTML &= vbCrLf & "      <div class=""update-next"">次回更新予定日："
                strHTML &= vbCrLf & "        <script language=""JavaScript"" type=""text/javascript"">koushinyotei();</script></div>"
            ElseIf UpDateDay = "false" Then
            Else
                strHTML &= vbCrLf & "      <div class=""update-next"">次回更新予定日：" & UpDateDay & "</div>"
            End If
            strHTML &= vbCrLf & "      </div>"
            strHTML &= vbCrLf & "    </div>"
        Else
            ' In this branch each line ends with CrLf instead of starting with one. The fragment
            ' is only a td element, so the caller supplies the surrounding tr and table.
            strHTML &= "        <td class=""update-block"">" & vbCrLf
            strHTML &= "          <span class=""update-time"">" & strDaytime & " 更新</span><br />" & vbCrLf

            If UpDateDay = "" Then
                strHTML &= "          <span class=""update-next"">次回更新予定日：" & vbCrLf
                strHTML &= "          <script language=""JavaScript"" type=""text/javascript"">koushinyotei();</script></span>" & vbCrLf
            ElseIf UpDateDay = "false" Then
            Else
                strHTML &= "          <span class=""update-next"">次回更新予定日：" & UpDateDay & "</span>" & vbCrLf
            End If
            strHTML &= "        </td>" & vbCrLf
        End If
        Return strHTML
    End Function

    ''' <summary>
    ''' 業者情報に追加するタグの設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddTagMobile(ByVal intScreen As Integer, _
                                        Optional ByVal intPosition As Integer = 0, _
                                        Optional ByVal lngBukkenNo As Long = 0) As String

        ' Returns the 追加テキスト of the first DtAddTag row for the screen and position with モード 1,
        ' after cFixedKey.ReplaceKey has processed it with the property number. An empty string
        ' comes back when gHp.intMobileAddTag is 0, when DtAddTag is Nothing or when no row
        ' matches.
        If gHp.intMobileAddTag = 0 Then
            Return String.Empty
        End If

        If DtAddTag Is Nothing Then
            Return String.Empty
        End If

        Dim resultStr As String = String.Empty
        Dim drs() As System.Data.DataRow
        Dim fixedKey As cFixedKey
        Dim str As String

        ' The filter values are integers concatenated as text, so any integer argument keeps the
        ' filter valid. Only drs(0) is used; further rows for the same screen and position are
        ' ignored.
        drs = DtAddTag.Select("画面タイプ=" & intScreen & " AND 配置位置=" & intPosition & " AND モード=1")
        If drs.Count > 0 Then
            fixedKey = New cFixedKey(False, False)
            Try
                str = drs(0).Item("追加テキスト").ToString
                ' The property number is passed as text even when it is 0, giving "0". AddTag
                ' passes an empty string for 0 instead.
                resultStr = fixedKey.ReplaceKey(str, False, lngBukkenNo.ToString())
            Finally
                ' Dispose runs in Finally, so the cFixedKey instance is released even if reading
                ' the row or replacing keys throws. The exception itself still propagates.
                fixedKey.Dispose()
            End Try
        End If

        Return resultStr
    End Function
    ''' <summary>
    ''' 業者情報に追加するタグの設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddTag(ByVal intScreen As Integer, _
                                   ByVal intType As Integer, _
                                   ByVal intkaiin As Integer, _
                                   Optional ByVal intPosition As Integer = 0, _
                                   Optional ByVal lngBukkenNo As Long = 0 _
                                   ) As String

        ' Desktop counterpart of AddTagMobile. It filters DtAddTag by screen, member type,
        ' property type and position with モード 0, takes the first row's 追加テキスト and passes it to
        ' cFixedKey.ReplaceKey. Unlike the mobile version, it does not consult
        ' gHp.intMobileAddTag.
        Dim resultStr As String = String.Empty
        Dim drs() As System.Data.DataRow
        Dim fixedKey As cFixedKey

        If DtAddTag Is Nothing Then
            Return resultStr
        End If

        ' Rows with モード 0 serve this method, and rows with モード 1 serve AddTagMobile, so one table
        ' holds both sets.
        drs = DtAddTag.Select("画面タイプ=" & intScreen & _
                                " AND 会員タイプ=" & intkaiin & _
                                " AND 物件タイプ=" & intType & _
                                " AND 配置位置=" & intPosition & " AND モード=0")
        If drs.Count > 0 Then
            ' The first constructor argument is True exactly when intkaiin is nonzero. IIf returns
            ' an Object, which is converted to Boolean for the call.
            fixedKey = New cFixedKey(IIf(intkaiin = 0, False, True), False)
            Dim bukkenNoWk As String = String.Empty
            ' A property number of 0 is passed as an empty string rather than "0". Any other
            ' number is converted to its decimal text.
            If lngBukkenNo <> 0 Then
                bukkenNoWk = lngBukkenNo
            End If
            ' CStr needs the 追加テキスト value to be non-null, because CStr cannot convert DBNull.
            resultStr = fixedKey.ReplaceKey(CStr(drs(0).Item("追加テキスト")), False, bukkenNoWk)
        End If
        Return resultStr
    End Function

    ''' <summary>
    ''' 配列が何次元配列かを返す
    ''' </summary>
    ''' <param name="psa">調べたい配列</param>
    ''' <returns>何次元配列かを返す。psaが空の場合、0を返す</returns>
    ''' <remarks></remarks>
    Public Shared Function SafeArrayGetDim(ByVal psa As Object) As Integer
        ' Despite the summary, the value returned is the late-bound Length of the argument, or its
        ' Count when Length cannot be resolved. For an array, that is the total number of
        ' elements: a 2 by 3 array gives 6, not 2. Nothing, or an object with neither member,
        ' gives 0, because every exception is caught.
        Dim Result As Integer = 0
        Try
            If Not psa Is Nothing Then
                Try
                    ' Late binding resolves the lower-case name at run time, because Visual Basic
                    ' member lookup ignores case.
                    Result = psa.length
                Catch ex1 As Exception
                    Result = psa.count
                End Try
            End If
        Catch ex As Exception
        End Try

        Return Result
    End Function

    '''<summary>
    '''　国土交通省基準に準ずる賃料変更表記を取得する
    ''' </summary>
    ''' <param name="lngOption">オプション設定</param>
    ''' <param name="blnStationMode">店舗モード</param>
    ''' <param name="intkaiin">会員フラグ</param>
    ''' <returns>賃料変更</returns>
    ''' <remarks></remarks>
    Public Shared Function ComfirmYachinChange(ByVal lngBukkenNo As Long, ByVal lngOption As Long, ByVal blnStationMode As Boolean, ByVal intkaiin As Integer, Optional blnTouMode As Boolean = False) As String
        ' Returns an img tag for the price-change icon when the property has at least one
        ' price-change row within the last gHp.intPayChangeDates days, and an empty string
        ' otherwise. The icon's mouse handlers show the report that GetRentReport builds in
        ' report-only mode. The relative image path depends on member status, the option setting,
        ' station mode and blnTouMode.
        Dim adding As String = String.Empty
        Dim cultureEN As New System.Globalization.CultureInfo("en-US", True)
        ' A fresh en-US culture with an explicit Gregorian calendar is built on each call, only to
        ' format the cutoff date.
        cultureEN.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()
        Dim strReportHTML As String = String.Empty
        Dim strPayChangehtmId As String = String.Empty
        Dim strKaiinPayChangehtmId As String = String.Empty
        Dim lngTemp As Long
        ' Price-change rows are split into tables by thousands of property number. 12345 - 12345
        ' Mod 1000 = 12000, so the lookup uses the table named PriceTable12000. That table must
        ' exist in DsPriceChange, because the Tables result is used without a check.
        lngTemp = lngBukkenNo - lngBukkenNo Mod 1000

        Dim drs() As System.Data.DataRow
        ' The cutoff is today minus (gHp.intPayChangeDates - 1) days. A setting of 1 keeps today's
        ' rows only, and 7 keeps the last seven calendar days including today. The date is written
        ' with the en-US Gregorian culture, so the literal has the yyyy/MM/dd form whatever the
        ' machine's calendar settings are.
        drs = DsPriceChange.Tables("PriceTable" & lngTemp).Select("物件No=" & lngBukkenNo & " AND 日付>='" & Now.AddDays((gHp.intPayChangeDates - 1) * -1).ToString("yyyy/MM/dd", cultureEN) & "'", "日付 DESC")

        'リンク変更
        If drs.Count > 0 Then
            ' strPayChangehtmId serves station pages: "../" for members and empty otherwise.
            ' blnTouMode may override it further down.
            If intkaiin = 1 Then
                strPayChangehtmId = "../"
            End If
            ' Non-station pages get this extra "../" for option 2, for members, and for option 1
            ' with a non-member. A non-member (intkaiin 0) with an option other than 1 or 2 goes
            ' without it.
            If lngOption = 2 Or intkaiin = 1 Or (lngOption = 1 And intkaiin = 0) Then
                strKaiinPayChangehtmId = "../"
            End If

            ' Called with blnGetReportOnly True, GetRentReport returns the bare report HTML for
            ' the same date window, and that HTML becomes the opentext argument. An empty report
            ' drops the mouse handlers, but the icon is still written.
            strReportHTML = GetRentReport(lngBukkenNo, lngOption, blnStationMode, intkaiin, True)

            ' blnTouMode replaces the station-page prefix with "../../". Non-station pages are
            ' unaffected, because their prefix is built from strKaiinPayChangehtmId alone.
            If blnTouMode Then
                strPayChangehtmId = "../../"
            End If

            ' A non-station member page gets "../../../option/pay-change" plus
            ' gHp.strPayChangeExt. A station page for a member without blnTouMode gets
            ' "../option/pay-change", and a station page for a non-member gets
            ' "option/pay-change". The report text sits inside a single-quoted JavaScript
            ' argument.
            adding = "<img src=""" & CStr(IIf(blnStationMode = False, "../../" & strKaiinPayChangehtmId, strPayChangehtmId)) & "option/pay-change" & gHp.strPayChangeExt & """ " & CStr(IIf(strReportHTML <> "", "onmouseover=""opentext('" & strReportHTML & "')"" onmousedown=""opentext('" & strReportHTML & "')"" onmouseout=""opentext('')""", "")) & " />"
            ' A line break follows the icon only on station pages with gHp.intPayAppearBr set to
            ' 1.
            If gHp.intPayAppearBr = 1 And blnStationMode Then
                adding = adding & "<br>"
            End If

        End If

        Return adding
    End Function


    ''' <summary>
    ''' レポート用賃料変更一覧HTMLの取得
    ''' </summary>
    ''' <param name="lngBukkenNo">対象物件</param>
    ''' <param name="lngOption">オプション設定</param>
    ''' <param name="blnStationMode">店舗モード</param>
    ''' <param name="intkaiin">会員フラグ</param>
    ''' <returns>HTML値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetRentReport(ByVal lngBukkenNo As Long, ByVal lngOption As Long, ByVal blnStationMode As Boolean, ByVal intkaiin As Integer, Optional blnGetReportOnly As Boolean = False) As String
        ' Lists the property's recent price changes as one div per row. With blnGetReportOnly
        ' True, the window is gHp.intPayChangeDates days and the list itself is returned.
        ' Otherwise the window is gHp.intPayChangeListing days, and the list is embedded in an img
        ' tag that swaps rent.gif and rent2.gif on hover. When no rows match, both modes return an
        ' empty string.
        Dim adding As String = String.Empty
        Dim cultureEN As New System.Globalization.CultureInfo("en-US", True)
        cultureEN.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()
        Dim strReportHTML As String = String.Empty
        Dim strPayChangehtmId As String = String.Empty
        Dim strKaiinPayChangehtmId As String = String.Empty
        Dim lngTemp As Long
        ' Same thousand-block table lookup as ComfirmYachinChange: property 4321 reads
        ' PriceTable4000.
        lngTemp = lngBukkenNo - lngBukkenNo Mod 1000

        Dim drs() As System.Data.DataRow

        Dim sqlstr As String
        If blnGetReportOnly Then
            sqlstr = "物件No=" & lngBukkenNo & " AND 日付>='" & Now.AddDays((gHp.intPayChangeDates - 1) * -1).ToString("yyyy/MM/dd", cultureEN) & "'"
        Else
            sqlstr = "物件No=" & lngBukkenNo & " AND 日付>='" & Now.AddDays((gHp.intPayChangeListing - 1) * -1).ToString("yyyy/MM/dd", cultureEN) & "'"
        End If
        ' Rows come back sorted by 日付 in descending order, so the newest change is listed first.
        drs = DsPriceChange.Tables("PriceTable" & lngTemp).Select(sqlstr, "日付 DESC")

        'リンク変更
        If drs.Count > 0 Then
            If lngOption = 2 Or intkaiin = 1 Or (lngOption = 1 And intkaiin = 0) Then
                strKaiinPayChangehtmId = "../"
            End If

            For Each drw As System.Data.DataRow In drs
                ' gHp.intPayAppear 0 lists only rows with a nonblank comment, as date plus
                ' comment. Any other value lists every row as date, old amount and unit, an arrow,
                ' new amount and unit, then the comment if there is one. FormatDecimalCurrency
                ' adds grouping, so amounts "80000" and "75000" with unit U print "80,000U →
                ' 75,000U" after the date.
                If gHp.intPayAppear = 0 Then
                    strReportHTML = strReportHTML & CStr(IIf(CStr(drw("コメント")) & "" <> "", "<div>" & CStr(drw("日付")) & "&nbsp;『" & CStr(drw("コメント")) & "』</div>", ""))
                Else
                    strReportHTML = strReportHTML & "<div>" & CStr(drw("日付")) & "&nbsp;" & FormatDecimalCurrency(CStr(drw("金額変更前")), 4) & CStr(drw("単位")) & "&nbsp;→&nbsp;" & FormatDecimalCurrency(CStr(drw("金額")), 4) & CStr(drw("単位")) & CStr(IIf(CStr(drw("コメント")) & "" <> "", "&nbsp;『" & CStr(drw("コメント")) & "』", "")) & "</div>"
                End If
            Next
            '変更の場合
            If blnGetReportOnly = False Then
                If intkaiin = 1 Then
                    strPayChangehtmId = "../"
                End If
                ' Non-station pages use "../../" plus "../" under the same option and member rule
                ' as ComfirmYachinChange. Station pages use "../" for members and nothing
                ' otherwise. The same prefix is used for both hover images.
                strPayChangehtmId = CStr(IIf(blnStationMode = False, "../../" & strKaiinPayChangehtmId, strPayChangehtmId))
                adding = "<img src=""" & strPayChangehtmId & "option/rent.gif"" onmouseover=""opentext('" & strReportHTML & "'); this.src='" & strPayChangehtmId & "option/rent2.gif'"" onmousedown=""opentext('" & strReportHTML & "')"" onmouseout=""opentext(''); this.src='" & strPayChangehtmId & "option/rent.gif'"" />"
            Else
                ' Report-only mode returns the concatenated divs without any wrapper, ready to be
                ' passed to opentext.
                adding = strReportHTML
            End If
        End If

        Return adding
    End Function

    ''' <summary>
    ''' Mobile variant of the report. It always uses the gHp.intPayChangeListing window, separates
    ''' entries with br tags instead of divs, and ends a nonempty result with two more line breaks.
    ''' In the amount style, the first entry starts with one br and later ones with two, so a blank
    ''' line separates entries.
    ''' </summary>
    Public Shared Function GetRentReportMobile(ByVal lngBukkenNo As Long) As String
        Dim adding As String = String.Empty
        Dim cultureEN As New System.Globalization.CultureInfo("en-US", True)
        cultureEN.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()
        Dim strReportHTML As String = String.Empty

        Dim drs() As System.Data.DataRow
        Dim lngTemp As Long
        ' Same thousand-block table lookup as the desktop report, so the table for the block must
        ' exist.
        lngTemp = lngBukkenNo - lngBukkenNo Mod 1000

        Dim sqlstr As String = "物件No=" & lngBukkenNo & " AND 日付>='" & Now.AddDays((gHp.intPayChangeListing - 1) * -1).ToString("yyyy/MM/dd", cultureEN) & "'"
        drs = DsPriceChange.Tables("PriceTable" & lngTemp).Select(sqlstr, "日付 desc")
        If drs.Count > 0 Then
            For Each drw As System.Data.DataRow In drs
                If gHp.intPayAppear = 0 Then
                    ' In comment-only mode, a row without a comment adds nothing. The closing
                    ' breaks are still appended when any row matched, so the result can be just
                    ' <br><br>.
                    strReportHTML = strReportHTML & CStr(IIf(CStr(drw("コメント")) & "" <> "", "<br>" & CStr(drw("日付")) & "&nbsp;『" & CStr(drw("コメント")) & "』", ""))
                Else
                    ' In the amount style, date, amounts and comment each start on their own line,
                    ' and the amounts use a whole-number grouping pattern.
                    strReportHTML = strReportHTML & CStr(IIf(strReportHTML = "", "<br>", "<br><br>")) & CStr(drw("日付")) & "<br>" & Format(CStr(drw("金額変更前")) & "", "###,##0") & CStr(drw("単位")) & "&nbsp;→&nbsp;" & Format(CStr(drw("金額")) & "", "###,##0") & CStr(drw("単位")) & CStr(IIf(CStr(drw("コメント")) & "" <> "", "<br>" & "『" & CStr(drw("コメント")) & "』", ""))
                End If
            Next
            strReportHTML = strReportHTML & "<br><br>"
        End If

        Return strReportHTML
    End Function

    ''' <summary>
    ''' 新築特選No取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub GetShintikuNo()
        ' Rebuilds the shared pShintikuNo pair from DtTokusen. Each row whose 特選名称 contains 新築
        ' adds its 特選No to slot 0 or slot 1, chosen by 切替フラグ, comma-separated. Rows (No 3, flag
        ' 0), (No 7, flag 1) and (No 9, flag 0) give {"3,9", "7"}, in the order Select returns
        ' them. A Nothing DtTokusen leaves both slots empty.
        Dim drs() As System.Data.DataRow
        Dim part As System.Data.DataRow
        ' The array is replaced before the table is read, so each call starts from empty slots
        ' instead of adding to the previous result.
        pShintikuNo = New String() {String.Empty, String.Empty}
        pShintikuNo(0) = String.Empty
        pShintikuNo(1) = String.Empty
        If DtTokusen IsNot Nothing Then
            ' In a DataTable filter, * inside LIKE is a wildcard, so the pattern matches the text
            ' anywhere in the name.
            drs = DtTokusen.Select("特選名称 Like '*新築*'")
            For Each part In drs
                ' The bound check against the two-slot array skips rows whose 切替フラグ is 2 or more;
                ' Count here is the array's element count, 2.
                If CType(part("切替フラグ"), Integer) < pShintikuNo.Count Then
                    ' A comma is added only when the slot already holds something, so a slot never
                    ' starts with a separator.
                    pShintikuNo(CType(part("切替フラグ"), Integer)) = pShintikuNo(CType(part("切替フラグ"), Integer)) & CStr(IIf(pShintikuNo(CType(part("切替フラグ"), Integer)) = "", "", ",")) & CStr(part.Item("特選No"))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 画像作成確認
    ''' </summary>
    ''' <param name="enmPicMake">画像作成モード</param>
    ''' <param name="enmConfirmMode">確認対象モード</param>
    ''' <returns>確認結果(True:対象モード含む,False:対象モード含まず)</returns>
    ''' <remarks></remarks>
    Public Shared Function ConfirmPicMake(ByVal enmPicMake As cDefine.PIC_LIST_TYPE, ByVal enmConfirmMode As cDefine.PIC_LIST_TYPE) As Boolean
        ' Answers whether the picture-creation mode enmPicMake includes the part named by
        ' enmConfirmMode. For MODE_LAYOUT, MODE_PICTURE and MODE_MAP, each branch lists eight
        ' values, and a combined mode appears in every list it belongs to: MODE_MAP_LAYOUT_PICTURE
        ' returns True for all three. A new combined value must be added to each matching list, or
        ' the method reports it as not containing that part.
        Dim result As Boolean = False

        If enmConfirmMode = cDefine.PIC_LIST_TYPE.MODE_LAYOUT Then
            If enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_LAYOUT Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_LAYOUT_PICTURE Then
                result = True
            End If
        ElseIf enmConfirmMode = cDefine.PIC_LIST_TYPE.MODE_PICTURE Then
            If enmPicMake = cDefine.PIC_LIST_TYPE.MODE_PICTURE Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_PICTURE_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_PICTURE_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_LAYOUT_PICTURE Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_PICTURE Then
                result = True
            End If
        ElseIf enmConfirmMode = cDefine.PIC_LIST_TYPE.MODE_MAP Then
            If enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_LAYOUT Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_PICTURE Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_MAP_LAYOUT_PICTURE Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_PICTURE_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_PICTURE_MAP_LOCAL Or _
                enmPicMake = cDefine.PIC_LIST_TYPE.MODE_LAYOUT_MAP_LOCAL Then
                result = True
            End If
        ElseIf enmPicMake >= cDefine.PIC_LIST_TYPE.MODE_MAP_LAYOUT_PICTURE_LOCAL Then
            result = True
        End If

        Return result
    End Function

    '''<summary>
    ''' 詳細ページのリンク先格納フォルダの設定
    ''' </summary>
    ''' <param name="blnKaiinflg">会員(True:会員 False:非会員)</param>
    ''' <param name="intHpUpIndex">物件番号付加場所</param>
    ''' <param name="intGazouflg">詳細ページ格納先</param>
    ''' <returns>リンク先格納フォルダ文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDescriptionlink(ByVal blnKaiinflg As Boolean, ByVal intHpUpIndex As Integer, ByVal intGazouflg As Integer) As String
        ' Returns the folder prefix for detail-page links. For non-members, index 0 or 1 gives
        ' "syousai/" and index 2 gives "../kaiin/syousai/". For members, index 0 or 1 gives
        ' "syousai/" when intGazouflg is 1 and "../syousai/" otherwise, and index 2 gives
        ' "syousai/". Any other index gives an empty string in both cases.
        Dim strDescriptionlink As String = String.Empty
        If blnKaiinflg = False Then
            '非会員
            Select Case intHpUpIndex
                Case 0, 1
                    strDescriptionlink = "syousai/"
                Case 2
                    strDescriptionlink = "../kaiin/syousai/"
            End Select
        Else
            '会員
            Select Case intHpUpIndex
                Case 0, 1
                    ' IIf returns an Object, and the concatenation turns it into text.
                    strDescriptionlink = IIf(intGazouflg = 1, "", "../") & "syousai" & "/"
                Case 2
                    strDescriptionlink = "syousai/"
            End Select
        End If
        Return strDescriptionlink
    End Function

    ''' <summary>
    ''' 詳細ページ格納フォルダ名の取得
    ''' </summary>
    ''' <param name="BukkenNo">物件番号</param>
    ''' <returns>フォルダ名</returns>
    ''' <remarks></remarks>
    Public Shared Function DetailPageFolder(ByVal BukkenNo As Long) As String
        ' Integer division by 5000 puts detail pages in folders of 5000 property numbers: 4999
        ' gives "0", 5000 gives "1", and 12345 gives "2".
        Dim strFolder As String = CStr(BukkenNo \ 5000)
        Return strFolder
    End Function

    ''' <summary>
    ''' URLエンコード処理
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function URLEncode(ByVal str As String) As String
        ' Uri.EscapeUriString percent-encodes spaces and non-ASCII characters, using their UTF-8
        ' bytes, but leaves URI delimiters such as /, ? and & as they are. "a b/c" becomes
        ' "a%20b/c", and an & inside a query value stays unescaped.
        Return System.Uri.EscapeUriString(str)
    End Function

    ''' <summary>
    ''' 会社情報の作成
    ''' </summary>
    ''' <param name="Flag"></param>
    ''' <param name="MakeMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeCompanyInfo(ByVal Flag As Boolean, Optional ByVal MakeMode As Boolean = False) As String
        ' Builds the company-information footer from gHp settings in one of three layouts.
        ' MakeMode False with Flag True gives a two-column table of class company-table. Flag
        ' False gives the same rows with class company-station-table. MakeMode True gives a
        ' single-cell table of class company-syousai-table with text labels. gHp.intCompanyOn 2
        ' hides the licence and member lines in every layout.
        Dim strOut As String = String.Empty
        Dim strMember As String = String.Empty
        Dim str As String = String.Empty
        Dim strReturn As String = String.Empty

        ' Joins the five member fields with <br /> and skips empty ones, so a separator never
        ' leads or doubles: members "", "A", "B", "", "" give "A<br />B". A field holding only
        ' spaces is not empty here and is kept.
        If gHp.strMember1 <> "" Then
            strMember = gHp.strMember1
        End If
        If gHp.strMember2 <> "" Then
            strMember = strMember & CStr(IIf(strMember = "", "", "<br />")) & gHp.strMember2
        End If
        If gHp.strMember3 <> "" Then
            strMember = strMember & CStr(IIf(strMember = "", "", "<br />")) & gHp.strMember3
        End If
        If gHp.strMember4 <> "" Then
            strMember = strMember & CStr(IIf(strMember = "", "", "<br />")) & gHp.strMember4
        End If
        If gHp.strMember5 <> "" Then
            strMember = strMember & CStr(IIf(strMember = "", "", "<br />")) & gHp.strMember5
        End If

        ' MakeMode is tested first, so when it is True the value of Flag has no effect.
        If MakeMode = False Then
            If Flag = True Then
                '会社情報 改行なし
                strOut = "    <div id=""footer"">"
                strOut = strOut & vbCrLf & "    <table cellpadding=""5"" cellspacing=""0"" class=""company-table"" summary=""会社情報"">"
                strOut = strOut & vbCrLf & "      <tbody>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom1"" colspan=""2"">会社情報</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">会社名</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strCompany & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                ' A licence or member row is written only when its text holds more than spaces.
                ' The company name, address, telephone and fax rows are always written, even when
                ' empty.
                If gHp.intCompanyOn <> 2 Then
                    If String.IsNullOrEmpty(Trim(gHp.strLicense)) = False Then
                        strOut = strOut & vbCrLf & "        <tr>"
                        strOut = strOut & vbCrLf & "          <td class=""icom2"">免許番号</td>"
                        strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strLicense & "</td>"
                        strOut = strOut & vbCrLf & "        </tr>"
                    End If
                    If String.IsNullOrEmpty(Trim(strMember)) = False Then
                        strOut = strOut & vbCrLf & "        <tr>"
                        strOut = strOut & vbCrLf & "          <td class=""icom2"">会員</td>"
                        strOut = strOut & vbCrLf & "          <td class=""icom3"">" & strMember & "</td>"
                        strOut = strOut & vbCrLf & "        </tr>"
                    End If
                End If
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">住所</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strAddress & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">電話番号</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strPrTel & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">FAX番号</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strFax & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "      </tbody>"
                strOut = strOut & vbCrLf & "    </table>"
                strOut = strOut & vbCrLf & "   </div>"
            Else
                '店舗詳細ページ用会社情報
                strOut = "    <div id=""footer"">"
                ' Apart from the table class and the closing indentation, this branch writes the
                ' same rows as the Flag True branch.
                strOut = strOut & vbCrLf & "    <table cellpadding=""5"" cellspacing=""0"" class=""company-station-table"" summary=""会社情報"">"
                strOut = strOut & vbCrLf & "      <tbody>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom1"" colspan=""2"">会社情報</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">会社名</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strCompany & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                If gHp.intCompanyOn <> 2 Then
                    If Trim(gHp.strLicense) <> "" Then
                        strOut = strOut & vbCrLf & "        <tr>"
                        strOut = strOut & vbCrLf & "          <td class=""icom2"">免許番号</td>"
                        strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strLicense & "</td>"
                        strOut = strOut & vbCrLf & "        </tr>"
                    End If
                    If Trim(strMember) <> "" Then
                        strOut = strOut & vbCrLf & "        <tr>"
                        strOut = strOut & vbCrLf & "          <td class=""icom2"">会員</td>"
                        strOut = strOut & vbCrLf & "          <td class=""icom3"">" & strMember & "</td>"
                        strOut = strOut & vbCrLf & "        </tr>"
                    End If
                End If
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">住所</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strAddress & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">電話番号</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strPrTel & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "        <tr>"
                strOut = strOut & vbCrLf & "          <td class=""icom2"">FAX番号</td>"
                strOut = strOut & vbCrLf & "          <td class=""icom3"">" & gHp.strFax & "</td>"
                strOut = strOut & vbCrLf & "        </tr>"
                strOut = strOut & vbCrLf & "      </tbody>"
                strOut = strOut & vbCrLf & "    </table>"
                strOut = strOut & vbCrLf & "    </div>"

                ' This branch returns early with the same string that the common end of the method
                ' would return.
                strReturn = strOut

                Return strReturn
            End If
        Else
            ' The single-cell layout puts every item in the second cell, separated by <br />, with
            ' labels written into the text instead of separate cells.
            strOut = "  <div id=""footer"">"
            strOut = strOut & vbCrLf & "    <table cellpadding=""5"" cellspacing=""0"" class=""company-syousai-table"" summary=""会社情報"">"
            strOut = strOut & vbCrLf & "    <tbody>"
            strOut = strOut & vbCrLf & "      <tr>"
            strOut = strOut & vbCrLf & "        <td class=""icom1"">会社情報</td>"
            strOut = strOut & vbCrLf & "        <td class=""icom2"">" & gHp.strCompany & "<br />"

            If gHp.intCompanyOn <> 2 Then
                If Trim(gHp.strLicense) <> "" Then
                    strOut = strOut & vbCrLf & "        免許番号：" & gHp.strLicense & "<br />"
                End If

                ' Member labels count only the filled fields, so the numbers stay consecutive.
                ' With members 1 and 3 set and 2 blank, member 1 is labelled 会員1： and member 3 is
                ' labelled 会員2：. Here a field of only spaces counts as blank, unlike in the joined
                ' list built above. The variable str carries the last label used into each later
                ' test.
                If Trim(gHp.strMember1) <> "" Then
                    str = "会員1："
                    strOut = strOut & vbCrLf & str & gHp.strMember1 & "<br />"
                End If
                If Trim(gHp.strMember2) <> "" Then
                    ' For member 2, the only possible earlier label is 会員1：, so any nonempty str
                    ' moves on to 会員2：.
                    If str <> "" Then
                        str = "会員2："
                    Else
                        str = "会員1："
                    End If
                    strOut = strOut & vbCrLf & str & gHp.strMember2 & "<br />"
                End If
                If Trim(gHp.strMember3) <> "" Then
                    If str = "会員2：" Then
                        str = "会員3："
                    ElseIf str = "会員1：" Then
                        str = "会員2："
                    ElseIf str = "" Then
                        str = "会員1："
                    Else
                        str = ""
                    End If
                    strOut = strOut & vbCrLf & str & gHp.strMember3 & "<br />"
                End If
                If Trim(gHp.strMember4) <> "" Then
                    If str = "会員3：" Then
                        str = "会員4："
                    ElseIf str = "会員2：" Then
                        str = "会員3："
                    ElseIf str = "会員1：" Then
                        str = "会員2："
                    ElseIf str = "" Then
                        str = "会員1："
                    Else
                        str = ""
                    End If
                    strOut = strOut & vbCrLf & str & gHp.strMember4 & "<br />"
                End If
                If Trim(gHp.strMember5) <> "" Then
                    If str = "会員4：" Then
                        str = "会員5："
                    ElseIf str = "会員3：" Then
                        str = "会員4："
                    ElseIf str = "会員2：" Then
                        str = "会員3："
                    ElseIf str = "会員1：" Then
                        str = "会員2："
                    ElseIf str = "" Then
                        str = "会員1："
                    Else
                        str = ""
                    End If
                    strOut = strOut & vbCrLf & str & gHp.strMember5 & "<br />"
                End If
            End If
            ' Address, telephone and fax lines follow whatever intCompanyOn is, and the fax line
            ' closes the cell.
            strOut = strOut & vbCrLf & "        住所：" & gHp.strAddress & "<br />"
            strOut = strOut & vbCrLf & "        ＴＥＬ：" & gHp.strPrTel & "<br />"
            strOut = strOut & vbCrLf & "        ＦＡＸ：" & gHp.strFax & "</td>"
            strOut = strOut & vbCrLf & "      </tr>"
            strOut = strOut & vbCrLf & "    </tbody>"
            strOut = strOut & vbCrLf & "    </table>"
            strOut = strOut & vbCrLf & "  </div>"
        End If

        strReturn = strOut

        Return strReturn
    End Function

    ''' <summary>
    ''' 問い合わせフォームの作成
    ''' </summary>
    ''' <param name="ItemName"></param>
    ''' <param name="BukkenNo"></param>
    ''' <param name="strInquiry"></param>
    ''' <param name="intMode"></param>
    ''' <param name="intKaiin"></param>
    ''' <param name="intKOption"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToiawaseForm(ByVal ItemName As String, _
                                        ByVal BukkenNo As String, _
                                        ByVal strInquiry As String, _
                                        Optional ByVal intMode As Integer = 0, _
                                        Optional ByVal intKaiin As Integer = 0, _
                                        Optional ByVal intKOption As Integer = 0 _
                                        ) As String

        ' Chooses the inquiry markup from gHp.intToiawaseLink. 0 gives only the form or mail link.
        ' 2 gives only the link built by ToiawaseKibo. 3 gives the form or mail link followed by
        ' that link. Any other value, including 1, returns an empty string.
        Dim strToiawase As String = String.Empty
        Dim strMail As String = String.Empty

        '問い合わせフォームの作成（この時点ではまだファイル作成なし）
        'お客さん画面にて「問い合わせフォームを作成する」となっている場合
        If gHp.intToiawaseLink = 0 Then

            ' Within the form part, gHp.intToiawaseFrom 1 selects the posted form from
            ' ToiawasePHPForm. Otherwise, gHp.intEncodeEmail 0 selects the plain mailto script
            ' from ToiawaseNormal. Any other value selects the character-code script from
            ' GetMailActionTag, indented to match the surrounding markup.
            If gHp.intToiawaseFrom = 1 Then
                If gHp.intEncodeEmail <> 0 Then
                End If
                strToiawase = ToiawasePHPForm(BukkenNo, strInquiry)
            Else
                If gHp.intEncodeEmail = 0 Then
                    '送信
                    strToiawase = ToiawaseNormal(ItemName, BukkenNo, strInquiry)
                Else
                    strMail = GetMailActionTag(BukkenNo, "", strInquiry)
                    strToiawase = "        " & strMail
                End If
            End If
            '希望コメント設定 希望リンク
        ElseIf gHp.intToiawaseLink = 2 Then
            strToiawase = ToiawaseKibo(intMode, intKaiin, intKOption)
        ElseIf gHp.intToiawaseLink = 3 Then
            If gHp.intToiawaseFrom = 1 Then
                strToiawase = ToiawasePHPForm(BukkenNo, strInquiry)
                ' The extra link is appended after the form, so the form's markup comes first in
                ' the page.
                strToiawase = strToiawase & ToiawaseKibo(intMode, intKaiin, intKOption)
            Else
                If gHp.intEncodeEmail = 0 Then
                    '送信
                    strToiawase = ToiawaseNormal(ItemName, BukkenNo, strInquiry)
                Else
                    strMail = GetMailActionTag(BukkenNo, "", strInquiry)
                    strToiawase = "        " & strMail
                End If
                strToiawase = strToiawase & ToiawaseKibo(intMode, intKaiin, intKOption)
            End If
        End If

        Return strToiawase
    End Function

    ''' <summary>
    ''' Writes a hidden form that posts the property number, as field number, to gHp.strToiawaseURL
    ''' in a new window. It follows the form with a link whose click presses the form's invisible
    ''' submit button. With blnFormFlg True only the link is written, so the page must already
    ''' contain a form named forminq with a button named request.
    ''' </summary>
    Public Shared Function ToiawasePHPForm(ByVal BukkenNo As String, _
                                           ByVal strInquiry As String, _
                                           Optional ByVal blnFormFlg As Boolean = False) As String
        Dim strHtml As String = String.Empty

        If blnFormFlg = False Then
            ' accept-charset utf-8 makes the browser send the posted fields as UTF-8, whatever the
            ' page's own encoding.
            strHtml = strHtml & "<form method=""post"" action=""" & gHp.strToiawaseURL & """ name=""forminq"" accept-charset=""utf-8"" target=""_blank"" style=""display:none;"">" & vbCrLf
            ' The property number goes into the value attribute without escaping, so it must not
            ' contain a double quote, which would end the attribute.
            strHtml = strHtml & "  <input type=""hidden"" name=""number"" value=""" & BukkenNo & """>" & vbCrLf
            strHtml = strHtml & "  <input type=""submit"" name=""request"" value="""" style=""visibility:hidden"">" & vbCrLf
            strHtml = strHtml & "</form>" & vbCrLf
        End If
        strHtml = strHtml & "<div class=""contact"">" & vbCrLf
        ' The click handler reaches the button through document.forminq.request, so the form name
        ' and the button name above must stay as written.
        strHtml = strHtml & "<a href=""#"" onClick=""document.forminq.request.click();"">" & strInquiry & "</a>" & vbCrLf
        strHtml = strHtml & "</div>" & vbCrLf

        Return strHtml
    End Function

    ''' <summary>
    ''' 問い合わせメールリンクの作成
    ''' </summary>
    ''' <param name="ItemName"></param>
    ''' <param name="BukkenNo"></param>
    ''' <param name="strInquiry"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToiawaseNormal(ByVal ItemName As String, _
                                          ByVal BukkenNo As String, _
                                          ByVal strInquiry As String) As String
        ' Emits a script that writes a mailto link piece by piece with document.write. The pieces
        ' are the address from gHp.strEMail, a subject, and a body. The body is a starred
        ' separator, five fixed percent-encoded label lines, a blank line and a closing separator.
        ' The link text is strInquiry, wrapped in a contact div.
        Dim strMail As String = String.Empty

        strMail = strMail & "        <script language=""Javascript"">" & vbCrLf
        strMail = strMail & "        <!--" & vbCrLf
        ' Mac is true when the user agent contains "Mac". Each line break in the body is then
        ' written as %0D alone, and as %0D%0A otherwise.
        strMail = strMail & "        var Mac = navigator.userAgent.indexOf(""Mac"") != -1 ? true : false;" & vbCrLf
        ' The subject is ItemName, then the property number escaped by EncodeFullsizeString, then
        ' a fixed escaped suffix; ItemName itself is not escaped. The HTML parser reads &amp; as
        ' &, so the link carries a body parameter.
        strMail = strMail & "        document.write(""<div class=\""contact\""><a href=\""mailto:" & gHp.strEMail & "?Subject=" & ItemName & EncodeFullsizeString(BukkenNo) & "%82%cc%96%e2%82%a2%8d%87%82%ed%82%b9&amp;body=" & """);" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""*****************************"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%8e%81%96%bc%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20Email%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%82%b2%8fZ%8f%8a%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%82%a8%93d%98b%94%d4%8d%86%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%83R%83%81%83%93%83g%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        ' The last label is followed by two line breaks, which leaves an empty line in the body
        ' before the closing separator.
        strMail = strMail & "           document.write(""%0D%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""*****************************"");" & vbCrLf
        ' This write closes the quoted href and the anchor, so every document.write before it adds
        ' to the href value. A write inserted between them changes the mail body.
        strMail = strMail & "        document.write(""\"">" & strInquiry & "</a></div>"");" & vbCrLf
        strMail = strMail & "        //-->" & vbCrLf
        strMail = strMail & "        </script>" & vbCrLf

        Return strMail
    End Function

    ''' <summary>
    ''' 電話フォームからのメール送信アクションタグ取得(リンク型)
    ''' </summary>
    ''' <param name="strBukkenNo">物件番号</param>
    ''' <returns>アクションタグ</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMailActionTag(ByVal strBukkenNo As String, ByVal strSymbol As String, ByVal strInquiry As String) As String
        ' Emits a script that defines mail_to and writes a contact link calling mail_to with an
        ' empty first argument and a subject naming strBukkenNo. mail_to builds one statement from
        ' fixed character codes, its first argument, the address codes from GetEmailLockKey and
        ' its second argument, and runs it with eval. The address therefore appears in the page
        ' only as numbers. strInquiry becomes the link text.
        Dim strJavaScript As String = String.Empty

        strJavaScript = "<script type=""text/javascript"" language=""javascript"">" & vbCrLf
        strJavaScript = strJavaScript & "        <!--" & vbCrLf
        strJavaScript = strJavaScript & "        function mail_to(i_1, i_2)" & vbCrLf
        ' The codes go inside String.fromCharCode( ... ), so GetEmailLockKey must return a
        ' comma-separated list of integers with no trailing comma.
        strJavaScript &= "        {eval(String.fromCharCode(108,111,99,97,116,105,111,110,46,104,114,101,102,32,61,32,39,109,97,105,108,116,111,58) + i_1 + String.fromCharCode(" & GetEmailLockKey() & ") +  i_2 + ""'"");}" & vbCrLf
        ' strBukkenNo sits inside single quotes in the JavaScript call, which itself sits inside a
        ' double-quoted write, so it must not contain either quote character.
        strJavaScript = strJavaScript & "        document.write(""<div class='contact'><a href=JavaScript:mail_to('','物件番号" & strBukkenNo & "についての問い合わせ')>" & strInquiry & "</a></div>"");" & vbCrLf
        strJavaScript = strJavaScript & "        //-->" & vbCrLf
        strJavaScript = strJavaScript & "        </script>"

        Return strJavaScript
    End Function

    ''' <summary>
    ''' EMAILキー情報取得
    ''' </summary>
    ''' <returns>EMAILキー情報</returns>
    ''' <remarks></remarks>
    Public Shared Function GetEmailLockKey() As String
        ' Turns each character of gHp.strEMail into its Asc code, joins the codes with commas, and
        ' then appends a fixed list of further codes. An address "ab" gives "97,98" followed by
        ' that list. GetMailActionTag inserts the result between the parentheses of
        ' String.fromCharCode.
        Dim strEMAILKey As String = ""
        Dim i As Integer
        Dim lngKetaKey As Long
        Dim strMozi As String

        For i = 1 To Len(gHp.strEMail)
            strMozi = Mid(gHp.strEMail, i, 1)
            lngKetaKey = Asc(strMozi)
            ' The separator is added only after the first code, so for a nonempty address the list
            ' never starts with a comma.
            strEMAILKey = strEMAILKey & IIf(strEMAILKey = "", "", ",") & CStr(lngKetaKey)
        Next

        strEMAILKey = strEMAILKey & ",63,115,117,98,106,101,99,116,61"

        Return strEMAILKey
    End Function

    ''' <summary>
    ''' Builds the extra contact link from the HpColor entry at index intMode, plus 2 for members
    ''' (intKaiin 1): mode 1 for a member reads HpColor(3). HpColor must have an entry at that
    ''' index. An empty strKiboFileName gives an empty string. An absolute URL is used as the href
    ''' unchanged.
    ''' </summary>
    Public Shared Function ToiawaseKibo(ByVal intMode As Integer, ByVal intKaiin As Integer, ByVal intKOption As Integer) As String
        Dim adding As String = String.Empty
        Dim intAdding As Integer
        intAdding = intMode
        If intKaiin = 1 Then
            intAdding = intAdding + 2
        End If

        If HpColor(intAdding).strKiboFileName = "" Then
            adding = ""
        Else
            If Not ConfirmAbsolutePath(HpColor(intAdding).strKiboFileName) Then
                ' A relative name gets "../../" and loses one leading slash. It gets one more
                ' "../" when intKOption is not 2, the caller is a member, and either
                ' gHp.intKaiinOnly is 1 or gHp.intATTestMode is 0. So "/kibo.html" becomes
                ' "../../../kibo.html" for such a member and "../../kibo.html" for a non-member.
                adding = adding & "        <div class=""contact"">" _
                               & "<a href=""../../" & IIf(intKOption <> 2 And intKaiin = 1 And (gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0), "../", "") & ConfirmFirstSrush(HpColor(intAdding).strKiboFileName) & """ target=""" & HpColor(intAdding).strKiboTarget & """>" & HpColor(intAdding).strKiboTitle & "</a></div>" & vbCrLf
            Else
                adding = adding & "        <div class=""contact"">" _
                               & "<a href=""" & HpColor(intAdding).strKiboFileName & """ target=""" & HpColor(intAdding).strKiboTarget & """>" & HpColor(intAdding).strKiboTitle & "</a></div>" & vbCrLf
            End If
        End If
        Return adding
    End Function

    ''' <summary>
    ''' ファイル名先頭のスラッシュを除去
    ''' </summary>
    ''' <param name="strLink"></param>
    ''' <returns>対応後の文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function ConfirmFirstSrush(ByVal strLink As String) As String
        ' Removes at most one leading slash: "/a/b.html" gives "a/b.html" and "//a" gives "/a". An
        ' empty string returns empty before Left is reached.
        If strLink = "" Then Return String.Empty
        If Left(strLink, 1) = "/" Then
            Return Right(strLink, Len(strLink) - 1)
        Else
            Return strLink
        End If
    End Function

    ''' <summary>
    ''' 項目の並び順の統合
    ''' </summary>
    ''' <param name="strItems"></param>
    ''' <param name="strDefaultItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SortItemsSplit(ByVal strItems As String, ByVal strDefaultItems As String) As String()
        Dim lngCntr As Long
        Dim strSplit As String()

        ' Defaults missing from the user's list are appended after it, so the user's order wins.
        ' Items "3,1" with defaults "1,2,3,4" give {"3","1","2","4"}. Presence is tested per
        ' whole item, so items "10" with defaults "1,10" give {"10","1"}. Empty items return the
        ' defaults split.
        If strItems <> "" Then
            Dim defItems() As String = Split(strDefaultItems, ",")
            For lngCntr = 0 To UBound(defItems)
                ' Items are compared as raw text, so "2" and " 2" count as different items.
                ' Duplicates already in strItems are kept as they are.
                If ("," & strItems & ",").Contains("," & defItems(lngCntr) & ",") = False Then
                    strItems = strItems & "," & defItems(lngCntr)
                End If
            Next
            strSplit = Split(strItems, ",")
        Else
            strSplit = Split(strDefaultItems, ",")
        End If

        Return strSplit
    End Function

    ''' <summary>
    ''' ストリートビュー付きGoogleV3マップ作成
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="intMapColSpan"></param>
    ''' <param name="boolKaiin"></param>
    ''' <param name="boolCT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeSsiGoogleMapV3SV(ByVal row As System.Data.DataRow, ByVal intMapColSpan As Integer,
                                                ByVal boolKaiin As Boolean,
                                                Optional ByVal boolCT As Boolean = False) As String


        ' Builds the map section of a detail page with a street-view panel. It writes the maps API
        ' script and gmap_detail_sv.js, the map and panel containers in the order set by
        ' gHp.intPosStreetView, and an initialize function that calls initmap with the property's
        ' coordinates and display settings. With boolCT the section is its own table with side
        ' cells and pre headings. Otherwise it is a table row with a 地図 title cell, followed by a
        ' notice row.
        Dim sb As New Text.StringBuilder
        Dim folderName As String
        Dim strBPano As String
        ' Members get an extra "../" in front of the page script path, because their pages sit one
        ' folder deeper.
        If boolKaiin Then
            folderName = "../"
        Else
            folderName = ""
        End If
        ' strBPano is "true" for positions 2 and 3, which use the side-by-side table layouts
        ' below, and "false" otherwise.
        If gHp.intPosStreetView = 2 Or gHp.intPosStreetView = 3 Then
            strBPano = "true"
        Else
            strBPano = "false"
        End If
        Dim strIndent As String

        With sb
            .Length = 0
            If boolCT Then
                .AppendLine("        <pre>地図</pre>")
                .AppendLine("        <table>")
                .AppendLine("          <tr>")
                .AppendLine("            <td class=""maps_l""></td>")
                .AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
                ' strIndent only aligns the generated markup with the wrapper chosen above; it
                ' changes whitespace, not structure.
                strIndent = "          "
            Else
                .AppendLine("        <tr>")
                .AppendLine("          <td class=""shotitle"">地図</td>")
                .AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
                strIndent = "        "
            End If

            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
            ' The page script is loaded from option/js two folder levels up, or three for members.
            ' Each map builder loads its own script, and the initmap call it writes must match
            ' that script.
            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & folderName & "../../option/js/gmap_detail_sv.js""></script>")

            ' Position 0 puts the panel above the map and 1 puts it below. 2 puts it in a table
            ' cell to the left of the map, and any other value puts it to the right. Every layout
            ' keeps the ids sv_pano and map_canvas, and the table layouts add the id b_pano on the
            ' panel's cell.
            Select Case gHp.intPosStreetView
                Case 0
                    .AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                    .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                Case 1
                    .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                    .AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                Case 2
                    .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                    .AppendLine(strIndent & "      <tr>")
                    .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                    .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                    .AppendLine(strIndent & "      </tr>")
                    .AppendLine(strIndent & "    </table>")
                Case Else
                    .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                    .AppendLine(strIndent & "      <tr>")
                    .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                    .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                    .AppendLine(strIndent & "      </tr>")
                    .AppendLine(strIndent & "    </table>")
            End Select

            .AppendLine(strIndent & "    <script type=""text/javascript"">")
            .AppendLine(strIndent & "    //<![CDATA[")
            .AppendLine(strIndent & "      function initialize() {")

            If gHp.intHideStreetView <> 0 Then
                ' Latitude and longitude are written with the invariant culture, so the
                ' JavaScript call gets a period as the decimal separator. The sixth
                ' argument is true when intHideStreetView is nonzero.
                .AppendLine(strIndent & "        initmap(" & Convert.ToString(row("緯度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(row("経度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                            gHp.intZoomDetailsMap & ", " & gHp.intWidthStreetView & ", " & gHp.intHeightStreetView & _
                            ", " & "true" & ", " & gHp.intShowDetailsMapPin & ", " & strBPano & ", " & gHp.intAddOverView & ");")
            Else
                ' initmap receives, in order: latitude, longitude, zoom, panel width and height,
                ' the hide flag, the pin setting, strBPano and the overview setting. The arguments
                ' are positional, so reordering them here changes what the script receives.
                .AppendLine(strIndent & "        initmap(" & Convert.ToString(row("緯度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(row("経度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                            gHp.intZoomDetailsMap & ", " & gHp.intWidthStreetView & ", " & gHp.intHeightStreetView & _
                            ", " & "false" & ", " & gHp.intShowDetailsMapPin & ", " & strBPano & ", " & gHp.intAddOverView & ");")
            End If

            .AppendLine(strIndent & "      }")
            .AppendLine(strIndent & "      function GUnload() { }")
            .AppendLine(strIndent & "    //]]>")
            .AppendLine(strIndent & "    </script>")
            .AppendLine(strIndent & "  </td>")

            ' In CT mode the map cell is followed by the right side cell before the row closes;
            ' otherwise the row closes right after the map cell.
            If boolCT Then
                .AppendLine("            <td class=""maps_r""></td>")
            End If
            .AppendLine(strIndent & "</tr>")

            If boolCT Then
                .AppendLine("        </table>")
                ' In CT mode the notice text follows the table in a pre element instead of filling
                ' a table row.
                .AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
            Else
                .AppendLine(strIndent & "<tr>")
                ' The notice cell spans intMapColSpan + 1 columns, which covers the title cell
                ' plus the map cell's span: with intMapColSpan 3 it spans 4.
                .AppendLine(strIndent & "  <td class=""notice"" colspan=""" & (intMapColSpan + 1) & """>" & gHp.strMapAttension & "</td>")
                .AppendLine(strIndent & "</tr>")
            End If
        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' ストリートビュー付きGoogleV3マップ作成(ルート検索)
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="intMapColSpan"></param>
    ''' <param name="boolKaiin"></param>
    ''' <param name="boolCT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeSsiGoogleMapV3SVRT(ByVal row As System.Data.DataRow, ByVal intMapColSpan As Integer,
                                                  ByVal boolKaiin As Boolean,
                                                  Optional ByVal boolCT As Boolean = False) As String
        ' Route-search variant of MakeSsiGoogleMapV3SV. It loads gmap_detail_svrt.js, adds a
        ' travel-mode form and a scrollable route box, and arranges map, street-view panel and
        ' route box by both gHp.intPosStreetView and gHp.intPosRoute. Its initmap call also
        ' receives the route box size and the option folder path.
        Dim boolDefault As Boolean
        Dim sb As New Text.StringBuilder
        Dim folderName As String
        Dim strBPano As String
        If boolKaiin Then
            folderName = "../"
        Else
            folderName = ""
        End If
        boolDefault = False
        If gHp.intPosStreetView = 2 Or gHp.intPosStreetView = 3 Then
            strBPano = "true"
        Else
            strBPano = "false"
        End If
        Dim strIndent As String

        With sb
            .Length = 0
            If boolCT Then
                .AppendLine("        <pre>地図</pre>")
                .AppendLine("        <table>")
                .AppendLine("          <tr>")
                .AppendLine("            <td class=""maps_l""></td>")
                .AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
                strIndent = "          "
            Else
                .AppendLine("        <tr>")
                .AppendLine("          <td class=""shotitle"">地図</td>")
                .AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
                strIndent = "        "
            End If

            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & folderName & "../../option/js/gmap_detail_svrt.js""></script>")
            ' The travel-mode radio buttons share the name radio1, with values 1 and 2. The first
            ' is checked, so walking is the starting choice.
            .AppendLine(strIndent & "    <div class=""detail_image_flat"">地図を右クリックでルート検索が可能です。")
            .AppendLine(strIndent & "      <div>")
            .AppendLine(strIndent & "        <form>")
            .AppendLine(strIndent & "          移動方法：")
            .AppendLine(strIndent & "          <input type=""radio"" name=""radio1"" value=""1"" checked>徒歩")
            .AppendLine(strIndent & "          <input type=""radio"" name=""radio1"" value=""2"">車")
            .AppendLine(strIndent & "        </form>")
            .AppendLine(strIndent & "      </div>")
            .AppendLine(strIndent & "    </div>")

            ' The outer Select places the street-view panel as in MakeSsiGoogleMapV3SV, and the
            ' inner Select places the route box. For panel positions 0 and 1, route positions 0
            ' and 1 stack three divs vertically, with the route box first for 0 and last for 1.
            ' Every other combination builds a table, some of them with an empty borderless cell
            ' as a filler.
            Select Case gHp.intPosStreetView
                Case 0
                    Select Case gHp.intPosRoute
                        Case 0
                            .AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                            .AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                            .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                        Case 1
                            .AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                            .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                            .AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                        ' Panel above the map: both share one cell spanning two rows, and the
                        ' route box sits in the second row of the left column, below an empty
                        ' cell.
                        Case 2
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "        <td rowspan=""2"">")
                            .AppendLine(strIndent & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                            .AppendLine(strIndent & "          <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div>")
                            .AppendLine(strIndent & "        </td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case Else
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td rowspan=""2"">")
                            .AppendLine(strIndent & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                            .AppendLine(strIndent & "          <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div>")
                            .AppendLine(strIndent & "        </td>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                    End Select

                ' Panel below the map: route positions 0 and 1 again stack divs, with the route
                ' box first or last. The table layouts put map and panel together in one cell
                ' spanning two rows.
                Case 1
                    Select Case gHp.intPosRoute
                        Case 0
                            .AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                            .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                            .AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                        Case 1
                            .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                            .AppendLine(strIndent & "    <div id=""sv_pano"" style=""width: 0px; height: 0px; margin: 0 auto;""></div>")
                            .AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                        Case 2
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "        <td rowspan=""2"">")
                            .AppendLine(strIndent & "          <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div>")
                            .AppendLine(strIndent & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                            .AppendLine(strIndent & "        </td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case Else
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td rowspan=""2"">")
                            .AppendLine(strIndent & "          <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div>")
                            .AppendLine(strIndent & "          <div id=""sv_pano"" style=""width: 0px; height: 0px;""></div>")
                            .AppendLine(strIndent & "        </td>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                    End Select

                ' Panel left of the map: route 0 adds a top row with a filler cell and the route
                ' box above the map, and 1 puts the route box below the map. 2 puts it left of the
                ' panel in the same row, and other values put it right of the map.
                Case 2
                    Select Case gHp.intPosRoute
                        Case 0
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case 1
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case 2
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case Else
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                    End Select

                ' Panel right of the map, mirroring the panel-left layouts: route 0 sits above the
                ' map and 1 below it. 2 places it left of the map, and other values place it right
                ' of the panel.
                Case Else
                    Select Case gHp.intPosRoute
                        Case 0
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case 1
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "        <td style=""border : 0px solid #FFFFFF;""></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case 2
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                        Case Else
                            .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                            .AppendLine(strIndent & "      <tr>")
                            .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_pano""><div id=""sv_pano"" style=""width: 0px; height: 0px;""></div></td>")
                            .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                            .AppendLine(strIndent & "      </tr>")
                            .AppendLine(strIndent & "    </table>")
                            boolDefault = True
                    End Select
            End Select

            .AppendLine(strIndent & "    <script type=""text/javascript"">")
            .AppendLine(strIndent & "    //<![CDATA[")
            .AppendLine(strIndent & "      function initialize() {")

            If gHp.intHideStreetView <> 0 Then
                ' Compared with the street-view-only call, these arguments add the route box width
                ' and height after the panel size, and the quoted option folder path after the
                ' hide flag. The folder path carries the same member "../" prefix as the script
                ' source.
                .AppendLine(strIndent & "        initmap(" & Convert.ToString(row("緯度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(row("経度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & _
                            ", " & gHp.intWidthStreetView & ", " & gHp.intHeightStreetView & ", " & gHp.intWidthRoute & _
                            ", " & gHp.intHeightRoute & ", " & "true" & ", '" & folderName & "../../option/', " & gHp.intShowDetailsMapPin & ", " & strBPano & ", " & gHp.intAddOverView & ");")
            Else
                .AppendLine(strIndent & "        initmap(" & Convert.ToString(row("緯度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(row("経度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & _
                            ", " & gHp.intWidthStreetView & ", " & gHp.intHeightStreetView & ", " & gHp.intWidthRoute & _
                            ", " & gHp.intHeightRoute & ", " & "false" & ", '" & folderName & "../../option/', " & gHp.intShowDetailsMapPin & ", " & strBPano & ", " & gHp.intAddOverView & ");")
            End If

            .AppendLine(strIndent & "      }")
            .AppendLine(strIndent & "      function GUnload() { }")
            .AppendLine(strIndent & "    //]]>")
            .AppendLine(strIndent & "    </script>")
            .AppendLine(strIndent & "  </td>")

            If boolCT Then
                .AppendLine("            <td class=""maps_r""></td>")
            End If
            .AppendLine(strIndent & "</tr>")

            If boolCT Then
                .AppendLine("        </table>")
                .AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
            Else
                .AppendLine(strIndent & "<tr>")
                .AppendLine(strIndent & "  <td class=""notice"" colspan=""" & (intMapColSpan + 1) & """>" & gHp.strMapAttension & "</td>")
                .AppendLine(strIndent & "</tr>")
            End If
        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' GoogleV3マップ(ルート検索)作成
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="intMapColSpan"></param>
    ''' <param name="boolKaiin"></param>
    ''' <param name="boolCT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeSsiGoogleMapV3RT(ByVal row As System.Data.DataRow, ByVal intMapColSpan As Integer,
                                                ByVal boolKaiin As Boolean,
                                                Optional ByVal boolCT As Boolean = False) As String

        ' Route-search map without a street-view panel. It loads gmap_detail_rt.js and writes the
        ' travel-mode form. The route box is placed by gHp.intPosRoute: 0 above the map, 1 below,
        ' 2 in a table cell to the left, any other value to the right. initmap then gets the
        ' coordinates, zoom, route box size, option folder path, pin and overview settings.
        Dim sb As New Text.StringBuilder
        Dim folderName As String
        If boolKaiin Then
            folderName = "../"
        Else
            folderName = ""
        End If

        Dim strIndent As String

        With sb
            If boolCT Then
                .AppendLine("        <pre>地図</pre>")
                .AppendLine("        <table>")
                .AppendLine("          <tr>")
                .AppendLine("            <td class=""maps_l""></td>")
                .AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
                strIndent = "          "
            Else
                .AppendLine("        <tr>")
                .AppendLine("          <td class=""shotitle"">地図</td>")
                .AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
                strIndent = "        "
            End If

            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & folderName & "../../option/js/gmap_detail_rt.js""></script>")

            .AppendLine(strIndent & "    <div class=""detail_image_flat"">地図を右クリックでルート検索が可能です。")
            .AppendLine(strIndent & "      <div>")
            .AppendLine(strIndent & "        <form>")
            .AppendLine(strIndent & "          移動方法：")
            .AppendLine(strIndent & "          <input type=""radio"" name=""radio1"" value=""1"" checked>徒歩")
            .AppendLine(strIndent & "          <input type=""radio"" name=""radio1"" value=""2"">車")
            .AppendLine(strIndent & "        </form>")
            .AppendLine(strIndent & "      </div>")
            .AppendLine(strIndent & "    </div>")

            Select Case gHp.intPosRoute
                Case 0
                    .AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                    .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                Case 1
                    .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
                    .AppendLine(strIndent & "    <div id=""b_route"" style=""margin: 0 auto;""><div id=""route"" class=""detail_image_flat"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></div>")
                Case 2
                    .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                    .AppendLine(strIndent & "      <tr>")
                    .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                    .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px""></div></td>")
                    .AppendLine(strIndent & "      </tr>")
                    .AppendLine(strIndent & "    </table>")
                Case Else
                    .AppendLine(strIndent & "    <table style=""width : 0px; height : 0px; margin: 0 auto;"">")
                    .AppendLine(strIndent & "      <tr>")
                    .AppendLine(strIndent & "        <td><div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px""></div></td>")
                    .AppendLine(strIndent & "        <td id=""b_route"" class=""detail_image_flat""><div id=""route"" style=""width : 0px; height : 0px; border : 1px solid #999999; overflow : scroll;""></div></td>")
                    .AppendLine("                </tr>")
                    .AppendLine(strIndent & "    </table>")
            End Select

            .AppendLine(strIndent & "    <script type=""text/javascript"">")
            .AppendLine(strIndent & "    //<![CDATA[")
            .AppendLine(strIndent & "      function initialize() {")
            .AppendLine(strIndent & "        initmap(" & Convert.ToString(row("緯度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(row("経度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & _
                        ", " & gHp.intWidthRoute & ", " & gHp.intHeightRoute & _
                        ", " & "'" & folderName & "../../option/', " & gHp.intShowDetailsMapPin & ", " & gHp.intAddOverView & ");")
            .AppendLine(strIndent & "      }")
            .AppendLine(strIndent & "      function GUnload() { }")
            .AppendLine(strIndent & "    //]]>")
            .AppendLine(strIndent & "    </script>")
            .AppendLine(strIndent & "  </td>")

            If boolCT Then
                .AppendLine("            <td class=""maps_r""></td>")
            End If
            .AppendLine(strIndent & "</tr>")

            If boolCT Then
                .AppendLine("        </table>")
                .AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
            Else
                .AppendLine(strIndent & "<tr>")
                .AppendLine(strIndent & "  <td class=""notice"" colspan=""" & (intMapColSpan + 1) & """>" & gHp.strMapAttension & "</td>")
                .AppendLine(strIndent & "</tr>")
            End If

        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' GoogleV3マップ作成
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="intMapColSpan"></param>
    ''' <param name="boolKaiin"></param>
    ''' <param name="boolCT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeSsiGoogleMapV3(ByVal row As System.Data.DataRow, ByVal intMapColSpan As Integer,
                                              ByVal boolKaiin As Boolean,
                                              Optional ByVal boolCT As Boolean = False) As String

        ' Plainest map section: it loads gmap_detail_normal.js and defines initialize to call
        ' initmap with coordinates, zoom, pin and overview settings. It writes a single map_canvas
        ' div sized by gHp.intWidthDetailsMap and gHp.intHeightDetailsMap. Here the script block
        ' comes before the container div, while the other map builders write their containers
        ' first.
        Dim sb As New Text.StringBuilder
        Dim folderName As String
        If boolKaiin Then
            folderName = "../"
        Else
            folderName = ""
        End If

        Dim strIndent As String

        With sb
            If boolCT Then
                .AppendLine("        <pre>地図</pre>")
                .AppendLine("        <table>")
                .AppendLine("          <tr>")
                .AppendLine("            <td class=""maps_l""></td>")
                .AppendLine("            <td align=""center"" colspan=""" & intMapColSpan & """ class=""maps_c"">")
                strIndent = "          "
            Else
                .AppendLine("        <tr>")
                .AppendLine("          <td class=""shotitle"">地図</td>")
                .AppendLine("          <td class=""shopics"" align=""center"" colspan=""" & intMapColSpan & """>")
                strIndent = "        "
            End If

            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""http://maps.google.com/maps/api/js?sensor=false""></script>")
            .AppendLine(strIndent & "    <script type=""text/javascript"" src=""" & folderName & "../../option/js/gmap_detail_normal.js""></script>")
            .AppendLine(strIndent & "    <script type=""text/javascript"">")
            .AppendLine(strIndent & "    //<![CDATA[")
            .AppendLine(strIndent & "      function initialize() {")
            .AppendLine(strIndent & "        initmap(" & Convert.ToString(row("緯度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(row("経度"), System.Globalization.CultureInfo.InvariantCulture) & ", " & gHp.intZoomDetailsMap & _
                        ", " & gHp.intShowDetailsMapPin & ", " & gHp.intAddOverView & ");")
            .AppendLine(strIndent & "      }")
            .AppendLine(strIndent & "      function GUnload() { }")
            .AppendLine(strIndent & "    //]]>")
            .AppendLine(strIndent & "    </script>")
            .AppendLine(strIndent & "    <div id=""map_canvas"" style=""width: " & gHp.intWidthDetailsMap & "px; height: " & gHp.intHeightDetailsMap & "px; margin: 0 auto;""></div>")
            .AppendLine(strIndent & "  </td>")

            If boolCT Then
                .AppendLine("            <td class=""maps_r""></td>")
            End If
            .AppendLine(strIndent & "</tr>")

            If boolCT Then
                .AppendLine("        </table>")
                .AppendLine(strIndent & "<pre>" & gHp.strMapAttension & "</pre>")
            Else
                .AppendLine(strIndent & "<tr>")
                .AppendLine(strIndent & "  <td class=""notice"" colspan=""" & (intMapColSpan + 1) & """>" & gHp.strMapAttension & "</td>")
                .AppendLine(strIndent & "</tr>")
            End If
        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' File読込処理
    ''' </summary>
    ''' <param name="fileName">filename</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public Shared Function FileRead(ByVal fileName As String) As String
        ' Returns the whole file decoded as code page 932 (Shift_JIS), or an empty string when the
        ' file is missing or any read error occurs. An empty result therefore does not tell an
        ' empty file from a failure.
        Dim rst As String = ""
        Try
            If System.IO.File.Exists(fileName) Then
                ' Code page 932 is named explicitly, so the file is decoded the same way whatever
                ' the system's default encoding is.
                Using sr As New IO.StreamReader(fileName, System.Text.Encoding.GetEncoding(932))

                    rst = sr.ReadToEnd()
                    sr.Close()
                End Using
            End If
        Catch ex As Exception
        End Try
        Return rst
    End Function

    ''' <summary>
    ''' File書込処理
    ''' </summary>
    ''' <param name="fileName">filename</param>
    ''' <param name="valueText">書き込むテキスト</param>
    ''' <param name="enc">文字コード</param>
    ''' <remarks></remarks>
    Public Shared Sub FileWrite(ByVal fileName As String, ByVal valueText As String, ByVal enc As System.Text.Encoding)
        ' Creates or overwrites the file (append is False) and writes the text in the given
        ' encoding. Every exception is caught and dropped, so the call returns normally whether or
        ' not the file was written. A caller that needs to know must check the file itself.
        Try
            '強制書き込み
            Using sw As New System.IO.StreamWriter(fileName, False, enc)
                sw.Write(valueText)
                sw.Close()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    '''<summary>
    ''' オプション項目の変更
    ''' </summary>
    ''' <param name="blnKaiinflg">会員(True:会員 False:非会員)</param>
    ''' <param name="intSyubetu">オプション種別</param>
    ''' <returns>該当オプションファイル名</returns>
    Public Shared Function GetOptionItemlink(ByVal blnKaiinflg As Boolean, ByVal intSyubetu As Integer) As String
        ' Option kinds 0 to 2 map to the prefix k_ and kinds 3 or 4 map to j_, with kaiin_
        ' inserted for members (k_kaiin_, j_kaiin_). Any other kind gives an empty string.
        Dim strItemlink As String = String.Empty
        If blnKaiinflg = False Then
            Select Case intSyubetu
                Case 0, 1, 2
                    strItemlink = "k_"
                Case 3, 4
                    strItemlink = "j_"
            End Select
        Else
            'オプションの詳細へのリンクの変更
            Select Case intSyubetu
                Case 0, 1, 2
                    strItemlink = "k_kaiin_"
                Case 3, 4
                    strItemlink = "j_kaiin_"
            End Select
        End If
        Return strItemlink
    End Function

    ''' <summary>
    ''' 新規画面リンク用ターゲットの取得
    ''' </summary>
    ''' <param name="intLinkTarget">ターゲット種別コード</param>
    ''' <returns>ターゲット文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTarget(ByVal intLinkTarget As Integer) As String
        ' 0 maps to _blank, 1 to _parent, 2 to _self and 3 to _top. Every other value, negatives
        ' included, also gives _top.
        Dim strTarget As String = String.Empty
        Select Case intLinkTarget
            Case 0 : strTarget = "_blank"
            Case 1 : strTarget = "_parent"
            Case 2 : strTarget = "_self"
            Case 3 : strTarget = "_top"
            Case Else : strTarget = "_top"
        End Select

        Return strTarget
    End Function

    ''' <summary>
    ''' 問い合わせフォームへのリンクタグ取得
    ''' </summary>
    ''' <param name="BukkenNo">物件番号</param>
    ''' <param name="strInquiry">リンク文字列</param>
    ''' <returns>リンクタグ</returns>
    ''' <remarks></remarks>
    Public Shared Function ToiawasePHPFormGet(ByVal BukkenNo As String, _
                                        ByVal strInquiry As String) As String
        Dim strHtml As String
        ' Link-only alternative to ToiawasePHPForm: instead of posting a hidden form, it opens
        ' gHp.strToiawaseURL in a new window with number and request=1 in the query string.
        ' BukkenNo is appended as is, so it must not contain characters that need URL escaping.
        strHtml = "<a href=""" & gHp.strToiawaseURL & "?number=" & BukkenNo & "&request=1"" target=""_blank"">" & strInquiry & " </a>"
        ToiawasePHPFormGet = strHtml
    End Function

    ''' <summary>
    ''' 問い合わせフォーム作成(テンプレート)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToiawaseNormalTemplate() As String
        ' Same mail-link script as ToiawaseNormal, but the address, subject and property number
        ' stay as the placeholders [[ %Email% ]], [[ %問合せ件名% ]] and [[ %問合せ物件番号% ]] for later
        ' substitution. The link text is fixed to お問い合わせ, and there is no contact div. The
        ' placeholders have the form that GetFixedKeyFromText extracts.
        Dim strMail As String = String.Empty

        strMail = strMail & "        <script language=""Javascript"">" & vbCrLf
        strMail = strMail & "        <!--" & vbCrLf
        strMail = strMail & "        var Mac = navigator.userAgent.indexOf(""Mac"") != -1 ? true : false;" & vbCrLf
        ' The body text and the line-break handling match ToiawaseNormal line for line. A change
        ' to the mail body there must be repeated here to keep both outputs the same.
        strMail = strMail & "        document.write(""<a href=\""mailto:[[ %Email% ]]?Subject=[[ %問合せ件名% ]] [[ %問合せ物件番号% ]]%82%cc%96%e2%82%a2%8d%87%82%ed%82%b9&amp;body=" & """);" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""*****************************"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%8e%81%96%bc%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20Email%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%82%b2%8fZ%8f%8a%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%82%a8%93d%98b%94%d4%8d%86%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""%81y%20%83R%83%81%83%93%83g%20%81z"");" & vbCrLf
        strMail = strMail & "        if(Mac){" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0D"");" & vbCrLf
        strMail = strMail & "        } else {" & vbCrLf
        strMail = strMail & "           document.write(""%0D%0A%0D%0A"");" & vbCrLf
        strMail = strMail & "        }" & vbCrLf
        strMail = strMail & "        document.write(""*****************************"");" & vbCrLf
        strMail = strMail & "        document.write(""\"">お問い合わせ</a>"");" & vbCrLf
        strMail = strMail & "        //-->" & vbCrLf
        strMail = strMail & "        </script>" & vbCrLf
        Return strMail
    End Function

    ''' <summary>
    ''' 地図画像の大きさを計算（比を維持する）
    ''' </summary>
    ''' <param name="strFileName">地図ファイル</param>
    ''' <param name="lngHeightBase">大きさの基準となる高さ</param>
    ''' <param name="lngWidthBase">大きさの基準となる幅</param>
    ''' <param name="lngHeight">高さ</param>
    ''' <param name="lngWidth">幅</param>
    ''' <remarks></remarks>
    Public Shared Sub GetPicHeightWidthFromRatio(ByVal strFileName As String, ByVal lngHeightBase As Long, ByVal lngWidthBase As Long,
                                                 Optional ByRef lngHeight As Long = CType(0, Long), Optional ByRef lngWidth As Long = CType(0, Long))
        ' Fits an image into a box of lngWidthBase by lngHeightBase, keeping its aspect ratio, and
        ' returns the size through the ByRef arguments. An image smaller than the box on both
        ' sides keeps its own size. A missing file leaves the ByRef values as passed, 0 by
        ' default.
        Dim dblResize As Double
        If System.IO.File.Exists(strFileName) Then
            ' The image is loaded from a FileStream opened for reading, and both are disposed
            ' before any scaling, so the file is not held open afterwards.
            Using fs As System.IO.FileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Using img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                    lngWidth = img.Width
                    lngHeight = img.Height
                End Using
                fs.Close()
            End Using

            ' A side equal to its base counts as not smaller, so an image exactly 300 high with a
            ' height base of 300 goes on to the scaling branches below.
            If lngHeight < lngHeightBase And lngWidth < lngWidthBase Then
                Exit Sub
            End If
            ' When only the height is below its base, the width is at or above its base, so the
            ' width is set to the base and the height shrinks in proportion. With a width base of
            ' 400, an image 800 wide by 200 high gives height 400/800*200 = 100 and width 400. The
            ' next branch mirrors this for a narrow, tall image.
            If lngHeight < lngHeightBase Then
                dblResize = lngWidthBase / lngWidth * lngHeight
                lngHeight = dblResize
                lngWidth = lngWidthBase
            ElseIf lngWidth < lngWidthBase Then
                dblResize = lngHeightBase / lngHeight * lngWidth
                lngWidth = dblResize
                lngHeight = lngHeightBase
            Else
                ' When both sides reach their bases, fitting the width is tried first and kept if
                ' the scaled height fits; otherwise the height is fitted. With bases 400 wide and
                ' 300 high, an image 800 by 900 gets a scaled height of 450, which is too tall. So
                ' the height becomes 300 and the width 300/900*800 = 266.67, stored as 267,
                ' because assignment to Long rounds.
                dblResize = lngWidthBase / lngWidth * lngHeight
                If dblResize <= lngHeightBase Then
                    lngHeight = dblResize
                    lngWidth = lngWidthBase
                    Exit Sub
                End If
                dblResize = lngHeightBase / lngHeight * lngWidth
                If dblResize <= lngWidthBase Then
                    lngWidth = dblResize
                    lngHeight = lngHeightBase
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects every placeholder of the form [[ %name% ]] in the text into a new array, in order
    ''' and with duplicates kept. When nothing matches, the result is Nothing rather than an empty
    ''' array, so callers must test for Nothing before using its length. The text itself is not
    ''' changed.
    ''' </summary>
    Public Shared Function GetFixedKeyFromText(ByRef strText As String) As String()
        Dim i As Integer = 0
        Dim FixedKey() As String = Nothing
        ' The lazy .*? stops at the first closing "% ]]", so "[[ %a% ]] x [[ %b% ]]" yields two
        ' items rather than one spanning both. The dot does not match a line break, so a
        ' placeholder split across lines is not found. IgnoreCase and Multiline do not affect this
        ' pattern.
        Dim reg As New Regex("\[\[ \%.*?\% \]\]", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        If reg.IsMatch(strText) Then
            Dim mc As MatchCollection = reg.Matches(strText)
            For Each m As Match In mc
                If FixedKey Is Nothing Then
                    i = 0
                Else
                    i = UBound(FixedKey) + 1
                End If
                ' ReDim Preserve copies the existing items into an array one slot longer for each
                ' match, keeping earlier matches in place.
                ReDim Preserve FixedKey(i)
                FixedKey(i) = m.Value
            Next
        End If
        Return FixedKey
    End Function

    ''' <summary>
    ''' 間取取得関数
    ''' </summary>
    ''' <param name="lngNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MadoriGet(ByVal lngNo As Long) As String
        ' Splits the number into its last two digits and the rest. The last two digits are looked
        ' up as 間取番号 in DtMadori, and the hundreds are printed plus one. 203 gives 3 followed by
        ' the 間取 text of code 3; 15 gives 1 followed by the text of code 15. Zero or negative
        ' numbers give an empty string, and a code missing from DtMadori leaves only the number.
        ' DtMadori must be loaded, as there is no Nothing check.
        Dim strMadori As String = String.Empty
        Dim lngMadori As Long
        If lngNo <= 0 Then
            Return String.Empty
        End If

        lngMadori = lngNo Mod 100
        ' The code is concatenated into the filter as a number, so it needs no quotes.
        Dim rows() As System.Data.DataRow = DtMadori.Select("間取番号=" & lngMadori)
        If rows IsNot Nothing AndAlso rows.Length > 0 Then
            strMadori = rows(0).Item("間取").ToString
        End If

        ' The computed number is joined as text in front of the looked-up string.
        Return ((lngNo - lngMadori) \ 100 + 1) & strMadori
    End Function

    ''' <summary>
    ''' Builds three left-aligned red lines: today's date, the current time with 更新, and the next
    ''' update date. With gHp.intDateAD 0, dates use the Japanese era calendar, and ChangeNengo
    ''' turns the era name into its letter. Otherwise dates use a four-digit year with two-digit
    ''' month and day. An empty or Nothing UpDateDay shows tomorrow in the same style. Any other
    ''' value, the text "false" included, is printed as it stands.
    ''' </summary>
    Public Shared Function ReturnUpdateDay() As String
        Dim strReturn As String = String.Empty
        Dim strNextDay As String = String.Empty

        If gHp.intDateAD = 0 Then
            Dim myCalendar As New System.Globalization.CultureInfo("ja-JP", True)
            myCalendar.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim upDateDayNow As String = Now.ToString("ggyy年M月d日", myCalendar)
            upDateDayNow = ChangeNengo(upDateDayNow)
            strReturn = "    <div align=""left""><font color=""#ff0000"">" & upDateDayNow & "</font></div>"
            '次更新予定日
            Dim upDateTomorrow As String
            If String.IsNullOrEmpty(UpDateDay) Then
                ' Tomorrow is formatted with the same era culture and then shortened by
                ' ChangeNengo, so both dates share one style.
                upDateTomorrow = Now.AddDays(1).ToString("ggyy年M月d日", myCalendar)
                strNextDay = ChangeNengo(upDateTomorrow)
            Else
                strNextDay = UpDateDay
            End If
        Else
            '更新時間
            strReturn = "    <div align=""left""><font color=""#ff0000"">" & Format(Today(), "yyyy年MM月dd日") & "</font></div>"
            '次更新予定日
            If String.IsNullOrEmpty(UpDateDay) Then
                ' This style pads month and day to two digits, unlike the M and d used by
                ' UpDateWrite.
                strNextDay = Format(Today.AddDays(1), "yyyy年MM月dd日")
            Else
                strNextDay = UpDateDay
            End If
        End If
        ' The time line is shared by both calendar styles and reads the clock again, separately
        ' from the date line.
        strReturn &= "    <div align=""left""><font color=""#ff0000"">" & Format(Now(), "HH時mm分") & " 更新</font></div>"
        strReturn &= "    <div align=""left""><font color=""#ff0000"">次回更新予定日：" & strNextDay & "</font></div>"

        Return strReturn
    End Function

    ''' <summary>
    ''' Replaces a leading era name with its single letter for the four era names listed, so text
    ''' starting with 平成 starts with H instead. Text starting with anything else is returned
    ''' unchanged. Replace with start 1 and count 1 changes only the first occurrence, and binary
    ''' comparison matches the exact characters.
    ''' </summary>
    Private Shared Function ChangeNengo(ByVal strTDay As String) As String
        Dim strResult As String = String.Empty

        If strTDay.StartsWith("平成") Then
            strResult = Replace(strTDay, "平成", "H", 1, , vbBinaryCompare)
        ElseIf strTDay.StartsWith("昭和") Then
            strResult = Replace(strTDay, "昭和", "S", 1, , vbBinaryCompare)
        ElseIf strTDay.StartsWith("大正") Then
            strResult = Replace(strTDay, "大正", "T", 1, , vbBinaryCompare)
        ElseIf strTDay.StartsWith("明治") Then
            strResult = Replace(strTDay, "明治", "M", 1, , vbBinaryCompare)
        Else
            strResult = strTDay
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' 携帯Templateの書き込み
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub MakeTouCssPh()
        ' Writes three stylesheets, common.css, tou_list.css and tou_detail.css, into B_Html\g\css
        ' under AppPath, creating the folder first if needed. Each pass deletes the old file,
        ' fills the shared buffer with that file's rules and hands the text to FileWrite in UTF-8.
        ' An exception from folder creation or deletion is logged and stops the remaining files.
        ' Write failures do not arrive here, because FileWrite catches them itself.
        Dim strFileName As String = String.Empty
        Dim buff As New StringBuilder()

        Try
            ' The folder path is built from AppPath, with VBAddBackslash making sure exactly one
            ' backslash separates the two parts.
            If Not IO.Directory.Exists(VBAddBackslash(AppPath) & "B_Html\g\css") Then
                IO.Directory.CreateDirectory(VBAddBackslash(AppPath) & "B_Html\g\css")
            End If

            ' The loop index selects the file. The Select sets the file name and the content for
            ' that index, and the write after the Select serves all three files.
            For i = 0 To 2
                Select Case i
                    Case 0
                        strFileName = VBAddBackslash(AppPath) & "B_Html\g\css\common.css"
                        ' The old file is deleted before the new content is built. A delete that
                        ' fails sends control to the Catch, so that file and any later ones are
                        ' not written.
                        If IO.File.Exists(strFileName) Then IO.File.Delete(strFileName)
                        With buff
                            .AppendLine("body {")
                            .AppendLine("        font-family: Helvetica !important;")
                            .AppendLine("        color: #333333;")
                            .AppendLine("        margin: 0;")
                            .AppendLine("        -webkit-text-size-adjust: 100%;")
                            .AppendLine("}")
                            .AppendLine("#header {")
                            .AppendLine("        margin: 0;")
                            .AppendLine("        padding: 0;")
                            .AppendLine("}")

                            .AppendLine("#footer {")
                            .AppendLine("                margin:0;")
                            .AppendLine("                padding:0")
                            .AppendLine("}")

                            .AppendLine("#info_block {")
                            .AppendLine("                margin: 0;")
                            .AppendLine("                padding:10px 15px 10px 15px;")
                            .AppendLine("                // background: #666666;")
                            .AppendLine("                background: linear-gradient(to bottom, #696969, #666666);")
                            .AppendLine("                background: -webkit-gradient(linear,left top,left bottom, from(#696969), to(#666666));")
                            .AppendLine("                background: -webkit-linear-gradient(top,#696969, #666666);")
                            .AppendLine("                background: -moz-linear-gradient(top,#696969, #666666);")
                            .AppendLine("}")

                            .AppendLine("#bottom_info {")
                            .AppendLine("                font-size: 12px;")
                            .AppendLine("}")

                            .AppendLine("#bottom_info ul {")
                            .AppendLine("                margin: 0;")
                            .AppendLine("                padding: 0;")
                            .AppendLine("                list-style: outside none none;")
                            .AppendLine("}")
                            .AppendLine("")
                            .AppendLine("#bottom_info li {")
                            .AppendLine("                border-bottom: 1px solid #FFFFFF;")
                            .AppendLine("}")


                            .AppendLine("#bottom_info a {")
                            .AppendLine("                  display: block;")
                            .AppendLine("                  position: relative;")
                            .AppendLine("                  padding: 10px 0 10px 5px;")
                            .AppendLine("                  color: #FFFFFF;")
                            .AppendLine("                  text-decoration: none;")
                            .AppendLine("}")


                            ' The after box of each bottom link is an empty 6 by 6 pixel square
                            ' with only top and right borders, rotated 45 degrees and centred
                            ' vertically near the right edge, which draws an arrow head.
                            .AppendLine("#bottom_info a:after {")
                            .AppendLine("                  display: block;")
                            .AppendLine("                  content: """";")
                            .AppendLine("                  position: absolute;")
                            .AppendLine("                  margin: -4px 0 0 0;")
                            .AppendLine("                  top: 50%;")
                            .AppendLine("                  right: 10px;")
                            .AppendLine("                  width: 6px;")
                            .AppendLine("                  height: 6px;")
                            .AppendLine("                  border-top: 2px solid #FFFFFF;")
                            .AppendLine("                  border-right: 2px solid #FFFFFF;")
                            .AppendLine("                  -webkit-transform: rotate(45deg);")
                            .AppendLine("                  transform: rotate(45deg);")
                            .AppendLine("}")


                            .AppendLine("#bottom_company {")
                            .AppendLine("                   margin: 0;")
                            .AppendLine("                   padding: 15px 0 15px 0;")
                            .AppendLine("                   font-size: 9px;")
                            .AppendLine("                   color: #FFFFFF;")
                            .AppendLine("                   text-align: center;")
                            .AppendLine("}")
                        End With
                    Case 1
                        strFileName = VBAddBackslash(AppPath) & "B_Html\g\css\tou_list.css"
                        If IO.File.Exists(strFileName) Then IO.File.Delete(strFileName)
                        With buff

                            .AppendLine(".header1 {")
                            .AppendLine("           background: linear-gradient(to bottom, #696969 0px, #666666 4%, #333333 100%);")
                            .AppendLine("           background: -webkit-gradient(linear,left top,left bottom,color-stop(0%,#696969),color-stop(4%,#666666),color-stop(100%,#333333));")
                            .AppendLine("           background: -webkit-linear-gradient(top,#696969 0,#666666 4%,#333333 100%);")
                            .AppendLine("           background: -moz-linear-gradient(top,#696969 0,#666666 4%,#333333 100%);")
                            .AppendLine("           display: block;")
                            .AppendLine("           color: #FFFFFF;")
                            .AppendLine("           border: 1px solid #666666;")
                            .AppendLine("           font-size: 13px;")
                            .AppendLine("           font-weight: bold;")
                            .AppendLine("           margin: 0;")
                            .AppendLine("           overflow: hidden;")
                            .AppendLine("           padding: 5px 2px 5px 2px;")
                            .AppendLine("           text-shadow: 0 1px 0 rgba(0, 0, 0, 0.5);")
                            .AppendLine("           text-overflow: ellipsis;")
                            .AppendLine("           white-space: nowrap;")
                            .AppendLine("         }")

                            .AppendLine("#res_navi{")
                            .AppendLine("              background: none repeat scroll 0 0 #F5F5F5;")
                            .AppendLine("              margin: 0;")
                            .AppendLine("              padding: 5px 10px 5px 10px;")
                            .AppendLine("            }")

                            .AppendLine("#res_navi_inner{")
                            .AppendLine("                    display: table;")
                            .AppendLine("                    width: 100%;")
                            .AppendLine("                  }")

                            .AppendLine("#counts {")
                            .AppendLine("          display: table-cell;")
                            .AppendLine("          font-size: 12px;")
                            .AppendLine("          color: black;")
                            .AppendLine("          vertical-align: middle;")
                            .AppendLine("        }")

                            .AppendLine("#sort {")
                            .AppendLine("        display: table-cell;")
                            .AppendLine("        text-align: right;")
                            .AppendLine("        font-size: 16px;")
                            .AppendLine("      }")

                            .AppendLine("#sort select {")
                            .AppendLine("               font-size: 16px;")
                            .AppendLine("             }")

                            .AppendLine("#contents {")
                            .AppendLine("            border-top: 1px solid #B4B4B4;")
                            .AppendLine("          }")

                            .AppendLine("#counts span {")
                            .AppendLine("               color: #ff8c00;")
                            .AppendLine("               font-size: 16px;")
                            .AppendLine("               font-weight: bold;")
                            .AppendLine("             }")

                            .AppendLine("#contents table {")
                            .AppendLine("                  border-bottom: 1px solid #B4B4B4;")
                            .AppendLine("                  margin: 0px;")
                            .AppendLine("                  border-collapse: collapse;")
                            .AppendLine("                  width: 100%;")
                            .AppendLine("                }")

                            .AppendLine("#contents img {")
                            .AppendLine("                border: 0 none;")
                            .AppendLine("              }")

                            .AppendLine("#contents dl {")
                            .AppendLine("               margin: 0px;")
                            .AppendLine("               font-size: 12px;")
                            .AppendLine("               color: black;")
                            .AppendLine("               line-height: 22px;")
                            .AppendLine("             }")

                            .AppendLine(".bukken_box {")
                            .AppendLine("              background: none repeat scroll 0px 0px #ffffff;")
                            .AppendLine("              border-radius: 5px 5px 0px 0px;")
                            .AppendLine("              -webkit-border-radius: 5px 5px 0px 0px;")
                            .AppendLine("              -moz-border-radius: 5px 5px 0px 0px;")
                            .AppendLine("              border: 1px solid #c4c4c4;")
                            .AppendLine("              box-shadow: 0px 0px 5px 0px rgba(163, 163, 163, 0.4);")
                            .AppendLine("              -webkit-box-shadow: 0px 0px 5px 0px rgba(163, 163, 163, 0.4);")
                            .AppendLine("              -moz-box-shadow: 0px 0px 5px 0px rgba(163, 163, 163, 0.4);")
                            .AppendLine("              margin: 5px 3px;")
                            .AppendLine("              padding-left: 1px;")
                            .AppendLine("            }")


                            .AppendLine(".header2 {")
                            .AppendLine("           background: #e6e9ea;")
                            .AppendLine("           background: linear-gradient(to bottom, #ffffff 0px, #f9f9f9 4%, #e6e9ea 100%);")
                            .AppendLine("           background: -webkit-gradient(linear,left top,left bottom,color-stop(0%,#fff),color-stop(4%,#f9f9f9),color-stop(100%,#e6e9ea));")
                            .AppendLine("           background: -webkit-linear-gradient(top,#fff 0,#f9f9f9 4%,#e6e9ea 100%);")
                            .AppendLine("           background: -moz-linear-gradient(top,#fff 0,#f9f9f9 4%,#e6e9ea 100%);")
                            .AppendLine("           border-radius: 5px 5px 0px 0px;")
                            .AppendLine("           -webkit-border-radius: 5px 5px 0px 0px;")
                            .AppendLine("           -moz-border-radius: 5px 5px 0px 0px;")
                            .AppendLine("           box-shadow: 0px -2px 2px 0px rgba(196, 196, 196, 0.5) inset;")
                            .AppendLine("           -webkit-box-shadow: 0px -2px 2px 0px rgba(196, 196, 196, 0.5) inset;")
                            .AppendLine("           -moz-box-shadow: 0px -2px 2px 0px rgba(196, 196, 196, 0.5) inset;")
                            .AppendLine("           color: #333333;")
                            .AppendLine("           font-size: 13px;")
                            .AppendLine("           font-weight: bold;")
                            .AppendLine("           margin: 0px;")
                            .AppendLine("           overflow: hidden;")
                            .AppendLine("           padding: 7px 0px 7px 5px;")
                            .AppendLine("           text-overflow: ellipsis;")
                            .AppendLine("           white-space: nowrap;")
                            .AppendLine("         }")

                            .AppendLine(".bukken_icon {")
                            .AppendLine("     background: #ff8c00;")
                            .AppendLine("     color: #ffffff;")
                            .AppendLine("     display: inline-block;")
                            .AppendLine("     font-size: 11px;")
                            .AppendLine("     font-weight: normal;")
                            .AppendLine("     margin: 1px 5px 1px 0px;")
                            .AppendLine("     padding: 2px 4px;")
                            .AppendLine("}")

                            .AppendLine(".images {")
                            .AppendLine("          padding: 0;")
                            .AppendLine("          margin: 0;")
                            .AppendLine("          height: 60px;")
                            .AppendLine("          width: 80px;")
                            .AppendLine("          text-align: center;")
                            .AppendLine("        }")

                            .AppendLine(".price {")
                            .AppendLine("         font-size: 16px;")
                            .AppendLine("         font-weight: bold;")
                            .AppendLine("         color: #ff0000;")
                            .AppendLine("       }")


                            .AppendLine(".link_arrow {")
                            ' Background image paths are resolved relative to the stylesheet's own
                            ' folder, so moving the css folder changes which option folder they
                            ' point to.
                            .AppendLine("              background: url(""../../option/link_arrow.png"") no-repeat scroll right center transparent;")
                            .AppendLine("              padding: 5px 20px 5px 5px;")
                            .AppendLine("            }")


                            .AppendLine(".no_link_arrow {")
                            .AppendLine("                 background: url(""../../option/no_link_arrow.png"") no-repeat scroll right center transparent;")
                            .AppendLine("                 padding: 5px 20px 5px 5px;")
                            .AppendLine("               }")

                            .AppendLine(".icon {")
                            .AppendLine("        height: 20px;")
                            .AppendLine("      }")


                            .AppendLine(".delete, .rename {")
                            .AppendLine("          width: 52px;")
                            .AppendLine("          height: 52px;")
                            .AppendLine("        }")

                            .AppendLine(".delete button, .rename button {")
                            .AppendLine("                 width: 50px;")
                            .AppendLine("                 height: 50px;")
                            .AppendLine("                font-weight: bold;")
                            .AppendLine("                color: #FFFFFF;")
                            .AppendLine("                background: #999999;")
                            .AppendLine("                border: 1px solid #999999;")
                            .AppendLine("                text-shadow: 2px 2px 2px #666666;")
                            .AppendLine("                border-radius: 5px;")
                            .AppendLine("                -webkit-border-radius: 5px;")
                            .AppendLine("                -moz-border-radius: 5px;")
                            .AppendLine("                background: -webkit-gradient(linear, left top, left bottom, from(#CCCCCC), to(#999999));")
                            .AppendLine("                background: -moz-linear-gradient(top, #CCCCCC, #999999);")
                            .AppendLine("               }")

                            .AppendLine("#contents a {")
                            .AppendLine("              text-decoration: none;")
                            .AppendLine("            }")
                        End With
                    Case 2
                        strFileName = VBAddBackslash(AppPath) & "B_Html\g\css\tou_detail.css"
                        If IO.File.Exists(strFileName) Then IO.File.Delete(strFileName)
                        With buff
                            .AppendLine(".header1 {")
                            .AppendLine("           background: linear-gradient(to bottom, #696969 0px, #666666 4%, #333333 100%);")
                            .AppendLine("           background: -webkit-gradient(linear,left top,left bottom,color-stop(0%,#696969),color-stop(4%,#666666),color-stop(100%,#333333));")
                            .AppendLine("           background: -webkit-linear-gradient(top,#696969 0,#666666 4%,#333333 100%);")
                            .AppendLine("           background: -moz-linear-gradient(top,#696969 0,#666666 4%,#333333 100%);")
                            .AppendLine("           display: block;")
                            .AppendLine("           border: 1px solid #666666;")
                            .AppendLine("           color: #ffffff;")
                            .AppendLine("           font-size: 16px;")
                            .AppendLine("           font-weight: bold;")
                            .AppendLine("           margin: 0;")
                            .AppendLine("           overflow: hidden;")
                            .AppendLine("           padding: 5px 2px;")
                            .AppendLine("           text-shadow: 0 1px 0 rgba(0, 0, 0, 0.5);")
                            .AppendLine("           text-overflow: ellipsis;")
                            .AppendLine("           white-space: nowrap;")
                            .AppendLine("         }")


                            .AppendLine(".header2 {")
                            .AppendLine("           background: #e6e9ea;")
                            .AppendLine("           background: linear-gradient(to bottom, #f9f9f9, #e6e9ea);")
                            .AppendLine("           background: -webkit-gradient(linear,left top,left bottom, from(#f9f9f9), to(#e6e9ea));")
                            .AppendLine("           background: -webkit-linear-gradient(top,#f9f9f9, #e6e9ea);")
                            .AppendLine("           background: -moz-linear-gradient(top,#f9f9f9, #e6e9ea);")
                            .AppendLine("           display: block;")
                            .AppendLine("           border: 1px solid #b4b4b4;")
                            .AppendLine("           color: #ff8c00;")
                            .AppendLine("           font-size: 16px;")
                            .AppendLine("           font-weight: bold;")
                            .AppendLine("           margin: 0;")
                            .AppendLine("           overflow: hidden;")
                            .AppendLine("           padding: 5px 2px;")
                            .AppendLine("           text-shadow: 0 1px 0 #c5c5c5;")
                            .AppendLine("           text-overflow: ellipsis;")
                            .AppendLine("           white-space: nowrap;")
                            .AppendLine("         }")

                            .AppendLine(".header3 {")
                            .AppendLine("           background: #e6e9ea;")
                            .AppendLine("           background: linear-gradient(to bottom, #ffffff 0px, #f9f9f9 4%, #e6e9ea 100%);")
                            .AppendLine("           background: -webkit-gradient(linear,left top,left bottom,color-stop(0%,#fff),color-stop(4%,#f9f9f9),color-stop(100%,#e6e9ea));")
                            .AppendLine("           background: -webkit-linear-gradient(top,#fff 0,#f9f9f9 4%,#e6e9ea 100%);")
                            .AppendLine("           background: -moz-linear-gradient(top,#fff 0,#f9f9f9 4%,#e6e9ea 100%);")
                            .AppendLine("           display: block;")
                            .AppendLine("           font-size: 16px;")
                            .AppendLine("           font-weight: bold;")
                            .AppendLine("           margin: 0;")
                            .AppendLine("           overflow: hidden;")
                            .AppendLine("           padding: 12px 0 12px 15px;")
                            .AppendLine("           position: relative;")
                            .AppendLine("           text-overflow: ellipsis;")
                            .AppendLine("           text-shadow: 1px 1px 1px #c0c0c0;")
                            .AppendLine("           border-top: 1px solid #B4B4B4;")
                            .AppendLine("           white-space: nowrap;")
                            .AppendLine("         }")

                            ' The before box draws a rounded 5-pixel bar at the left edge, inset
                            ' from the top and bottom by 28% of the heading's height. header3 is
                            ' position: relative, so the absolutely placed bar stays within the
                            ' heading.
                            .AppendLine(".header3:before {")
                            .AppendLine("           display: block;")
                            .AppendLine("           content: """";")
                            .AppendLine("           position: absolute;")
                            .AppendLine("           top: 28%;")
                            .AppendLine("           left: 5px;")
                            .AppendLine("           bottom: 28%;")
                            .AppendLine("           width: 5px;")
                            .AppendLine("           border-radius: 3px;")
                            .AppendLine("           -webkit-border-radius: 3px;")
                            .AppendLine("           -moz-border-radius: 3px;")
                            .AppendLine("           background: #FF8C00;")
                            .AppendLine("           box-shadow: 1px 1px 1px #444444 inset;")
                            .AppendLine("           -webkit-box-shadow: 1px 1px 1px #999999 inset;")
                            .AppendLine("           -moz-box-shadow: 1px 1px 1px #999999 inset;")
                            .AppendLine("          }")

                            .AppendLine("#images{")
                            .AppendLine("           margin: 10px 0 10px 0;")
                            .AppendLine("           padding: 7px 2px 2px 2px;")
                            .AppendLine("       }")


                            .AppendLine("#images ul {")
                            .AppendLine("             list-style-type:none;")
                            .AppendLine("             margin:0px;")
                            .AppendLine("             padding:0px;")
                            .AppendLine("             text-align: center;")
                            .AppendLine("        }")

                            .AppendLine("#images li {")
                            .AppendLine("             margin:0px;")
                            .AppendLine("             padding:0px;")
                            .AppendLine("        }")

                            .AppendLine("#no_images_main {")
                            .AppendLine("           padding: 5px;")
                            .AppendLine("           text-align: center;")
                            .AppendLine("                }")

                            .AppendLine(".contents table {")
                            .AppendLine("           border-collapse: collapse;")
                            .AppendLine("           width: 100%;")
                            .AppendLine("                }")

                            .AppendLine(".contents td {")
                            .AppendLine("           border: 1px solid #B4B4B4;")
                            .AppendLine("           padding: 5px;")
                            .AppendLine("           line-height: 1.43;")
                            .AppendLine("             }")

                            .AppendLine(".contents label {")
                            .AppendLine("           white-space: pre;")
                            .AppendLine("                }")

                            .AppendLine(".items {")
                            .AppendLine("         background-color: #eeeeee;")
                            .AppendLine("         color: #696969;")
                            .AppendLine("         font-size: 13px;")
                            .AppendLine("         font-weight: bold;")
                            .AppendLine("         width: 100px;")
                            .AppendLine("       }")

                            .AppendLine(".values {")
                            .AppendLine("          font-size: 13px;")
                            .AppendLine("        }")

                            .AppendLine(".price {")
                            .AppendLine("         color: #ff0000;")
                            .AppendLine("         font-weight: bold;")
                            .AppendLine("       }")

                            .AppendLine("#map {")
                            .AppendLine("       display: table;")
                            .AppendLine("       width: 100%;")
                            .AppendLine("     }")

                            .AppendLine("#map a {")
                            .AppendLine("        background: linear-gradient(to bottom, #696969, #666666);")
                            .AppendLine("        background: -webkit-gradient(linear,left top,left bottom, from(#696969), to(#666666));")
                            .AppendLine("        background: -webkit-linear-gradient(top,#696969, #666666);")
                            .AppendLine("        background: -moz-linear-gradient(top,#696969, #666666);")
                            .AppendLine("        border-radius: 5px;")
                            .AppendLine("        -webkit-border-radius: 5px;")
                            .AppendLine("        -moz-border-radius: 5px;")
                            .AppendLine("        text-shadow: 2px 2px 2px #333333;")
                            .AppendLine("        border: 1px solid #666666;")
                            .AppendLine("        display: inline-block;")
                            .AppendLine("        padding: 7px 2px;")
                            .AppendLine("        text-decoration: none;")
                            .AppendLine("        color: #ffffff;")
                            .AppendLine("        font-size: 12px;")
                            .AppendLine("        font-weight: bold;")
                            .AppendLine("        width: 100%;")
                            .AppendLine("        text-align: center;")
                            .AppendLine("}")

                            .AppendLine("#map_address {")
                            .AppendLine("               display: table-cell;")
                            .AppendLine("               vertical-align:middle;")
                            .AppendLine("             }")

                            .AppendLine("#map_btn {")
                            .AppendLine("           display: table-cell;")
                            .AppendLine("           padding: 3px 5px;")
                            .AppendLine("           width: 70px;")
                            .AppendLine("           vertical-align: middle;")
                            .AppendLine("         }")

                            .AppendLine(".image {")
                            .AppendLine("          margin: 10px 0 0 0;")
                            .AppendLine("          text-align: center;")
                            .AppendLine("        }")

                            .AppendLine(".bukken_box {")
                            .AppendLine("              background: none repeat scroll 0px 0px #ffffff;")
                            .AppendLine("              border-radius: 5px 5px 5px 5px;")
                            .AppendLine("              -webkit-border-radius: 5px 5px 5px 5px;")
                            .AppendLine("              -moz-border-radius: 5px 5px 0px 0px;")
                            .AppendLine("              border: 1px solid #c4c4c4;")
                            .AppendLine("              box-shadow: 0px 0px 5px 0px rgba(163, 163, 163, 0.4);")
                            .AppendLine("              -webkit-box-shadow: 0px 0px 5px 0px rgba(163, 163, 163, 0.4);")
                            .AppendLine("              -moz-box-shadow: 0px 0px 5px 0px rgba(163, 163, 163, 0.4);")
                            .AppendLine("              margin: 5px 3px;")
                            .AppendLine("              font-size: 14px;")
                            .AppendLine("              // padding-left: 1px;")
                            .AppendLine("            }")

                            .AppendLine(".bukken_box table {")
                            .AppendLine("             width: 100%;")
                            .AppendLine("            }")


                            .AppendLine(".bukken_box a {")
                            .AppendLine("               text-decoration: none;")
                            .AppendLine("               color: #333333;")
                            .AppendLine("              }")


                            .AppendLine(".bukken_box dl {")
                            .AppendLine("               margin: 0px;")
                            .AppendLine("               color: black;")
                            .AppendLine("              }")

                            .AppendLine(".bukken_image {")
                            .AppendLine("          padding: 0;")
                            .AppendLine("          margin: 0;")
                            .AppendLine("          height: 60px;")
                            .AppendLine("          width: 80px;")
                            .AppendLine("          text-align: center;")
                            .AppendLine("        }")

                            .AppendLine(".link_arrow {")
                            .AppendLine("              background: url(""../../option/link_arrow.png"") no-repeat scroll right center transparent;")
                            .AppendLine("              padding: 5px 20px 5px 5px;")
                            .AppendLine("            }")


                            .AppendLine(".no_link_arrow {")
                            .AppendLine("              background: url(""../../option/no_link_arrow.png"") no-repeat scroll right center transparent;")
                            .AppendLine("              padding: 5px 20px 5px 5px;")
                            .AppendLine("               }")

                            .AppendLine("span.kaiinbukken{")
                            .AppendLine("    background-color: #4636D2;")
                            .AppendLine("    color: #fff;")
                            .AppendLine("    display: block;")
                            .AppendLine("    margin: 0 3px 3px 0;")
                            .AppendLine("    padding: 3px;")
                            .AppendLine("    width: 58px;")
                            .AppendLine("    text-align: center;")
                            .AppendLine("}")

                            .AppendLine("span.shoudanbukken{")
                            .AppendLine("    background-color: #3D9B0E;")
                            .AppendLine("    color: #fff;")
                            .AppendLine("    display: block;")
                            .AppendLine("    margin: 0 3px 3px 0;")
                            .AppendLine("    padding: 3px;")
                            .AppendLine("    width: 58px;")
                            .AppendLine("    text-align: center;")
                            .AppendLine("}")

                            .AppendLine("span.seiyakubukken{")
                            .AppendLine("    background-color: #f25b63;")
                            .AppendLine("    color: #fff;")
                            .AppendLine("    display: block;")
                            .AppendLine("    margin: 0 3px 3px 0;")
                            .AppendLine("    padding: 3px;")
                            .AppendLine("    width: 58px;")
                            .AppendLine("    text-align: center;")
                            .AppendLine("}")

                            .AppendLine("span.closebukken{")
                            .AppendLine("    background-color: #686868;")
                            .AppendLine("    color: #fff;")
                            .AppendLine("    display: block;")
                            .AppendLine("    margin: 0 3px 3px 0;")
                            .AppendLine("    padding: 3px;")
                            .AppendLine("    width: 58px;")
                            .AppendLine("    text-align: center;")
                            .AppendLine("}")

                            .AppendLine("#inquiry{")
                            .AppendLine("           background-color: #808080;")
                            .AppendLine("           margin-bottom: 20px;")
                            .AppendLine("           padding: 10px 0 10px 0;")
                            .AppendLine("           text-align: center;")
                            .AppendLine("         }")

                            .AppendLine("                    ")
                            .AppendLine("#inquiry button{")
                            .AppendLine("                      font-size: 18px;")
                            .AppendLine("                      font-weight: bold;")
                            .AppendLine("                      color: #FFA500;")
                            .AppendLine("                      padding: 24px 0 24px 0;")
                            .AppendLine("                      width: 80%;")
                            .AppendLine("                      background: #999999;")
                            .AppendLine("                      border: 1px solid #b4b4b4;")
                            .AppendLine("                      text-shadow: 0.5px 0.5px 0.5px #666666;")
                            .AppendLine("                      box-shadow: none;")
                            .AppendLine("                      border-radius: 5px;")
                            .AppendLine("                      -webkit-border-radius: 5px;")
                            .AppendLine("                      -moz-border-radius: 5px;")
                            .AppendLine("                      background: -webkit-gradient(linear, left top, left bottom, from(#F3F3F3), to(#CDCDCD));")
                            .AppendLine("                      background: -moz-linear-gradient(top, #F3F3F3, #CDCDCD);")
                            .AppendLine("                }")

                            .AppendLine(".caller {")
                            .AppendLine("          background-color: #808080;")
                            .AppendLine("          padding: 15px 0 15px 0;")
                            .AppendLine("          text-align: center;")
                            .AppendLine("        }")


                            .AppendLine(".caller button {")
                            .AppendLine("            font-size: 14px;")
                            .AppendLine("            font-weight: bold;")
                            .AppendLine("            color: #FFFFFF;")
                            .AppendLine("            padding: 5px 0 5px 0;")
                            .AppendLine("            width: 80%;")
                            .AppendLine("            background: #3563FF;")
                            .AppendLine("            background: -webkit-gradient(linear, left top, left bottom, from(#597EFF), to(#3563FF));")
                            .AppendLine("            background: -moz-linear-gradient(top, #597EFF, #3563FF);")
                            .AppendLine("        }")

                        End With
                End Select
                ' GetEncoding("UTF-8") gives an encoder that writes a byte-order mark, so each
                ' stylesheet starts with one.
                FileWrite(strFileName, buff.ToString, System.Text.Encoding.GetEncoding("UTF-8"))


                ' Clearing the buffer after each write keeps one file's rules out of the next
                ' file.
                buff.Clear()
                buff.Length = 0
            Next
        Catch ex As Exception
            ' The error is logged before Exit Sub, and the Finally block still runs afterwards.
            cLogger.LogWrite("[MakeTouCssPh]" & ex.Message, cLogger.MessageType.Err, ex)
            Exit Sub
        Finally
            buff = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' ロックファイル確認
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ChkLockFileExist() As Boolean
        ' The lock file is named outputhplock and lives directly in AppPath; MakeHpLockFile and
        ' DelHpLockFile build the same path.
        Return IO.File.Exists(VBAddBackslash(AppPath) & "outputhplock")
    End Function

    ''' <summary>
    ''' ロックファイル作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub MakeHpLockFile(ByVal UniqueName As String)

        ' Creates or overwrites the lock file with two lines, the current time as yyyy/MM/dd
        ' HH:mm:ss and UniqueName, in Shift_JIS. It does not check whether a lock already exists.
        ' Errors are logged through cLogger and never thrown to the caller.
        Try
            '強制書き込み
            Dim sw As New System.IO.StreamWriter(VBAddBackslash(AppPath) & "outputhplock", False, System.Text.Encoding.GetEncoding("shift_jis"))
            Try
                sw.Write(Format(Now(), "yyyy/MM/dd HH:mm:ss").ToString() & vbCrLf & UniqueName)

            Catch ex As Exception
                cLogger.LogWrite("[MakeHpLockFile]" & ex.Message, cLogger.MessageType.Err, ex)
                ' Exit Sub inside Catch still runs the Finally block, so the writer is closed even
                ' when the write fails.
                Exit Sub
            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                    sw.Dispose()
                End If
            End Try
        Catch ex As Exception
            cLogger.LogWrite("[MakeHpLockFile]" & ex.Message, cLogger.MessageType.Err, ex)
        End Try

    End Sub

    Public Shared Sub DelHpLockFile()
        ' Deletes the lock file if it is present, retrying at once after each exception, with no
        ' pause, for up to 10 attempts. If attempt 1 fails, Continue Do starts attempt 2, and so
        ' on. When attempt 10 fails, the error is logged and the loop exits. A missing file or a
        ' successful delete ends the loop on the first pass.
        Dim KariCont As Integer = 0

        Do
            Try
                KariCont += 1
                ' The existence check runs on every attempt, so if the file disappears between
                ' attempts, the next pass ends without error.
                If ChkLockFileExist() Then
                    IO.File.Delete(VBAddBackslash(AppPath) & "outputhplock")
                End If
            Catch ex As Exception
                If KariCont < 10 Then
                    Continue Do
                End If
                cLogger.LogWrite("[DelHpLockFile]" & ex.Message, cLogger.MessageType.Err, ex)
            End Try
            ' Reached after a pass without an exception, or after the tenth failure has been
            ' logged; it is the only way out of the loop.
            Exit Do
        Loop
    End Sub
End Class
