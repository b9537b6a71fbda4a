' Forwards logging calls at run time to a public static type named Logging in the entry assembly,
' found under CallerNamespace, so this class needs no compile-time reference to it. Each method
' builds a positional argument array that starts with Hostname and CheckName, invokes the matching
' static method, and sends any failure to Log instead of throwing, including a missing type or
' method.
Imports System.Reflection

Friend Class clsGeneric

    Public Function LogAssets(ByVal CheckName As String, ByVal dSet As DataSet)
        Dim myType() As Type
        Dim myBindFlags As BindingFlags
        Dim myMethod As MethodInfo
        Dim t As Type
        Dim args As Object
        Dim myobj As Object

        Try
            myType = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
            myBindFlags = BindingFlags.Static Or BindingFlags.Public
            ' GetType yields Nothing when the name is absent, so the GetMethod call below throws,
            ' and the Catch handles it.
            t = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            myMethod = t.GetMethod("LogAssets", myBindFlags)
            myobj = Nothing
            args = New Object
            ' New Object(2) gives three slots, 0 to 2. The order and count must match the target's
            ' parameters, or Invoke throws.
            args = New Object(2) {}
            args(0) = Hostname
            args(1) = CheckName
            args(2) = dSet
            ' The target is Nothing because the invoked method is static.
            myMethod.Invoke(myobj, args)
        Catch ex As Exception
            Log(ex.ToString)
        End Try


    End Function
    Public Function GetLogData(ByVal CheckName As String)
        Dim myType() As Type
        Dim myBindFlags As BindingFlags
        Dim myMethod As MethodInfo
        Dim t As Type
        Dim args As Object
        Dim myobj As Object

        Try
            myType = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
            myBindFlags = BindingFlags.Static Or BindingFlags.Public
            t = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            myMethod = t.GetMethod("GetData", myBindFlags)
            myobj = Nothing
            args = New Object
            args = New Object(1) {}
            args(0) = Hostname
            args(1) = CheckName
            ' Returns whatever GetData produces, as Object. Callers receive Nothing if any step
            ' fails.
            Return myMethod.Invoke(myobj, args)
        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try


    End Function
    Public Function LogRunCheckDateTime(ByVal CheckName As String, ByVal Result As Integer)
        Dim myType() As Type
        Dim myBindFlags As BindingFlags
        Dim myMethod As MethodInfo
        Dim t As Type
        Dim args As Object
        Dim myobj As Object

        Try
            myType = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
            myBindFlags = BindingFlags.Static Or BindingFlags.Public
            t = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            myMethod = t.GetMethod("LogRunCheckDateTime", myBindFlags)
            myobj = Nothing
            args = New Object
            args = New Object(3) {}
            args(0) = Hostname
            args(1) = CheckName
            args(2) = Result
            ' The time is passed as text formatted by myDTFI, not as a DateTime.
            args(3) = Now.ToString(myDTFI)
            myMethod.Invoke(myobj, args)
        Catch ex As Exception
            Log(ex.ToString)
        End Try


    End Function

End Class
