Imports System.IO
Imports System.Threading
Imports Xunit

' Module3's transfer batches and Module4's pk_product, called in run/ as the program calls them.
Public Class ModuleTests

    <Fact>
    Sub Runwinscp_StartsItsScriptsTogether()
        AssertStartsTogether(AddressOf Runwinscp, "China", "PK", "SG1", "SGP04")
    End Sub

    <Fact>
    Sub Runwinscpdiffs_StartsItsScriptsTogether()
        AssertStartsTogether(AddressOf Runwinscpdiffs, "China_diff", "PK_diff", "SG1_diff", "SGP04_diff")
    End Sub

    <Fact>
    Sub WinscpPkProduct_StartsItsScript()
        AssertStartsTogether(AddressOf winscp_pk_product, "pk_product")
    End Sub

    Private Sub AssertStartsTogether(job As Action, ParamArray names As String())
        Reset()
        Dim clock = Stopwatch.StartNew()
        job()
        ' Each transfer stays six seconds, so none has finished when the job returns.
        Assert.Empty(CallsLog())
        Do While Process.GetProcessesByName("winscp").Length > 0 AndAlso clock.Elapsed.TotalSeconds < 40
            Thread.Sleep(200)
        Loop
        ' Started one after another, they would take six seconds each.
        Assert.InRange(clock.Elapsed.TotalSeconds, 6, 11)
        Assert.Equal(Sorted(names.Select(Function(n) TransferLine & n & ".txt")), Sorted(CallsLog()))
    End Sub

    <Fact>
    Sub PkProduct_OpensTheFeedWorkbookAndQuitsExcel_EvenWhenTheFileIsMissing()
        Reset()
        Dim feed = "C:/Users/appuser/Desktop/MYSQL_Data_Feed/"
        Directory.CreateDirectory(feed)
        File.WriteAllText(feed & "pk_prod.xlsm", "")
        pk_product()
        File.Delete(feed & "pk_prod.xlsm")
        pk_product()
        Dim workbook = "C:\Users\appuser\Desktop\MYSQL_Data_Feed\pk_prod.xlsm"
        Assert.Equal({"excel open " & workbook, "excel quit", "excel open " & workbook & " failed: not found", "excel quit"}, CallsLog())
    End Sub

End Class
