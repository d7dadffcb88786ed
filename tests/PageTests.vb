Imports System.Net.Http
Imports Xunit

''' <summary>
''' Each job of bulkpermissions.aspx driven through the running host as a browser drives it, then the rules the jobs rest
''' on. The seed (stubs/seed.sql) gives Internal users admin (the security administrator), bob, carol and frank, Sydney users
''' dave and erin, the groups Domain Admins (AD), Helpdesk and Sydney Staff, and nine password lists.
''' </summary>
Public Class PageTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The fixture is created once for the whole class, so every test shares one host and one
    ''' database. A test that changes SystemSettings therefore sets the value back straight after
    ''' the request that needs it.
    ''' </summary>
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Joining both sides means a failure prints the whole list. Order counts, so the same texts in
    ''' a different order fail.
    ''' </summary>
    Private Shared Sub Same(ByVal expected() As String, ByVal actual As IEnumerable(Of String))
        Assert.Equal(String.Join(" | ", expected), String.Join(" | ", actual))
    End Sub

    ''' <summary>Signs in, opens the page, searches users (or groups) at a site and selects one of the results.</summary>
    Private Function SelectMember(ByVal member As String, Optional ByVal searchFor As String = "User", Optional ByVal siteID As String = "0") As Browser
        ' The site change and the search-for switch each post back and empty the result box, so
        ' both must come before the search. The member is picked by its shown text. The value
        ' actually posted is whatever the page put in that option, which for users is the user ID,
        ' as the later post of "frank" relies on.
        Dim admin As Browser = New Browser(Site, "admin").Open()
        If siteID <> "0" Then admin.PostBack("Sites", "Sites", siteID)
        If searchFor <> "User" Then admin.PostBack("SearchForRadioButton", "SearchForRadioButton", searchFor)
        admin.PostBack("SearchButton", "SearchTextBox", "*")
        Return admin.PostBack("SearchResultsListBox", "SearchResultsListBox", admin.Value("SearchResultsListBox", member))
    End Function

    ''' <summary>
    ''' Repeats the box id before each option value, so PostBack selects several options of one
    ''' multi-select. For example, texts "a" and "b" give {id, value of a, id, value of b}. The
    ''' values are read from the HTML as it stands when the call is made.
    ''' </summary>
    Private Shared Function ValuesOf(ByVal admin As Browser, ByVal id As String, ParamArray texts() As String) As String()
        Return texts.SelectMany(Function(t) New String() {id, admin.Value(id, t)}).ToArray()
    End Function

    <Fact>
    Public Sub OpenPage_ListsSitesPresetsMobileAccessAndGuardsTheRole()
        ' The page has already rendered from these settings during Open, so restoring them at once
        ' does not change the HTML checked below.
        Site.Sql("UPDATE SystemSettings SET CSSStyling = '.title { color: red; }', MobileAccessPermissionsDefault = 0")
        Dim admin As Browser = New Browser(Site, "admin").Open()
        Site.Sql("UPDATE SystemSettings SET CSSStyling = '', MobileAccessPermissionsDefault = 1")
        Same({"Internal", "London", "Sydney"}, admin.Texts("Sites"))
        ' The mobile-access default set above decides which radio button of the list is rendered
        ' checked.
        Assert.Contains("checked", admin.Tag("MobileAccess_1"))
        Assert.Contains("<style type=""text/css"">.title { color: red; }</style>", admin.Html)

        ' The Browser does not follow redirects, so each guard is checked by its Location. With no
        ' session the page sends the visitor to logon with a ReturnUrl. A signed-in user who is
        ' not the security administrator goes to the error page, as does an unknown user ID.
        Dim visitor As New Browser(Site)
        visitor.Send(HttpMethod.Get, Browser.PagePath)
        Assert.StartsWith("/logon.aspx?ReturnUrl=", visitor.Location)
        Dim bob As New Browser(Site, "bob")
        bob.Send(HttpMethod.Get, Browser.PagePath)
        Assert.Equal("/error/nonsecurityadmin.aspx", bob.Location)
        Dim stranger As New Browser(Site, "nobody")
        stranger.Send(HttpMethod.Get, Browser.PagePath)
        Assert.Equal("/error/nonsecurityadmin.aspx", stranger.Location)
    End Sub

    <Fact>
    Public Sub SearchUsers_ListsTheSitesUsersAndDisablesTheAdminsOwnEntry()
        Dim admin As Browser = New Browser(Site, "admin").Open().PostBack("SearchButton", "SearchTextBox", "*")
        Same({"Alice Admin", "Bob Brown", "Carol Clark", "Frank Ford"}, admin.Texts("SearchResultsListBox"))
        ' "*" lists every user of the selected site. The administrator's own entry comes first and
        ' is disabled, so its permissions cannot be edited from this page.
        Assert.True(admin.Options("SearchResultsListBox")(0).Disabled)
        Assert.False(admin.Options("SearchResultsListBox")(1).Disabled)

        Same({"Carol Clark"}, admin.PostBack("SearchButton", "SearchTextBox", "car").Texts("SearchResultsListBox"))
        ' A search with no matches empties the box and also writes a status line.
        Assert.Empty(admin.PostBack("SearchButton", "SearchTextBox", "zzz").Texts("SearchResultsListBox"))
        Assert.Contains("Status: No user details found", admin.Html)
    End Sub

    <Fact>
    Public Sub SearchSecurityGroups_ShowsEachGroupsTypeAndDisablesTheAdminsGroups()
        ' The setting is off only while this browser opens the page. The search below runs after
        ' it is back on, yet still shows the group enabled, so what counts is the value when the
        ' page was opened.
        Site.Sql("UPDATE SystemSettings SET PreventSecAdminPLPermissions = 0")
        Dim admin As Browser = New Browser(Site, "admin").Open().PostBack("SearchForRadioButton", "SearchForRadioButton", "Security Group")
        Site.Sql("UPDATE SystemSettings SET PreventSecAdminPLPermissions = 1")
        Dim groups As List(Of Browser.Opt) = admin.PostBack("SearchButton", "SearchTextBox", "*").Options("SearchResultsListBox")
        ' The option's title attribute carries the group's type.
        Same({"Domain Admins: Active Directory Security Group", "Helpdesk: Local Security Group"}, groups.Select(Function(g) g.Text & ": " & g.Title))
        Assert.False(groups(0).Disabled)

        ' A second browser opened with the setting on gets the administrator's group (Domain
        ' Admins) disabled, while other groups stay selectable.
        Dim prevented As Browser = New Browser(Site, "admin").Open().PostBack("SearchForRadioButton", "SearchForRadioButton", "Security Group")
        groups = prevented.PostBack("SearchButton", "SearchTextBox", "*").Options("SearchResultsListBox")
        Assert.True(groups(0).Disabled)
        Assert.False(groups(1).Disabled)
        Assert.Empty(prevented.PostBack("SearchButton", "SearchTextBox", "zzz").Texts("SearchResultsListBox"))
        Assert.Contains("Status: No Security Group found", prevented.Html)
    End Sub

    <Fact>
    Public Sub SwitchSearchFor_EmptiesTheBoxesAndTogglesTheMembersButton()
        Dim admin As Browser = SelectMember("Bob Brown")
        ' aspNetDisabled is the class ASP.NET adds to a disabled control. The members button is
        ' off while users are searched and on for groups.
        Assert.Contains("aspNetDisabled", admin.Tag("ViewDetailsButton"))
        admin.PostBack("SearchForRadioButton", "SearchForRadioButton", "Security Group")
        ' Switching between users and groups clears every box, including those that held the
        ' selected member's lists.
        For Each box As String In {"SearchResultsListBox", "AvailablePasswordLists", "ViewPasswordsAccessListBox", "ModifyPasswordsAccessListBox", "ListAdminAccessListBox"}
            Assert.Empty(admin.Texts(box))
        Next
        Assert.DoesNotContain("aspNetDisabled", admin.Tag("ViewDetailsButton"))
        Assert.Contains("aspNetDisabled", admin.PostBack("SearchForRadioButton", "SearchForRadioButton", "User").Tag("ViewDetailsButton"))
    End Sub

    <Fact>
    Public Sub ChangeSite_EmptiesResultsAndAllowsOnlyViewAtRemoteSites()
        ' Site 1 is not the home site. There only view access can be granted, so the modify and
        ' list-admin buttons render disabled.
        Dim admin As Browser = SelectMember("Bob Brown").PostBack("Sites", "Sites", "1")
        Assert.Empty(admin.Texts("SearchResultsListBox"))
        Assert.Empty(admin.Texts("AvailablePasswordLists"))
        For Each button As String In {"GrantModifyButton", "RevokeModifyButton", "GrantListAdminButton", "RevokeListAdminButton"}
            Assert.Contains("disabled", admin.Tag(button))
        Next
        Assert.DoesNotContain("disabled", admin.Tag("GrantViewButton"))
        ' Going back to site 0 enables the four buttons again.
        admin.PostBack("Sites", "Sites", "0")
        For Each button As String In {"GrantModifyButton", "RevokeModifyButton", "GrantListAdminButton", "RevokeListAdminButton"}
            Assert.DoesNotContain("disabled", admin.Tag(button))
        Next
    End Sub

    <Fact>
    Public Sub SelectMember_SortsTheListsIntoTheirBoxes()
        Dim bob As Browser = SelectMember("Bob Brown")
        Same({"\Servers"}, bob.Texts("ViewPasswordsAccessListBox"))
        Same({"\Infrastructure\Databases"}, bob.Texts("ModifyPasswordsAccessListBox"))
        Same({"\Infrastructure\Backups"}, bob.Texts("ListAdminAccessListBox"))
        ' Lists in none of the member's three boxes appear in the available box, and some of them
        ' are rendered disabled.
        Same({"\Firewalls", "\Infrastructure\Network", "\Infrastructure\Web Apps", "\Infrastructure\Wireless", "\Sydney Office", "\Sydney Printers"}, bob.Texts("AvailablePasswordLists"))
        Same({"\Firewalls", "\Infrastructure\Web Apps"}, bob.Options("AvailablePasswordLists").Where(Function(o) o.Disabled).Select(Function(o) o.Text))

        Dim helpdesk As Browser = SelectMember("Helpdesk", "Security Group")
        Same({"\Servers"}, helpdesk.Texts("ViewPasswordsAccessListBox"))
        Assert.DoesNotContain("\Servers", helpdesk.Texts("AvailablePasswordLists"))

        ' At site 1 the available box holds only the one list of that site that the member has no
        ' access to, while the view box still shows access to lists of other sites.
        Dim dave As Browser = SelectMember("Dave Dunn", siteID:="1")
        Same({"\Servers", "\Sydney Office"}, dave.Texts("ViewPasswordsAccessListBox"))
        Same({"\Sydney Printers"}, dave.Texts("AvailablePasswordLists"))
    End Sub

    <Fact>
    Public Sub FilterAvailableLists_NarrowsAvailableAloneAndClearReloads()
        Dim bob As Browser = SelectMember("Bob Brown")
        ' The grant only moves the list into the view box. Nothing is saved, and the filter that
        ' follows narrows the available box while the view box keeps the unsaved grant.
        bob.PostBack("GrantViewButton", ValuesOf(bob, "AvailablePasswordLists", "\Infrastructure\Network"))
        bob.PostBack("tbAvailableFilter", "tbAvailableFilter", "Sydney")
        Same({"\Sydney Office", "\Sydney Printers"}, bob.Texts("AvailablePasswordLists"))
        Same({"\Infrastructure\Network", "\Servers"}, bob.Texts("ViewPasswordsAccessListBox"))
        ' A filter matching only lists already held in a box leaves the available box empty.
        Assert.Empty(bob.PostBack("tbAvailableFilter", "tbAvailableFilter", "Servers").Texts("AvailablePasswordLists"))

        ' Clear reloads the member's boxes from the database, so the unsaved grant is gone. The
        ' member stays selected in the result box.
        bob.PostBack("rbtnClear")
        Same({"\Servers"}, bob.Texts("ViewPasswordsAccessListBox"))
        Assert.Contains("\Infrastructure\Network", bob.Texts("AvailablePasswordLists"))
        Assert.Equal("bob", bob.Options("SearchResultsListBox").Single(Function(o) o.Selected).Value)
    End Sub

    <Fact>
    Public Sub Grant_MovesTheSelectedListsIntoEachBox()
        Dim carol As Browser = SelectMember("Carol Clark")
        ' Each ValuesOf reads the current HTML, so every grant selects lists still present in the
        ' available box after the previous move. The Network list in the view box below comes from
        ' the seed.
        carol.PostBack("GrantViewButton", ValuesOf(carol, "AvailablePasswordLists", "\Servers", "\Sydney Office"))
        carol.PostBack("GrantModifyButton", ValuesOf(carol, "AvailablePasswordLists", "\Infrastructure\Databases", "\Sydney Printers"))
        carol.PostBack("GrantListAdminButton", ValuesOf(carol, "AvailablePasswordLists", "\Infrastructure\Backups", "\Infrastructure\Wireless"))
        Same({"\Infrastructure\Network", "\Servers", "\Sydney Office"}, carol.Texts("ViewPasswordsAccessListBox"))
        Same({"\Infrastructure\Databases", "\Sydney Printers"}, carol.Texts("ModifyPasswordsAccessListBox"))
        Same({"\Infrastructure\Backups", "\Infrastructure\Wireless"}, carol.Texts("ListAdminAccessListBox"))
        Same({"\Firewalls", "\Infrastructure\Web Apps"}, carol.Texts("AvailablePasswordLists"))
    End Sub

    <Fact>
    Public Sub Revoke_TakesTheSelectedListsOutOfEachBox()
        Dim bob As Browser = SelectMember("Bob Brown")
        ' Each revoke empties its box and puts the list back among the available ones.
        bob.PostBack("RevokeViewButton", ValuesOf(bob, "ViewPasswordsAccessListBox", "\Servers"))
        bob.PostBack("RevokeModifyButton", ValuesOf(bob, "ModifyPasswordsAccessListBox", "\Infrastructure\Databases"))
        bob.PostBack("RevokeListAdminButton", ValuesOf(bob, "ListAdminAccessListBox", "\Infrastructure\Backups"))
        Assert.Empty(bob.Texts("ViewPasswordsAccessListBox"))
        Assert.Empty(bob.Texts("ModifyPasswordsAccessListBox"))
        Assert.Empty(bob.Texts("ListAdminAccessListBox"))
        Assert.Contains("\Servers", bob.Texts("AvailablePasswordLists"))
        Assert.Contains("\Infrastructure\Backups", bob.Texts("AvailablePasswordLists"))
    End Sub

    <Fact>
    Public Sub Save_WritesGrantsAndRemovalsAndMailsTheListAdministrators()
        ' The setting is on only while the member is selected, and is reset before anything else
        ' runs against the shared database.
        Site.Sql("UPDATE SystemSettings SET DeltaPermissionsReport = 1")
        Dim admin As Browser = SelectMember("Frank Ford")
        Site.Sql("UPDATE SystemSettings SET DeltaPermissionsReport = 0")
        ' The mail pickup folder collects mails from every test, so only those written after this
        ' count are checked.
        Dim mailsBefore As Integer = Site.Mails().Count
        admin.PostBack("RevokeViewButton", ValuesOf(admin, "ViewPasswordsAccessListBox", "\Infrastructure\Network"))
        admin.PostBack("GrantListAdminButton", ValuesOf(admin, "AvailablePasswordLists", "\Servers"))
        ' An empty value for MobileAccess would post nothing, so "False" is posted explicitly. The
        ' result row joins its columns with "|", the sqlite3 shell's default separator.
        admin.PostBack("SaveButton", "AccessNotes", "Quarterly audit", "MobileAccess", "False")

        Assert.Equal("1|A|Quarterly audit|0", Site.Sql("SELECT PasswordListID, Permissions, AccessNotes, MobileAccess FROM PasswordListsACL WHERE UserID = 'frank'"))
        Dim mails As List(Of String) = Site.Mails().Skip(mailsBefore).ToList()
        ' One save yields three mails: a reset recommendation to the removed list's administrator,
        ' a removal report and an addition report sent to the member.
        Assert.Equal(3, mails.Count)
        Assert.Contains(mails, Function(m) m.Contains("Password reset recommended for Password List 'Network'") AndAlso m.Contains("alice@example.com"))
        Assert.Contains(mails, Function(m) m.Contains("Removed: Frank Ford (frank) - V"))
        Assert.Contains(mails, Function(m) m.Contains("Added: Frank Ford (frank) - A") AndAlso m.Contains("frank@example.com"))

        ' Selecting the member again reloads from the database, which shows that the save itself
        ' persisted the move.
        admin.PostBack("SearchResultsListBox", "SearchResultsListBox", "frank")
        Same({"\Servers"}, admin.Texts("ListAdminAccessListBox"))
        Assert.Empty(admin.Texts("ViewPasswordsAccessListBox"))

        Dim errors As String = Site.Sql("SELECT COUNT(*) FROM DebugInfo")
        Dim acl As String = Site.Sql("SELECT COUNT(*) FROM PasswordListsACL")
        ' Saving with no member selected logs exactly one General Error and writes no ACL rows.
        Call New Browser(Site, "admin").Open().PostBack("SaveButton")
        Assert.Equal(CInt(errors) + 1, CInt(Site.Sql("SELECT COUNT(*) FROM DebugInfo WHERE Category = 'General Error'")))
        Assert.Equal(acl, Site.Sql("SELECT COUNT(*) FROM PasswordListsACL"))

        ' A grant that fails after a removal was written undoes the whole save, mails nothing and says so.
        Dim carol As Browser = SelectMember("Carol Clark")
        carol.PostBack("RevokeViewButton", ValuesOf(carol, "ViewPasswordsAccessListBox", "\Infrastructure\Network"))
        carol.PostBack("GrantModifyButton", ValuesOf(carol, "AvailablePasswordLists", "\Infrastructure\Network"))
        Const carolsAcl As String = "SELECT group_concat(PasswordListID || Permissions) FROM PasswordListsACL WHERE UserID = 'carol'"
        acl = Site.Sql(carolsAcl)
        mailsBefore = Site.Mails().Count
        ' The trigger aborts every insert, so the grant fails after the removal of the same list
        ' has been written. It is dropped at once so that later tests can insert again.
        Site.Sql("CREATE TRIGGER FailGrant BEFORE INSERT ON PasswordListsACL BEGIN SELECT RAISE(ABORT, 'disk full'); END")
        carol.PostBack("SaveButton")
        Site.Sql("DROP TRIGGER FailGrant")
        ' An unchanged ACL means the removal was rolled back along with the failed grant.
        Assert.Equal(acl, Site.Sql(carolsAcl))
        Assert.Equal(mailsBefore, Site.Mails().Count)
        Assert.Contains("Status: Permissions not saved", carol.Html)
    End Sub

    <Fact>
    Public Sub Cancel_ReturnsToTheDefaultPage()
        Dim admin As Browser = New Browser(Site, "admin").Open().PostBack("BackButton")
        Assert.EndsWith("default.aspx", admin.Location)
    End Sub

    <Fact>
    Public Sub ViewMembership_ListsTheGroupsMembersForAdministratorsOnly()
        Const members As String = "/admin/passwords/securitygroupmembers.ashx?SecurityGroupID=1"
        Dim admin As New Browser(Site, "admin")
        ' The handler answers one "Name (id)" line per member, separated by a line feed.
        Assert.Equal("Alice Admin (admin)" & vbLf & "Bob Brown (bob)", admin.Send(HttpMethod.Get, members).Content.ReadAsStringAsync().Result.Trim())
        Dim visitor As New Browser(Site)
        ' The members handler applies the same sign-in and administrator guards as the page.
        visitor.Send(HttpMethod.Get, members)
        Assert.StartsWith("/logon.aspx?ReturnUrl=", visitor.Location)
        Dim bob As New Browser(Site, "bob")
        bob.Send(HttpMethod.Get, members)
        Assert.Equal("/error/nonsecurityadmin.aspx", bob.Location)
    End Sub

    <Fact>
    Public Sub SaveWithoutMoves_WritesNothing()
        ' Comparing row IDs rather than contents also catches a save that deletes and re-inserts
        ' identical rows.
        Dim acl As String = Site.Sql("SELECT group_concat(PasswordListACLID) FROM PasswordListsACL WHERE UserID = 'bob'")
        Dim mails As Integer = Site.Mails().Count
        SelectMember("Bob Brown").PostBack("SaveButton")
        Assert.Equal(acl, Site.Sql("SELECT group_concat(PasswordListACLID) FROM PasswordListsACL WHERE UserID = 'bob'"))
        Assert.Equal(mails, Site.Mails().Count)
    End Sub

    <Fact>
    Public Sub RevokeView_ReturnsOnlyListsOfTheSelectedSiteToAvailable()
        Dim dave As Browser = SelectMember("Dave Dunn", siteID:="1")
        ' Both lists leave the view box, but only the one belonging to site 1 comes back to the
        ' available box.
        dave.PostBack("RevokeViewButton", ValuesOf(dave, "ViewPasswordsAccessListBox", "\Servers", "\Sydney Office"))
        Assert.Empty(dave.Texts("ViewPasswordsAccessListBox"))
        Same({"\Sydney Office", "\Sydney Printers"}, dave.Texts("AvailablePasswordLists"))
    End Sub

End Class
