Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail
Imports System.Web.Hosting

Namespace Passwordstate

    Public NotInheritable Class Email

        ''' <summary>Tells the list's administrators that access to it was removed, so its passwords should be reset.</summary>
        Public Shared Sub RecommendPasswordReset(ByVal PasswordListID As String, ByVal PasswordID As String, ByVal PasswordList As String, ByVal Title As String, ByVal UserName As String)
            SendToListAdministrators(PasswordListID, "Password reset recommended for Password List '" & PasswordList & "'", "Access to the Password List '" & PasswordList & "' has been removed for a user or security group. It is recommended that the passwords stored in this list are reset.")
        End Sub

        ''' <summary>
        ''' Mails the users who hold Administrator ("A") permissions on the list, through the SMTP settings in web.config. Its
        ''' delivery method and pickup folder (which may be a "~/" path) are applied here, as Mono's SmtpClient reads neither. Inside
        ''' a transaction the mail goes only when it commits.
        ''' </summary>
        Friend Shared Sub SendToListAdministrators(ByVal PasswordListID As String, ByVal Subject As String, ByVal Body As String)
            Dim dtAdmins As DataTable = Database.Query("SELECT u.EmailAddress FROM PasswordListsACL a JOIN UserAccounts u ON u.UserID = a.UserID WHERE a.PasswordListID = @p0 AND a.Permissions = 'A' AND u.EmailAddress <> ''", PasswordListID)
            If dtAdmins.Rows.Count = 0 Then Exit Sub

            Database.OnCommit(Sub()
                Using myMessage As New MailMessage(), mySmtpClient As New SmtpClient()
                    For Each dr As DataRow In dtAdmins.Rows
                        myMessage.To.Add(dr("EmailAddress").ToString)
                    Next
                    myMessage.Subject = Subject
                    myMessage.Body = Body
                    Dim mySettings As SmtpSection = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
                    mySmtpClient.DeliveryMethod = mySettings.DeliveryMethod
                    If mySettings.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then mySmtpClient.PickupDirectoryLocation = HostingEnvironment.MapPath(mySettings.SpecifiedPickupDirectory.PickupDirectoryLocation)
                    mySmtpClient.Send(myMessage)
                End Using
            End Sub)
        End Sub

    End Class

End Namespace
