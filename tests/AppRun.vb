Imports System.Diagnostics

''' <summary>
''' テスト用：ビルドされたOutputHPを一時フォルダへ複写し、利用者と同じ起動方法（mono、MONO_IOMAP=all、LANG=ja_JP.UTF-8、Xvfb上）で実行する
''' </summary>
Public Class AppRun

    ''' <summary>
    ''' Copies the built program into a fresh temporary folder, rewrites its CP932 INI files, runs
    ''' it under mono with MONO_IOMAP=all and LANG=ja_JP.UTF-8, presses its dialogs through xdotool,
    ''' and reads back pages, logs and sqlite3 results. A test usually calls NewAppFolder first,
    ''' then SetIni, then Run or Start, and drives windows with FindWindow, SendKey and Click while
    ''' the process runs. SJIS is the shared code page for INI files, pages and logs.
    ''' </summary>
    Public Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    ''' <summary>ビルド出力（src/bin/構成/net48）</summary>
    Public Shared Function ProgramDir() As String
        Dim here As String = Path.GetDirectoryName(GetType(AppRun).Assembly.Location)
        ' The test assembly sits in bin/<config>/net48, so the parent folder's name, for example
        ' Debug, picks the same configuration of the program build.
        Dim config As String = New DirectoryInfo(here).Parent.Name
        Dim d As DirectoryInfo = New DirectoryInfo(here)
        ' Walks upward from the test output until the folder holding src/OutputHP.vbproj, the
        ' repository root, is found.
        Do Until File.Exists(Path.Combine(d.FullName, "src", "OutputHP.vbproj"))
            d = d.Parent
        Loop
        Return Path.Combine(d.FullName, "src", "bin", config, "net48")
    End Function

    ''' <summary>プログラム一式を新しいアプリフォルダへ複写する</summary>
    Public Shared Function NewAppFolder() As String
        Dim dest As String = Path.Combine(Path.GetTempPath(), "outputhp-tests", Guid.NewGuid().ToString("N"))
        CopyDir(ProgramDir(), dest)
        Return dest
    End Function

    Private Shared Sub CopyDir(ByVal src As String, ByVal dest As String)
        Directory.CreateDirectory(dest)
        ' ビルド出力で実行したときの結果（ページ、ログ、ロック、呼び出し記録）は持ち込まない
        For Each f As String In Directory.GetFiles(src)
            Dim name As String = Path.GetFileName(f)
            If Not name.EndsWith(".html") AndAlso name <> "Version" AndAlso name <> "outputhplock" AndAlso name <> "standin_calls.log" Then File.Copy(f, Path.Combine(dest, name))
        Next
        For Each d As String In Directory.GetDirectories(src)
            ' B_log is skipped at every depth because each copy is recursive.
            If Path.GetFileName(d) <> "B_log" Then CopyDir(d, Path.Combine(dest, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>INIファイル（CP932）のキーを書き換える。無ければ節の末尾に加え、Nothingなら消す</summary>
    Public Shared Sub SetIni(ByVal app As String, ByVal iniName As String, ByVal section As String, ByVal key As String, ByVal value As String)
        Dim file As String = Path.Combine(app, "B_system", iniName)
        Dim lines As New List(Of String)(IO.File.ReadAllLines(file, SJIS))
        Dim inSection As Boolean = False
        Dim insertAt As Integer = -1
        ' Only the first header matching the section counts; the loop exits at the next header.
        ' Lines before any header are ignored.
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") Then
                If inSection Then Exit For
                inSection = String.Equals(t, "[" & section & "]", StringComparison.OrdinalIgnoreCase)
                If inSection Then insertAt = i + 1
            ElseIf inSection AndAlso t.Split("="c)(0).Trim().Equals(key, StringComparison.OrdinalIgnoreCase) Then
                If value Is Nothing Then lines.RemoveAt(i) Else lines(i) = key & "=" & value
                IO.File.WriteAllLines(file, lines, SJIS)
                Return
            ElseIf inSection AndAlso t <> "" Then
                ' Tracks the line after the section's last non-blank line. With [A] at 0, a key at
                ' 1, a blank at 2 and [B] at 3, insertAt is 2, so the blank line stays before [B].
                insertAt = i + 1
            End If
        Next
        If value Is Nothing Then Return
        ' If the section is missing, its header and the key are added at the end of the file.
        If insertAt < 0 Then
            lines.Add("[" & section & "]")
            insertAt = lines.Count
        End If
        lines.Insert(insertAt, key & "=" & value)
        IO.File.WriteAllLines(file, lines, SJIS)
    End Sub

    ''' <summary>起動して終わるまで待つ。終わらなければ強制終了してFalse</summary>
    Public Shared Function Run(ByVal app As String, ByVal args As String, Optional ByVal timeoutSec As Integer = 300) As Boolean
        Dim p As Process = Start(app, args)
        ' The timeout is in seconds, so the default of 300 waits 300000 ms.
        If p.WaitForExit(timeoutSec * 1000) Then Return True
        p.Kill()
        Return False
    End Function

    Public Shared Function Start(ByVal app As String, ByVal args As String) As Process
        ' args goes to the command line unchanged, so the caller quotes any argument that holds
        ' spaces.
        Dim psi As New ProcessStartInfo("mono", "OutputHP.exe " & args)
        psi.WorkingDirectory = app
        ' Setting EnvironmentVariables requires UseShellExecute to be False.
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("LANG") = "ja_JP.UTF-8"
        Return Process.Start(psi)
    End Function

    ''' <summary>X上のウィンドウを題名で探す（xdotool）。見つかればそのID、無ければ""。except のIDは除く</summary>
    Public Shared Function FindWindow(ByVal title As String, ByVal timeoutSec As Integer, Optional ByVal except As String = "") As String
        Dim limit As Date = Now.AddSeconds(timeoutSec)
        Do
            ' The pattern "." matches any non-empty window name. Titles are compared exactly after
            ' trimming, and except skips a window that was already handled.
            For Each id As String In Xdotool("search --name .").Split(CChar(vbLf))
                If id.Trim() <> "" AndAlso id.Trim() <> except AndAlso Xdotool("getwindowname " & id.Trim()).Trim() = title Then Return id.Trim()
            Next
            Threading.Thread.Sleep(500)
        Loop While Now < limit
        Return ""
    End Function

    ''' <summary>ウィンドウにキーを送る（メッセージボックスに答える）</summary>
    Public Shared Sub SendKey(ByVal windowId As String, ByVal key As String)
        ' The --sync option waits until the window is active, so the key reaches the message box.
        Xdotool("windowactivate --sync " & windowId)
        Xdotool("key --window " & windowId & " " & key)
    End Sub

    ''' <summary>ウィンドウ（ボタン）をクリックする</summary>
    Public Shared Sub Click(ByVal windowId As String)
        Xdotool("mousemove --window " & windowId & " 5 5 click 1")
    End Sub

    Private Shared Function Xdotool(ByVal args As String) As String
        Return Output("xdotool", args)
    End Function

    ''' <summary>コマンドを実行し、標準出力（UTF-8）を返す</summary>
    Private Shared Function Output(ByVal command As String, ByVal args As String) As String
        Dim psi As New ProcessStartInfo(command, args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.StandardOutputEncoding = Encoding.UTF8
        Dim p As Process = Process.Start(psi)
        ' Standard output is read to the end before waiting for exit, so a full pipe cannot block
        ' the child.
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text
    End Function

    ''' <summary>アプリフォルダからの相対パスのファイルを読む（Shift_JIS、BOMがあればUTF-8）</summary>
    Public Shared Function ReadPage(ByVal app As String, ByVal relPath As String) As String
        ' Backslashes become slashes so Windows-style relative paths resolve on Linux. With
        ' detectEncoding True, a BOM overrides Shift_JIS.
        Using sr As New StreamReader(Path.Combine(app, relPath.Replace("\", "/")), SJIS, True)
            Return sr.ReadToEnd()
        End Using
    End Function

    ''' <summary>ページに出る物件番号（Bk1001 などの表示）を出た順に重複なく</summary>
    Public Shared Function Listings(ByVal app As String, ByVal page As String) As List(Of String)
        ' Only the digits are captured, so "Bk1001" and "Bm1001" both give "1001" once. Numbers
        ' outside 1000–1099 are not matched.
        Return Text.RegularExpressions.Regex.Matches(ReadPage(app, page), "B[kmtzi](10\d\d)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).Distinct().ToList()
    End Function

    ''' <summary>その日のログ</summary>
    Public Shared Function ReadLog(ByVal app As String) As String
        Dim dir As String = Path.Combine(app, "B_log", "OutputHp")
        If Not Directory.Exists(dir) Then Return ""
        Return String.Join(vbLf, Directory.GetFiles(dir).Select(Function(f) IO.File.ReadAllText(f, SJIS)))
    End Function

    ''' <summary>アプリフォルダの B_db のデータベースに sqlite3 で問い合わせ、結果の文字列を返す</summary>
    Public Shared Function Sql(ByVal app As String, ByVal dbName As String, ByVal query As String) As String
        ' The database path and the query are each wrapped in double quotes. Trim removes the
        ' trailing newline from sqlite3's output.
        Return Output("sqlite3", """" & Path.Combine(app, "B_db", dbName) & """ """ & query & """").Trim()
    End Function

End Class
