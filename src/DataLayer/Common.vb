Imports System.Web
Imports System.Web.Security

Namespace Passwordstate

    Public NotInheritable Class Common

        ''' <summary>
        ''' Guards a page: with no UserID in the session, a visitor who is not signed in is sent to the sign-in page with
        ''' ReturnUrl; a signed-in user found in UserAccounts gets the session values the admin pages read.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal ReturnUrl As String)
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserID") IsNot Nothing Then Exit Sub

            If Not context.Request.IsAuthenticated Then
                context.Response.Redirect(FormsAuthentication.LoginUrl & "?ReturnUrl=" & HttpUtility.UrlEncode(ReturnUrl), True)
            End If

            Dim dtUser As DataTable = Database.Query("SELECT UserID FROM UserAccounts WHERE UserID = @p0", context.User.Identity.Name)
            If dtUser.Rows.Count = 0 Then Exit Sub

            Dim drSettings As DataRow = Database.Query("SELECT * FROM SystemSettings").Rows(0)
            context.Session("UserID") = dtUser.Rows(0)("UserID").ToString
            context.Session("MobileAccessPermissionsDefault") = drSettings("MobileAccessPermissionsDefault").ToString
            context.Session("PreventSecAdminPLPermissions") = drSettings("PreventSecAdminPLPermissions").ToString
            context.Session("Delta Permissions Report") = drSettings("DeltaPermissionsReport").ToString
        End Sub

        ''' <summary>The site's own CSS from the system settings as a style element, or "" when there is none.</summary>
        Public Shared Function ReturnCSSStyling() As String
            Dim CSS As String = Database.Query("SELECT CSSStyling FROM SystemSettings").Rows(0)("CSSStyling").ToString
            If CSS = "" Then Return ""
            Return "<style type=""text/css"">" & CSS & "</style>"
        End Function

        Public Shared Sub AddDebugInfoData(ByVal Category As String, ByVal Details As String, ByVal Level As String)
            Database.Execute("INSERT INTO DebugInfo (DateTime, Category, Details, Level) VALUES (@p0, @p1, @p2, @p3)", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), Category, Details, Level)
        End Sub

    End Class

    Public NotInheritable Class SecurityAdmin

        ''' <summary>True when the signed-in user holds the given security administrator role.</summary>
        Public Shared Function QueryIfSecurityAdminRole(ByVal Role As String) As Boolean
            Return Database.Query("SELECT UserID FROM SecurityAdministrators WHERE UserID = @p0 AND Role = @p1", HttpContext.Current.Session("UserID"), Role).Rows.Count > 0
        End Function

    End Class

    Public NotInheritable Class SiteLocation

        ''' <summary>SiteID and SiteLocation of the remote sites with these IDs; {""} returns them all.</summary>
        Public Shared Function QuerySiteLocations(ByVal SiteIDs() As String) As DataTable
            If SiteIDs.Length = 1 AndAlso SiteIDs(0) = "" Then
                Return Database.Query("SELECT SiteID, SiteLocation FROM SiteLocations ORDER BY SiteLocation")
            End If
            Return Database.Query("SELECT SiteID, SiteLocation FROM SiteLocations WHERE SiteID IN (" & Database.InList(0, SiteIDs.Length) & ") ORDER BY SiteLocation", SiteIDs)
        End Function

    End Class

End Namespace
