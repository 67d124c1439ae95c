''' <summary>
''' Static shortcuts that return the station ID and service password from the shared
''' App.Configuration settings.
''' </summary>
Public NotInheritable Class Globals

    Public Shared Function GetStationId() As String
        Return App.Configuration.StationID
    End Function

    Public Shared Function GetServicePassword() As String
        Return App.Configuration.ServicePassword
    End Function

End Class
