' TEMPORARY PLACEHOLDERS (helper "maps" replaces each with the real method in cLists.15.vb / cLists.16.vb / cLists.vb, then deletes this file)
Partial Public Class cLists
    Private Function MapsAverage(ByVal rows() As DataRow, ByRef dblLat As Double, ByRef dblLng As Double, ByVal dblLatMaxMin() As Double, ByVal dblLngMaxMin() As Double) As Integer
        Return 0
    End Function
    Private Function LocalExists(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Boolean
        Return False
    End Function
    Private Function GetIconLocal(ByVal intIndex As Integer, ByVal intKind As Integer) As String
        Return ""
    End Function
    Private Function GetLocalCount(ByVal rows() As DataRow, ByRef strScript As String, ByVal dblLatMaxMin() As Double, ByVal dblLngMaxMin() As Double) As Long
        strScript = ""
        Return 0
    End Function
    Private Function GetMapDescription(ByVal row As DataRow, ByVal strClassName As String, ByVal blnFlg As Boolean) As String
        Return ""
    End Function
    Private Function GetPictureLink(ByVal row As DataRow, ByVal hp As cDefine.HP_CATEGORY_COLOR_CLASS) As String
        Return ""
    End Function
    Private Function GetIconDescript() As String
        Return ""
    End Function
End Class
