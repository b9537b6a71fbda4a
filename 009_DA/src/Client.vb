' Represents one host as its row in ConfigGroup, read once in the constructor, and offers shared
' methods that change a host's group or location or count all hosts. Each database call goes
' through a new clsDBTransaction with SQL built from strings, with apostrophes in supplied values
' doubled. The properties only change the in-memory object; nothing here writes them back, so
' ChangeGroup and ChangeLocation are the way to store those two values.
Imports Microsoft.VisualBasic


Public Class Client

    Private m_Hostname As String
    Private m_WorkGroup As String
    Private m_OSName As String
    Private m_OSSerialNo As String
    Private m_HMServiceStartTime As String
    Private m_HMClientversion As String
    Private m_Location As String


    ''' <summary>
    ''' Loads the first matching row; when there is none, only HostName is set and the other
    ''' properties stay Nothing. The stored HostName is converted to varchar(64) before comparison,
    ''' so only its first 64 characters take part in the match.
    ''' </summary>
    Public Sub New(ByVal HostName As String)
        m_Hostname = HostName

        Dim dsClient As DataSet
        Dim oDBTransaction As New clsDBTransaction
        ' HMServiceStartTime comes from a subquery for this host's HMServiceStartTime row in
        ' UtilizationInfo and is NULL when that row is absent.
        Dim sSql As String = " Select HostName,GroupName,OSName,HMClientversion,OSSerialNo,Location, " & _
                             " (Select Value From UtilizationInfo Where UtilizationInfo.Hostname=ConfigGroup.HostName And ValueType='HMServiceStartTime') As HMServiceStartTime " & _
                             " From ConfigGroup " & _
                             " Where Convert(varchar(64),HostName)='" & Replace(HostName, "'", "''") & "'"
        dsClient = oDBTransaction.GetData(sSql, "GeneralInfo")

        If Not dsClient Is Nothing Then
            If dsClient.Tables(0).Rows.Count > 0 Then
                ' OSSerialNo and Location stay Nothing for NULL columns, while the other columns
                ' go through ToString, which turns NULL into an empty string.
                If Not dsClient.Tables(0).Rows(0)("OSSerialNo") Is DBNull.Value Then
                    m_OSSerialNo = dsClient.Tables(0).Rows(0)("OSSerialNo").ToString
                End If
                m_OSName = dsClient.Tables(0).Rows(0)("OSName").ToString
                m_HMServiceStartTime = dsClient.Tables(0).Rows(0)("HMServiceStartTime").ToString
                m_WorkGroup = dsClient.Tables(0).Rows(0)("GroupName").ToString
                m_HMClientversion = dsClient.Tables(0).Rows(0)("HMClientversion").ToString
                If Not dsClient.Tables(0).Rows(0)("Location") Is DBNull.Value Then
                    m_Location = dsClient.Tables(0).Rows(0)("Location").ToString
                End If
            End If
        End If

    End Sub

#Region " Properties "

    Public Property HostName() As String
        Get
            Return m_Hostname
        End Get
        Set(ByVal Value As String)
            m_Hostname = Value
        End Set
    End Property

    Public Property WorkGroup() As String
        Get
            Return m_WorkGroup
        End Get
        Set(ByVal Value As String)
            m_WorkGroup = Value
        End Set
    End Property

    Public Property OSName() As String
        Get
            Return m_OSName
        End Get
        Set(ByVal Value As String)
            m_OSName = Value
        End Set
    End Property

    Public Property OSSerialNo() As String
        Get
            Return m_OSSerialNo
        End Get
        Set(ByVal Value As String)
            m_OSSerialNo = Value
        End Set
    End Property

    Public Property HMServiceStartTime() As String
        Get
            Return m_HMServiceStartTime
        End Get
        Set(ByVal Value As String)
            m_HMServiceStartTime = Value
        End Set
    End Property

    Public Property HMClientversion() As String
        Get
            Return m_HMClientversion
        End Get
        Set(ByVal Value As String)
            m_HMClientversion = Value
        End Set
    End Property
    Public Property Location() As String
        Get
            Return m_Location
        End Get
        Set(ByVal value As String)
            m_Location = value
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Returns True once the update has run, whether or not a row with that HostName existed.
    ''' </summary>
    Public Shared Function ChangeGroup(ByVal HostName As String, ByVal WorkgroupName As String) As Boolean

        Dim sSql As String = ""
        sSql = " Update ConfigGroup Set GroupName='" & Replace(WorkgroupName, "'", "''") & "' Where Hostname='" & Replace(HostName, "'", "''") & "'"
        Dim oDBTransaction As New clsDBTransaction
        oDBTransaction.ExecuteNonQuery(sSql)
        Return True

    End Function

    ''' <summary>
    ''' Same pattern as ChangeGroup, for the Location column; it likewise returns True regardless of
    ''' how many rows changed.
    ''' </summary>
    Public Shared Function ChangeLocation(ByVal HostName As String, ByVal Location As String) As Boolean

        Dim sSql As String = ""
        sSql = " Update ConfigGroup Set Location='" & Replace(Location, "'", "''") & "' Where Hostname='" & Replace(HostName, "'", "''") & "'"
        Dim oDBTransaction As New clsDBTransaction
        oDBTransaction.ExecuteNonQuery(sSql)
        Return True

    End Function

    ''' <summary>
    ''' Counts every ConfigGroup row, which is one per host only if host names are unique in that
    ''' table.
    ''' </summary>
    Public Shared Function GetClientCount() As Long

        Dim iCount As Long = 0
        Dim sSql As String = " Select Count(*) From ConfigGroup "
        Dim oDBTransaction As New clsDBTransaction
        iCount = oDBTransaction.GetCount(sSql)
        Return iCount

    End Function

End Class
