' Pauses while keeping the Windows Forms UI responsive, sleeping in 10 ms steps and pumping
' messages between them.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Module Module6

    Dim infoReader As System.IO.FileInfo
    Dim emailhandler As String

    Sub wait2(ByVal seconds As Integer)
        ' For seconds = 5 the loop runs 501 steps, about 5.01 s plus message handling.
        For i As Integer = 0 To seconds * 100
            Thread.Sleep(10)
            Application.DoEvents()
        Next
    End Sub
End Module
