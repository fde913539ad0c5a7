''' <summary>
''' Starts WinSCP's console client, winscp.com, with a different script file in each procedure,
''' passed as a quoted /script= argument, so the transfers themselves are defined by those script
''' files. Shell starts the process and returns at once without waiting. Because of that, the
''' grouping procedures Runwinscp, podatawinscp and Runwinscpdiffs start several transfers that run
''' side by side. No procedure here reports success or failure. Callers that need a transfer to be
''' finished, such as RefreshData, poll for a running process named winscp instead.
''' </summary>
Module Module3

    ''' <summary>
    ''' Starts the China, PK, SG1 and SGP04 scripts one after another, but Shell does not wait, so
    ''' all four transfers may be running at once when this returns.
    ''' </summary>
    Sub Runwinscp()
        winscpCHINA()
        winscpPK()
        winscpSG()
        winscpSGP04()

    End Sub

    ''' <summary>
    ''' Starts the CN, PK and SG podata scripts in parallel; RefreshData's podata branch calls this
    ''' and then waits until no winscp process remains.
    ''' </summary>
    Sub podatawinscp()
        cnpodata()
        pkpodata()
        sgpodata()

    End Sub

    Sub cnpodata()
        ' Q is a single double-quote character; wrapping the /script= argument in it keeps the
        ' script path together as one argument.
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\CN_podata.txt"
        ' Shell returns the new process ID, which is dropped here, so the caller cannot tell from
        ' this call whether the script ran or succeeded.
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)

    End Sub

    Sub pkpodata()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\PK_podata.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)

    End Sub

    Sub sgpodata()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\SG_podata.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)

    End Sub

    ''' <summary>
    ''' Runs the _diff scripts for the same four servers as Runwinscp, again without waiting for any
    ''' of them.
    ''' </summary>
    Sub Runwinscpdiffs()
        winscpCHINA_diff()
        winscpPK_diff()
        winscpSG1_diff()
        winscpSGP04_diff()
    End Sub

    Sub winscpCHINA()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\China.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpPK()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\PK.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    ''' <summary>
    ''' Runs PK_full rather than PK; RefreshData's PK branch uses this one, while Runwinscp uses
    ''' winscpPK.
    ''' </summary>
    Sub winscpPK_full()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\PK_full.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpSG()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\SG1.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpSGP04()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\SGP04.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpCHINA_diff()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\China_diff.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpPK_diff()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\PK_diff.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpSG1_diff()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\SG1_diff.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscpSGP04_diff()
        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\SGP04_diff.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)
    End Sub

    Sub winscp_pk_product()

        Const Q = """"
        Const winscp_dir = "C:\Program Files (x86)\WinSCP\"
        Const winscp_config = "/script=C:\Users\appuser\Desktop\WINSCP_Packages\pk_product.txt"
        Shell(winscp_dir & "winscp.com " & Q & winscp_config & Q, AppWinStyle.NormalNoFocus)

    End Sub

End Module
