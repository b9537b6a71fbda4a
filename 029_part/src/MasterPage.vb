Public Class MasterPage
    Inherits System.Web.UI.MasterPage

    Protected WithEvents ctrlHheader As Global.NewHeader
    Protected WithEvents ltrHeaderText As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents ContentPlaceHolder1 As Global.System.Web.UI.WebControls.ContentPlaceHolder
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ctrlHheader.CompanyName = ApplicationConfiguration.CompanyName

        ' Only the text after the first "-" is kept: "Site - Configure - Edit" gives "Configure".
        Dim PageTitle As String = Me.Page.Title.Trim()
        If PageTitle.Contains("-") Then
            PageTitle = PageTitle.Split("-"c)(1).ToString.Trim
        End If

        'check licence
        If ApplicationConfiguration.LiceanceType = ApplicationConfiguration.Liceance.TRIAL And ApplicationConfiguration.Key2 <> "" Then
            ' The trial notice needs both a trial licence and a non-empty Key2.
            ltrHeaderText.Text = PageTitle + " [Trial][Expire On-" + ApplicationConfiguration.ExpiredDate.ToShortDateString + "]"
        Else
            ltrHeaderText.Text = PageTitle
        End If

        ' This code is to activate the current tab in the horizontal menus. The reason why this is placed in the Master page
        ' is because this need to be executed on each content page. otherwise this need to be done in each page


        If Not Page.IsPostBack Then

            ' Yes, I know that any string based "switch" statement here is not very efficient - a dictionary would be better.
            ' Just, If somebody want through this - I encourague  to modify this.
            ' I think instead of founding the PageTitle from Page Title. first it much time... bad situation is we need to udpate here each time
            ' when we add more pages.
            Select Case PageTitle
                ' The tab is set only on the first load. Postbacks and titles not listed here keep
                ' whatever value the Session already holds.
                Case "Home"
                    Session("seltab") = 1 ' Home Tab is selected
                Case "Notification"
                    Session("seltab") = 2 'Notification Tab is selected
                Case "Software"
                    Session("seltab") = 3 'Software Tab is selected
                Case "Configure"
                    Session("seltab") = 4 'Configure Tab is selected
                Case "Clients"
                    Session("seltab") = 5 'Clients Tab is selected
                Case "Plugins"
                    Session("seltab") = 6 'Plugins Tab is selected
                Case "Assets"
                    Session("seltab") = 7 'Asset Management Tab is selected
                Case "Trouble Tickets"
                    Session("seltab") = 8 'Trouble Tickets Tab is selected
            End Select
        End If
    End Sub
End Class
