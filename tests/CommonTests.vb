''' <summary>
''' cCommon の判定
''' </summary>
Public Class CommonTests

    <Fact>
    Public Sub 絶対URLと相対パスを見分ける()
        Assert.True(OutputHP.cCommon.ConfirmAbsolutePath("http://localhost/"))
        Assert.True(OutputHP.cCommon.ConfirmAbsolutePath("https://localhost/form.html"))
        Assert.False(OutputHP.cCommon.ConfirmAbsolutePath("../index.htm"))
        Assert.False(OutputHP.cCommon.ConfirmAbsolutePath("index.html"))
        Assert.False(OutputHP.cCommon.ConfirmAbsolutePath(""))
    End Sub

    <Fact>
    Public Sub 並び順の項目にない既定の項目を後ろに足す()
        ' An item already among the defaults is not repeated: 物件番号 gives 物件番号, 価格, while 坪価格 gives
        ' 坪価格, 価格, 物件番号.
        Assert.Equal({"物件番号", "価格"}, OutputHP.cCommon.SortItemsSplit("物件番号", "価格,物件番号"))
        Assert.Equal({"坪価格", "価格", "物件番号"}, OutputHP.cCommon.SortItemsSplit("坪価格", "価格,物件番号"))
    End Sub

End Class
