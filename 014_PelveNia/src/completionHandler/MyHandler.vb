Imports System.Management

Namespace completionHandler
''' <summary>
''' Collects the result of an asynchronous WMI call. Done must be attached to the ObjectReady event
''' before the call starts.
''' </summary>
Public Class MyHandler

    'private bool variable to denote whether event has been recieved or not
    Private misComplete As Boolean = False
    ''' <summary>
    ''' This stays Nothing until Done runs.
    ''' </summary>
    Private mreturnObject As ManagementBaseObject

    'event handler for the Completed event
    Sub Done(ByVal sender As Object, ByVal e As ObjectReadyEventArgs)

        misComplete = True
        mreturnObject = e.NewObject
    End Sub

    'Function to check if call has completed
    Public ReadOnly Property IsComplete() As Boolean
        Get
            Return misComplete
        End Get
    End Property

    'Function to return an instance of the object
    Public ReadOnly Property ReturnObject() As ManagementBaseObject
        Get
            Return mreturnObject
        End Get
    End Property

End Class
End Namespace
