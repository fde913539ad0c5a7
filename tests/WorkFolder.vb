Imports System.IO
Imports System.Threading
Imports Xunit

' The tests share run/ and its calls.log, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module WorkFolder

    Friend Const TransferLine = "winscp /script=C:\Users\appuser\Desktop\WINSCP_Packages\"

    ReadOnly Property RunDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../run"))

    ''' <summary>Empties calls.log and makes run/ the working folder of this process.</summary>
    Sub Reset()
        Directory.SetCurrentDirectory(RunDir)
        File.Delete("calls.log")
    End Sub

    Function CallsLog() As String()
        Dim log = Path.Combine(RunDir, "calls.log")
        Return If(File.Exists(log), File.ReadAllLines(log), New String() {})
    End Function

    Function Sorted(lines As IEnumerable(Of String)) As String()
        Return lines.OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>Starts the program in run/ as the README does.</summary>
    Function StartProgram() As Process
        Reset()
        Dim info As New ProcessStartInfo("mono", "../src/bin/Debug/net48/PerServerImport.exe") With {
            .WorkingDirectory = RunDir, .UseShellExecute = False}
        Return Process.Start(info)
    End Function

    ''' <summary>Runs xdotool on the program's display and returns what it printed.</summary>
    Function Xdo(args As String) As String
        Dim info As New ProcessStartInfo("xdotool", args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using xdotool = Process.Start(info)
            Dim output = xdotool.StandardOutput.ReadToEnd()
            xdotool.WaitForExit()
            Return If(xdotool.ExitCode = 0, output.Trim(), "")
        End Using
    End Function

    ''' <summary>Waits until a window of that title has shown, then half a second for its focus.</summary>
    Sub WaitForWindow(title As String)
        Dim clock = Stopwatch.StartNew()
        Do While Xdo("search --name """ & title & """") = ""
            Assert.True(clock.Elapsed.TotalSeconds < 30, "no window " & title)
            Thread.Sleep(200)
        Loop
        Thread.Sleep(500)
    End Sub

    Sub AnswerContinue(key As String)
        WaitForWindow("Powerbi Data-Refresh")
        Xdo("key " & key)
    End Sub

    Sub AnswerServer(code As String)
        WaitForWindow("Which Server")
        Xdo("type " & code)
        Xdo("key Return")
    End Sub

End Module
