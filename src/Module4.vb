' Drives a manual refresh for one server. After the user confirms and names a server, it downloads
' that server's files with WinSCP and waits for the transfer to end. It then opens a log file and
' a per-server macro workbook in Excel, runs a set of SSIS packages with dtexec and waits for them
' to finish. Completion is detected only by polling about every five seconds for running processes
' named winscp and then dtexec, because Shell returns without waiting. Form2 is both the host
' window, hidden during the run and closed at the end, and the store whose Label1 carries the
' chosen server code into PerServerExcel.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Diagnostics
Imports Microsoft.Office.Interop.Excel

Module Module4
    Dim infoReader As System.IO.FileInfo
    ''' <summary>
    ''' PerServerExcel puts a new Excel instance in this field on every call and does not quit it,
    ''' so each refresh leaves its own instance running.
    ''' </summary>
    Dim xlsApp As Excel.Application
    Dim xlsWorkBook As Excel.Workbook
    Dim xlsWorkSheet As Excel.Worksheet
    Dim xlsCell As Excel.Range
    ''' <summary>
    ''' This second set of Excel fields is used only by pk_product, which starts and quits its own
    ''' instance.
    ''' </summary>
    Dim xlsApp2 As Excel.Application
    Dim xlsWorkBook2 As Excel.Workbook
    Dim xlsWorkSheet2 As Excel.Worksheet
    Dim xlsCell2 As Excel.Range
    Dim server As String
    Dim a As String
    Dim b As String
    Dim c As String
    Dim d As String
    Dim e As String
    ''' <summary>
    ''' Folder holding Logs.csv and Per_Server.xlsm; the trailing backslash is needed because file
    ''' names are appended to it directly.
    ''' </summary>
    Dim path = "C:\Users\appuser\Desktop\Stuffs\"

    Sub RefreshData()
        Dim MsgText = "Do you want to continue?"
        Dim MsgTitle = "Powerbi Data-Refresh"
        Dim ExesList As Process()
        Dim Reply = MsgBox(MsgText, vbQuestion + vbYesNo, MsgTitle)
        Select Case Reply
            ' Answering No closes Form2 straight away; only Yes leads to the server prompt.
            Case vbNo
                Form2.Close()
            Case vbYes
                ' The reply goes into Label1 rather than a local because PerServerExcel reads it
                ' from there to write into Logs.csv. A reply that matches none of the five codes,
                ' including the empty string InputBox returns on Cancel, runs no branch and falls
                ' through to Form2.Close.
                Form2.Label1.Text = InputBox("Which Server do you want to refresh?, CN/PK/SG/SGP04/podata", "")
                Form2.Hide()
                Select Case Form2.Label1.Text
                    Case = "CN"
                        winscpCHINA()
                        ' Do...Loop While checks only after the first pause, so this always waits
                        ' at least one wait2(5) period, about 5 s, even if the transfer already
                        ' ended. It matches any process named winscp, so a WinSCP session not
                        ' started here also keeps the loop going.
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("winscp")
                        Loop While ExesList.Count > 0
                        PerServerExcel()
                        ' This pause of about 5 s comes after Excel has opened the workbooks and
                        ' before any package starts.
                        wait2(5)
                        Dim x As String
                        ' All four packages start together, because each Shell call returns as
                        ' soon as its process starts; they do not run in sequence, and the order
                        ' of these lines does not make one finish before the next begins.
                        x = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\cn_append_powerbidata.dtsx""", AppWinStyle.NormalFocus)
                        Dim y As String
                        y = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\cn_append_carrierdata.dtsx""", AppWinStyle.NormalFocus)
                        Dim z As String
                        z = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_cn_epod.dtsx""", AppWinStyle.NormalFocus)
                        Dim aa As String
                        aa = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_cn_metric_report.dtsx""", AppWinStyle.NormalFocus)
                        ' Blocks until no dtexec process is left, including ones not started by
                        ' this branch, so the form closes only after every package has exited,
                        ' whether it succeeded or not.
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("dtexec")
                        Loop While ExesList.Count > 0

                    Case = "podata"

                        ' The three podata transfers run in parallel, and the winscp poll below
                        ' waits for all of them.
                        podatawinscp()

                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("winscp")
                        Loop While ExesList.Count > 0
                        PerServerExcel()
                        wait2(5)
                        Dim bb As String
                        bb = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\cn_podata_append.dtsx""", AppWinStyle.NormalFocus)
                        Dim cc As String
                        cc = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_podata.dtsx""", AppWinStyle.NormalFocus)
                        Dim dd As String
                        dd = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_podata.dtsx""", AppWinStyle.NormalFocus)
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("dtexec")
                        Loop While ExesList.Count > 0

                    Case = "PK"

                        ' PK uses the full script here, not the PK script that Runwinscp starts.
                        winscpPK_full()
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("winscp")
                        Loop While ExesList.Count > 0
                        PerServerExcel()
                        wait2(5)
                        Dim x1 As String
                        x1 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_powerbidata.dtsx""", AppWinStyle.NormalFocus)
                        Dim y1 As String
                        y1 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_carrierdata.dtsx""", AppWinStyle.NormalFocus)
                        Dim z2 As String
                        z2 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_shipment_cancelled.dtsx""", AppWinStyle.NormalFocus)
                        Dim aa As String
                        aa = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_shipment_relay.dtsx""", AppWinStyle.NormalFocus)
                        Dim bb As String
                        bb = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_cancelled_shipment_relay.dtsx""", AppWinStyle.NormalFocus)
                        Dim cc As String
                        cc = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_pk_ping.dtsx""", AppWinStyle.NormalFocus)
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("dtexec")
                        Loop While ExesList.Count > 0

                    Case = "SG"

                        winscpSG()
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("winscp")
                        Loop While ExesList.Count > 0
                        PerServerExcel()
                        wait2(5)
                        Dim w2 As String
                        w2 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_powerbidata.dtsx""", AppWinStyle.NormalFocus)
                        Dim l2 As String
                        l2 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_carrierdata.dtsx""", AppWinStyle.NormalFocus)
                        Dim y2 As String
                        y2 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_reservation.dtsx""", AppWinStyle.NormalFocus)
                        Dim l3 As String
                        l3 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_driverstatus.dtsx""", AppWinStyle.NormalFocus)
                        Dim z3 As String
                        z3 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_epod.dtsx""", AppWinStyle.NormalFocus)
                        Dim y3 As String
                        y3 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_liquidity.dtsx""", AppWinStyle.NormalFocus)
                        Dim x3 As String
                        x3 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_sg_metric_report.dtsx""", AppWinStyle.NormalFocus)
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("dtexec")
                        Loop While ExesList.Count > 0

                    Case = "SGP04"

                        ' SGP04 skips PerServerExcel and the 5 s pause and goes straight from the
                        ' transfer to its two packages, so Logs.csv does not get this server code.
                        winscpSGP04()
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("winscp")
                        Loop While ExesList.Count > 0
                        Dim mm2 As String
                        mm2 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_uat_powerbidata.dtsx""", AppWinStyle.NormalFocus)
                        Dim ll2 As String
                        ll2 = Shell("C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe /f ""C:\Users\appuser\Desktop\SSIS_Packages\ssis_uat_carrierdata.dtsx""", AppWinStyle.NormalFocus)
                        Do
                            wait2(5)
                            ExesList = Process.GetProcessesByName("dtexec")
                        Loop While ExesList.Count > 0

                End Select
        End Select
        ' Runs after every server branch, once its last dtexec poll ends, and also when the reply
        ' matched no server.
        Form2.Close()

    End Sub

    ''' <summary>
    ''' Starts an Excel instance that is not made visible, turns alerts off, writes the server code
    ''' from Form2.Label1 into cell A1 of Logs.csv, then opens Per_Server.xlsm in the same instance.
    ''' Neither workbook is saved or closed here and Excel is not quit, so both stay open when
    ''' RefreshData moves on.
    ''' </summary>
    Sub PerServerExcel()

        xlsApp = New Excel.Application

        xlsApp.DisplayAlerts = False
        xlsWorkBook = xlsApp.Workbooks.Open(path & "Logs.csv")
        ' Excel names the single sheet of an opened CSV after the file, which is why the sheet is
        ' looked up as Logs; a differently named file would make this lookup fail.
        xlsWorkSheet = xlsWorkBook.Sheets("Logs")
        xlsWorkSheet.Cells(1, 1) = Form2.Label1.Text
        ' xlsWorkBook is reassigned, so afterwards the field reaches only the macro workbook,
        ' while Logs.csv stays open in the same instance.
        xlsWorkBook = xlsApp.Workbooks.Open(path & "Per_Server.xlsm")

    End Sub

    Sub pk_product()
        ' Any failure below, such as a missing workbook, is skipped and execution carries on to
        ' Quit, so the instance is still shut down.
        On Error Resume Next
        Dim path1 = "C:\Users\appuser\Desktop\MYSQL_Data_Feed\"
        Dim keyword As String = "Average"
        Dim sourcerow As Int32 = 6, destinationrow As Int32 = 2

        xlsApp2 = New Excel.Application

        ' With alerts off, Quit closes pk_prod.xlsm without a save prompt, discarding any changes
        ' made to it while it was open.
        xlsApp2.DisplayAlerts = False
        xlsWorkBook2 = xlsApp2.Workbooks.Open(path1 & "pk_prod.xlsm")

        xlsApp2.Quit()

    End Sub
End Module
