' Renders a pager. The host calls SetNavigation with the current page and record counts, and it
' works out the last page, the window of page links around the current page, the Previous and Next
' targets and the shown record range, then binds the page numbers to the list. Clicking a number,
' Previous or Next raises NavigationClick with the target page, after which the host is expected
' to load that page and call SetNavigation again. The record summary is hidden on every load and
' shown only when SetNavigation binds data.
Imports System.Web.UI.WebControls


Partial Class UserControls_ctrlNavigation
    Inherits System.Web.UI.UserControl

    Public Event NavigationClick(ByVal CurrentPage As Integer)
    Private intcurrentpage As Integer

    Protected BaseIndex As Integer
    Protected LastIndex As Integer
    Protected BasePath As String

    Public Function SetNavigation(ByVal CurrentPage As Integer, ByVal Records As Integer, ByVal TotalRecords As Integer, ByVal PageSize As Integer, ByVal DisplayPages As Integer) As Integer

        Dim StartRecord As Integer
        Dim EndRecord As Integer
        Dim Startindex As Integer
        Dim Endindex As Integer
        Dim TotalPages As Integer
        Dim DisplayStart As Integer
        Dim LastPage As Integer

        Startindex = (CurrentPage - 1) * PageSize + 1
        Endindex = ((CurrentPage - 1) * PageSize + Records)
        ' PageSize must be positive. Example: 45 records at 10 per page gives 4 full pages and a
        ' remainder of 5, so LastPage is 5; 5 records gives 0 full pages, and LastPage falls back
        ' to 1.
        TotalPages = CInt(System.Math.Floor(TotalRecords / PageSize))

        Dim PartialPage As Integer

        PartialPage = TotalRecords Mod PageSize


        LastPage = CInt(IIf(TotalPages > 0, TotalPages + IIf(PartialPage > 0, 1, 0), 1))

        Dim arrPageNo As ArrayList


        ' With no records the list is emptied, every link and the summary are hidden, and 0 is
        ' returned instead of a page count.
        If LastPage < 1 Or TotalRecords = 0 Then
            dlstPageNo.DataSource = Nothing
            dlstPageNo.DataBind()

            lnkNext.Visible = False
            lnkPrev.Visible = False
            divRecors.Visible = False

            Return (0)
        End If


        DisplayStart = CInt(System.Math.Floor(CurrentPage / DisplayPages))


        ' Example with 5 links per window: page 7 gives 1 and base 6, while page 10 gives 2,
        ' reduced to 1 so that page 10 stays in the 6–10 window rather than opening 11–15.
        If (CurrentPage Mod DisplayPages = 0) Then
            DisplayStart = DisplayStart - 1
        End If

        BaseIndex = DisplayPages * (DisplayStart) + 1
        LastIndex = DisplayPages * (DisplayStart) + DisplayPages

        If (LastPage > LastIndex) Then
            lnkNext.Text = "Next "
            lnkNext.CommandArgument = CStr(LastIndex + 1)
            lnkNext.Visible = True
        Else
            LastIndex = LastPage
            lnkNext.Visible = False
        End If

        'if the current page is greater than Display pages then show Previous
        If CurrentPage > DisplayPages Then
            lnkPrev.Text = "Previous "
            ' Jumps back one window width, so page 7 with 5 links goes to page 2.
            lnkPrev.CommandArgument = CStr(CurrentPage - DisplayPages)
            lnkPrev.Visible = True
        Else
            lnkPrev.Visible = False
        End If

        arrPageNo = New ArrayList
        For i As Integer = BaseIndex To LastIndex
            arrPageNo.Add(i)
        Next


        ' Must be set before DataBind, because ItemCreated compares against it while the items are
        ' built.
        intcurrentpage = CurrentPage

        dlstPageNo.DataSource = arrPageNo
        ViewState("arrNos") = arrPageNo
        dlstPageNo.DataBind()
        ' Displaying Pager DataList Horizontally
        dlstPageNo.RepeatColumns = DisplayPages

        Dim EndNav As Integer
        StartRecord = 0
        EndRecord = 0

        EndNav = (CurrentPage * PageSize)
        If EndNav < TotalRecords Then
            StartRecord = EndNav - PageSize + 1
            EndRecord = EndNav
        Else
            ' On the last page the range ends at the total, so page 5 of 45 records at 10 per page
            ' shows 41-45.
            StartRecord = (CurrentPage - 1) * PageSize + 1
            EndRecord = TotalRecords
        End If
        lblCurrentRecords.Text = StartRecord.ToString & "-" & EndRecord.ToString

        lblTotalRecords.Text = TotalRecords.ToString


        divRecors.Visible = True

        Return (LastPage)
    End Function


    Private Sub dlstPageNo_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlstPageNo.ItemCommand

        If e.CommandName = "SetPage" Then
            RaiseEvent NavigationClick(CInt(e.CommandArgument))
        End If
    End Sub

    Private Sub dlstPageNo_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles dlstPageNo.ItemCreated
        Dim pageButton As LinkButton
        pageButton = CType(e.Item.FindControl("lnkGoToPage"), LinkButton)

        If (Not IsNothing(pageButton)) Then
            ' ItemIndex counts from zero within the window, so adding BaseIndex gives the page
            ' number.
            If ((BaseIndex + e.Item.ItemIndex) = intcurrentpage) Then
                pageButton.Attributes.Add("CssClass", "SelectedItemStyle")
                pageButton.Text = "<b>" & intcurrentpage & "</b>"
            End If
        End If

    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        BasePath = Request.ApplicationPath + "/"
        divRecors.Visible = False
    End Sub

    Private Sub lnk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrev.Click, lnkNext.Click

        Dim lb As LinkButton = CType(sender, LinkButton)
        RaiseEvent NavigationClick(CInt(lb.CommandArgument))
    End Sub

End Class
