''' <summary>The tickets screen as start.sh serves it, with db/sample.sql's data: tickets 1 (5 minutes old, OPN, AGENT1,
''' admitted patient), 2 (3 hours, PDG, ADMIN, outpatient), 3 (10 days, RLD, AGENT1, no patient number),
''' 4 (20 days, OPN, unassigned, neither) and 5 (4 months: outside the page's first dates).</summary>
Public Class TicketsScreenTests

    <Fact>
    Public Sub NewVisitorIsSentToSignIn()
        ' A visitor with no session is redirected, and the client follows the redirect, so Open
        ' returns the sign-in page's address.
        Assert.Equal("/stubs/SignIn.aspx", New Visitor().Open("CRM/CRMTickets.aspx").AbsolutePath)
    End Sub

    <Fact>
    Public Sub SubMenuShowsOnlyTheGrantedItems()
        Dim agent = Visitor.SignedIn("AGENT1")
        Assert.Contains(">My Tickets</a>", agent.Html)
        Assert.Contains(">New Ticket</a>", agent.Html)
        ' AGENT1 is granted My Tickets and New Ticket in the sample data, but not All Tickets.
        Assert.DoesNotContain(">All Tickets</a>", agent.Html)
    End Sub

    <Fact>
    Public Sub StatusListHoldsAllThenTheStatuses()
        ' The lazy match takes only the page's first select, which is the status list.
        Dim list = Regex.Match(Visitor.SignedIn("AGENT1").Html, "<select[\s\S]*?</select>").Value
        Assert.Equal({"0:ALL", "OPN:OPEN", "PDG:PENDING", "RLD:RESOLVED"},
                     Regex.Matches(list, "value=""(\w+)"">(\w+)<").Select(Function(m) m.Groups(1).Value & ":" & m.Groups(2).Value))
    End Sub

    <Fact>
    Public Sub AllListsEveryTicketInTheDatesAndMyOnlyTheUsers()
        Dim agent = Visitor.SignedIn("AGENT1")
        agent.PostBack("btnTempLoadMenu", "", "hdnTktMenu", "All")
        ' Ticket 5 is four months old and falls outside the page's first dates, so All lists only
        ' tickets 1 to 4.
        Assert.Equal({1, 2, 3, 4}, agent.Tickets().Keys)
        Assert.Contains("Refund Not Received For Cancelled Scan", agent.Html)
        Assert.Contains("3 Hours Ago", agent.Html)
        agent.PostBack("btnTempLoadMenu", "", "hdnTktMenu", "My")
        ' My keeps AGENT1's own tickets, which are 1 and 3.
        Assert.Equal({1, 3}, agent.Tickets().Keys)
    End Sub

    <Fact>
    Public Sub StatusNarrowsTheList()
        Dim admin = Visitor.SignedIn("ADMIN")
        admin.PostBack("BTNSearchtkt", "", "hdnTktMenu", "All", "ddlStatus", "OPN")
        ' Status OPN keeps ticket 1 and also the unassigned ticket 4, because the list is All.
        Assert.Equal({1, 4}, admin.Tickets().Keys)
    End Sub

    <Fact>
    Public Sub PatientTypeIsIPWhileAdmittedElseOPWithAVisit()
        Dim admin = Visitor.SignedIn("ADMIN")
        admin.PostBack("btnTempLoadMenu", "", "hdnTktMenu", "All")
        Dim tickets = admin.Tickets()
        ' Ticket 3 has no patient number and ticket 4 has neither an admission nor a visit, so
        ' both have no type.
        Assert.Equal({"IP", "OP", "", ""}, {tickets(1), tickets(2), tickets(3), tickets(4)})
    End Sub

    <Fact>
    Public Sub SearchRefusesAnInvalidDateAndAFromAfterTheTo()
        Dim admin = Visitor.SignedIn("ADMIN")
        ' The 31st of February does not exist, so the exact parse fails.
        admin.PostBack("BTNSearchtkt", "", "hdnTktMenu", "All", "txtFrom", "31/02/2026")
        Assert.Contains("ShowError('Warning','Invalid From date');", admin.Html)
        Assert.Empty(admin.Tickets())
        ' A From date of tomorrow with a To date of today puts From after To.
        admin.PostBack("BTNSearchtkt", "", "hdnTktMenu", "All", "txtFrom", Today.AddDays(1).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture), "txtToDate", Today.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture))
        Assert.Contains("ShowError('Warning','From Date cannot be greater than To Date');", admin.Html)
        Assert.Empty(admin.Tickets())
    End Sub

    <Fact>
    Public Sub PartialPostBackListsTheTicketsAndRunsTheScripts()
        Dim admin = Visitor.SignedIn("ADMIN")
        admin.PostBack("btnTempLoadMenu", "UpdHome", "hdnTktMenu", "My")
        ' The reply is the UpdatePanel delta format, not a full page.
        Assert.Contains("|updatePanel|", admin.Html)
        Assert.Equal({2}, admin.Tickets().Keys)
        ' The startup scripts must also run after a partial postback.
        Assert.Contains("setSelected();", admin.Html)
        Assert.Contains("datePick();", admin.Html)
    End Sub

End Class
