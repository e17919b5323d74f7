''' <summary>
''' Code-behind for the application object; it adds no members of its own.
''' </summary>
Public Class Application

End Class
