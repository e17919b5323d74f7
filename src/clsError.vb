''' <summary>
''' Shows any exception in a modal winError dialog and waits until it closes.
''' </summary>
Public Class clsError

    Public Shared Sub ShowError(ex As Exception)
        Dim win As New winError(ex)
        win.ShowDialog()
    End Sub

End Class
