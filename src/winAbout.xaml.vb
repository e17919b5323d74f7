''' <summary>
''' On load, shows the product name and version, then any newer version the update check returns.
''' </summary>
Public Class winAbout

    Private Sub winAbout_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            txtVersion.Text = $"{My.Application.Info.ProductName} {My.Application.Info.Version}"
            Dim NewVersion As String = clsUpdate.CheckUpdate()
            If NewVersion <> String.Empty Then txtUpdate.Text = $"Version {NewVersion} is available."
        Catch ex As Exception
            ' A failure in the update check arrives here after the version text is already set.
            clsError.ShowError(ex)
        End Try

    End Sub

End Class
