' Stand-in for the framework's System.Management (WMI client classes), which throws under Mono.
' Only the members the repository calls; the WQL is answered by Wql.vb from this machine's state.

Public Class ConnectionOptions
End Class

Public Class ManagementScope
    Public Property Path As String
    Public Sub New(ByVal path As String, Optional ByVal options As ConnectionOptions = Nothing)
        Me.Path = path
    End Sub
End Class

Public Class ObjectQuery
    Public Property QueryString As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal query As String)
        QueryString = query
    End Sub
End Class

Public Class ManagementException
    Inherits SystemException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class ManagementObjectSearcher
    Implements IDisposable
    Private ReadOnly mQuery As ObjectQuery
    Public Sub New(ByVal query As ObjectQuery)
        mQuery = query
    End Sub
    Public Sub New(ByVal query As String)
        Me.New(New ObjectQuery(query))
    End Sub
    Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
        Me.New(query)
    End Sub
    Public Sub New(ByVal scope As String, ByVal query As String)
        Me.New(New ObjectQuery(query))
    End Sub
    Public Function [Get]() As ManagementObjectCollection
        Return New ManagementObjectCollection(Wql.Run(mQuery.QueryString))
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ManagementObjectCollection
    Implements ICollection, IDisposable
    Private ReadOnly mItems As List(Of ManagementObject)
    Friend Sub New(ByVal items As List(Of ManagementObject))
        mItems = items
    End Sub
    Public ReadOnly Property Count As Integer Implements ICollection.Count
        Get
            Return mItems.Count
        End Get
    End Property
    Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property
    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        CType(mItems, ICollection).CopyTo(array, index)
    End Sub
    Public Function GetEnumerator() As ManagementObjectEnumerator
        Return New ManagementObjectEnumerator(mItems)
    End Function
    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Class ManagementObjectEnumerator
        Implements IEnumerator, IDisposable
        Private ReadOnly mItems As List(Of ManagementObject)
        Private mIndex As Integer = -1
        Friend Sub New(ByVal items As List(Of ManagementObject))
            mItems = items
        End Sub
        Public ReadOnly Property Current As ManagementBaseObject
            Get
                Return mItems(mIndex)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return mItems(mIndex)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mIndex += 1
            Return mIndex < mItems.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            mIndex = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Class

Public Class PropertyData
    Public ReadOnly Property Name As String
    Public Property Value As Object
    Friend Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

Public Class PropertyDataCollection
    Implements IEnumerable
    Friend ReadOnly Items As New Dictionary(Of String, PropertyData)(StringComparer.OrdinalIgnoreCase)
    Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyData
        Get
            If Not Items.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
            Return Items(propertyName)
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.Values.GetEnumerator()
    End Function
End Class

Public Class ManagementBaseObject
    Implements IDisposable
    Public ReadOnly Property Properties As New PropertyDataCollection
    Friend ClassName, Key As String
    Default Public Property Item(ByVal propertyName As String) As Object
        Get
            Return Properties(propertyName).Value
        End Get
        Set(ByVal value As Object)
            Properties(propertyName).Value = value
        End Set
    End Property
    Friend Sub Add(ByVal name As String, ByVal value As Object)
        Properties.Items(name) = New PropertyData(name, value)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ManagementObject
    Inherits ManagementBaseObject

    ''' <summary>Runs a method (StartService, StopService, Terminate) and returns its ReturnValue.</summary>
    Public Function InvokeMethod(ByVal methodName As String, ByVal args As Object()) As Object
        Return Wql.Invoke(Me, methodName)
    End Function

    ''' <summary>Runs the method on a worker thread, then raises ObjectReady (out parameters; not when it failed) and Completed.</summary>
    Public Sub InvokeMethod(ByVal watcher As ManagementOperationObserver, ByVal methodName As String, ByVal args As Object())
        Threading.ThreadPool.QueueUserWorkItem(
            Sub()
                Dim outParams As New ManagementBaseObject
                Try
                    outParams.Add("ReturnValue", Wql.Invoke(Me, methodName))
                Catch ex As Exception
                    outParams = Nothing
                End Try
                watcher.RaiseDone(outParams)
            End Sub)
    End Sub
End Class

Public Class ObjectReadyEventArgs
    Inherits EventArgs
    Public ReadOnly Property NewObject As ManagementBaseObject
    Friend Sub New(ByVal newObject As ManagementBaseObject)
        Me.NewObject = newObject
    End Sub
End Class

Public Delegate Sub ObjectReadyEventHandler(ByVal sender As Object, ByVal e As ObjectReadyEventArgs)
Public Delegate Sub CompletedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

Public Class ManagementOperationObserver
    Public Event ObjectReady As ObjectReadyEventHandler
    Public Event Completed As CompletedEventHandler
    Friend Sub RaiseDone(ByVal outParams As ManagementBaseObject)
        If outParams IsNot Nothing Then RaiseEvent ObjectReady(Me, New ObjectReadyEventArgs(outParams))
        RaiseEvent Completed(Me, EventArgs.Empty)
    End Sub
End Class
