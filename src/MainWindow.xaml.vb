' Shows two level meters driven by the peak meter of the default playback device, in a window kept
' on top. On load, settings are read and a BackgroundWorker starts polling. Each pass reads the
' peaks, scales them by Sensitivity, stores them in the Volumes field and raises ProgressChanged,
' which copies them into the two meters on the UI thread. The loop runs while stopFlag is False
' and ends on any exception. The context menu offers settings, help, about, a topmost toggle and
' exit, and opening the menu saves the settings.
Imports System.ComponentModel
Imports NAudio.CoreAudioApi

Public Class MainWindow

    ''' <summary>
    ''' Setting this WithEvents field to Nothing when the worker completes detaches its Handles
    ''' bindings, so the worker cannot be restarted afterwards.
    ''' </summary>
    Private WithEvents bgw As New BackgroundWorker
    Private stopFlag As Boolean = False
    ''' <summary>
    ''' The worker thread writes this field and ProgressChanged reads it on the UI thread;
    ''' ReportProgress(0) carries no data, so the values pass through here.
    ''' </summary>
    Private Volumes As New StructVolumes

    ''' <summary>
    ''' The default output device is picked once, so a later change of default device is not
    ''' followed. A device with fewer than two channels makes peakValues(1) throw, which ends the
    ''' loop and shows the error.
    ''' </summary>
    Private Sub bgw_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgw.DoWork

        Try
            Dim DevEnum As New MMDeviceEnumerator()
            Dim device = DevEnum.GetDefaultAudioEndpoint(DataFlow.Render, Role.Console)

            While stopFlag = False
                Dim peakValues As AudioMeterInformationChannels = device.AudioMeterInformation.PeakValues
                ' A peak of 0.4 with Sensitivity 50 gives 20.
                Volumes.Vol0 = peakValues(0) * clsSettings.Sensitivity
                Volumes.Vol1 = peakValues(1) * clsSettings.Sensitivity
                ' Raises ProgressChanged on the UI thread that started the worker; this needs
                ' WorkerReportsProgress, which Loaded sets before RunWorkerAsync.
                bgw.ReportProgress(0)

                System.Threading.Thread.Sleep(clsSettings.Interval)
            End While
        Catch ex As Exception
            ' The error window must be made on the UI thread, not on this worker thread.
            Dispatcher.Invoke(Sub() clsError.ShowError(ex))
        End Try

    End Sub

    Private Sub bgw_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgw.ProgressChanged

        ' CInt rounds to the nearest integer, sending halves to even, so 20.5 becomes 20 and 21.5
        ' becomes 22.
        vu1.Volume = CInt(Volumes.Vol0)
        vu2.Volume = CInt(Volumes.Vol1)

    End Sub

    Private Sub bgw_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgw.RunWorkerCompleted

        Try
            bgw = Nothing
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub MainWindow_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles Me.ContextMenuOpening

        clsSettings.Save()

    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Topmost = True
        ' Settings load before the worker starts, so the first sample already uses the stored
        ' Sensitivity and Interval.
        clsSettings.Load()
        bgw.WorkerReportsProgress = True
        bgw.RunWorkerAsync()

    End Sub

    Private Sub MainWindow_PreviewMouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.PreviewMouseDown

        Try
            Select Case e.LeftButton
                ' Only a pressed left button starts a drag, because DragMove throws when the left
                ' button is not down.
                Case Is <> Input.MouseButtonState.Released
                    DragMove()
            End Select
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As RoutedEventArgs) Handles mnuAbout.Click

        Dim win As New winAbout
        win.ShowDialog()

    End Sub

    Private Sub mnuExit_Click(sender As Object, e As RoutedEventArgs) Handles mnuExit.Click

        Me.Close()

    End Sub

    Private Sub mnuHelp_Click(sender As Object, e As RoutedEventArgs) Handles mnuHelp.Click

        Try
            ' Opens the help file from the program's own folder through its shell association; a
            ' missing file goes to the error dialog.
            Process.Start(IO.Path.Combine(My.Application.Info.DirectoryPath, "MonoCheck.chm"))
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub mnuSettings_Click(sender As Object, e As RoutedEventArgs) Handles mnuSettings.Click

        Try
            Dim win As New winSettings
            win.ShowDialog()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

    Private Sub mnuTopmost_Click(sender As Object, e As RoutedEventArgs) Handles mnuTopmost.Click

        ' While the window is topmost it has no taskbar button, and unchecking the item brings the
        ' button back.
        Me.Topmost = mnuTopmost.IsChecked
        Me.ShowInTaskbar = Not mnuTopmost.IsChecked

    End Sub

    ''' <summary>
    ''' Holds the scaled peaks of channel 0 and channel 1.
    ''' </summary>
    Private Structure StructVolumes
        Dim Vol0 As Double
        Dim Vol1 As Double
    End Structure

End Class
