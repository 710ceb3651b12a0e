''' <summary>
''' 実行後のアップロード（ZipUpload.exe / upload.exe / OuterFtpCmdHp）と Version ファイル
''' </summary>
Public Class UploadTests

    ''' <summary>記録用の代役が書いた呼び出しを待って読む（Shell は待たないため）</summary>
    Private Shared Function Calls(ByVal app As String, ByVal expectAny As Boolean) As String
        Dim file As String = Path.Combine(app, "standin_calls.log")
        ' Waits 30 seconds when a call is expected but only 5 when none is, so the no-upload cases
        ' still allow a late call to show up; the half second after gives the file time to be
        ' completed before reading.
        Dim limit As Date = Now.AddSeconds(If(expectAny, 30, 5))
        Do Until IO.File.Exists(file) OrElse Now > limit
            Threading.Thread.Sleep(200)
        Loop
        Threading.Thread.Sleep(500)
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file).Trim(), "")
    End Function

    ''' <summary>
    ''' Upload runs only when the second argument is 1. With the third at 1, ZipUpload.exe gets -a,
    ''' or -m when the fourth is 1; with it at 0, upload.exe gets server b_dream2000, or localhost
    ''' when the fourth is 1, plus -z and the folder when CommandLine is set. UseFtpClient=1 records
    ''' upload.exe with no options.
    ''' </summary>
    <Theory>
    <InlineData("0 """" 0 0", 0, "B_Html", "")>
    <InlineData("1 """" 1 0", 0, "B_Html", "ZipUpload.exe -a -r")>
    <InlineData("1 """" 1 1", 0, "B_Html", "ZipUpload.exe -m -r")>
    <InlineData("1 """" 0 0", 0, "", "upload.exe -S b_dream2000 -m -f -q")>
    <InlineData("1 """" 0 1", 0, "", "upload.exe -S localhost -m -f -q")>
    <InlineData("1 """" 0 0", 0, "B_Html", "upload.exe -S b_dream2000 -z B_Html -m -f -q")>
    <InlineData("1 """" 0 1", 0, "B_Html", "upload.exe -S localhost -z B_Html -m -f -q")>
    <InlineData("1 """" 0 0", 1, "B_Html", "upload.exe")>
    Public Sub 引数と設定に応じたアップロードを起動する(ByVal args As String, ByVal useFtpClient As Integer, ByVal commandLine As String, ByVal expected As String)
        Dim app As String = AppRun.NewAppFolder()
        AppRun.SetIni(app, "B_SysCfg.ini", "Upload", "UseFtpClient", useFtpClient.ToString())
        AppRun.SetIni(app, "B_SysCfg.ini", "Upload", "CommandLine", If(commandLine = "", Nothing, commandLine))
        Assert.True(AppRun.Run(app, "PC01 " & args))
        Dim recorded As String = Calls(app, expected <> "")
        If expected = "" Then
            Assert.Equal("", recorded)
        Else
            ' Trim drops the trailing newline, so no line feed left means a single line was
            ' recorded.
            Assert.StartsWith(expected & " |", recorded)
            Assert.DoesNotContain(vbLf, recorded)
        End If
    End Sub

    <Fact>
    Public Sub 親プログラムがあればVersionを書きなければ書かない()
        Dim app As String = AppRun.NewAppFolder()
        Assert.True(AppRun.Run(app, "PC01 0 """" 0 0"))
        Assert.EndsWith(" 1.0.0.0", AppRun.ReadPage(app, "B_Html/Version").Trim())

        Dim app2 As String = AppRun.NewAppFolder()
        File.Delete(Path.Combine(app2, "B8Pro.exe"))
        Assert.True(AppRun.Run(app2, "PC01 0 """" 0 0"))
        Assert.False(File.Exists(Path.Combine(app2, "B_Html", "Version")))
    End Sub

End Class
