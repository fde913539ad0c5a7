Public Class Form2

    ' RefreshData runs on this form's UI thread, once the form is first shown.
    Private Sub Form2_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        RefreshData()
    End Sub

End Class
