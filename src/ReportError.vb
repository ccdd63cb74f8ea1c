''' <summary>
''' Closes this window when its OK button is clicked, with no other handling.
''' </summary>
Public Class ReportError

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
