''' <summary>
''' 設定で変わる規則（会員限定、棟の会員物件、ない設定の既定値、種別ごとのローン、会員のタグ、事業用の追加CSS）
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Each call changes one key in a fresh folder and runs without upload; passing Nothing leaves
    ''' the key out of the file, as the MakeTouPage test uses.
    ''' </summary>
    Private Shared Function RunWith(ByVal key As String, ByVal value As String, Optional ByVal section As String = "Homepage") As String
        Dim app As String = AppRun.NewAppFolder()
        AppRun.SetIni(app, "B_SysHp.ini", section, key, value)
        Assert.True(AppRun.Run(app, "PC01 0 """" 0 0"))
        Return app
    End Function

    <Fact>
    Public Sub 会員限定では会員ページに会員限定の物件だけを出す()
        ' KaiinOnly=1 keeps only member-only 1004 in the member area list, where the default run
        ' lists 1003, 1010, 1001, 1004; the public list is unchanged.
        Dim app As String = RunWith("KaiinOnly", "1")
        Assert.Equal({"1004"}, AppRun.Listings(app, "B_Html/kaiin/area-2k.html"))
        Assert.Equal({"1003", "1010", "1001"}, AppRun.Listings(app, "B_Html/area-2k.html"))
        Assert.True(File.Exists(Path.Combine(app, "B_Html/kaiin/syousai/0/1012dat.html")))
    End Sub

    <Fact>
    Public Sub 棟の会員物件は設定があるときだけ載せる()
        ' ToukaiinAdd=1 puts member-only 1013 in front of building 1's default 1011, 1016, 1012
        ' and links it to its kaiin page.
        Dim app As String = RunWith("ToukaiinAdd", "1")
        Assert.Equal({"1013", "1011", "1016", "1012"}, AppRun.Listings(app, "B_Html/g/syousai/1dat.html"))
        Assert.Contains("../../kaiin/syousai/0/1013dat.html", AppRun.ReadPage(app, "B_Html/g/syousai/1dat.html"))
    End Sub

    <Fact>
    Public Sub 設定ファイルにない項目は既定値になり棟ページを作らない()
        ' Without MakeTouPage the default applies: no building list is written, though the main
        ' list still is.
        Dim app As String = RunWith("MakeTouPage", Nothing)
        Assert.False(File.Exists(Path.Combine(app, "B_Html/g_bukken1.html")))
        Assert.True(File.Exists(Path.Combine(app, "B_Html/b_bukken.html")))
    End Sub

    <Fact>
    Public Sub 事業用のエリア一覧は事業用の追加CSSを読む()
        Dim app As String = RunWith("AddTagCssB", "1", "Jigyo")
        Assert.Contains("href=""option/normal_jigyou_bukken_page.css""", AppRun.ReadPage(app, "B_Html/area3.html"))
    End Sub

    <Fact>
    Public Sub 土地のローンは土地の設定を使い会員の詳細ページは上下とも会員のタグ()
        Dim app As String = AppRun.NewAppFolder()
        ' The T and M pairs differ so that the page shows which was used: land property 1021 must
        ' carry 7 and 25 rather than 3 and 30.
        For Each kv As String() In {({"LoanBonusT", "7"}), ({"LoanSpanT", "25"}), ({"LoanBonusM", "3"}), ({"LoanSpanM", "30"})}
            AppRun.SetIni(app, "B_SysHp.ini", "Homepage", kv(0), kv(1))
        Next
        ' The two rows differ only in 配置位置 (0 and 1) and text; the member detail page must show
        ' both and lose the default お問い合わせは text.
        AppRun.Sql(app, "B8ProDB.mdb", "INSERT INTO HP追加タグマスタ (画面タイプ,配置位置,モード,会員タイプ,物件タイプ,追加テキスト) VALUES (2,0,0,1,0,'会員上タグ'),(2,1,0,1,0,'会員下タグ')")
        Assert.True(AppRun.Run(app, "PC01 0 """" 0 0"))
        Dim land As String = AppRun.ReadPage(app, "B_Html/syousai/0/1021dat.html")
        Assert.Contains("name=""bonus"" value=""7""", land)
        Assert.Contains("name=""years"" value=""25""", land)
        Dim member As String = AppRun.ReadPage(app, "B_Html/kaiin/syousai/0/1012dat.html")
        Assert.Contains("会員上タグ", member)
        Assert.Contains("会員下タグ", member)
        Assert.DoesNotContain("お問い合わせは", member)
    End Sub

End Class
