' Stand-in for the Telerik.WebControls ajax controls (RadAjaxManager, RadAjaxPanel, AjaxLoadingPanel):
' a plain postback replaces the ajax call; the AjaxRequest handler runs on the server with the
' argument the page sent through window['<ClientID>'].AjaxRequest(argument).
Namespace Telerik.WebControls.RadAjaxUtils
  Public Class RadAJAXControl
    Inherits WebControl
    Public Sub Alert(ByVal message As String)
      Page.ClientScript.RegisterStartupScript(GetType(RadAJAXControl), ClientID & "alert" & message.GetHashCode(), _
        "alert('" & HttpUtility.JavaScriptStringEncode(message) & "');", True)
    End Sub
  End Class
End Namespace

Namespace Telerik.WebControls
  Public Class AjaxRequestEventArgs
    Inherits EventArgs
    Private _argument As String
    Public Sub New(ByVal argument As String)
      _argument = argument
    End Sub
    Public ReadOnly Property Argument() As String
      Get
        Return _argument
      End Get
    End Property
  End Class

  Public Class AjaxUpdatedControl
    Public Property ControlID As String
    Public Property LoadingPanelID As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal controlID As String, ByVal loadingPanelID As String)
      Me.ControlID = controlID
      Me.LoadingPanelID = loadingPanelID
    End Sub
  End Class

  Public Class AjaxSetting
    Public Property AjaxControlID As String
    Private _updated As New List(Of AjaxUpdatedControl)
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property UpdatedControls() As List(Of AjaxUpdatedControl)
      Get
        Return _updated
      End Get
    End Property
  End Class

  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadAjaxManager
    Inherits RadAjaxUtils.RadAJAXControl
    Implements IPostBackEventHandler
    Public Event AjaxRequest(ByVal sender As Object, ByVal e As AjaxRequestEventArgs)
    Private _settings As New List(Of AjaxSetting)
    Public Property EnableAJAX As Boolean = True
    Public Property ClientEvents As String
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property AjaxSettings() As List(Of AjaxSetting)
      Get
        Return _settings
      End Get
    End Property
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      writer.Write("<script type=""text/javascript"">window['" & ClientID & "']={AjaxRequest:function(a){" & _
        Page.ClientScript.GetPostBackEventReference(Me, "").Replace("''", "a") & ";}};</script>")
    End Sub
    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
      RaiseEvent AjaxRequest(Me, New AjaxRequestEventArgs(eventArgument))
    End Sub
  End Class

  Public Class RadAjaxPanel
    Inherits Panel
    Implements IPostBackEventHandler
    Public Event AjaxRequest(ByVal sender As Object, ByVal e As AjaxRequestEventArgs)
    Public Property LoadingPanelID As String
    Public Property EnableAJAX As Boolean = True
    Public Property ClientEvents As String
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      writer.Write("<script type=""text/javascript"">window['" & ClientID & "']={AjaxRequest:function(a){" & _
        Page.ClientScript.GetPostBackEventReference(Me, "").Replace("''", "a") & ";}};</script>")
      MyBase.Render(writer)
    End Sub
    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
      RaiseEvent AjaxRequest(Me, New AjaxRequestEventArgs(eventArgument))
    End Sub
  End Class

  ' Shown by the real suite while a call is under way; a plain postback needs no such panel.
  Public Class AjaxLoadingPanel
    Inherits Panel
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
    End Sub
  End Class
End Namespace
