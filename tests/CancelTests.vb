''' <summary>
''' キャンセル、棟やデータの読み込みのエラーによる中止、ロックファイル
''' </summary>
Public Class CancelTests

    <Fact>
    Public Sub キャンセルするとメッセージを出して閉じアップロードせずロックファイルを消す()
        Dim app As String = AppRun.NewAppFolder()
        ' 物件を10倍にして、実行中にボタンを押せるだけの時間をとる
        Dim copies As New StringBuilder("CREATE TEMP TABLE t AS SELECT * FROM B_取扱物件;")
        ' The temp copy is never refilled, so each of the ten passes raises the same rows' 物件番号 by
        ' another 10000 (1001 becomes 11001, then 21001, up to 101001) and appends them, ending
        ' with eleven times the original rows.
        For i As Integer = 1 To 10
            copies.Append("UPDATE t SET 物件番号=物件番号+10000; INSERT INTO B_取扱物件 SELECT * FROM t;")
        Next
        AppRun.Sql(app, "B8ProDB.mdb", copies.ToString())
        ' With these arguments a completed run starts ZipUpload.exe (see UploadTests), so a
        ' missing call log at the end shows that the cancel skipped the upload.
        Dim p = AppRun.Start(app, "PC01 1 """" 1 0")
        Dim button As String = AppRun.FindWindow("キャンセル", 60)
        Assert.NotEqual("", button)
        Dim lockFile As String = Path.Combine(app, "outputhplock")
        Dim limit As Date = Now.AddSeconds(30)
        ' Waits up to 30 seconds for the lock file, whose second line must hold PC01, the first
        ' argument, before the button is clicked.
        Do Until File.Exists(lockFile) OrElse Now > limit
            Threading.Thread.Sleep(100)
        Loop
        Assert.Equal("PC01", File.ReadAllLines(lockFile, AppRun.SJIS)(1))
        Assert.False(p.HasExited, "実行中")
        AppRun.Click(button)
        Dim msg As String = AppRun.FindWindow("キャンセル", 120, button)
        Assert.NotEqual("", msg)
        AppRun.SendKey(msg, "Return")
        Assert.True(p.WaitForExit(60000))
        Assert.False(File.Exists(lockFile), "ロックファイル")
        ' The upload is started without waiting for it, so the test pauses three seconds before
        ' checking that no call was logged.
        Threading.Thread.Sleep(3000)
        Assert.False(File.Exists(Path.Combine(app, "standin_calls.log")), "アップロード")
    End Sub

    <Fact>
    Public Sub 棟やデータの読み込みでエラーになるとメッセージを出して閉じアップロードしない()
        ' 棟のテンプレートがない場合と、特選のファイル名が空の場合
        For Each breakApp As Action(Of String) In {
                Sub(a) File.Delete(Path.Combine(a, "B_Temp", "TempTou", "DesignTemplate_TK.txt")),
                Sub(a) AppRun.Sql(a, "B8ProDB.mdb", "UPDATE 特選マスタ SET ファイル名=NULL WHERE 特選No=2")}
            ' Each break gets its own fresh folder, so the second case does not also lack the
            ' template.
            Dim app As String = AppRun.NewAppFolder()
            breakApp(app)
            Dim p = AppRun.Start(app, "PC01 1 """" 1 0")
            Dim msg As String = AppRun.FindWindow("エラー", 120)
            Assert.NotEqual("", msg)
            AppRun.SendKey(msg, "Return")
            Assert.True(p.WaitForExit(60000))
            Assert.False(File.Exists(Path.Combine(app, "outputhplock")))
            Threading.Thread.Sleep(3000)
            Assert.False(File.Exists(Path.Combine(app, "standin_calls.log")))
        Next
    End Sub

End Class
