' XML helpers for settings files: reading one or all matching elements anywhere in a document, and
' appending child elements.
Imports System.Xml
Module XMLFunction
    ''' <summary>
    ''' Returns the first match's text. When nothing matches, InnerText on Nothing throws and the
    ''' "**Error**" marker comes back for callers to compare against.
    ''' </summary>
    Public Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim rs As XmlNode
            rs = Doc.SelectSingleNode("//" & ParameterName)
            SearchParameter = rs.InnerText
        Catch ex As Exception
            SearchParameter = "**Error**"
        End Try
    End Function

    Public Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim rs As XmlNode
            Dim rList As XmlNodeList
            Dim ScriptNames As String = ""
            rList = Doc.SelectNodes("//" & ParameterName)
            For Each rs In rList
                ScriptNames = ScriptNames & rs.InnerText & ";"

            Next
            ' Texts are joined with ";" and split again, so text containing ";" yields several
            ' entries, and a single empty element yields one empty string. No match gives an empty
            ' array; an error gives Nothing.
            If ScriptNames <> "" Then
                ScriptNames = ScriptNames.Remove(ScriptNames.Length - 1, 1)
                SearchParameterArray = ScriptNames.Split(";"c)
            Else
                SearchParameterArray = New String() {}
            End If

        Catch ex As Exception
            MsgBox("Error importing parameter:" & ParameterName)
        End Try

    End Function

    Public Function CreateAppendElement(ByVal parentNode As System.Xml.XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = parentNode.OwnerDocument.CreateElement(name)
        ' Nothing leaves the new element empty; it is created in the parent's own document so
        ' AppendChild accepts it.
        If Not innerText Is Nothing Then element.InnerText = innerText
        parentNode.AppendChild(element)
        Return element
    End Function

End Module
