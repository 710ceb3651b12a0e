' Stand-in: the outside programs OutputHP starts or reads - ZipUpload.exe (fMain.StartUp, Shell),
' upload.exe and the OuterFtpCmdHp command (fMain.FtpClient), and the host program B8Pro.exe
' (fMain.MakeVersionHP reads its file version). They upload to a web server or belong to the host;
' this one records how it was called: it appends the line "<exe name> <args> | <current folder>"
' to standin_calls.log in its own folder, and exits 0.
Imports System.IO

Module Recorder
    Function Main(ByVal args() As String) As Integer
        ' The exe's own path; OutputHP starts ZipUpload.exe by a path ending in "\ZipUpload.exe", which
        ' Mono (MONO_IOMAP) runs but whose folder AppDomain's BaseDirectory misreads, while Path splits it.
        Dim strLocation As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim strExe As String = Path.GetFileName(strLocation)
        Dim strArgs As New List(Of String)
        For Each a As String In args
            ' An empty argument or one holding a space is quoted, so the line reads back unambiguously.
            If a = "" OrElse a.Contains(" ") Then a = """" & a & """"
            strArgs.Add(a)
        Next
        File.AppendAllText(Path.Combine(Path.GetDirectoryName(strLocation), "standin_calls.log"),
                           (strExe & " " & String.Join(" ", strArgs)).TrimEnd() & " | " & Environment.CurrentDirectory & Environment.NewLine)
        Return 0
    End Function
End Module
