Imports System.Text

Namespace Passwordstate

    Public NotInheritable Class PasswordList

        ''' <summary>The password lists whose tree path or name contains Filter; "" lists them all.</summary>
        Public Shared Function QueryPasswordLists_Admin_BulkPermissions(ByVal Filter As String) As DataTable
            Return Database.Query("SELECT PasswordListID, PasswordList, TreePath, Description, ImageFileName, TimeBasedAccessRequired, PropagatePermissions, SiteID FROM PasswordLists WHERE TreePath LIKE '%' || @p0 || '%' OR PasswordList LIKE '%' || @p0 || '%'", Filter)
        End Function

        ''' <summary>The security group's own ACL rows: PasswordListACLID, PasswordListID, PasswordList, Permissions.</summary>
        Public Shared Function QueryPasswordListAccessForSecurityGroup(ByVal SecurityGroupID As String) As DataTable
            Return QueryMemberAccess("SecurityGroupID", SecurityGroupID)
        End Function

        Friend Shared Function QueryMemberAccess(ByVal MemberColumn As String, ByVal MemberID As String) As DataTable
            Return Database.Query("SELECT a.PasswordListACLID, a.PasswordListID, p.PasswordList, a.Permissions FROM PasswordListsACL a JOIN PasswordLists p ON p.PasswordListID = a.PasswordListID WHERE a." & MemberColumn & " = @p0", MemberID)
        End Function

        ''' <summary>Every ACL row of these password lists, with a readable MemberName for each.</summary>
        Public Shared Function QueryPasswordListsACL(ByVal PasswordListIDs() As String) As DataTable
            Return Database.Query("SELECT a.PasswordListACLID, a.PasswordListID, a.Permissions, COALESCE(u.FirstName || ' ' || u.Surname || ' (' || u.UserID || ')', g.SecurityGroupName) AS MemberName FROM PasswordListsACL a LEFT JOIN UserAccounts u ON u.UserID = a.UserID LEFT JOIN SecurityGroups g ON g.SecurityGroupID = a.SecurityGroupID WHERE a.PasswordListID IN (" & Database.InList(0, PasswordListIDs.Length) & ")", PasswordListIDs)
        End Function

        ''' <summary>
        ''' Adds the ACL row of a user account or security group; True when it was written. The notes are trimmed: Mono
        ''' indents the Reason for Access box, so browsers post its text with leading tabs.
        ''' </summary>
        Public Shared Function GrantListAccess(ByVal MemberType As String, ByVal MemberID As String, ByVal PasswordListID As Integer, ByVal PasswordList As String, ByVal SecurityGroupName As String, ByVal Permissions As String, ByVal CopyFromPasswordID As String, ByVal AccessNotes As String, ByVal MobileAccess As String) As Boolean
            Dim MemberColumn As String = If(MemberType = "User Account", "UserID", "SecurityGroupID")
            Return Database.Execute("INSERT INTO PasswordListsACL (PasswordListID, " & MemberColumn & ", Permissions, AccessNotes, MobileAccess) VALUES (@p0, @p1, @p2, @p3, @p4)", PasswordListID, MemberID, Permissions, AccessNotes.Trim(), MobileAccess = "True") = 1
        End Function

        Public Shared Sub RemoveListAccess(ByVal PasswordListACLID As Integer, ByVal MemberType As String, ByVal MemberID As String, ByVal PasswordListID As Integer, ByVal PasswordList As String, ByVal SecurityGroupName As String, ByVal Permissions As String)
            Database.Execute("DELETE FROM PasswordListsACL WHERE PasswordListACLID = @p0", PasswordListACLID)
        End Sub

        ''' <summary>
        ''' Compares the list's ACL before a change (ACLBefore, from QueryPasswordListsACL) with its ACL now and mails the
        ''' list's administrators what was added and removed; with IncludeUnchanged the entries left alone are listed too.
        ''' </summary>
        Public Shared Sub GenerateDeltaPermissionsReport(ByVal PasswordListID As String, ByVal PasswordID As String, ByVal PasswordList As String, ByVal Title As String, ByVal ACLBefore As DataTable, ByVal IncludeUnchanged As Boolean)
            Dim ACLAfter As DataTable = QueryPasswordListsACL(New String() {PasswordListID})
            Dim Report As New StringBuilder
            For Each dr As DataRow In ACLAfter.Rows
                Dim Change As String = If(ACLBefore.Select("PasswordListACLID = " & dr("PasswordListACLID")).Length = 0, "Added", "Unchanged")
                If Change = "Added" OrElse IncludeUnchanged Then Report.AppendLine(Change & ": " & dr("MemberName").ToString & " - " & dr("Permissions").ToString)
            Next
            For Each dr As DataRow In ACLBefore.Rows
                If ACLAfter.Select("PasswordListACLID = " & dr("PasswordListACLID")).Length = 0 Then Report.AppendLine("Removed: " & dr("MemberName").ToString & " - " & dr("Permissions").ToString)
            Next
            If Report.Length > 0 Then Email.SendToListAdministrators(PasswordListID, "Permissions changed for Password List '" & PasswordList & "'", "The permissions of Password List '" & PasswordList & "' have changed:" & vbCrLf & vbCrLf & Report.ToString)
        End Sub

    End Class

End Namespace
