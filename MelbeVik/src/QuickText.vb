''' <summary>
''' Dialog for editing one piece of text. QText reads and writes the text box directly, and Finish
''' and Cancel close the form with DialogResult set to OK or Cancel.
''' </summary>
Public Class QuickText

    Property QText As String
        Get
            Return txtQuickText.Text
        End Get
        Set(value As String)
            txtQuickText.Text = value
        End Set
    End Property

    Private Sub btnFinish_Click(sender As Object, e As EventArgs) Handles btnFinish.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

End Class
