''' <summary>
''' Design 1 と棟ページのテンプレート
''' </summary>
Public Class TemplateTests

    <Fact>
    Public Sub テンプレートから作るページにプレースホルダが残らない()
        Dim app As String = AppRun.NewAppFolder()
        ' With Design set to 1, the list, detail and both building pages are each checked for
        ' leftover [[ % text, and the detail page for the company name and property number.
        AppRun.SetIni(app, "B_SysHp.ini", "Homepage", "Design", "1")
        Assert.True(AppRun.Run(app, "PC01 0 """" 0 0"))
        Dim pages As New List(Of String) From {"B_Html/b_bukken.html", "B_Html/syousai/0/1001dat.html", "B_Html/g_bukken1.html", "B_Html/g/syousai/1dat.html"}
        For Each page As String In pages
            Dim html As String = AppRun.ReadPage(app, page)
            Assert.DoesNotContain("[[ %", html)
        Next
        Assert.Contains("株式会社サンプル不動産", AppRun.ReadPage(app, "B_Html/syousai/0/1001dat.html"))
        Assert.Contains("1001", AppRun.ReadPage(app, "B_Html/syousai/0/1001dat.html"))
    End Sub

End Class
