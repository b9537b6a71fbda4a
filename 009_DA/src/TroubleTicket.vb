Imports Microsoft.VisualBasic
Imports System
Imports System.Data

''' <summary>
''' Holds one ticket's fields. The shared methods pass straight through to DA.clsTroubleTicket.
''' </summary>
Public Class TroubleTicket

    ''' <summary>
    ''' Values 0 to 2 line up with the indexes of the array that GetTroubleTicketStatus returns.
    ''' </summary>
    Public Enum Status
        Open = 0
        InCourse = 1
        Finished = 2
    End Enum

    Private m_ID As Integer
    Private m_HostName As String
    Private m_DateInsert As Date
    Private m_Notes As String
    Private m_Status As Status
    Private m_DateFinished As Date
    ''' <summary>
    ''' Get the status of troubleticket 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTroubleTicketStatus() As String()
        'Take the possible values of the enum and set to array.   
        Dim arrstatus(2) As String
        ' The names match the Status members and their order, so this array must change together
        ' with the enum.
        arrstatus(0) = "Open"
        arrstatus(1) = "InCourse"
        arrstatus(2) = "Finished"
        ' A new array is built on each call, so a caller can change its copy without affecting
        ' others.
        Return arrstatus
    End Function

    ''' <summary>
    ''' Gets or Sets the host name of the trouble ticket.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>Returns the host name.</returns>
    ''' <remarks></remarks>
    Public Property HostName() As String
        Get
            Return m_HostName
        End Get
        Set(value As String)
            m_HostName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the Note of the trouble ticket.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>Returns the Note.</returns>
    ''' <remarks></remarks>
    Public Property Notes() As String
        Get
            Return m_Notes
        End Get
        Set(value As String)
            m_Notes = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the ticket status of the trouble ticket.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>Returns the ticket status.</returns>
    ''' <remarks></remarks>
    Public Property TicketStatus() As Status
        Get
            Return m_Status
        End Get
        Set(value As Status)
            m_Status = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the Id of the trouble ticket.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>Returns the Id.</returns>
    ''' <remarks></remarks>
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(value As Integer)
            m_ID = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the open trouble ticket count by host.
    ''' </summary>
    ''' <returns>Returns data table.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCountByHost() As DataTable
        Return DA.clsTroubleTicket.GetCountByHost()
    End Function

    ''' <summary>
    ''' Gets the selected trouble tickets
    ''' </summary>
    ''' <returns>Returns data table.</returns>
    ''' <remarks></remarks>
    Public Shared Function SelectAll() As DataTable
        Return DA.clsTroubleTicket.SelectAll()
    End Function
    ''' <summary>
    ''' The status is passed as text. The defaults send page 0, a page size of 10 and empty sort
    ''' strings to the data layer.
    ''' </summary>
    Public Shared Function SelectTroubleTickets(HostName As String, Status As String, Optional SortColumn As String = "", Optional SortOrder As String = "", Optional CurrentPage As Int16 = 0, Optional Pagesize As Int16 = 10) As DataSet
        Return DA.clsTroubleTicket.SelectTroubleTickets(HostName, Status, SortColumn, SortOrder, CurrentPage, Pagesize)
    End Function
    ''' <summary>
    ''' Inserts the trouble ticket to the database.
    ''' </summary>
    ''' <param name="myTroubleTicket"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Insert(ByVal myTroubleTicket As TroubleTicket) As Long
        ' Returns whatever Long the data layer produces for the insert.
        Return DA.clsTroubleTicket.Insert(myTroubleTicket)

    End Function

    ''' <summary>
    '''Updates the trouble ticket
    ''' </summary>
    ''' <param name="myTroubleTicket"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Update(ByVal myTroubleTicket As TroubleTicket) As Long
        Return DA.clsTroubleTicket.Update(myTroubleTicket)
    End Function

    ''' <summary>
    ''' ID is taken as a String here, although the ID property is an Integer.
    ''' </summary>
    Public Shared Function SelectTroubleTicket(ByVal ID As String, HostName As String) As DataTable
        Return DA.clsTroubleTicket.SelectTroubleTicket(ID, HostName)
    End Function

End Class
