''' <summary>
''' Returns the local computer's name from Windows Forms system information.
''' </summary>
Module WMIFunctions
    Public Function GetHostName() As String
        GetHostName = System.Windows.Forms.SystemInformation.ComputerName.ToString
    End Function

End Module
