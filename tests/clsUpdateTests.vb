''' <summary>
''' A shared constructor writes a version list to the temp folder and points MONOCHECK_VERSIONFILE
''' at it as a file URI; the tests expect empty text unless the list names the program with a newer
''' version.
''' </summary>
Public Class clsUpdateTests

    Private Shared ReadOnly ListPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "MonoCheckTestVersions.txt")
    Private Const List As String = "Versions for the tests" & vbLf & "MonoCheck 1.0.1" & vbLf & "Other 2.10.0" & vbLf

    Shared Sub New()
        IO.File.WriteAllText(ListPath, List)
        Environment.SetEnvironmentVariable("MONOCHECK_VERSIONFILE", New Uri(ListPath).AbsoluteUri)
    End Sub

    ''' <summary>
    ''' 2.10.0 beating 2.9.0 means versions must compare numerically, not as text.
    ''' </summary>
    <Theory>
    <InlineData("MonoCheck", "1.0.0", "1.0.1")>
    <InlineData("Other", "2.9.0", "2.10.0")>
    <InlineData("MonoCheck", "1.0.1", "")>
    <InlineData("MonoCheck", "1.0.2", "")>
    <InlineData("Unlisted", "1.0.0", "")>
    Public Sub OnlyANewerListedVersionIsReturned(ProgName As String, CurrentVersion As String, Expected As String)
        Assert.Equal(Expected, clsUpdate.CheckUpdate(ProgName, CurrentVersion))
    End Sub

    <Fact>
    Public Sub AssemblyGivesItsNameAndThreePartVersion()
        Assert.Equal("1.0.1", clsUpdate.CheckUpdate(GetType(clsUpdate).Assembly))
    End Sub

    <Fact>
    Public Sub UnreadableListGivesEmpty()
        IO.File.Delete(ListPath)
        Try
            Assert.Equal("", clsUpdate.CheckUpdate("MonoCheck", "1.0.0"))
        Finally
            ' Restores the list for the other tests even if the assert fails.
            IO.File.WriteAllText(ListPath, List)
        End Try
    End Sub

End Class
