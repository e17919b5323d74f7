''' <summary>
''' Round-trips clsSettings through Save and Load, then checks Load's defaults once the stored
''' settings are gone.
''' </summary>
Public Class clsSettingsTests

    <Fact>
    Public Sub SavedValuesComeBackAndDefaultsWhenNothingIsSaved()
        clsSettings.Sensitivity = 350
        clsSettings.Interval = 400
        clsSettings.Save()
        ' Setting 1 first ensures the asserts see values Load read back, not leftovers.
        clsSettings.Sensitivity = 1
        clsSettings.Interval = 1
        clsSettings.Load()
        Assert.Equal(350, clsSettings.Sensitivity)
        Assert.Equal(400, clsSettings.Interval)

        DeleteSetting("MonoCheck")
        clsSettings.Load()
        Assert.Equal(200, clsSettings.Sensitivity)
        Assert.Equal(100, clsSettings.Interval)
    End Sub

End Class
