Imports Xunit

' The program started in run/ as the README starts it, its dialogs answered through xdotool.
Public Class RefreshDataTests

    Const PackageLine = "dtexec /f C:\Users\appuser\Desktop\SSIS_Packages\"
    ''' <summary>
    ''' Folder of the Logs.csv and Per_Server.xlsm workbooks that the Excel stub logs as opened.
    ''' </summary>
    Const Stuffs = "C:\Users\appuser\Desktop\Stuffs\"

    <Fact>
    Sub AnsweredNo_ClosesAndStartsNothing()
        Using program = StartProgram()
            ' Pressing n on the first dialog should end the program before anything is transferred
            ' or opened.
            AnswerContinue("n")
            AssertEndsHavingStartedNothing(program)
        End Using
    End Sub

    <Fact>
    Sub AnsweredYesWithAnUnlistedCode_StartsNothing()
        Using program = StartProgram()
            ' Return presses the dialog's default button, taken here as Yes.
            AnswerContinue("Return")
            ' Codes are matched as typed, so lowercase cn is not the listed CN.
            AnswerServer("cn")
            AssertEndsHavingStartedNothing(program)
        End Using
    End Sub

    ''' <summary>
    ''' Each row holds space-separated transfer script names and package names; podata runs one
    ''' transfer per server.
    ''' </summary>
    <Theory>
    <InlineData("CN", "China", "cn_append_powerbidata cn_append_carrierdata ssis_cn_epod ssis_cn_metric_report")>
    <InlineData("PK", "PK_full", "ssis_pk_powerbidata ssis_pk_carrierdata ssis_pk_shipment_cancelled ssis_pk_shipment_relay ssis_pk_cancelled_shipment_relay ssis_pk_ping")>
    <InlineData("SG", "SG1", "ssis_sg_powerbidata ssis_sg_carrierdata ssis_sg_reservation ssis_sg_driverstatus ssis_sg_epod ssis_sg_liquidity ssis_sg_metric_report")>
    <InlineData("SGP04", "SGP04", "ssis_uat_powerbidata ssis_uat_carrierdata")>
    <InlineData("podata", "CN_podata PK_podata SG_podata", "cn_podata_append ssis_pk_podata ssis_sg_podata")>
    Sub AnsweredYesWithACode_RunsItsTransfersThenLogsThenRunsItsPackages(code As String, transfers As String, packages As String)
        Using program = StartProgram()
            AnswerContinue("Return")
            AnswerServer(code)
            Assert.True(program.WaitForExit(120000))
        End Using
        Dim log = CallsLog()
        Dim transferLines = transfers.Split(" "c).Select(Function(t) TransferLine & t & ".txt").ToArray()
        Dim packageLines = packages.Split(" "c).Select(Function(p) PackageLine & p & ".dtsx").ToArray()
        ' The SGP04 branch logs nothing.
        Dim excelLines = If(code = "SGP04", New String() {},
            {"excel open " & Stuffs & "Logs.csv", "excel set Logs!R1C1 = " & code, "excel open " & Stuffs & "Per_Server.xlsm"})
        ' Every transfer has finished before Excel is asked anything, and the packages start after
        ' it and have all finished when the program ends.
        Assert.Equal(Sorted(transferLines), Sorted(log.Take(transferLines.Length)))
        ' For CN, after one transfer line, the log's second to fourth lines must be these Excel
        ' lines, in this order.
        Assert.Equal(excelLines, log.Skip(transferLines.Length).Take(excelLines.Length))
        Assert.Equal(Sorted(packageLines), Sorted(log.Skip(transferLines.Length + excelLines.Length)))
    End Sub

    Private Sub AssertEndsHavingStartedNothing(program As Process)
        Assert.True(program.WaitForExit(20000))
        Assert.Empty(CallsLog())
        Assert.Empty(Process.GetProcessesByName("winscp"))
    End Sub

End Class
