' TEMPORARY PLACEHOLDERS (helper "lists" replaces each with the real method in the cLists file that fits, then deletes this file)
Partial Public Class cLists
    Private Sub MakeChkBukkenIchiran()
    End Sub
    Private Sub PicLayoutMake(ByVal rows() As DataRow, ByVal strBase As String, ByVal strSuffix As String, ByVal hp As cDefine.HP_CATEGORY_COLOR_CLASS, ByVal tbl As cDefine.CLASS_MAKE_HP_TABLE)
    End Sub
    Private Function MakeAreaSQL(ByVal strFilter As String, ByVal strAreaNo As String, ByVal strFields As String, ByVal strOrder As String) As String
        Return ""
    End Function
    Private Function MakeEnsenEkiLink(ByVal blnFlg As Boolean) As String
        Return ""
    End Function
    Private Function TokuBukCnt() As Boolean
        Return False
    End Function
End Class
