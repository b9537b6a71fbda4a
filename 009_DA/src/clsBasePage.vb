' Base page for the site's web forms: it stops a request until a user name exists and a database
' is configured, and it exposes site-wide display settings. Each property reads and writes
' ApplicationConfiguration by its type name, so the values are not kept per page, and a value set
' through one page is what every derived page reads next. Page_Load sends the browser to the
' configuration page with a Type query value, which picks registration or database setup.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web


Public Class clsBasePage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Asc and Desc are aliases that hold the same values as Ascending and Descending.
    ''' </summary>
    Public Enum SortOrder
        Ascending = 1
        Descending = 2
        Asc = Ascending
        Desc = Descending
    End Enum

    Protected Property CompanyName() As String
        Get
            Return ApplicationConfiguration.CompanyName
        End Get
        Set(ByVal value As String)
            ApplicationConfiguration.CompanyName = value
        End Set
    End Property

    Protected Property CompanyLogo() As String
        Get
            Return ApplicationConfiguration.CompanyLogo
        End Get
        Set(ByVal value As String)
            ApplicationConfiguration.CompanyLogo = value
        End Set
    End Property
    Protected Property PageSize() As Int16
        Get
            Return ApplicationConfiguration.PageSize
        End Get
        Set(ByVal value As Int16)
            ApplicationConfiguration.PageSize = value
        End Set
    End Property
    Protected Property HomepagePageSize() As Int16
        Get
            Return ApplicationConfiguration.HomepagePageSize
        End Get
        Set(ByVal value As Int16)
            ApplicationConfiguration.HomepagePageSize = value
        End Set
    End Property
    ''' <summary>
    ''' The property is exposed as Int16 but stored as the ShowRecords enum, so it converts in both
    ''' directions.
    ''' </summary>
    Protected Property LastRecords() As Int16
        Get
            Return CShort(ApplicationConfiguration.LastRecords)
        End Get
        Set(ByVal value As Int16)
            ApplicationConfiguration.LastRecords = CType(value, ApplicationConfiguration.ShowRecords)
        End Set
    End Property
    Protected Property HomepageLayOut() As ApplicationConfiguration.DesignTemplate
        Get
            Return ApplicationConfiguration.HomepageDesignTemplate
        End Get
        Set(ByVal value As ApplicationConfiguration.DesignTemplate)
            ApplicationConfiguration.HomepageDesignTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every derived page's Load before the page does its own work.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If HttpContext.Current.User.Identity.Name.ToString = "" Then
            ' Response.Redirect ends the response by default, so the database check is reached
            ' only when a user name is present.
            Response.Redirect("~/Config/SiteConfiguration.aspx?Type=Registration")
        End If

        If ApplicationConfiguration.DatabaseName = "" Then
            Response.Redirect("~/Config/SiteConfiguration.aspx?Type=DBConfig")

        End If


    End Sub
End Class
