''' <summary>
''' Declares cPhone as a class with no members.
''' </summary>
Public Class cPhone

End Class
