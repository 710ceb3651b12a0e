' Reads INI-file values through the Windows profile functions. A caller sets FileName (or passes
' it to the constructor), ApplicationName as the section, and KeyName, then calls GetString or
' GetInteger. These settings stay on the instance, so further keys can be read by changing only
' KeyName, and StringLength bounds the string read.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions

Public Class cPrivateProfile

    ''' <summary>
    ''' Auto picks the Unicode or ANSI entry point, whereas the section functions below name the
    ''' ANSI version directly.
    ''' </summary>
    <SuppressUnmanagedCodeSecurity()> _
    Private Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    <SuppressUnmanagedCodeSecurity()> _
    Private Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    <SuppressUnmanagedCodeSecurity()> _
    Private Declare Auto Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    <SuppressUnmanagedCodeSecurity()> _
    Private Declare Function GetPrivateProfileSection Lib "KERNEL32" Alias "GetPrivateProfileSectionA" (ByVal lpApplicationName As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileSection Lib "KERNEL32" Alias "WritePrivateProfileSectionA" (ByVal lpApplicationName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer


    Protected _filePath As String = String.Empty
    Protected _applicationName As String = String.Empty
    Protected _keyName As String = String.Empty
    ''' <summary>
    ''' At this default, values of up to 1024 characters come back whole.
    ''' </summary>
    Protected _stringLength As Integer = 1024

    Public Sub New()
    End Sub

    Public Sub New(ByVal FileName As String)
        _filePath = FileName
    End Sub

    Public Property FileName() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

    Public Property ApplicationName() As String
        Get
            Return _applicationName
        End Get
        Set(ByVal Value As String)
            _applicationName = Value
        End Set
    End Property

    Public Property KeyName() As String
        Get
            Return _keyName
        End Get
        Set(ByVal Value As String)
            _keyName = Value
        End Set
    End Property

    Public Property StringLength() As Integer
        Get
            Return _stringLength
        End Get
        Set(ByVal Value As Integer)
            ' A negative length is ignored and the previous value stays. 0 is accepted, and
            ' GetString then returns an empty string, since the buffer holds only the terminator.
            If Value >= 0 Then
                _stringLength = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Throws ArgumentOutOfRangeException when the file, section or key is empty. The buffer is one
    ''' longer than StringLength to fit the terminating null, longer values are cut to StringLength
    ''' characters, and a missing key yields DefaultValue.
    ''' </summary>
    Public Function GetString(ByVal DefaultValue As String) As String
        If _filePath.Length <= 0 OrElse _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If
        Dim returnedString As New StringBuilder(_stringLength + 1)
        Call GetPrivateProfileString(_applicationName, _keyName, DefaultValue, returnedString, returnedString.Capacity, _filePath)
        Return returnedString.ToString
    End Function

    ''' <summary>
    ''' Applies the same checks as GetString. A missing key yields DefaultValue, and a value that
    ''' does not start with digits yields 0.
    ''' </summary>
    Public Function GetInteger(ByVal DefaultValue As Integer) As Integer
        If _filePath.Length <= 0 OrElse _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If
        Return GetPrivateProfileInt(_applicationName, _keyName, DefaultValue, _filePath)
    End Function

End Class
