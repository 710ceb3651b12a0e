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

End Class
