' Declares the contract each check plugin must meet. PluginEngine creates plugins by reflection,
' names them, collects them and reads FieldsList through this contract.
Option Strict On

Imports System
Imports System.Xml
Imports System.Drawing

Public Interface Check_Plugin
  Property Name() As String
  ReadOnly Property LastStatus() As Int32
  ReadOnly Property LastStatusDetails() As String
  ReadOnly Property LastCheckTime() As Date
  ReadOnly Property Icon() As Image
  ''' <summary>
  ''' Two-dimensional string table of fields; LoadPluginTableFields passes it back unchanged.
  ''' </summary>
  ReadOnly Property FieldsList() As String(,)
  Property VerboseLogging() As Boolean
  Sub About()
  Sub Configure()
  Function CheckNow() As Int32
  Sub StartCheck()
  Sub StopCheck()
  Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
  Function ExportParameters() As XmlElement

End Interface
