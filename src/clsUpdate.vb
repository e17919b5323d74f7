' Checks for a newer release of a program. It downloads a text file of name and version pairs into
' a shared dictionary, taking the address from MONOCHECK_VERSIONFILE or a default. It then
' compares the program's entry with its current major.minor.build. The three CheckUpdate overloads
' differ only in where the name and version come from, and all end in the string overload. That
' overload returns the newer version, or an empty string otherwise. BuildDictionary must run
' before NewExists, which reads dict. Errors show through clsError, except an unreachable version
' file, which fails silently.
Imports System.Net
Imports System.IO

Public Class clsUpdate

    ''' <summary>
    ''' Replaced on every check, so it only ever holds the most recently downloaded list.
    ''' </summary>
    Private Shared dict As Dictionary(Of String, String)
    Private Shared ReadOnly VersionFile As String = If(Environment.GetEnvironmentVariable("MONOCHECK_VERSIONFILE"), "http://updates.example/Versions.txt")

    Public Shared Function CheckUpdate(ProgName As String, CurrentVersion As String) As String
        Try

            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then Return String.Empty
            If BuildDictionary() = False Then Return String.Empty
            If dict.ContainsKey(ProgName) = False Then Return String.Empty
            ' An unequal entry is not enough by itself; NewExists must also find it higher, so an
            ' older listed version returns empty.
            If dict(ProgName) = CurrentVersion Then Return String.Empty
            Dim NewVersion As String = dict(ProgName)
            If NewExists(ProgName, CurrentVersion) = False Then Return String.Empty
            Return NewVersion

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
        Return String.Empty
    End Function

    Public Shared Function CheckUpdate(assembly As Reflection.Assembly) As String
        Dim nameVersion() As String = assembly.FullName.Split(",")
        Dim ProgName As String = nameVersion(0)
        Dim versionSplit() As String = nameVersion(1).Split("=")
        Dim version() As String = versionSplit(1).Split(".")
        Dim CurrentVersion As String = String.Join(".", {version(0), version(1), version(2)})

        Return CheckUpdate(ProgName, CurrentVersion)
    End Function

    Public Shared Function CheckUpdate() As String
        Dim CurrentVersion As String
        Dim ver = My.Application.Info.Version
        CurrentVersion = $"{ver.Major}.{ver.Minor}.{ver.Build}"

        Return CheckUpdate(My.Application.Info.ProductName, CurrentVersion)
    End Function

    Private Shared Function BuildDictionary() As Boolean
        Dim ret As Boolean = False
        Try
            dict = New Dictionary(Of String, String)

            Dim wc As New WebClient
            Dim strData_Split() As String
            Dim objReadStream As Stream

            Try
                wc.Headers.Add("User-Agent: Other")
                objReadStream = wc.OpenRead(VersionFile)
            Catch ex As Exception
                ' An unreachable file returns False without a dialog, so CheckUpdate just returns
                ' empty.
                Return False
            End Try

            ' Closing the reader closes the response stream and its connection, also when Add throws.
            Using objStreamReader As New IO.StreamReader(objReadStream)
                Do While objStreamReader.Peek >= 0
                    ' Split with no arguments splits on whitespace, so only lines with exactly two
                    ' fields, like "App 1.5.0", are kept. A repeated name makes Add throw and
                    ' skips the rest of the file, but earlier pairs stay and ret keeps its value.
                    strData_Split = objStreamReader.ReadLine.Split
                    If strData_Split.Count = 2 Then
                        dict.Add(strData_Split(0), strData_Split(1))
                        ' Becomes True once any pair is read, so an empty file or one without
                        ' valid lines returns False.
                        ret = True
                    End If
                Loop
            End Using

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
        Return ret
    End Function

    Private Shared Function NewExists(ProgName As String, CurrentVersion As String) As Boolean
        Try
            ' Parts are compared as numbers from major down. Against 1.4.2, a listed 1.10.0 gives
            ' 1 = 1, then 4 < 10, so it returns True. A version with fewer than three parts, or
            ' with non-numeric parts, throws and ends in False.
            Dim curr() As String = CurrentVersion.Split(".")
            Dim neww() As String = dict(ProgName).Split(".")

            If CInt(curr(0)) > CInt(neww(0)) Then Return False
            If CInt(curr(0)) < CInt(neww(0)) Then Return True

            If CInt(curr(1)) > CInt(neww(1)) Then Return False
            If CInt(curr(1)) < CInt(neww(1)) Then Return True

            If CInt(curr(2)) > CInt(neww(2)) Then Return False
            If CInt(curr(2)) < CInt(neww(2)) Then Return True
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
        ' Reached also when all three parts are equal.
        Return False
    End Function

End Class
