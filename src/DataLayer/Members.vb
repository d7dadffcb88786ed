Namespace Passwordstate

    Public NotInheritable Class User

        ''' <summary>
        ''' UserID, FirstName, Surname and SiteID of the users whose UserID, first name or surname contain Filter ("" lists
        ''' every user), or equal it with ExactMatch. Disabled accounts are left out unless IncludeDisabledAccounts.
        ''' </summary>
        Public Shared Function SearchForUsers(ByVal Filter As String, ByVal ExactMatch As Boolean, ByVal IncludeDisabledAccounts As Boolean) As DataTable
            Dim SQL As String = "SELECT UserID, FirstName, Surname, SiteID FROM UserAccounts WHERE "
            If ExactMatch Then
                SQL &= "(UserID = @p0 OR FirstName = @p0 OR Surname = @p0)"
            Else
                SQL &= "(UserID LIKE '%' || @p0 || '%' OR FirstName LIKE '%' || @p0 || '%' OR Surname LIKE '%' || @p0 || '%')"
            End If
            If Not IncludeDisabledAccounts Then SQL &= " AND AccountEnabled = 1"
            Return Database.Query(SQL, Filter)
        End Function

        ''' <summary>The user's own ACL rows: PasswordListACLID, PasswordListID, PasswordList, Permissions.</summary>
        Public Shared Function QueryPasswordListAccessForUser(ByVal UserID As String) As DataTable
            Return PasswordList.QueryMemberAccess("UserID", UserID)
        End Function

    End Class

    Public NotInheritable Class SecurityGroup

        ''' <summary>
        ''' SecurityGroupID, SecurityGroupName, ADSecurityGroup and SiteID of the groups whose name contains Filter ("" lists
        ''' every group), or equals it with ExactMatch.
        ''' </summary>
        Public Shared Function SearchForSecurityGroups(ByVal Filter As String, ByVal ExactMatch As Boolean) As DataTable
            Dim SQL As String = "SELECT SecurityGroupID, SecurityGroupName, ADSecurityGroup, SiteID FROM SecurityGroups WHERE "
            If ExactMatch Then
                SQL &= "SecurityGroupName = @p0"
            Else
                SQL &= "SecurityGroupName LIKE '%' || @p0 || '%'"
            End If
            Return Database.Query(SQL, Filter)
        End Function

        Public Shared Function QueryIfUserExistsInSecurityGroupsMembership(ByVal SecurityGroupID As Integer, ByVal UserID As String) As Boolean
            Return Database.Query("SELECT UserID FROM SecurityGroupMembership WHERE SecurityGroupID = @p0 AND UserID = @p1", SecurityGroupID, UserID).Rows.Count > 0
        End Function

        ''' <summary>FirstName, Surname and UserID of the group's members.</summary>
        Public Shared Function QuerySecurityGroupMembership(ByVal SecurityGroupID As Integer) As DataTable
            Return Database.Query("SELECT u.FirstName, u.Surname, u.UserID FROM SecurityGroupMembership m JOIN UserAccounts u ON u.UserID = m.UserID WHERE m.SecurityGroupID = @p0 ORDER BY u.FirstName, u.Surname", SecurityGroupID)
        End Function

    End Class

End Namespace
