' Checks that all the parameters a check expects are present in an XML node for one host, and
' stores them only if they are. Import picks a handler by check name; only "CheckAdminGroup" has
' one, so any other name falls through and returns the Boolean default False. CheckAdminGroup
' makes two passes: it first reads every expected element through SearchParameter and only records
' failures, then it clears the "Clients" entries and writes each value through clsPlugins. The
' "**Error**" marker is the one signal passed between the two passes.
Imports System.Xml

Public Class clsImportParameters
    ''' <summary>
    ''' A missing child element makes SelectSingleNode return Nothing, so reading InnerText throws
    ''' and the Catch turns that into the "**Error**" marker; an invalid XPath name ends the same
    ''' way.
    ''' </summary>
    Private Function SearchParameter(ByVal xNode As XmlNode, ByVal ParameterName As String) As String
        Try
            Return xNode.SelectSingleNode(ParameterName).InnerText
        Catch ex As Exception
            Return "**Error**"
        End Try
    End Function

    Public Function Import(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As XmlNode) As Boolean
        Select Case CheckName
            Case "CheckAdminGroup"
                Return CheckAdminGroup(HostName, CheckName, xNode)
        End Select
    End Function

    Private Function CheckAdminGroup(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As XmlNode) As Boolean
        Try
            Dim ErrorFlag As Boolean
            ErrorFlag = False

            ' Validation pass: each lookup only sets ErrorFlag, so every parameter is checked even
            ' after a failure, and nothing is written yet.
            Dim SearchValue As String = SearchParameter(xNode, "CheckSeconds")
            If SearchValue = "**Error**" Then ErrorFlag = True

            SearchValue = SearchParameter(xNode, "CheckEnabled")
            If SearchValue = "**Error**" Then ErrorFlag = True

            SearchValue = SearchParameter(xNode, "NotifyEnabled")
            If SearchValue = "**Error**" Then ErrorFlag = True

            SearchValue = SearchParameter(xNode, "SMSNotifyEnable")
            If SearchValue = "**Error**" Then ErrorFlag = True

            SearchValue = SearchParameter(xNode, "LoggingEnabled")
            If SearchValue = "**Error**" Then ErrorFlag = True

            SearchValue = SearchParameter(xNode, "Hostname")
            If SearchValue = "**Error**" Then ErrorFlag = True

            'Search for the member arrays
            Dim NumOfMembers As Integer
            SearchValue = SearchParameter(xNode, "NumOfMembers")
            If SearchValue = "**Error**" Then
                ErrorFlag = True
            Else
                ' A non-numeric count makes CInt throw, and the outer Catch returns False before
                ' any write; a missing count leaves NumOfMembers at 0, which skips the member
                ' loop.
                NumOfMembers = CInt(SearchValue)
            End If

            ' Members are numbered from zero and checked from the top down; for NumOfMembers = 3
            ' the names checked are MemberArray_2, MemberArray_1 and MemberArray_0.
            Do While NumOfMembers > 0
                SearchValue = SearchParameter(xNode, "MemberArray_" & NumOfMembers - 1)
                If SearchValue = "**Error**" Then ErrorFlag = True
                NumOfMembers = NumOfMembers - 1
            Loop

            SearchValue = SearchParameter(xNode, "AutoFix")
            If SearchValue = "**Error**" Then ErrorFlag = True

            'Let us see if there are no errors
            If ErrorFlag = False Then
                'Erase the previous values
                Dim SubKey As String
                SubKey = "Clients"
                clsPlugins.DeleteValue(HostName, CheckName, SubKey, IIf(SubKey = "Clients", "", ""))

                'Write the new values
                clsPlugins.WriteValue(HostName, CheckName, "CheckSeconds", SearchParameter(xNode, "CheckSeconds"), SubKey, IIf(SubKey = "Clients", "", ""))
                clsPlugins.WriteValue(HostName, CheckName, "CheckEnabled", SearchParameter(xNode, "CheckEnabled"), SubKey, IIf(SubKey = "Clients", "", ""))
                clsPlugins.WriteValue(HostName, CheckName, "LoggingEnabled", SearchParameter(xNode, "LoggingEnabled"), SubKey, IIf(SubKey = "Clients", "", ""))
                ' The value stored comes from the HostName argument, not from the XML, whose
                ' Hostname element was only checked for presence.
                clsPlugins.WriteValue(HostName, CheckName, "Hostname", HostName, SubKey, IIf(SubKey = "Clients", "", ""))
                clsPlugins.WriteValue(HostName, CheckName, "NotifyEnabled", SearchParameter(xNode, "NotifyEnabled"), SubKey, IIf(SubKey = "Clients", "", ""))
                clsPlugins.WriteValue(HostName, CheckName, "SMSNotifyEnable", SearchParameter(xNode, "SMSNotifyEnable"), SubKey, IIf(SubKey = "Clients", "", ""))

                'Write the members array
                Dim NumOfMembers2 As Integer = CInt(SearchParameter(xNode, "NumOfMembers"))
                NumOfMembers = NumOfMembers2
                Do While NumOfMembers > 0
                    Dim SearchValue2 As String = SearchParameter(xNode, "MemberArray_" & (NumOfMembers - 1).ToString)
                    ' A blank member value is skipped rather than written.
                    If SearchValue2 <> "" Then
                        clsPlugins.WriteValue(HostName, CheckName, "MemberArray_" & (NumOfMembers - 1).ToString, SearchValue2, SubKey, IIf(SubKey = "Clients", "", ""))
                    End If
                    NumOfMembers = NumOfMembers - 1
                Loop
                clsPlugins.WriteValue(HostName, CheckName, "AutoFix", SearchParameter(xNode, "AutoFix"), SubKey, IIf(SubKey = "Clients", "", ""))

            End If

            ' This is True only when every expected element was found. If a write throws partway,
            ' the Catch returns False even though the writes before it have already run.
            Return Not ErrorFlag

        Catch ex As Exception
            Return False
        End Try

    End Function


End Class
