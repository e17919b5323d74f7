Public Class ucVuMeter

    ''' <summary>
    ''' A level on a 0-100 scale; the ProgressBar holds a larger value at its maximum, so it shows full.
    ''' </summary>
    Public WriteOnly Property Volume As Integer
        Set(value As Integer)
            pbVolume.Value = value
        End Set
    End Property

End Class
