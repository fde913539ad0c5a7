' Stand-in for WinSCP's console (winscp.com) and SSIS's dtexec.exe, which are Windows programs.
' stubs/setup.sh bundles it into a native executable under each of those names. It stays six
' seconds, then appends to calls.log in the working folder which of the two it is and its arguments.
Imports System.IO
Imports System.Threading

Module StandIn

    Sub Main(args As String())
        Thread.Sleep(6000)
        Dim line = Path.GetFileName(Process.GetCurrentProcess().ProcessName) & " " & String.Join(" ", args) & vbLf
        ' Stand-ins started together finish together, and Mono appends by seeking to the end, so
        ' each takes calls.log.lock, created only when absent, before it appends.
        Do
            Try
                Using New FileStream("calls.log.lock", FileMode.CreateNew)
                End Using
                Exit Do
            Catch ex As IOException
                Thread.Sleep(10)
            End Try
        Loop
        Try
            File.AppendAllText("calls.log", line)
        Finally
            File.Delete("calls.log.lock")
        End Try
    End Sub

End Module
