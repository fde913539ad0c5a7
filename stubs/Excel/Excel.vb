' Stand-in for Excel's interop assembly (Microsoft.Office.Interop.Excel): there is no Excel or COM
' here. It holds only the members that Module4 calls, and appends a line to calls.log in the working
' folder for each Open, each cell written and each Quit.
Imports System.IO

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Application
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
            CallsLog.Append("excel quit")
        End Sub
    End Class

    Public Class Workbooks
        ' A Windows path is read with its backslashes turned into slashes, relative to the working
        ' folder. As in Excel, a missing file fails.
        Public Function Open(Filename As String) As Workbook
            If Not File.Exists(Filename.Replace("\", "/")) Then
                CallsLog.Append("excel open " & Filename & " failed: not found")
                Throw New FileNotFoundException("Cannot find " & Filename, Filename)
            End If
            CallsLog.Append("excel open " & Filename)
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Sheets(Name As String) As Worksheet
            Get
                Return New Worksheet(Name)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly Name As String

        Friend Sub New(Name As String)
            Me.Name = Name
        End Sub

        Public WriteOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Object
            Set(value As Object)
                CallsLog.Append("excel set " & Name & "!R" & RowIndex & "C" & ColumnIndex & " = " & value)
            End Set
        End Property
    End Class

    Public Class Range
    End Class

    Friend Module CallsLog
        Sub Append(Line As String)
            File.AppendAllText("calls.log", Line & vbLf)
        End Sub
    End Module

End Namespace
