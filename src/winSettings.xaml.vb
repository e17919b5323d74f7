''' <summary>
''' Edits Interval and Sensitivity with two sliders in a modal dialog. Sensitivity is shown as a
''' multiplier divided by 50, so 100 shows as 2. Each slider change echoes its value into its text
''' box. OK writes the Interval and the multiplier times 50 back and sets DialogResult, which closes
''' the dialog. The meter worker reads these settings on each pass, so the new values apply from its
''' next iteration.
''' </summary>
Public Class winSettings

    Private Sub winSettings_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            sldInterval.Value = clsSettings.Interval
            sldMultiplier.Value = clsSettings.Sensitivity / 50
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub sldMultiplier_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sldMultiplier.ValueChanged

        Try
            txtMultiplier.Text = sldMultiplier.Value
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click

        Try
            clsSettings.Interval = sldInterval.Value
            clsSettings.Sensitivity = sldMultiplier.Value * 50
            Me.DialogResult = True
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub sldInterval_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sldInterval.ValueChanged

        Try
            txtInterval.Text = sldInterval.Value
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

End Class
