' Stand-in: VBScript.RegExp (COM) for CreateObject("VBSCript.RegExp") in cCommon.ConfirmAbsolutePath,
' compiled in off Windows (see README). Mono's CreateObject makes the class of the program whose
' ProgId fits (compared ignoring case). Only the members the caller uses; Test hands on to
' System.Text.RegularExpressions with VBScript's (ECMAScript) pattern rules.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ProgId("VBScript.RegExp")>
Public Class RegExp
    Public Property Pattern As String = ""
    Public Property IgnoreCase As Boolean = False
    Public Property MultiLine As Boolean = False
    ' Global changes which matches Execute/Replace find; Test is the same either way.
    Public Property [Global] As Boolean = False

    Public Function Test(ByVal sourceString As String) As Boolean
        Dim opt As RegexOptions = RegexOptions.ECMAScript
        If IgnoreCase Then opt = opt Or RegexOptions.IgnoreCase
        If MultiLine Then opt = opt Or RegexOptions.Multiline
        Return Regex.IsMatch(sourceString, Pattern, opt)
    End Function
End Class
