' Tracks which numbered tab of the configuration header is selected and sends the browser to that
' tab's page. On a first request the number is read back from session; if the session has none
' yet, the current value seeds it instead. On a postback aimed at the tab target, the posted
' number selects the tab and triggers a redirect. Just before rendering, the number is written
' into a script call so client code can mark the tab.
Partial Class NewHeader
    Inherits System.Web.UI.UserControl
    Public seltab As Short

    Public Property SelectedTab() As String
        Get
            Return CStr(seltab)
        End Get

        Set(ByVal value As String)
            ' The text must convert to a Short, so non-numeric or out-of-range values throw here.
            seltab = CShort(value)
        End Set
    End Property

    Public WriteOnly Property CompanyName As String
        Set(ByVal value As String)
            ltrCompanyName.Text = value
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Page.IsPostBack = False Then

            If IsNothing(Session("seltab")) = False Then
                seltab = Convert.ToInt16(Session("seltab").ToString())
            Else
                Session("seltab") = seltab
                Session("tabClicked") = seltab

            End If

        Else

            If IsNothing(Request.Params("__EVENTTARGET")) = False Then

                ' The target is matched without regard to case, and the posted argument then
                ' carries the tab number.
                If Request.Params("__EVENTTARGET").ToLower = "_tabclick" Then
                    seltab = CShort(Request.Params("__EVENTARGUMENT"))
                    tabclick(seltab)

                End If
            End If


        End If
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ltrjs.Text = "<script> setTabSel(" & seltab & ");</script>"
    End Sub


    Sub tabclick(ByVal id As Integer)
        ' Numbers outside 1 to 8 redirect nowhere, so the page renders with that tab marked.
        Select Case id
            Case 1 : Response.Redirect("~/Config/Default.aspx")
            Case 2 : Response.Redirect("~/Config/Notification.aspx")
            Case 3 : Response.Redirect("~/Config/Software.aspx")
            Case 4 : Response.Redirect("~/Config/Configure.aspx")
            Case 5 : Response.Redirect("~/Config/Clients.aspx")
            Case 6 : Response.Redirect("~/Config/Plugins.aspx")
            Case 7 : Response.Redirect("~/Config/Assets.aspx")
            Case 8 : Response.Redirect("~/Config/TroubleTickets.aspx")

        End Select


    End Sub
End Class
