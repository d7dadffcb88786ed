' Lets a security administrator pick one user account or security group at a chosen site, see
' which password lists it holds View, Modify or List Admin rights on, move lists between an
' available box and three permission boxes, and save only the difference. Loading a member fills
' each visible permission box and a matching hidden box; the hidden boxes keep the state as read,
' with each ACL ID, and act as the baseline for the save. Saving removes baseline entries that are
' gone from their visible box, then grants visible entries missing from the baseline, inside one
' database transaction. Session values switch self-grant prevention, delta reports and the mobile
' access default. The Sites combo value filters both the member search and the available lists,
' with "0" meaning the internal site.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Partial Class admin_passwords_bulkpermissions
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' All setup runs only on the first request; postbacks rely on view state to keep the combo
    ''' items, mobile access choice and header styling that are set here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            ' Called with this page's own path before any other setup.
            Passwordstate.Common.QuerySessionStatus(Me.Page.Request.Url.AbsolutePath)

            ' A newline is put before the returned styling text, which becomes the literal's
            ' content.
            litHead.Text = System.Environment.NewLine + Passwordstate.Common.ReturnCSSStyling()

            'Verify which Administration Role(s) the user has been assigned
            If Not Passwordstate.SecurityAdmin.QueryIfSecurityAdminRole("PS Password Lists") Then Response.Redirect("/error/nonsecurityadmin.aspx", True)

            ' Set only after the role check has passed, since a failed check never reaches this
            ' line.
            System.Web.HttpContext.Current.Session("NavigatedFromAdministration") = True

            ' set the initial settings for allowing mobile access
            MobileAccess.SelectedValue = Session("MobileAccessPermissionsDefault")

            ' Filled once; because postbacks skip this block, the combo keeps its items through
            ' view state rather than being rebuilt.
            QuerySites()
        End If

    End Sub

    'Query all the Site Locations and load the RadComboBox
    Public Sub QuerySites()

        ' The returned table must have SiteLocation and SiteID columns, which the loop below reads
        ' for each row.
        Dim myDataTable As DataTable = Passwordstate.SiteLocation.QuerySiteLocations(New String() {""})

        ' The running index inserts each site at the next position, which amounts to appending
        ' them in the table's row order.
        Dim index As Integer = 0
        ' Each combo item shows the site name and carries the SiteID as its value, which the
        ' search and list loaders later compare as text against each row's SiteID.
        For Each myRow As DataRow In myDataTable.Rows
            Dim rcItem As New Telerik.Web.UI.RadComboBoxItem
            rcItem.Text = myRow("SiteLocation").ToString()
            rcItem.Value = myRow("SiteID")
            Sites.Items.Insert(index, rcItem)
            index = index + 1
        Next

        ' need to do this so is can be used as a filter to list the password lists
        Dim siteItem As New Telerik.Web.UI.RadComboBoxItem
        ' Inserted at position 0 after the loop, so "Internal" ends up first and pushes every real
        ' site down one place.
        siteItem.Text = "Internal"
        ' The value "0" is the marker that QueryPasswordListAccessForUser,
        ' QueryPasswordListAccessForSecurityGroup and Sites_SelectedIndexChanged test for to tell
        ' the internal site from remote ones.
        siteItem.Value = "0"
        Sites.Items.Insert(0, siteItem)

        ' The items were added by hand above, so this bind has no data source to pull from.
        Sites.DataBind()

        ' The items already hold copies of the text and values, so the table is no longer needed.
        myDataTable.Dispose()

    End Sub

    ''' <summary>
    ''' The results box is cleared first, so each search replaces the previous results; the
    ''' available and permission boxes are left as they are.
    ''' </summary>
    Protected Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SearchButton.Click
        SearchResultsListBox.Items.Clear()

        ' The radio value "User" picks a user search; any other value runs the security group
        ' search.
        If SearchForRadioButton.SelectedValue = "User" Then
            QueryUserAccounts("SearchResultsListBox")
        Else
            QuerySecurityGroups()
        End If
    End Sub

    Protected Sub BackButton_Click(sender As Object, e As EventArgs) Handles BackButton.Click
        Response.Redirect("default.aspx")
    End Sub

    ''' <summary>
    ''' Searches user accounts and lists those at the selected site. Only the name
    ''' "SearchResultsListBox" sets the filter and adds items; with any other name the filter stays
    ''' empty and nothing is added, though the status text can still be set. Blank search text does
    ''' nothing at all, not even a status message.
    ''' </summary>
    Public Sub QueryUserAccounts(ByVal strSearchResultsListBox As String)
        If SearchTextBox.Text <> "" Then
            Dim Filter As String = ""
            Dim dt As New DataTable

            Dim FoundUsers As Boolean = False

            If strSearchResultsListBox = "SearchResultsListBox" Then
                ' A lone "*" becomes an empty filter. For example, "*" sends "" while "smi" is
                ' sent as typed.
                If SearchTextBox.Text = "*" Then
                    Filter = ""
                Else
                    Filter = SearchTextBox.Text
                End If
            End If

            dt = Passwordstate.User.SearchForUsers(Filter, False, True)

            ' An empty result skips the loop and goes straight to disposal and the status check.
            If dt.Rows.Count = 0 Then
            Else
                For Each dr As DataRow In dt.Rows
                    ' Site matching is a text comparison of the combo value with the row's SiteID;
                    ' with "Internal" selected only rows whose SiteID reads "0" pass.
                    If Sites.SelectedValue = dr("SiteID").ToString Then

                        ' Set only when a row passes the site test, so a search whose matches are
                        ' all at other sites still reports no users.
                        FoundUsers = True

                        ' Display text is "FirstName Surname" and the value is the UserID, which
                        ' later becomes the member ID in every grant and removal call.
                        Dim rlbi As New Telerik.Web.UI.RadListBoxItem(dr("FirstName").ToString & " " & dr("Surname").ToString, dr("UserID").ToString)
                        rlbi.ImageUrl = "~/images/useraccount_12x12.png"
                        rlbi.ToolTip = dr("FirstName").ToString & " " & dr("Surname").ToString & " (" & dr("UserID").ToString & ")"
                        ' MemberType must be exactly "User Account"; the save's Select Case and
                        ' the selection handler both branch on this string.
                        rlbi.Attributes.Add("MemberType", "User Account")
                        rlbi.Attributes.Add("SiteID", dr("SiteID").ToString)

                        ' The session value is compared with the string "True". When it matches,
                        ' the administrator's own row is still listed but is disabled and greyed,
                        ' so they cannot pick themselves as the member to edit.
                        If Session("PreventSecAdminPLPermissions") = "True" Then
                            If dr("UserID").ToString = Session("UserID") Then
                                rlbi.Enabled = False
                                rlbi.ToolTip = "Disabled as you are not allowed to grant yourself access to Password List(s) via the Administration Area"
                                rlbi.ForeColor = Drawing.Color.DarkGray
                                rlbi.BackColor = Drawing.Color.Transparent
                                rlbi.BorderColor = Drawing.Color.Transparent
                                rlbi.Font.Italic = True
                            End If
                        End If

                        ' The same name test as above decides whether the item is placed; every
                        ' other name discards the built item.
                        If strSearchResultsListBox = "SearchResultsListBox" Then
                            SearchResultsListBox.Items.Add(rlbi)
                        End If

                    End If
                Next
            End If

            dt.Dispose()

            ' The status label is written only on no match; a successful search leaves whatever
            ' text it already had.
            If FoundUsers = False Then StatusLabel.Text = "Status: No user details found"
        End If
    End Sub

    ''' <summary>
    ''' Security group counterpart of QueryUserAccounts: same blank-text, "*" and site rules, but it
    ''' always adds to the results box and picks an icon and MemberType per group.
    ''' </summary>
    Public Sub QuerySecurityGroups()
        If SearchTextBox.Text <> "" Then
            Dim Filter As String = ""
            Dim dt As New DataTable

            Dim FoundSecurityGroups As Boolean = False

            If SearchTextBox.Text = "*" Then
                Filter = ""
            Else
                Filter = SearchTextBox.Text
            End If

            ' Unlike the user search, there is no list-box name test, so the filter is always
            ' taken from the search box.
            dt = Passwordstate.SecurityGroup.SearchForSecurityGroups(Filter, False)

            If dt.Rows.Count = 0 Then
            Else
                For Each dr As DataRow In dt.Rows
                    If Sites.SelectedValue = dr("SiteID").ToString Then

                        FoundSecurityGroups = True

                        ' Display text is the group name and the value is the SecurityGroupID.
                        Dim rlbi As New Telerik.Web.UI.RadListBoxItem(dr("SecurityGroupName").ToString, dr("SecurityGroupID").ToString)

                        ' The ADSecurityGroup column is compared as text with "True". The branch
                        ' sets one of two MemberType strings, and the save passes a matching
                        ' member-type name to the permission calls.
                        If dr("ADSecurityGroup").ToString = "True" Then
                            rlbi.ImageUrl = "~/images/securitygroups_12x12.png"
                            rlbi.ToolTip = "Active Directory Security Group"
                            rlbi.Attributes.Add("MemberType", "Active Directory Security Group")
                            ' Both branches also store the ID as SecurityGroupID; the selection,
                            ' filter and clear handlers read this attribute rather than the item
                            ' value to load the group's access.
                            rlbi.Attributes.Add("SecurityGroupID", dr("SecurityGroupID"))
                        Else
                            rlbi.ImageUrl = "~/images/securitygroupslocal_12x12.png"
                            rlbi.ToolTip = "Local Security Group"
                            rlbi.Attributes.Add("MemberType", "Local Security Group")
                            rlbi.Attributes.Add("SecurityGroupID", dr("SecurityGroupID"))
                        End If

                        ' With prevention on, a membership lookup runs for every group that passes
                        ' the site test, so large result sets make one extra call per row.
                        If Session("PreventSecAdminPLPermissions") = "True" Then
                            Dim IsUserInSecurityGroup As Boolean = Passwordstate.SecurityGroup.QueryIfUserExistsInSecurityGroupsMembership(CType(dr("SecurityGroupID"), Integer), Session("UserID"))
                            ' A group that contains the current administrator is listed but
                            ' disabled, since editing it would grant the administrator access
                            ' indirectly.
                            If IsUserInSecurityGroup = True Then
                                rlbi.Enabled = False
                                rlbi.ToolTip = "Disabled as you are not allowed to grant yourself access to Password List(s) via the Administration Area - you're a member of this Security Group"
                                rlbi.ForeColor = Drawing.Color.DarkGray
                                rlbi.BackColor = Drawing.Color.Transparent
                                rlbi.BorderColor = Drawing.Color.Transparent
                                rlbi.Font.Italic = True
                            End If
                        End If

                        ' Added after the branch so both group kinds carry SiteID, just as user
                        ' items do.
                        rlbi.Attributes.Add("SiteID", dr("SiteID").ToString)

                        SearchResultsListBox.Items.Add(rlbi)
                    End If
                Next
            End If

            dt.Dispose()

            If FoundSecurityGroups = False Then StatusLabel.Text = "Status: No Security Group found"
        End If
    End Sub

    ''' <summary>
    ''' Moves the chosen available lists into the View box. The loop walks positions from the end,
    ''' and for each selected position it passes the available box's current SelectedItem to the
    ''' View box rather than Items(i).
    ''' </summary>
    Protected Sub GrantViewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrantViewButton.Click

        For i As Integer = AvailablePasswordLists.Items.Count - 1 To 0 Step -1
            If AvailablePasswordLists.Items(i).Selected Then
                ViewPasswordsAccessListBox.Items.Add(AvailablePasswordLists.SelectedItem)
            End If
        Next

        ' Sorting and clearing leave the target box alphabetical with nothing highlighted, ready
        ' for the next move.
        ViewPasswordsAccessListBox.SortItems()
        ViewPasswordsAccessListBox.ClearSelection()

    End Sub

    ''' <summary>
    ''' Same move as GrantViewButton_Click, into the Modify box; the button is disabled while a
    ''' remote site is chosen.
    ''' </summary>
    Protected Sub GrantModifyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrantModifyButton.Click

        For i As Integer = AvailablePasswordLists.Items.Count - 1 To 0 Step -1
            If AvailablePasswordLists.Items(i).Selected Then
                ModifyPasswordsAccessListBox.Items.Add(AvailablePasswordLists.SelectedItem)
            End If
        Next

        ModifyPasswordsAccessListBox.SortItems()
        ModifyPasswordsAccessListBox.ClearSelection()

    End Sub

    ''' <summary>
    ''' Same move into the List Admin box; also disabled for remote sites.
    ''' </summary>
    Protected Sub GrantListAdminButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrantListAdminButton.Click

        For i As Integer = AvailablePasswordLists.Items.Count - 1 To 0 Step -1
            If AvailablePasswordLists.Items(i).Selected Then
                ListAdminAccessListBox.Items.Add(AvailablePasswordLists.SelectedItem)
            End If
        Next

        ListAdminAccessListBox.SortItems()
        ListAdminAccessListBox.ClearSelection()

    End Sub

    ''' <summary>
    ''' Moves selected View entries back to Available, or drops them when their SiteID is not the
    ''' chosen site. The Modify and List Admin revoke handlers have no such check; their buttons are
    ''' disabled whenever a site other than "0" is chosen.
    ''' </summary>
    Protected Sub RevokeViewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RevokeViewButton.Click

        For i As Integer = ViewPasswordsAccessListBox.Items.Count - 1 To 0 Step -1
            If ViewPasswordsAccessListBox.Items(i).Selected Then
                ' Compares the list's stored SiteID attribute with the combo value as text, so
                ' with site 3 chosen an item tagged "0" is removed instead of returned.
                If ViewPasswordsAccessListBox.SelectedItem.Attributes("SiteID") = Sites.SelectedValue Then
                    ' the correct UI logic is to place the Item back in the correct listbox
                    AvailablePasswordLists.Items.Add(ViewPasswordsAccessListBox.SelectedItem)
                Else
                    ' if the item is from a different SiteID, then it's different than which is selected in the dropdown
                    ' therefore, we just want to remove the item
                    ViewPasswordsAccessListBox.SelectedItem.Remove()
                End If
            End If
        Next

        ' Only Available is sorted and cleared here, because that is where returned items end up.
        AvailablePasswordLists.SortItems()
        AvailablePasswordLists.ClearSelection()

    End Sub

    ''' <summary>
    ''' Returns selected Modify entries to Available without any site test.
    ''' </summary>
    Protected Sub RevokeModifyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RevokeModifyButton.Click

        For i As Integer = ModifyPasswordsAccessListBox.Items.Count - 1 To 0 Step -1
            If ModifyPasswordsAccessListBox.Items(i).Selected Then
                AvailablePasswordLists.Items.Add(ModifyPasswordsAccessListBox.SelectedItem)
            End If
        Next

        AvailablePasswordLists.SortItems()
        AvailablePasswordLists.ClearSelection()

    End Sub

    ''' <summary>
    ''' Returns selected List Admin entries to Available without any site test.
    ''' </summary>
    Protected Sub RevokeListAdminButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RevokeListAdminButton.Click

        For i As Integer = ListAdminAccessListBox.Items.Count - 1 To 0 Step -1
            If ListAdminAccessListBox.Items(i).Selected Then
                AvailablePasswordLists.Items.Add(ListAdminAccessListBox.SelectedItem)
            End If
        Next

        AvailablePasswordLists.SortItems()
        AvailablePasswordLists.ClearSelection()

    End Sub

    Protected Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        SavePasswordListPermissions()
    End Sub

    ''' <summary>
    ''' Works out the change as sets of PasswordListIDs per level. Example: the baseline View is
    ''' {12, 30}; the admin moves 12 to Modify. View now holds {30} and Modify holds {12}. The View
    ''' removal loop finds 12 missing and removes its ACL, then the Modify grant loop finds 12
    ''' absent from the baseline and grants "M". All removals run before any grant.
    ''' </summary>
    Public Sub SavePasswordListPermissions()

        Try

            ' Paired with CommitTransaction after the last loop and RollbackTransaction in the
            ' Catch, so the removals and grants of one save succeed or are undone together.
            Passwordstate.Database.BeginTransaction()

            ' Never changed in this method, so every grant below gets the same value.
            Dim CopyFromPasswordIDToApply As String = ""

            ' Holds the list's ACL as read just before each change when delta reports are on; it
            ' is overwritten for every changed list and passed to the report after the change.
            Dim myDataTable As New DataTable


            ' The loop counts down, but these removal loops take nothing out of any box, so the
            ' direction only sets the order of the calls.
            For i As Integer = Hidden_ViewPasswordsAccessListBox.Items.Count - 1 To 0 Step -1
                ' A baseline list no longer in the visible View box is one the admin moved away,
                ' so its existing ACL row is removed. The ID comes from the hidden item's value as
                ' an integer.
                If ListBoxContains(ViewPasswordsAccessListBox, CType(Hidden_ViewPasswordsAccessListBox.Items(i).Value, Integer)) = False Then

                    ' The snapshot is taken before the removal, so the report can compare the
                    ' list's access before and after.
                    If Session("Delta Permissions Report") = True Then myDataTable = Passwordstate.PasswordList.QueryPasswordListsACL(New String() {Hidden_ViewPasswordsAccessListBox.Items(i).Value})


                    ' Requires a member selected in SearchResultsListBox. With none selected,
                    ' SelectedItem is Nothing and the exception goes to the Catch below, which
                    ' undoes the calls already made in this save.
                    Select Case SearchResultsListBox.SelectedItem.Attributes("MemberType")
                        Case "User Account"

                            ' The ACL ID comes from the hidden item's PasswordListACLID attribute,
                            ' set when the member was loaded. The member ID is the selected search
                            ' result's value, and users pass an empty group name. The last letter
                            ' depends on member type rather than on this box: "V" for users, "M"
                            ' for AD groups, "A" for local groups, in all three removal loops.
                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "User Account", SearchResultsListBox.SelectedValue, CType(Hidden_ViewPasswordsAccessListBox.Items(i).Value, Integer), Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "V")
                            ' After each removal the list ID and name are sent to the
                            ' password-reset recommendation, whichever member type lost access.
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ViewPasswordsAccessListBox.Items(i).Value, "", Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                        Case "Active Directory Security Group"

                            ' Groups also pass the selected result's text, the group name, to the
                            ' removal.
                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "Active Directory Security Group", SearchResultsListBox.SelectedValue, CType(Hidden_ViewPasswordsAccessListBox.Items(i).Value, Integer), Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "M")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ViewPasswordsAccessListBox.Items(i).Value, "", Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                        Case "Local Security Group"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "Local Security Group", SearchResultsListBox.SelectedValue, CType(Hidden_ViewPasswordsAccessListBox.Items(i).Value, Integer), Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "A")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ViewPasswordsAccessListBox.Items(i).Value, "", Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                    End Select

                    ' Generated after the change, using the snapshot taken above, with the list's
                    ' ID and name from the hidden item.
                    If Session("Delta Permissions Report") = True Then
                        Passwordstate.PasswordList.GenerateDeltaPermissionsReport(Hidden_ViewPasswordsAccessListBox.Items(i).Value, "", Hidden_ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", myDataTable, False)
                    End If

                End If
            Next


            ' Same removal logic for lists that left the Modify box, using the hidden Modify
            ' baseline.
            For i As Integer = Hidden_ModifyPasswordsAccessListBox.Items.Count - 1 To 0 Step -1
                If ListBoxContains(ModifyPasswordsAccessListBox, CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, Integer)) = False Then
                    If Session("Delta Permissions Report") = True Then myDataTable = Passwordstate.PasswordList.QueryPasswordListsACL(New String() {Hidden_ModifyPasswordsAccessListBox.Items(i).Value})

                    Select Case SearchResultsListBox.SelectedItem.Attributes("MemberType")
                        Case "User Account"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "User Account", SearchResultsListBox.SelectedValue, CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, Integer), Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "V")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, "", Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                        Case "Active Directory Security Group"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "Active Directory Security Group", SearchResultsListBox.SelectedValue, CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, Integer), Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "M")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, "", Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                        Case "Local Security Group"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "Local Security Group", SearchResultsListBox.SelectedValue, CType(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, Integer), Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "A")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, "", Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                    End Select

                    If Session("Delta Permissions Report") = True Then
                        Passwordstate.PasswordList.GenerateDeltaPermissionsReport(Hidden_ModifyPasswordsAccessListBox.Items(i).Value, "", Hidden_ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", myDataTable, False)
                    End If

                End If
            Next

            ' Same removal logic for lists that left the List Admin box.
            For i As Integer = Hidden_ListAdminAccessListBox.Items.Count - 1 To 0 Step -1
                If ListBoxContains(ListAdminAccessListBox, CType(Hidden_ListAdminAccessListBox.Items(i).Value, Integer)) = False Then
                    If Session("Delta Permissions Report") = True Then myDataTable = Passwordstate.PasswordList.QueryPasswordListsACL(New String() {Hidden_ListAdminAccessListBox.Items(i).Value})

                    Select Case SearchResultsListBox.SelectedItem.Attributes("MemberType")
                        Case "User Account"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "User Account", SearchResultsListBox.SelectedValue, CType(Hidden_ListAdminAccessListBox.Items(i).Value, Integer), Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", "V")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ListAdminAccessListBox.Items(i).Value, "", Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                        Case "Active Directory Security Group"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "Active Directory Security Group", SearchResultsListBox.SelectedValue, CType(Hidden_ListAdminAccessListBox.Items(i).Value, Integer), Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "M")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ListAdminAccessListBox.Items(i).Value, "", Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                        Case "Local Security Group"

                            Passwordstate.PasswordList.RemoveListAccess(CType(Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordListACLID"), Integer), "Local Security Group", SearchResultsListBox.SelectedValue, CType(Hidden_ListAdminAccessListBox.Items(i).Value, Integer), Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "A")
                            Passwordstate.Email.RecommendPasswordReset(Hidden_ListAdminAccessListBox.Items(i).Value, "", Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", "")

                    End Select

                    If Session("Delta Permissions Report") = True Then
                        Passwordstate.PasswordList.GenerateDeltaPermissionsReport(Hidden_ListAdminAccessListBox.Items(i).Value, "", Hidden_ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", myDataTable, False)
                    End If

                End If
            Next

            ' Grant phase: a visible View list not found in the hidden View baseline is new for
            ' this member and gets a "V" grant.
            For i As Integer = ViewPasswordsAccessListBox.Items.Count - 1 To 0 Step -1
                If ListBoxContains(Hidden_ViewPasswordsAccessListBox, CType(ViewPasswordsAccessListBox.Items(i).Value, Integer)) = False Then
                    If Session("Delta Permissions Report") = True Then myDataTable = Passwordstate.PasswordList.QueryPasswordListsACL(New String() {ViewPasswordsAccessListBox.Items(i).Value})

                    Select Case SearchResultsListBox.SelectedItem.Attributes("MemberType")
                        Case "User Account"
                            ' The Boolean result is tested but neither outcome leads to any
                            ' action. The notes text and mobile access choice go unchanged into
                            ' every grant in this save, and users pass an empty group name.
                            If Passwordstate.PasswordList.GrantListAccess("User Account", SearchResultsListBox.SelectedValue, CType(ViewPasswordsAccessListBox.Items(i).Value, Integer), ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "V", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                        Case "Active Directory Security Group"
                            If Passwordstate.PasswordList.GrantListAccess("Active Directory Security Group", SearchResultsListBox.SelectedValue, CType(ViewPasswordsAccessListBox.Items(i).Value, Integer), ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "V", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                        Case "Local Security Group"
                            If Passwordstate.PasswordList.GrantListAccess("Local Security Group", SearchResultsListBox.SelectedValue, CType(ViewPasswordsAccessListBox.Items(i).Value, Integer), ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "V", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                    End Select

                    If Session("Delta Permissions Report") = True Then
                        Passwordstate.PasswordList.GenerateDeltaPermissionsReport(ViewPasswordsAccessListBox.Items(i).Value, "", ViewPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", myDataTable, False)
                    End If

                End If
            Next

            ' Grants "M" for each list in the Modify box that the Modify baseline lacks.
            For i As Integer = ModifyPasswordsAccessListBox.Items.Count - 1 To 0 Step -1
                If ListBoxContains(Hidden_ModifyPasswordsAccessListBox, CType(ModifyPasswordsAccessListBox.Items(i).Value, Integer)) = False Then
                    If Session("Delta Permissions Report") = True Then myDataTable = Passwordstate.PasswordList.QueryPasswordListsACL(New String() {ModifyPasswordsAccessListBox.Items(i).Value})

                    Select Case SearchResultsListBox.SelectedItem.Attributes("MemberType")
                        Case "User Account"
                            If Passwordstate.PasswordList.GrantListAccess("User Account", SearchResultsListBox.SelectedValue, CType(ModifyPasswordsAccessListBox.Items(i).Value, Integer), ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", "M", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                        Case "Active Directory Security Group"
                            If Passwordstate.PasswordList.GrantListAccess("Active Directory Security Group", SearchResultsListBox.SelectedValue, CType(ModifyPasswordsAccessListBox.Items(i).Value, Integer), ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "M", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                        Case "Local Security Group"
                            If Passwordstate.PasswordList.GrantListAccess("Local Security Group", SearchResultsListBox.SelectedValue, CType(ModifyPasswordsAccessListBox.Items(i).Value, Integer), ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "M", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                    End Select

                    If Session("Delta Permissions Report") = True Then
                        Passwordstate.PasswordList.GenerateDeltaPermissionsReport(ModifyPasswordsAccessListBox.Items(i).Value, "", ModifyPasswordsAccessListBox.Items(i).Attributes("PasswordList"), "", myDataTable, False)
                    End If

                End If
            Next

            ' Grants "A" for each list in the List Admin box that the List Admin baseline lacks.
            For i As Integer = ListAdminAccessListBox.Items.Count - 1 To 0 Step -1
                If ListBoxContains(Hidden_ListAdminAccessListBox, CType(ListAdminAccessListBox.Items(i).Value, Integer)) = False Then
                    If Session("Delta Permissions Report") = True Then myDataTable = Passwordstate.PasswordList.QueryPasswordListsACL(New String() {ListAdminAccessListBox.Items(i).Value})

                    Select Case SearchResultsListBox.SelectedItem.Attributes("MemberType")
                        Case "User Account"
                            If Passwordstate.PasswordList.GrantListAccess("User Account", SearchResultsListBox.SelectedValue, CType(ListAdminAccessListBox.Items(i).Value, Integer), ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", "A", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                        Case "Active Directory Security Group"
                            If Passwordstate.PasswordList.GrantListAccess("Active Directory Security Group", SearchResultsListBox.SelectedValue, CType(ListAdminAccessListBox.Items(i).Value, Integer), ListAdminAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "A", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                        Case "Local Security Group"
                            If Passwordstate.PasswordList.GrantListAccess("Local Security Group", SearchResultsListBox.SelectedValue, CType(ListAdminAccessListBox.Items(i).Value, Integer), ListAdminAccessListBox.Items(i).Attributes("PasswordList"), SearchResultsListBox.SelectedItem.Text, "A", CopyFromPasswordIDToApply, AccessNotes.Text, MobileAccess.SelectedValue) Then
                            End If
                    End Select

                    If Session("Delta Permissions Report") = True Then
                        Passwordstate.PasswordList.GenerateDeltaPermissionsReport(ListAdminAccessListBox.Items(i).Value, "", ListAdminAccessListBox.Items(i).Attributes("PasswordList"), "", myDataTable, False)
                    End If

                End If
            Next

            ' Reached only when all six loops finish without an exception; any failure in any loop
            ' skips this and lands in the Catch.
            Passwordstate.Database.CommitTransaction()
            ' Drops the last ACL snapshot now that no report needs it.
            myDataTable = Nothing

            ' default listbox to have no items selected
            SearchResultsListBox.SelectedItem.Selected = False

            ' clear the listboxes for viewing password list permissions
            AvailablePasswordLists.Items.Clear()
            ' The visible and hidden boxes are emptied together. A second Save without reselecting
            ' a member then compares empty with empty and makes no changes.
            ViewPasswordsAccessListBox.Items.Clear()
            ModifyPasswordsAccessListBox.Items.Clear()
            ListAdminAccessListBox.Items.Clear()
            Hidden_ViewPasswordsAccessListBox.Items.Clear()
            Hidden_ModifyPasswordsAccessListBox.Items.Clear()
            Hidden_ListAdminAccessListBox.Items.Clear()

        Catch ex As Exception
            ' Every change of this save is undone, StatusLabel tells of the failure, and the error
            ' is written to Session and the debug log. The boxes keep whatever they held.
            Passwordstate.Database.RollbackTransaction()
            ' The exception text is shown to the administrator after the transaction is rolled
            ' back.
            StatusLabel.Text = "Status: Permissions not saved - " & ex.Message
            ' The message and stack trace are kept in Session under fixed keys and also written to
            ' the debug log as a "General Error" entry.
            System.Web.HttpContext.Current.Session("ErrorCode") = ex.Message.ToString()
            System.Web.HttpContext.Current.Session("stacktrace") = ex.StackTrace.ToString()
            Passwordstate.Common.AddDebugInfoData("General Error", "Error Code = " & ex.Message.ToString() & ", StackTrace = " & ex.StackTrace.ToString(), "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Linear scan that reports whether any item's value equals the given ID. The string Value is
    ''' compared with the Integer through VB's implicit conversion, so "12" matches 12. It keeps
    ''' scanning after a hit, which changes time but not the result; an empty box returns False.
    ''' </summary>
    Protected Function ListBoxContains(ByVal myRadListBox As Telerik.Web.UI.RadListBox, ByVal intValue As Integer) As Boolean
        Dim myBool As Boolean = False

        For i As Integer = 0 To myRadListBox.Items.Count - 1 Step 1
            If myRadListBox.Items(i).Value = intValue Then
                myBool = True
            End If
        Next

        Return myBool
    End Function

    ''' <summary>
    ''' Changing between user and group search empties all eight boxes, since results, loaded
    ''' permissions and baselines belong to a member of the other kind.
    ''' </summary>
    Protected Sub SearchForRadioButton_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SearchForRadioButton.SelectedIndexChanged

        SearchResultsListBox.Items.Clear()
        AvailablePasswordLists.Items.Clear()
        ViewPasswordsAccessListBox.Items.Clear()
        ModifyPasswordsAccessListBox.Items.Clear()
        ListAdminAccessListBox.Items.Clear()
        Hidden_ViewPasswordsAccessListBox.Items.Clear()
        Hidden_ModifyPasswordsAccessListBox.Items.Clear()
        Hidden_ListAdminAccessListBox.Items.Clear()

        ' The view-members button is only enabled, with its dark icon, for group searches; user
        ' searches show it greyed.
        If SearchForRadioButton.SelectedValue = "User" Then
            ViewDetailsButton.Enabled = False
            ViewDetailsButton.ImageUrl = "~/images/grey-view-members-16.png"
        Else
            ViewDetailsButton.Enabled = True
            ViewDetailsButton.ImageUrl = "~/images/black-view-members-16.png"
        End If

    End Sub

    ''' <summary>
    ''' Picking a member clears the filter and loads its access with an empty filter, which rebuilds
    ''' every permission box and the hidden baseline from the database.
    ''' </summary>
    Protected Sub SearchResultsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SearchResultsListBox.SelectedIndexChanged

        tbAvailableFilter.Text = ""

        ' Users are loaded by the item value (the UserID); groups use the SecurityGroupID
        ' attribute stored by QuerySecurityGroups.
        If SearchResultsListBox.SelectedItem.Attributes("MemberType") = "User Account" Then
            ' query the User Account details so they can select a Password List to copy from
            QueryPasswordListAccessForUser(SearchResultsListBox.SelectedValue, "")

        Else
            ' query the Security Group details so they can select a Password List to copy from
            QueryPasswordListAccessForSecurityGroup(SearchResultsListBox.SelectedItem.Attributes("SecurityGroupID"), "")

        End If

    End Sub

    ''' <summary>
    ''' Sorts each password list into Available or one of the permission boxes by matching it
    ''' against the member's ACL rows. An empty filter rebuilds the permission boxes and hidden
    ''' baseline. A non-empty filter rebuilds only Available and leaves the other boxes, including
    ''' unsaved moves, as they were.
    ''' </summary>
    Public Sub QueryPasswordListAccessForUser(ByVal UserID As String, ByVal AvailableFilter As String)

        AvailablePasswordLists.Items.Clear()

        If AvailableFilter = "" Then
            ViewPasswordsAccessListBox.Items.Clear()
            ModifyPasswordsAccessListBox.Items.Clear()
            ListAdminAccessListBox.Items.Clear()
            Hidden_ViewPasswordsAccessListBox.Items.Clear()
            Hidden_ModifyPasswordsAccessListBox.Items.Clear()
            Hidden_ListAdminAccessListBox.Items.Clear()
        End If

        ' dtPL holds the candidate lists under the filter; dtMember holds this user's ACL rows
        ' with PasswordListID, PasswordListACLID, PasswordList and Permissions.
        Dim dtPL As New DataTable
        Dim dtMember As New DataTable

        ' Marks whether the current list was found among the member's rows; it is reset after each
        ' list.
        Dim FoundPLACL As Boolean = False


        dtPL = Passwordstate.PasswordList.QueryPasswordLists_Admin_BulkPermissions(AvailableFilter)
        dtMember = Passwordstate.User.QueryPasswordListAccessForUser(UserID)

        If dtPL.Rows.Count = 0 Then
        Else
            For Each drPL As DataRow In dtPL.Rows

                ' With no member rows, every list falls through to the Available check below.
                If dtMember.Rows.Count = 0 Then
                    'Do Not Assign Permission
                Else
                    ' Each list is checked against every member row, so the work grows with lists
                    ' times ACL rows.
                    For Each drMember As DataRow In dtMember.Rows
                        Dim TreePath As String = ""
                        ' A root path "\" is joined directly ("\" + "Web" gives "\Web"); any other
                        ' path gets a separator ("\Servers" + "\" + "Web" gives "\Servers\Web").
                        If drPL("TreePath").ToString = "\" Then
                            TreePath = drPL("TreePath").ToString + drPL("PasswordList").ToString
                        Else
                            TreePath = drPL("TreePath").ToString + "\" + drPL("PasswordList").ToString
                        End If
                        ' Two items are built: rlbi is the visible entry with tooltip, icon and
                        ' SiteID, while rlbi_view only carries the ACL ID and name for the hidden
                        ' baseline. They are separate objects because an item can belong to only
                        ' one box.
                        Dim rlbi As New Telerik.Web.UI.RadListBoxItem(TreePath, drPL("PasswordListID").ToString)
                        Dim rlbi_view As New Telerik.Web.UI.RadListBoxItem(TreePath, drPL("PasswordListID").ToString)

                        ' Only a row for this exact list fills in the items; for other rows they
                        ' are built and then discarded.
                        If drPL("PasswordListID").ToString = drMember("PasswordListID").ToString Then
                            rlbi.ToolTip = drPL("Description") & vbCr & "(Tree Path = " & drPL("TreePath").ToString & ")"
                            rlbi.Attributes.Add("PasswordList", drPL("PasswordList").ToString)
                            rlbi.Attributes.Add("SiteID", drPL("SiteID").ToString)

                            If drPL("ImageFileName").ToString = "" Then
                                rlbi.ImageUrl = "~/images/bullet_key.png"
                            Else
                                ' A custom image file name is served from the lookup images
                                ' folder; an empty name falls back to the key bullet.
                                rlbi.ImageUrl = "/images/LookupImages/" & drPL("ImageFileName").ToString
                            End If

                            ' Lists that need time-based access are shown disabled so they cannot
                            ' be moved in bulk.
                            If drPL("TimeBasedAccessRequired") = True Then
                                rlbi.Enabled = False
                                rlbi.BackColor = Drawing.Color.Transparent
                                rlbi.ForeColor = Drawing.Color.DarkGray
                                rlbi.ToolTip = "Due to mandatory settings for Time-Based Access, you cannot apply bulk permission updates to this Password List"
                            End If

                            ' Checked after the time-based test, so when both flags are true the
                            ' tooltip ends up as the inheritance message.
                            If drPL("PropagatePermissions") = True Then
                                rlbi.ToolTip = "You cannot apply bulk permission updates for this Password List as it is inheriting permissions from a top level Folder"
                                rlbi.Enabled = False
                                rlbi.BackColor = Drawing.Color.Transparent
                                rlbi.ForeColor = Drawing.Color.DarkGray
                            End If

                            ' The save needs this ACL ID to remove the exact permission row if the
                            ' list leaves its box.
                            rlbi_view.Attributes.Add("PasswordListACLID", drMember("PasswordListACLID").ToString)
                            rlbi_view.Attributes.Add("PasswordList", drMember("PasswordList").ToString)

                            ' The three tests are independent. A Permissions value other than "V",
                            ' "M" or "A" places nothing and leaves FoundPLACL false, so the list
                            ' shows up in Available.
                            If drMember("Permissions").ToString = "V" Then
                                ' While filtering, lists the member holds are neither re-added to
                                ' the permission boxes nor shown in Available, because FoundPLACL
                                ' is still set.
                                If AvailableFilter = "" Then
                                    ViewPasswordsAccessListBox.Items.Add(rlbi)
                                    Hidden_ViewPasswordsAccessListBox.Items.Add(rlbi_view)
                                End If
                                FoundPLACL = True
                            End If

                            If drMember("Permissions").ToString = "M" Then
                                If AvailableFilter = "" Then
                                    ModifyPasswordsAccessListBox.Items.Add(rlbi)
                                    Hidden_ModifyPasswordsAccessListBox.Items.Add(rlbi_view)
                                End If
                                FoundPLACL = True
                            End If

                            If drMember("Permissions").ToString = "A" Then
                                If AvailableFilter = "" Then
                                    ListAdminAccessListBox.Items.Add(rlbi)
                                    Hidden_ListAdminAccessListBox.Items.Add(rlbi_view)
                                End If
                                FoundPLACL = True
                            End If

                        End If
                    Next
                End If

                ' Lists the member holds no known right on become candidates for Available,
                ' subject to the site rule.
                If FoundPLACL = False Then
                    Dim TreePath As String = ""
                    If drPL("TreePath").ToString = "\" Then
                        TreePath = drPL("TreePath").ToString + drPL("PasswordList").ToString
                    Else
                        TreePath = drPL("TreePath").ToString + "\" + drPL("PasswordList").ToString
                    End If
                    Dim rlbi As New Telerik.Web.UI.RadListBoxItem(TreePath, drPL("PasswordListID").ToString)
                    rlbi.ToolTip = drPL("Description") & vbCr & "(Tree Path = " & drPL("TreePath").ToString & ")"
                    rlbi.Attributes.Add("PasswordList", drPL("PasswordList").ToString)
                    rlbi.Attributes.Add("SiteID", drPL("SiteID").ToString)

                    If drPL("ImageFileName").ToString = "" Then
                        rlbi.ImageUrl = "~/images/bullet_key.png"
                    Else
                        rlbi.ImageUrl = "/images/LookupImages/" & drPL("ImageFileName").ToString
                    End If

                    If drPL("TimeBasedAccessRequired") = True Then
                        rlbi.Enabled = False
                        rlbi.BackColor = Drawing.Color.Transparent
                        rlbi.ForeColor = Drawing.Color.DarkGray
                        rlbi.ToolTip = "Due to mandatory settings for Time-Based Access, you cannot apply bulk permission updates to this Password List"
                    End If

                    If drPL("PropagatePermissions") = True Then
                        rlbi.ToolTip = "You cannot apply bulk permission updates for this Password List as it is inheriting permissions from a top level Folder"
                        rlbi.Enabled = False
                        rlbi.BackColor = Drawing.Color.Transparent
                        rlbi.ForeColor = Drawing.Color.DarkGray
                    End If

                    ' With "Internal" ("0") chosen, every list is offered whatever its SiteID.
                    ' Otherwise only lists at the chosen site appear; with site 3 chosen, a list
                    ' whose SiteID is 0 is left out.
                    If Sites.SelectedValue = "0" Then
                        ' This is for the internal Site
                        AvailablePasswordLists.Items.Add(rlbi)
                    Else ' Remote Sites only allow View Access
                        If drPL("SiteID") = Sites.SelectedValue Then
                            AvailablePasswordLists.Items.Add(rlbi)
                        End If
                    End If

                End If

                ' Reset so the next list starts unmatched.
                FoundPLACL = False

            Next
        End If

        ' Only the visible boxes are sorted; the hidden baselines are used only for membership
        ' tests in the save, so their order does not matter.
        AvailablePasswordLists.SortItems()

        ViewPasswordsAccessListBox.SortItems()
        ModifyPasswordsAccessListBox.SortItems()
        ListAdminAccessListBox.SortItems()

        ' Both tables are disposed once their rows have been turned into list items.
        dtMember.Dispose()
        dtPL.Dispose()

    End Sub

    ''' <summary>
    ''' Security group counterpart of QueryPasswordListAccessForUser, with the same filter,
    ''' matching, disabling and site rules; only the source of the ACL rows differs.
    ''' </summary>
    Public Sub QueryPasswordListAccessForSecurityGroup(ByVal SecurityGroupID As String, ByVal AvailableFilter As String)

        AvailablePasswordLists.Items.Clear()

        If AvailableFilter = "" Then
            ViewPasswordsAccessListBox.Items.Clear()
            ModifyPasswordsAccessListBox.Items.Clear()
            ListAdminAccessListBox.Items.Clear()
            Hidden_ViewPasswordsAccessListBox.Items.Clear()
            Hidden_ModifyPasswordsAccessListBox.Items.Clear()
            Hidden_ListAdminAccessListBox.Items.Clear()
        End If

        Dim dtPL As New DataTable
        Dim dtMember As New DataTable

        Dim FoundPLACL As Boolean = False

        dtPL = Passwordstate.PasswordList.QueryPasswordLists_Admin_BulkPermissions(AvailableFilter)
        ' The ACL rows come from the group's access, keyed by the SecurityGroupID attribute value
        ' passed in.
        dtMember = Passwordstate.PasswordList.QueryPasswordListAccessForSecurityGroup(SecurityGroupID)

        If dtPL.Rows.Count = 0 Then
        Else
            For Each drPL As DataRow In dtPL.Rows

                If dtMember.Rows.Count = 0 Then
                    'Do Not Assign Permission
                Else
                    For Each drMember As DataRow In dtMember.Rows
                        Dim TreePath As String = ""
                        If drPL("TreePath").ToString = "\" Then
                            TreePath = drPL("TreePath").ToString + drPL("PasswordList").ToString
                        Else
                            TreePath = drPL("TreePath").ToString + "\" + drPL("PasswordList").ToString
                        End If
                        Dim rlbi As New Telerik.Web.UI.RadListBoxItem(TreePath, drPL("PasswordListID").ToString)
                        Dim rlbi_view As New Telerik.Web.UI.RadListBoxItem(TreePath, drPL("PasswordListID").ToString)

                        ' Same exact-list match as the user version; non-matching rows leave their
                        ' built items unused.
                        If drPL("PasswordListID").ToString = drMember("PasswordListID").ToString Then
                            rlbi.ToolTip = drPL("Description") & vbCr & "(Tree Path = " & drPL("TreePath").ToString & ")"
                            rlbi.Attributes.Add("PasswordList", drPL("PasswordList").ToString)
                            rlbi.Attributes.Add("SiteID", drPL("SiteID").ToString)

                            If drPL("ImageFileName").ToString = "" Then
                                rlbi.ImageUrl = "~/images/bullet_key.png"
                            Else
                                rlbi.ImageUrl = "/images/LookupImages/" & drPL("ImageFileName").ToString
                            End If

                            ' As in the user version, the inheritance check below overrides this
                            ' tooltip when both flags are set.
                            If drPL("TimeBasedAccessRequired") = True Then
                                rlbi.ToolTip = "Due to mandatory settings for Time-Based Access, you cannot apply bulk permission updates for this Password List"
                                rlbi.Enabled = False
                                rlbi.BackColor = Drawing.Color.Transparent
                                rlbi.ForeColor = Drawing.Color.DarkGray
                            End If

                            If drPL("PropagatePermissions") = True Then
                                rlbi.ToolTip = "You cannot apply bulk permission updates for this Password List as it is inheriting permissions from a top level Folder"
                                rlbi.Enabled = False
                                rlbi.BackColor = Drawing.Color.Transparent
                                rlbi.ForeColor = Drawing.Color.DarkGray
                            End If

                            ' The ACL ID stored here is what the save later passes to the removal
                            ' call for this group.
                            rlbi_view.Attributes.Add("PasswordListACLID", drMember("PasswordListACLID").ToString)
                            rlbi_view.Attributes.Add("PasswordList", drMember("PasswordList").ToString)

                            ' Unrecognised Permissions letters leave the list unplaced and
                            ' unmatched, so it falls through to Available.
                            If drMember("Permissions").ToString = "V" Then
                                If AvailableFilter = "" Then
                                    ViewPasswordsAccessListBox.Items.Add(rlbi)
                                    Hidden_ViewPasswordsAccessListBox.Items.Add(rlbi_view)
                                End If
                                FoundPLACL = True
                            End If

                            If drMember("Permissions").ToString = "M" Then
                                If AvailableFilter = "" Then
                                    ModifyPasswordsAccessListBox.Items.Add(rlbi)
                                    Hidden_ModifyPasswordsAccessListBox.Items.Add(rlbi_view)
                                End If
                                FoundPLACL = True
                            End If

                            If drMember("Permissions").ToString = "A" Then
                                If AvailableFilter = "" Then
                                    ListAdminAccessListBox.Items.Add(rlbi)
                                    Hidden_ListAdminAccessListBox.Items.Add(rlbi_view)
                                End If
                                FoundPLACL = True
                            End If

                        End If
                    Next
                End If

                ' Unmatched lists go to Available under the same site rule as for users.
                If FoundPLACL = False Then
                    Dim TreePath As String = ""
                    If drPL("TreePath").ToString = "\" Then
                        TreePath = drPL("TreePath").ToString + drPL("PasswordList").ToString
                    Else
                        TreePath = drPL("TreePath").ToString + "\" + drPL("PasswordList").ToString
                    End If
                    Dim rlbi As New Telerik.Web.UI.RadListBoxItem(TreePath, drPL("PasswordListID").ToString)
                    rlbi.ToolTip = drPL("Description") & vbCr & "(Tree Path = " & drPL("TreePath").ToString & ")"
                    rlbi.Attributes.Add("PasswordList", drPL("PasswordList").ToString)
                    rlbi.Attributes.Add("SiteID", drPL("SiteID").ToString)
                    If drPL("ImageFileName").ToString = "" Then
                        rlbi.ImageUrl = "~/images/bullet_key.png"
                    Else
                        rlbi.ImageUrl = "/images/LookupImages/" & drPL("ImageFileName").ToString
                    End If

                    If drPL("TimeBasedAccessRequired") = True Then
                        rlbi.ToolTip = "Due to mandatory settings for Time-Based Access, you cannot apply bulk permission updates for this Password List"
                        rlbi.Enabled = False
                        rlbi.BackColor = Drawing.Color.Transparent
                        rlbi.ForeColor = Drawing.Color.DarkGray
                    End If

                    If drPL("PropagatePermissions") = True Then
                        rlbi.ToolTip = "You cannot apply bulk permission updates for this Password List as it is inheriting permissions from a top level Folder"
                        rlbi.Enabled = False
                        rlbi.BackColor = Drawing.Color.Transparent
                        rlbi.ForeColor = Drawing.Color.DarkGray
                    End If

                    ' Internal shows all lists; a remote site shows only lists whose SiteID equals
                    ' the combo value.
                    If Sites.SelectedValue = "0" Then
                        ' This is for the internal Site
                        AvailablePasswordLists.Items.Add(rlbi)
                    Else ' Remote Sites only allow View Access
                        If drPL("SiteID") = Sites.SelectedValue Then
                            AvailablePasswordLists.Items.Add(rlbi)
                        End If
                    End If

                End If

                ' Cleared for each list so one match cannot hide later lists.
                FoundPLACL = False

            Next
        End If

        ' Visible boxes are sorted; hidden baselines stay in load order.
        AvailablePasswordLists.SortItems()

        ViewPasswordsAccessListBox.SortItems()
        ModifyPasswordsAccessListBox.SortItems()
        ListAdminAccessListBox.SortItems()

        dtMember.Dispose()
        dtPL.Dispose()

    End Sub

    ''' <summary>
    ''' Typing a filter re-queries only when a member is selected. Because the text is not empty,
    ''' only Available is rebuilt and the permission boxes keep any unsaved moves.
    ''' </summary>
    Protected Sub tbAvailableFilter_TextChanged(sender As Object, e As EventArgs) Handles tbAvailableFilter.TextChanged

        If SearchResultsListBox.SelectedItems.Count > 0 Then
            If SearchResultsListBox.SelectedItem.Attributes("MemberType") = "User Account" Then
                ' query the User Account details so they can select a Password List to copy from
                QueryPasswordListAccessForUser(SearchResultsListBox.SelectedValue, tbAvailableFilter.Text)

            Else
                ' query the Security Group details so they can select a Password List to copy from
                QueryPasswordListAccessForSecurityGroup(SearchResultsListBox.SelectedItem.Attributes("SecurityGroupID"), tbAvailableFilter.Text)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the filter and reloads with an empty filter, which takes the full rebuild path and
    ''' discards any unsaved moves in the permission boxes. Both branches pass an empty filter,
    ''' since the group branch reads the text just cleared.
    ''' </summary>
    Protected Sub rbtnClear_Click(sender As Object, e As EventArgs) Handles rbtnClear.Click

        tbAvailableFilter.Text = ""

        ' With no member selected there is nothing to reload, so only the text box is cleared.
        If SearchResultsListBox.SelectedItems.Count > 0 Then
            If SearchResultsListBox.SelectedItem.Attributes("MemberType") = "User Account" Then
                ' query the User Account details so they can select a Password List to copy from
                QueryPasswordListAccessForUser(SearchResultsListBox.SelectedValue, "")

            Else
                ' query the Security Group details so they can select a Password List to copy from
                QueryPasswordListAccessForSecurityGroup(SearchResultsListBox.SelectedItem.Attributes("SecurityGroupID"), tbAvailableFilter.Text)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Changing site empties Available and the search results, since both are filtered by site,
    ''' while the permission boxes and hidden baselines are left untouched.
    ''' </summary>
    Private Sub Sites_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles Sites.SelectedIndexChanged

        AvailablePasswordLists.Items.Clear()
        SearchResultsListBox.Items.Clear()

        ' Remote Site Users are limited to only viewing of Password entries - they cannot add/change/delete anything
        If Sites.SelectedValue <> "0" Then
            GrantModifyButton.Enabled = False
            GrantModifyButton.ToolTip = "Remote Site Location Users are only allowed View access."
            GrantListAdminButton.Enabled = False
            GrantListAdminButton.ToolTip = "Remote Site Location Users are only allowed View access."
            RevokeModifyButton.Enabled = False
            RevokeModifyButton.ToolTip = "Remote Site Location Users are only allowed View access."
            RevokeListAdminButton.Enabled = False
            RevokeListAdminButton.ToolTip = "Remote Site Location Users are only allowed View access."
        Else
            GrantModifyButton.Enabled = True
            GrantModifyButton.ToolTip = ""
            GrantListAdminButton.Enabled = True
            GrantListAdminButton.ToolTip = ""
            RevokeModifyButton.Enabled = True
            RevokeModifyButton.ToolTip = ""
            RevokeListAdminButton.Enabled = True
            RevokeListAdminButton.ToolTip = ""
        End If

    End Sub

End Class
