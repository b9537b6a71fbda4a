' Holds Check_Plugin objects in a collection typed over CollectionBase's untyped InnerList. Every
' member forwards to InnerList and casts to or from Object. Members go straight to InnerList, so
' CollectionBase's OnInsert and OnValidate hooks never run.
Option Strict On

Public Class IPlugin_Collection
  Inherits System.Collections.CollectionBase
#Region "Propertys"
  Default Public Property item(ByVal iIndex As Int32) As Check_Plugin
    Get
      ' The cast cannot fail for items added through this class, because every adder takes
      ' Check_Plugin.
      Return CType(InnerList.Item(iIndex), Check_Plugin)
    End Get
    Set(ByVal Value As Check_Plugin)
      InnerList.Item(iIndex) = Value
    End Set
  End Property
#End Region

  Public Function add(ByVal iPluginObj As Check_Plugin) As Int32
    Return InnerList.Add(CType(iPluginObj, Object))
  End Function
  Public Sub addRange(ByVal iPluginObj() As Check_Plugin)
    InnerList.AddRange(iPluginObj)
  End Sub
  Public Sub addRange(ByVal iPluginObjCollection As IPlugin_Collection)
    ' InnerList.AddRange takes any ICollection, so it copies the other collection's items in its
    ' enumeration order.
    InnerList.AddRange(iPluginObjCollection)
  End Sub
  Public Function contains(ByVal iPluginObj As Check_Plugin) As Boolean
    Return InnerList.Contains(CType(iPluginObj, Object))
  End Function
  Public Function indexOf(ByVal iPluginObj As Check_Plugin) As Int32
    Return InnerList.IndexOf(CType(iPluginObj, Object))
  End Function
  Public Sub remove(ByVal iPluginObj As Check_Plugin)
    InnerList.Remove(CType(iPluginObj, Object))
  End Sub
  Public Function toArray() As Check_Plugin()
    ' ToArray(Type) builds a Check_Plugin() rather than an Object(), so the CType succeeds.
    Return CType(InnerList.ToArray(GetType(Check_Plugin)), Check_Plugin())
  End Function
End Class
