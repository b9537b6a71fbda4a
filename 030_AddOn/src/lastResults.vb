''' <summary>
''' Status codes stored as GetLastStatus, in the hosts' scale (0 OK, 2 critical).
''' </summary>
Friend Enum lastResults
    CheckPerformedSuccessfully = 0
    CheckFailed = 2
End Enum
