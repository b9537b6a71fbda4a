Namespace CheckMSSQL

    ''' <summary>
    ''' Zero is SqlServerAuthentication, so an unassigned value of this enum defaults to it.
    ''' </summary>
    Public Enum AuthenticationMode As Integer
        WindowAuthentication = 1
        SqlServerAuthentication = 0
    End Enum

End Namespace
