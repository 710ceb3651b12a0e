''' <summary>
''' 起動：引数の検査とロックファイル
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub 引数が足りないとメッセージを出して閉じロックファイルを残さない()
        Dim app As String = AppRun.NewAppFolder()
        ' Only two arguments are given; the app must show パラメータ不正 and keep running until the
        ' message is dismissed, then leave no lock file.
        Dim p = AppRun.Start(app, "PC01 0")
        Dim id As String = AppRun.FindWindow("パラメータ不正", 60)
        Assert.NotEqual("", id)
        Assert.False(p.HasExited)
        AppRun.SendKey(id, "Return")
        Assert.True(p.WaitForExit(60000))
        Assert.False(File.Exists(Path.Combine(app, "outputhplock")))
    End Sub

End Class
