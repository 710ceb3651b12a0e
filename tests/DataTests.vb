''' <summary>
''' データの読み込み（Jet の代わり）と設定の読み込み
''' </summary>
<Collection("既定の実行")>
Public Class DataTests
    Private ReadOnly run As DefaultRun

    ''' <summary>
    ''' xUnit builds the DefaultRun fixture once for the 既定の実行 collection and passes the same
    ''' instance to every test class in it.
    ''' </summary>
    Public Sub New(ByVal run As DefaultRun)
        Me.run = run
    End Sub

    <Fact>
    Public Sub 全データを読み込み作業用DBから非公開物件を除く()
        Assert.True(run.Finished)
        Dim log As String = AppRun.ReadLog(run.App)
        Assert.Contains("物件データ：25", log)
        Assert.Contains("棟データ：", log)
        Assert.DoesNotContain("GetDataFromSqlエラー", log)
        Assert.DoesNotContain("UpdateDataエラー", log)
        ' Rows with HP公開=0 are gone from the work DB yet remain in the copy DB, so only the work
        ' copy was pruned.
        Assert.Equal("0", AppRun.Sql(run.App, "B8ProDBWorkHp.mdb", "SELECT COUNT(*) FROM B_取扱物件 WHERE HP公開=0"))
        Assert.NotEqual("0", AppRun.Sql(run.App, "B8ProDBCopyHp.mdb", "SELECT COUNT(*) FROM B_取扱物件 WHERE HP公開=0"))
    End Sub

    <Fact>
    Public Sub 設定ファイルの値とない項目の既定値が使われる()
        ' 会社名は B_SysCfg.ini から、利回りの説明（Rimawari）はファイルにないため既定値
        Assert.Contains("株式会社サンプル不動産", run.Page("B_Html/b_bukken.html"))
        Assert.Contains("1年間の賃料収入を購入価格で除して", run.Page("B_Html/i/syousai/0/1031.html"))
    End Sub

End Class
