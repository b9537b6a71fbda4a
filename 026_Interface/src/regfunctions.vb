Imports Microsoft.Win32
Module RegFunctions
    Public Function DeleteRecursive(ByVal KeyName As String) As Boolean
        Try
            Dim k As RegistryKey = Registry.LocalMachine

            DeleteRecursive = ExistKey(KeyName)
            If DeleteRecursive = True Then
                k.DeleteSubKeyTree(KeyName)
            End If
        Catch ex As Exception
            DeleteRecursive = False
        End Try
    End Function

    'Function for delete registry values 
    Public Function deleteValues(ByVal KeyName As String) As Boolean
        deleteValues = True
        Try
            ' As a value of the KeyName variable, it will have to use : "SOFTWARE\Microsoft\Windows\CurrentVersion\Run\"
            Dim myKey As RegistryKey
            Dim myValue As String
            Dim Count As Object
            Dim myTable As Object
            Dim myShell As Object
            'Open the key 
            myKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            myTable = myKey.GetValueNames
            'We get the total amount of values of the key 
            Count = myKey.ValueCount
            myShell = CreateObject("Wscript.Shell")
            'The following deletes the values 
            While Count > 0
                Count = Count - 1
                myShell.RegDelete("HKLM\" & KeyName & "\" & myTable(Count))
            End While
        Catch ex As Exception
            deleteValues = False
            Call Logging.TextFileLogging("Failed to delete registry values: " & KeyName)
        End Try
    End Function

    'Function for delete registry values
    Public Function deleteValue(ByVal KeyName As String) As Boolean
        deleteValue = True
        Try
            Dim myShell As Object
            myShell = CreateObject("Wscript.Shell")
            myShell.RegDelete(KeyName)
        Catch ex As Exception
            deleteValue = False
            Call Logging.TextFileLogging("Failed to delete registry value: " & KeyName)
        End Try
    End Function


    'Function to check the existence of a value within a key 
    Public Function ExistValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        ExistValue = True
        Try
            Dim myKey As RegistryKey
            myKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            If myKey.GetValue(KeyValue) Is Nothing Then
                ExistValue = False
            End If
        Catch ex As Exception
            ExistValue = False
        End Try
    End Function
    'Function that check the existence of a key 
    Public Function ExistKey(ByVal KeyName As String) As Boolean
        ExistKey = True
        Try
            Dim myKey As RegistryKey
            myKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            If myKey Is Nothing Then
                ExistKey = False
            End If
        Catch ex As Exception
            ExistKey = False
        End Try
    End Function
    'Function to write registry values 
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        WriteStringValue = True
        Try
            Dim myShell As Object
            myShell = CreateObject("Wscript.Shell")
            'We write the Registry value 
            myShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            WriteStringValue = False
            Call Logging.TextFileLogging("Failed to Write registry value: " & KeyName)
        End Try
    End Function

    'Function to read registry values  
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Try
            Dim myShell As Object
            myShell = CreateObject("Wscript.Shell")
            'We read the registry value 
            KeyValue = myShell.RegRead(KeyName)
            ReadValue = True
        Catch ex As Exception
        End Try
    End Function

    'Function to count the values of a key.
    Public Function CountSubKey(ByVal KeyName As String) As Integer
        CountSubKey = 0
        Try
            Dim myKey As RegistryKey
            myKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            CountSubKey = myKey.ValueCount
        Catch ex As Exception
            CountSubKey = 0
        End Try
    End Function
End Module
