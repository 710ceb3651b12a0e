''' <summary>
''' Appends timestamped messages to a per-day log file; the shared LogWrite method creates a cLogger
''' for each call.
''' </summary>
Public Class cLogger

    Public Enum MessageType
        [Debug] = 0
        Warn = 1
        Err = 2
        Fatal = 3
        Log = 4
    End Enum

    Public Sub New()
    End Sub

    Public Shared Sub LogWrite(ByVal msg As String, ByVal mtype As MessageType, Optional ByVal ex As Exception = Nothing)

        Try
            Dim lg As New cLogger

            ' Err, Warn and Fatal add the exception's message and stack trace, Log writes the
            ' message alone, and Debug is not written; any error raised while logging is
            ' swallowed.
            If mtype = MessageType.Err OrElse mtype = MessageType.Warn OrElse mtype = MessageType.Fatal Then
                lg.FileLogWrite(msg & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, mtype.ToString())
            ElseIf mtype = MessageType.Log Then
                lg.FileLogWrite(msg, mtype.ToString())
            End If
        Catch ex2 As Exception

        End Try

    End Sub

    Private Sub ConsoleLogWrite(ByVal msg As String, ByVal mtype As String)
        Console.WriteLine(String.Format("{0} 【ログタイプ：{1}】{2}", Format(Now, "yyyy/MM/dd HH:mm:ss"), mtype, msg))

    End Sub

    Private Sub FileLogWrite(ByVal msg As String, ByVal mtype As String)

        Dim strDate As String = Replace(Format(Now.Date, "yyyy/MM/dd"), "/", "_")
        ' Appends to AppPath\B_log\OutputHp\yyyy_MM_dd_OutputHp.log in Shift_JIS (code page 932).
        Dim strSub As String = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_log\OutputHp") & strDate & "_OutputHp.log"

        Using wr As New System.IO.StreamWriter(strSub, True, System.Text.Encoding.GetEncoding(932))
            wr.WriteLine(String.Format("{0} 【ログタイプ：{1}】{2}", Format(Now, "yyyy/MM/dd HH:mm:ss"), mtype, msg))
            wr.Flush()
        End Using

    End Sub

End Class
