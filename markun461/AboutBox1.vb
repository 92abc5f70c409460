''' <summary>
''' Closes the about box when its OK button is clicked.
''' </summary>
Public Class AboutBox1

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
End Class
