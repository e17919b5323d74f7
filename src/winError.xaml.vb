Public Class winError

    ''' <summary>
    ''' The OK button is the cancel button, so it closes the dialog.
    ''' </summary>
    Public Sub New(ex As Exception)

        InitializeComponent()
        txtMessage.Text = ex.Message

    End Sub

End Class
