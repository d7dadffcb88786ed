Imports System.Web

''' <summary>
''' Serves the members of a security group (first name, surname and UserID, one a line) for the view-membership button of
''' bulkpermissions.aspx, behind the same session and security administrator checks as that page.
''' </summary>
Public Class admin_passwords_securitygroupmembers
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Passwordstate.Common.QuerySessionStatus(context.Request.Url.AbsolutePath)
        If Not Passwordstate.SecurityAdmin.QueryIfSecurityAdminRole("PS Password Lists") Then context.Response.Redirect("/error/nonsecurityadmin.aspx", True)

        context.Response.ContentType = "text/plain"
        For Each dr As DataRow In Passwordstate.SecurityGroup.QuerySecurityGroupMembership(CType(context.Request.QueryString("SecurityGroupID"), Integer)).Rows
            context.Response.Write(dr("FirstName").ToString & " " & dr("Surname").ToString & " (" & dr("UserID").ToString & ")" & vbLf)
        Next
    End Sub

End Class
