Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Form2 starts the application, so its Shown handler runs RefreshData.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Per_Server_Import.Form2
        End Sub

    End Class

End Namespace
