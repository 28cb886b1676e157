''' <summary>
''' Tells how to search.
''' </summary>
Public Class HelpDialog

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
