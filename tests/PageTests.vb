''' <summary>
''' 出荷時の設定とデータで書かれるページ（一覧、会員、詳細、棟）
''' </summary>
<Collection("既定の実行")>
Public Class PageTests
    Private ReadOnly run As DefaultRun

    Public Sub New(ByVal run As DefaultRun)
        Me.run = run
    End Sub

    ''' <summary>
    ''' Equal on the returned list checks order as well as membership, so every expectation below
    ''' also fixes the listing order.
    ''' </summary>
    Private Function Listings(ByVal page As String) As List(Of String)
        Return AppRun.Listings(run.App, page)
    End Function

    Private Function Exists(ByVal page As String) As Boolean
        Return File.Exists(Path.Combine(run.App, page))
    End Function

    <Fact>
    Public Sub 駅別と条件別の一覧に属する物件だけが並ぶ()
        Assert.Contains("href=""#Train1""", run.Page("B_Html/b_bukken.html"))
        Assert.Contains("href=""1-1k.html""", run.Page("B_Html/b_bukken.html"))
        Assert.True(Exists("B_Html/b_bukken3.html"))
        Assert.Equal({"1009", "1001"}, Listings("B_Html/1-1k.html"))
        Assert.Equal({"1001"}, Listings("B_Html/newk.html"))
        Assert.Equal({"1009", "1001"}, Listings("B_Html/pay-changek.html"))
        Assert.Equal({"1011", "1001"}, Listings("B_Html/shinchiku.html"))
        Assert.Equal({"1003", "1010", "1002"}, Listings("B_Html/srch_kodate3500.html"))
        ' 更新日の見出しは開いた div をすべて閉じる
        Dim page As String = run.Page("B_Html/1-1k.html")
        ' The [ >] after <div keeps longer tag names out of the count, so only real div openings
        ' are weighed against closings.
        Assert.Equal(Text.RegularExpressions.Regex.Matches(page, "<div[ >]").Count, Text.RegularExpressions.Regex.Matches(page, "</div>").Count)
    End Sub

    <Fact>
    Public Sub エリア一覧はエリアの駅の物件をその駅の交通で並べる()
        Assert.Equal({"1003", "1010", "1001"}, Listings("B_Html/area-2k.html"))
        Assert.Contains("12分<br />3分", run.Page("B_Html/area-2k.html"))
        Assert.DoesNotContain("対象バス", AppRun.ReadLog(run.App))
    End Sub

    <Fact>
    Public Sub 間取写真地図のページを作る()
        ' The l and p pages of the shinchiku list each show images of 1001, and the -gl map page
        ' places one SetIcon call per property or area item, keyed by its number.
        Assert.Contains("k1001p1", run.Page("B_Html/shinchikul.html"))
        Assert.Contains("k1001p4", run.Page("B_Html/shinchikup.html"))
        Dim map As String = run.Page("B_Html/shinchiku-gl.html")
        For Each marker As String In {"SetIcon(1001,", "SetIcon(1011,", "SetIcon(9999101,", "SetIcon(9999105,"}
            Assert.Contains(marker, map)
        Next
        ' 範囲外と非表示の地域情報は出さない
        Assert.DoesNotContain("SetIcon(9999106,", map)
        Assert.DoesNotContain("SetIcon(9999107,", map)
        Assert.True(Exists("B_Html/shinchiku-lc.html"))
        ' 一般ページの会員限定画像は option/member.gif の大きさで出す
        Assert.Matches("src=""option/member.gif"" height=""[1-9]\d*"" width=""[1-9]", run.Page("B_Html/2-1ml.html"))
    End Sub

    <Fact>
    Public Sub 会員ページに会員限定の物件を出し一般ページには出さない()
        ' Only the member site gets these list pages; 1004 appears in member lists such as area-2k
        ' below, but never as Bk1004 on a public page.
        For Each page As String In {"kaiin/b_bukken2.html", "kaiin/b_bukken4.html", "kaiin/area2.html", "kaiin/area4.html"}
            Assert.True(Exists("B_Html/" & page), page)
        Next
        Assert.Equal({"1011", "1016", "1012"}, Listings("B_Html/kaiin/2-1m.html"))
        Assert.Equal({"1013"}, Listings("B_Html/kaiin/2-2m.html"))
        Assert.Equal({"1003", "1010", "1001", "1004"}, Listings("B_Html/kaiin/area-2k.html"))
        ' GetFiles reads only the top level of B_Html, so pages under kaiin, mail or syousai are
        ' not scanned.
        For Each page As String In Directory.GetFiles(Path.Combine(run.App, "B_Html"), "*.html")
            Assert.DoesNotContain("Bk1004", AppRun.ReadPage(run.App, "B_Html/" & Path.GetFileName(page)))
        Next
    End Sub

    <Fact>
    Public Sub 詳細ページに物件の項目と固定キーと地図が出る()
        Dim html As String = run.Page("B_Html/syousai/0/1001dat.html")
        ' 1001's page must show its price, layout and road frontage, a link back to its station
        ' list 1-1k, and the map's start coordinates.
        For Each part As String In {"4,980万円", "4LDK＋S", "南 6m(幅員) 公道 10.5m(接面)", "href=""../../1-1k.html""", "initmap(35.5921, 139.6112"}
            Assert.Contains(part, html)
        Next
        html = run.Page("B_Html/syousai/0/1011dat.html")
        Assert.Contains("5件の居住用物件を公開中", html)
        Assert.Contains("営業時間 10:00～19:00（水曜定休）", html)
        Assert.DoesNotContain("[[ %", html)
        ' セットバックは入力どおりの小数で出る（0.3m が 0.31m に切り上がらない）
        Assert.Contains("距離0.3m</td>", run.Page("B_Html/syousai/0/1022dat.html"))
        Assert.Contains("距離0.3m<", run.Page("B_Html/i/syousai/0/1022.html"))
    End Sub

    <Fact>
    Public Sub 公開オプションと会員画像で詳細ページの置き場所が決まる()
        ' Where a detail page lands depends on the property: 1005 only under mail, 1004 only under
        ' kaiin, and 1006 gets no public page at all.
        Assert.True(Exists("B_Html/mail/syousai/0/1005dat.html"))
        Assert.True(Exists("B_Html/kaiin/syousai/0/1004dat.html"))
        Assert.False(Exists("B_Html/syousai/0/1005dat.html"))
        Assert.False(Exists("B_Html/syousai/0/1004dat.html"))
        Assert.False(Exists("B_Html/syousai/0/1006dat.html"))
        ' 1012 has a member image: the member page shows m1012p1, while the public page links to
        ' the member page and never shows that image.
        Assert.Contains("../../1/m1012p1.jpg", run.Page("B_Html/kaiin/syousai/0/1012dat.html"))
        Assert.Contains("../../kaiin/syousai/0/1012dat.html", run.Page("B_Html/syousai/0/1012dat.html"))
        Assert.DoesNotContain("m1012p1", run.Page("B_Html/syousai/0/1012dat.html"))
    End Sub

    <Fact>
    Public Sub 棟の一覧と詳細に棟の物件と集計が出る()
        For Each css As String In {"common.css", "tou_list.css", "tou_detail.css"}
            Assert.True(Exists("B_Html/g/css/" & css), css)
        Next
        Dim list As String = run.Page("B_Html/g_bukken1.html")
        Assert.True(list.IndexOf("id=""a""") < list.IndexOf("id=""ka"""))
        Assert.True(list.IndexOf("グランシティ青葉台") < list.IndexOf("コーポさくら"))
        Assert.True(Exists("B_Html/g_bukkenph1.html"))
        Dim detail As String = run.Page("B_Html/g/syousai/1dat.html")
        ' Building 1's detail lists 1011, 1016, 1012, the same as member list 2-1m; member-only
        ' 1013 joins only when ToukaiinAdd is set (see RuleTests).
        Assert.Equal({"1011", "1016", "1012"}, Listings("B_Html/g/syousai/1dat.html"))
        Assert.Contains("../../syousai/0/1011dat.html", detail)
        Dim ph As String = run.Page("B_Html/g/syousaiph/1dat.html")
        ' The summary page shows one unit in the 3,500万円台 band and the overall price span;
        ' matching <tr> and </tr> counts check that each row is closed.
        Assert.Contains("3,500万円台 (1戸)", ph)
        Assert.Contains("2,980万円 ～ 3,580万円", ph)
        Assert.DoesNotContain("[[ %", ph)
        Assert.Equal(Text.RegularExpressions.Regex.Matches(ph, "<tr>").Count, Text.RegularExpressions.Regex.Matches(ph, "</tr>").Count)
    End Sub

    <Fact>
    Public Sub 携帯ページを作りページ送りは書かれたページへ行く()
        ' Mobile lists split across pages named with a _1 suffix: e1 is page 1 of 2 and links to
        ' e1_1, and ph_ekichika holds 1021, 1002 while ph_ekichika_1 holds 1012, 1001 and links
        ' back.
        Dim e1 As String = run.Page("B_Html/i/e1.html")
        Assert.Contains("href=""e1_1.html""", e1)
        Assert.Contains("ページ1/2", e1)
        Assert.Contains("川端", run.Page("B_Html/i/e1_1.html"))
        Assert.Equal({"1021", "1002"}, Listings("B_Html/i/ph_ekichika.html"))
        Assert.Equal({"1012", "1001"}, Listings("B_Html/i/ph_ekichika_1.html"))
        Assert.Contains("<a href=""ph_ekichika.html"">前のページへ</a>", run.Page("B_Html/i/ph_ekichika_1.html"))
        Assert.Contains("bukken_1.html", run.Page("B_Html/i/bukken.html"))
        Assert.Contains("../../1/k1001p1.jpg", run.Page("B_Html/i/syousai/0/1001.html"))
        ' Mobile detail pages follow the same placement as the PC ones: 1005 under mail, 1004
        ' under kaiin, and 1043 gets no public mobile page.
        Assert.True(Exists("B_Html/mail/i/syousai/0/1005.html"))
        Assert.True(Exists("B_Html/kaiin/i/syousai/0/1004.html"))
        Assert.False(Exists("B_Html/i/syousai/0/1043.html"))
    End Sub

End Class
