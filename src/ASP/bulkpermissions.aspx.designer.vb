Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class admin_passwords_bulkpermissions_aspx
    Inherits Global.admin_passwords_bulkpermissions
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/admin/passwords/bulkpermissions.aspx"
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Request.ValidateInput()
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
        Return 1646394589
    End Function

    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

    Private Sub BuildControlTree(ByVal container As admin_passwords_bulkpermissions_aspx)
        container.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
        InitializeCulture()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf &
            "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        parser.AddParsedSubObject(BuildHead1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        parser.AddParsedSubObject(BuildForm1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    Private Function BuildHead1() As HtmlHead
        Dim pageHead As New HtmlHead("head")
        Head1 = pageHead
        pageHead.ID = "Head1"
        Dim parser As IParserAccessor = pageHead
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<style type=""text/css"">" & vbCrLf &
            ".loadingImage" & vbCrLf &
            "{" & vbCrLf &
            "    float: left;" & vbCrLf &
            "    padding-top: 5px;" & vbCrLf &
            "    padding-left: 5px;" & vbCrLf &
            "}" & vbCrLf &
            ".style1" & vbCrLf &
            "    {" & vbCrLf &
            "        height: 25px;" & vbCrLf &
            "        width: 25px;" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            ".RadListBox span.rlbText em" & vbCrLf &
            "{" & vbCrLf &
            "    background-color: #E5E5E5;" & vbCrLf &
            "    font-weight: bold;" & vbCrLf &
            "    font-style: normal;" & vbCrLf &
            "}" & vbCrLf &
            "         " & vbCrLf &
            ".rbClear" & vbCrLf &
            "{" & vbCrLf &
            "    background-image: url(/images/black-delete-16.png);" & vbCrLf &
            "    background-position: center;" & vbCrLf &
            "    background-repeat: no-repeat;" & vbCrLf &
            "}" & vbCrLf &
            "</style>" & vbCrLf))

        Dim styleLink As New HtmlLink()
        styleLink.Href = "~/App_Themes/stylesheet-8000.css"
        CType(styleLink, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(styleLink, IAttributeAccessor).SetAttribute("type", "text/css")
        parser.AddParsedSubObject(styleLink)

        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "<script type=""text/javascript"" src=""/App_JScript/jquery-1.12.4.min.js""></script>" & vbCrLf &
            "<script type=""text/javascript"" src=""/App_JScript/cs_library-8680.min.js""></script>" & vbCrLf))
        parser.AddParsedSubObject(New HtmlTitle())

        Dim headLiteral As New Literal()
        litHead = headLiteral
        headLiteral.ID = "litHead"
        parser.AddParsedSubObject(headLiteral)

        parser.AddParsedSubObject(BuildRadCodeBlock2())
        Return pageHead
    End Function

    Private Function BuildRadCodeBlock2() As Telerik.Web.UI.RadCodeBlock
        Dim codeBlock As New Telerik.Web.UI.RadCodeBlock()
        RadCodeBlock2 = codeBlock
        codeBlock.ID = "RadCodeBlock2"
        codeBlock.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderRadCodeBlock2))
        Return codeBlock
    End Function

    Private Sub RenderRadCodeBlock2(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        writer.Write(vbCrLf & "<script type=""text/javascript"">" & vbCrLf & vbCrLf &
            "    var listBox1, listBox2, listBox3, listBox4 = null;" & vbCrLf &
            "    function pageLoad() {" & vbCrLf &
            "        listBox1 = $find(""")
        writer.Write(SearchResultsListBox.ClientID)
        writer.Write(""");" & vbCrLf & "           listBox2 = $find(""")
        writer.Write(ViewPasswordsAccessListBox.ClientID)
        writer.Write(""");" & vbCrLf & "           listBox3 = $find(""")
        writer.Write(ModifyPasswordsAccessListBox.ClientID)
        writer.Write(""");" & vbCrLf & "           listBox4 = $find(""")
        writer.Write(ListAdminAccessListBox.ClientID)
        writer.Write(""");" & vbCrLf & vbCrLf & "        var textbox = $find('")
        writer.Write(tbAvailableFilter.ClientID)
        writer.Write("');" & vbCrLf & "           textbox.clear();" & vbCrLf & "       }" & vbCrLf & vbCrLf &
            "     " & vbCrLf & "   </script>" & vbCrLf & "   ")
    End Sub

    Private Function BuildForm1() As HtmlForm
        Dim pageForm As New HtmlForm()
        form1 = pageForm
        pageForm.ID = "form1"
        Dim parser As IParserAccessor = pageForm
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(BuildRadScriptManager1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
        parser.AddParsedSubObject(BuildRadAjaxManager1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
        parser.AddParsedSubObject(BuildMainPanel())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "     " & vbCrLf & vbCrLf & "    </div>" & vbCrLf & "    "))
        Return pageForm
    End Function

    Private Function BuildRadScriptManager1() As Telerik.Web.UI.RadScriptManager
        Dim manager As New Telerik.Web.UI.RadScriptManager()
        RadScriptManager1 = manager
        manager.ID = "RadScriptManager1"
        manager.AsyncPostBackTimeout = 3600
        Return manager
    End Function

    Private Function BuildRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
        Dim ajaxManager As New Telerik.Web.UI.RadAjaxManager()
        RadAjaxManager1 = ajaxManager
        ajaxManager.ApplyStyleSheetSkin(Me)
        ajaxManager.ID = "RadAjaxManager1"
        CType(ajaxManager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
        With ajaxManager.AjaxSettings
            .Add(CreateAjaxSetting("SearchResultsListBox", "SearchResultsListBox", "AvailablePasswordLists",
                "ViewPasswordsAccessListBox", "ModifyPasswordsAccessListBox", "ListAdminAccessListBox",
                "Hidden_ViewPasswordsAccessListBox", "Hidden_ModifyPasswordsAccessListBox", "Hidden_ListAdminAccessListBox"))
            .Add(CreateAjaxSetting("tbAvailableFilter", "MainPanel"))
            .Add(CreateAjaxSetting("rbtnClear", "MainPanel"))
            .Add(CreateAjaxSetting("SearchForRadioButton", "MainPanel"))
            .Add(CreateAjaxSetting("GrantViewButton", "MainPanel"))
            .Add(CreateAjaxSetting("RevokeViewButton", "MainPanel"))
            .Add(CreateAjaxSetting("GrantModifyButton", "MainPanel"))
            .Add(CreateAjaxSetting("RevokeModifyButton", "MainPanel"))
            .Add(CreateAjaxSetting("GrantListAdminButton", "MainPanel"))
            .Add(CreateAjaxSetting("RevokeListAdminButton", "MainPanel"))
            .Add(CreateAjaxSetting("SearchButton", "MainPanel"))
            .Add(CreateAjaxSetting("CountdownTimerRadioList", "MainPanel"))
            .Add(CreateAjaxSetting("SaveButton", "SaveButton", "SearchResultsListBox", "AvailablePasswordLists",
                "ViewPasswordsAccessListBox", "ModifyPasswordsAccessListBox", "ListAdminAccessListBox",
                "Hidden_ViewPasswordsAccessListBox", "Hidden_ModifyPasswordsAccessListBox", "Hidden_ListAdminAccessListBox"))
        End With
        Return ajaxManager
    End Function

    Private Shared Function CreateAjaxSetting(ByVal ajaxControlId As String, ByVal ParamArray updatedControlIds As String()) As Telerik.Web.UI.AjaxSetting
        Dim setting As New Telerik.Web.UI.AjaxSetting()
        setting.AjaxControlID = ajaxControlId
        For Each controlId As String In updatedControlIds
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = controlId
            updated.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
            setting.UpdatedControls.Add(updated)
        Next
        Return setting
    End Function

    Private Function BuildMainPanel() As Telerik.Web.UI.RadAjaxPanel
        Dim panel As New Telerik.Web.UI.RadAjaxPanel()
        MainPanel = panel
        panel.ApplyStyleSheetSkin(Me)
        panel.ID = "MainPanel"
        panel.Width = Unit.Percentage(100)
        panel.Height = Unit.Percentage(100)
        panel.CssClass = "mainPanel"
        Dim parser As IParserAccessor = panel
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
            "<div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
            "    <div class=""title"">"))
        parser.AddParsedSubObject(BuildImage2())
        parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp;Administer Bulk Permissions for Password Lists</div> " & vbCrLf &
            "    <div class=""line"" style=""width: 410px;""></div>  " & vbCrLf & vbCrLf &
            "    Administering Bulk Permissions is a three step process - 1. Search for a User or Security Group, 2. Apply new or modify existing permissions, and 3. Save the changes." & vbCrLf &
            "    <br /><br />" & vbCrLf &
            "    <strong>Please Note:</strong> You cannot administer bulk permissions for Passwords Lists which have mandatory options set for Time Based Access, as this option require additional settings to be applied which isn't possible when administering permissions for more than one Password List at a time." & vbCrLf &
            "    <br /><br />" & vbCrLf & vbCrLf &
            "    <table border=""0"">" & vbCrLf &
            "        <tr>" & vbCrLf &
            Space(16) & "<td>" & vbCrLf &
            Space(16)))
        parser.AddParsedSubObject(BuildRadTabStrip1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & "    " & vbCrLf & vbTab & vbTab & "    "))
        parser.AddParsedSubObject(BuildRadMultiPage1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            vbTab & "        </td>" & vbCrLf &
            "        </tr>" & vbCrLf &
            "        <tr><td>" & vbCrLf &
            Space(16) & "<table style=""width: 1162px; margin-top: 3px;"">" & vbCrLf &
            Space(19) & "<tr><td><div style=""text-align: left"">"))
        parser.AddParsedSubObject(BuildStatusLabel())
        parser.AddParsedSubObject(New LiteralControl("</div></td>" & vbCrLf &
            Space(19) & "<td><div style=""text-align: right"">" & vbCrLf &
            Space(20)))
        parser.AddParsedSubObject(BuildSaveButton())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(20)))
        parser.AddParsedSubObject(BuildBackButton())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(20) & "</div>" & vbCrLf &
            Space(23) & "</td>" & vbCrLf &
            Space(19) & "</tr>" & vbCrLf &
            Space(16) & "</table>" & vbCrLf &
            Space(16) & "</td>" & vbCrLf &
            Space(8) & "</tr>" & vbCrLf &
            "</table>" & vbCrLf &
            Space(8)))
        parser.AddParsedSubObject(BuildRadAjaxLoadingPanel1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(8)))
        parser.AddParsedSubObject(BuildRadAjaxLoadingPanel2())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & vbCrLf &
            Space(9) & "<!-- Beginning of Hidden Listboxes -->" & vbCrLf & vbCrLf &
            Space(9)))
        Hidden_ViewPasswordsAccessListBox = CreateHiddenListBox("Hidden_ViewPasswordsAccessListBox", True)
        parser.AddParsedSubObject(Hidden_ViewPasswordsAccessListBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(9)))
        Hidden_ModifyPasswordsAccessListBox = CreateHiddenListBox("Hidden_ModifyPasswordsAccessListBox", False)
        parser.AddParsedSubObject(Hidden_ModifyPasswordsAccessListBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(9)))
        Hidden_ListAdminAccessListBox = CreateHiddenListBox("Hidden_ListAdminAccessListBox", False)
        parser.AddParsedSubObject(Hidden_ListAdminAccessListBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
            Space(9) & "<!-- End of Hidden Listboxes -->" & vbCrLf &
            Space(7) & "</div>" & vbCrLf &
            Space(12) & "</div>" & vbCrLf &
            Space(6)))
        Return panel
    End Function

    Private Function BuildImage2() As Image
        Dim titleImage As New Image()
        Image2 = titleImage
        titleImage.ApplyStyleSheetSkin(Me)
        titleImage.ID = "Image2"
        titleImage.ImageUrl = "~/images/black-bulk-permissions-16.png"
        titleImage.ImageAlign = ImageAlign.Baseline
        Return titleImage
    End Function

    Private Function BuildRadTabStrip1() As Telerik.Web.UI.RadTabStrip
        Dim tabStrip As New Telerik.Web.UI.RadTabStrip()
        RadTabStrip1 = tabStrip
        tabStrip.ApplyStyleSheetSkin(Me)
        tabStrip.ID = "RadTabStrip1"
        tabStrip.Orientation = Telerik.Web.UI.TabStripOrientation.HorizontalTop
        tabStrip.SelectedIndex = 0
        tabStrip.MultiPageID = "RadMultiPage1"
        tabStrip.Skin = "Metro"
        tabStrip.Width = Unit.Pixel(1159)
        tabStrip.CausesValidation = False
        Dim accessTab As New Telerik.Web.UI.RadTab()
        accessTab.ApplyStyleSheetSkin(Me)
        accessTab.Text = "Access Permissions"
        tabStrip.Tabs.Add(accessTab)
        Return tabStrip
    End Function

    Private Function BuildRadMultiPage1() As Telerik.Web.UI.RadMultiPage
        Dim multiPage As New Telerik.Web.UI.RadMultiPage()
        RadMultiPage1 = multiPage
        multiPage.ApplyStyleSheetSkin(Me)
        multiPage.ID = "RadMultiPage1"
        multiPage.SelectedIndex = 0
        multiPage.Width = Unit.Pixel(1157)
        multiPage.CssClass = "multiPage"
        Dim parser As IParserAccessor = multiPage
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
            Space(12) & "<!-- Start of AccessPermissionsPage -->" & vbCrLf &
            vbTab & vbTab & Space(8)))
        parser.AddParsedSubObject(BuildAccessPermissionsPage())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            vbTab & vbTab & "    <!-- End of AccessPermissionsPage -->" & vbCrLf & vbCrLf &
            Space(13)))
        Return multiPage
    End Function

    Private Function BuildAccessPermissionsPage() As Telerik.Web.UI.RadPageView
        Dim pageView As New Telerik.Web.UI.RadPageView()
        AccessPermissionsPage = pageView
        pageView.ApplyStyleSheetSkin(Me)
        pageView.ID = "AccessPermissionsPage"
        Dim parser As IParserAccessor = pageView

        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
            vbTab & Space(19) & "<div style=""padding: 10px; padding-top: 25px;"">" & vbCrLf &
            vbTab & vbTab & Space(12) & vbCrLf &
            Space(24) & "Search for an appropriate user or security group (use * to search for all)." & vbCrLf &
            Space(20) & "<br /><br />" & vbCrLf &
            Space(20) & "<table style=""padding-bottom: 10px;"">" & vbCrLf &
            Space(20) & "<tr>" & vbCrLf &
            Space(24) & "<td style=""width: 75px; vertical-align: top;"">Site Location</td>" & vbCrLf &
            Space(24) & "<td style=""width: 10px; vertical-align: top;"">&nbsp;:&nbsp;</td>" & vbCrLf &
            Space(24) & "<td style=""vertical-align: top;"">" & vbCrLf &
            Space(28)))
        parser.AddParsedSubObject(BuildSites())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(24) & "</td>" & vbCrLf &
            Space(20) & "</tr>" & vbCrLf &
            Space(20) & "<tr>" & vbCrLf &
            Space(24) & "<td style=""vertical-align: middle;"">"))
        parser.AddParsedSubObject(BuildLabel9())
        parser.AddParsedSubObject(New LiteralControl("&nbsp;</td>" & vbCrLf &
            Space(24) & "<td style=""width: 15px; vertical-align: top;"">&nbsp;:&nbsp;</td>" & vbCrLf &
            Space(24) & "<td>"))
        parser.AddParsedSubObject(BuildSearchTextBox())
        parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
        parser.AddParsedSubObject(BuildSearchButton())
        parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf &
            Space(20) & "</tr>" & vbCrLf &
            Space(20) & "<tr>" & vbCrLf &
            Space(24) & "<td style=""vertical-align: middle;"">Search For</td>" & vbCrLf &
            Space(24) & "<td style=""width: 15px; vertical-align: top;"">&nbsp;:&nbsp;</td>" & vbCrLf &
            Space(24) & "<td>" & vbCrLf &
            Space(28)))
        parser.AddParsedSubObject(BuildSearchForRadioButton())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(24) & "</td>" & vbCrLf &
            Space(20) & "</tr>" & vbCrLf &
            Space(19) & "</table>" & vbCrLf &
            "    " & vbCrLf &
            Space(20) & "<div class=""line"" style=""padding-bottom: 10px;""></div>  " & vbCrLf & vbCrLf &
            Space(20) & "<table cellpadding=""0"" cellspacing=""0"" style=""position: relative;"">" & vbCrLf &
            Space(28) & "<tr>" & vbCrLf &
            Space(32) & "<td style=""width: 200px; vertical-align: top;""><b>Search Results</b>"))
        VertSpacingImage1 = CreateSpacerImage("VertSpacingImage1")
        parser.AddParsedSubObject(VertSpacingImage1)
        parser.AddParsedSubObject(BuildViewDetailsButton())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(32)))
        parser.AddParsedSubObject(BuildRadAjaxPanel1())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf &
            Space(32) & "</td>" & vbCrLf &
            Space(32) & "<td style=""width: 300px; vertical-align: top; padding-left: 5px;"">" & vbCrLf &
            Space(35) & "<b>Available Password Lists</b>" & vbCrLf &
            Space(32)))
        parser.AddParsedSubObject(BuildRadAjaxPanel5())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf &
            Space(35) & vbCrLf &
            Space(35) & "</td>" & vbCrLf &
            Space(32) & "<td style=""vertical-align: top;"">" & vbCrLf &
            Space(32) & "<table style=""border-width: 0px; vertical-align: top;"" border=""0px"" cellpadding=""0px"" cellspacing=""0px"">" & vbCrLf &
            Space(36) & "<tr>" & vbCrLf &
            Space(40) & "<td style=""height: 18px; width: 30px; vertical-align: top;""></td>" & vbCrLf &
            Space(40) & "<td>&nbsp;</td>" & vbCrLf &
            Space(40) & "<td style=""height: 18px; width: 125px; vertical-align: top;""><b>View Permissions</b></td>" & vbCrLf &
            vbTab & Space(32) & "</tr>" & vbCrLf &
            vbTab & Space(32) & "<tr>" & vbCrLf &
            Space(36) & "<td style=""width: 30px;"">" & vbCrLf &
            Space(40) & "<div style=""text-align: center;"" >" & vbCrLf &
            Space(44)))
        GrantViewButton = CreateArrowButton("GrantViewButton", ">>")
        parser.AddParsedSubObject(GrantViewButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
        RevokeViewButton = CreateArrowButton("RevokeViewButton", "<<")
        parser.AddParsedSubObject(RevokeViewButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(41) & "</div>" & vbCrLf &
            Space(36) & "</td>" & vbCrLf &
            Space(36) & "<td>&nbsp;</td>" & vbCrLf &
            Space(36) & "<td style=""width: 125px; vertical-align: top;"">" & vbCrLf &
            Space(40)))
        ViewPasswordsAccessListBox = CreateAccessListBox("ViewPasswordsAccessListBox", True)
        RadAjaxPanel2 = CreateAccessPanel("RadAjaxPanel2", ViewPasswordsAccessListBox)
        parser.AddParsedSubObject(RadAjaxPanel2)
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf &
            Space(36) & "</td>" & vbCrLf &
            vbTab & Space(32) & "</tr>" & vbCrLf &
            vbTab & Space(32) & "<tr><td>&nbsp;</td><td>&nbsp;</td><td>&nbsp;</td></tr>" & vbCrLf &
            vbTab & Space(32) & "<tr>" & vbCrLf &
            Space(40) & "<td style=""height: 15px; width: 30px; vertical-align: top;""></td>" & vbCrLf &
            Space(40) & "<td></td>" & vbCrLf &
            Space(40) & "<td style=""height: 15px; width: 150px; vertical-align: top;""><b>Modify Permissions</b></td>" & vbCrLf &
            vbTab & Space(32) & "</tr>" & vbCrLf &
            vbTab & Space(32) & "<tr>" & vbCrLf &
            Space(36) & "<td class=""style1"">" & vbCrLf &
            Space(40) & "<div style=""text-align: center;"" >" & vbCrLf &
            Space(44)))
        GrantModifyButton = CreateArrowButton("GrantModifyButton", ">>")
        parser.AddParsedSubObject(GrantModifyButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
        RevokeModifyButton = CreateArrowButton("RevokeModifyButton", "<<")
        parser.AddParsedSubObject(RevokeModifyButton)
        parser.AddParsedSubObject(New LiteralControl(ButtonCellEnd()))
        ModifyPasswordsAccessListBox = CreateAccessListBox("ModifyPasswordsAccessListBox", False)
        RadAjaxPanel3 = CreateAccessPanel("RadAjaxPanel3", ModifyPasswordsAccessListBox)
        parser.AddParsedSubObject(RadAjaxPanel3)
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf &
            Space(40) & "</td>" & vbCrLf &
            vbTab & Space(32) & "</tr><tr><td>&nbsp;</td><td>&nbsp;</td><td>&nbsp;</td></tr>" & vbCrLf &
            vbTab & Space(36) & "<tr>" & vbCrLf &
            Space(40) & "<td style=""height: 15px; width: 30px; vertical-align: top;""></td>" & vbCrLf &
            Space(40) & "<td></td>" & vbCrLf &
            Space(40) & "<td style=""height: 15px; width: 225px; vertical-align: top;""><b>Administrator Permissions</b></td>" & vbCrLf &
            vbTab & Space(32) & "</tr>" & vbCrLf &
            vbTab & Space(32) & "<tr>" & vbCrLf &
            Space(36) & "<td class=""style1"">" & vbCrLf &
            Space(40) & "<div style=""text-align: center;"" >" & vbCrLf &
            Space(44)))
        GrantListAdminButton = CreateArrowButton("GrantListAdminButton", ">>")
        parser.AddParsedSubObject(GrantListAdminButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
        RevokeListAdminButton = CreateArrowButton("RevokeListAdminButton", "<<")
        parser.AddParsedSubObject(RevokeListAdminButton)
        parser.AddParsedSubObject(New LiteralControl(ButtonCellEnd()))
        ListAdminAccessListBox = CreateAccessListBox("ListAdminAccessListBox", False)
        RadAjaxPanel4 = CreateAccessPanel("RadAjaxPanel4", ListAdminAccessListBox)
        parser.AddParsedSubObject(RadAjaxPanel4)
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf &
            Space(40) & "</td>" & vbCrLf &
            vbTab & Space(32) & "</tr>" & vbCrLf &
            Space(32) & "</table>" & vbCrLf &
            Space(32) & "</td>" & vbCrLf &
            Space(31) & "<td style=""width: 10px; vertical-align: top;""></td>" & vbCrLf &
            Space(32) & "<td style=""width: 280px; vertical-align: top;"">" & vbCrLf &
            Space(36)))
        parser.AddParsedSubObject(BuildMobileAccessDiv())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(36) & "<b>Reason for Access</b>"))
        Image5 = CreateSpacerImage("Image5")
        parser.AddParsedSubObject(Image5)
        parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & Space(36)))
        parser.AddParsedSubObject(BuildAccessNotes())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(32) & "</td>" & vbCrLf &
            Space(28) & "</tr>" & vbCrLf & vbCrLf &
            Space(24) & "</table>" & vbCrLf &
            vbTab & vbTab & vbTab & Space(8) & "</div>  " & vbCrLf &
            Space(12)))
        Return pageView
    End Function

    Private Shared Function ButtonCellEnd() As String
        Return vbCrLf &
            Space(44) & "</div>" & vbCrLf &
            Space(40) & "</td>" & vbCrLf &
            Space(36) & "<td>" & vbCrLf &
            Space(40) & "&nbsp;</td>" & vbCrLf &
            Space(40) & "<td>" & vbCrLf &
            Space(40)
    End Function

    Private Function BuildSites() As Telerik.Web.UI.RadComboBox
        Dim siteCombo As New Telerik.Web.UI.RadComboBox()
        Sites = siteCombo
        siteCombo.ApplyStyleSheetSkin(Me)
        siteCombo.ID = "Sites"
        siteCombo.Skin = "Metro"
        siteCombo.Width = Unit.Pixel(420)
        siteCombo.MaxHeight = Unit.Pixel(300)
        siteCombo.DropDownWidth = Unit.Pixel(420)
        siteCombo.NoWrap = True
        siteCombo.AutoPostBack = True
        siteCombo.CausesValidation = False
        siteCombo.Filter = Telerik.Web.UI.RadComboBoxFilter.Contains
        siteCombo.AllowCustomText = False
        siteCombo.MarkFirstMatch = False
        Return siteCombo
    End Function

    Private Function BuildLabel9() As Label
        Dim searchLabel As New Label()
        Label9 = searchLabel
        searchLabel.ApplyStyleSheetSkin(Me)
        searchLabel.ID = "Label9"
        searchLabel.Text = "Search"
        Return searchLabel
    End Function

    Private Function BuildSearchTextBox() As TextBox
        Dim searchBox As New TextBox()
        SearchTextBox = searchBox
        searchBox.ApplyStyleSheetSkin(Me)
        searchBox.ID = "SearchTextBox"
        searchBox.Width = Unit.Pixel(416)
        searchBox.MaxLength = 50
        searchBox.Text = "*"
        CType(searchBox, IAttributeAccessor).SetAttribute("onkeydown", "if (event.keyCode == 13) { document.getElementById('SearchButton').click(); return false; }")
        Return searchBox
    End Function

    Private Function BuildSearchButton() As ImageButton
        Dim searchImageButton As New ImageButton()
        SearchButton = searchImageButton
        searchImageButton.ApplyStyleSheetSkin(Me)
        searchImageButton.ID = "SearchButton"
        searchImageButton.ImageAlign = ImageAlign.AbsMiddle
        searchImageButton.ImageUrl = "/images/search.gif"
        searchImageButton.CausesValidation = False
        searchImageButton.OnClientClick = "showLoadingPanel(this);"
        Return searchImageButton
    End Function

    Private Function BuildSearchForRadioButton() As RadioButtonList
        Dim searchForList As New RadioButtonList()
        SearchForRadioButton = searchForList
        searchForList.ApplyStyleSheetSkin(Me)
        searchForList.ID = "SearchForRadioButton"
        searchForList.RepeatDirection = RepeatDirection.Horizontal
        searchForList.AutoPostBack = True
        Dim userItem As New ListItem()
        userItem.Selected = True
        userItem.Value = "User"
        userItem.Text = "User"
        searchForList.Items.Add(userItem)
        Dim groupItem As New ListItem()
        groupItem.Value = "Security Group"
        groupItem.Text = "Security Group"
        searchForList.Items.Add(groupItem)
        Return searchForList
    End Function

    Private Function CreateSpacerImage(ByVal imageId As String) As Image
        Dim spacer As New Image()
        spacer.ApplyStyleSheetSkin(Me)
        spacer.ID = imageId
        spacer.ImageUrl = "~/images/spacer.gif"
        spacer.ImageAlign = ImageAlign.TextTop
        spacer.Width = Unit.Pixel(0)
        spacer.Height = Unit.Pixel(16)
        Return spacer
    End Function

    Private Function BuildViewDetailsButton() As ImageButton
        Dim detailsButton As New ImageButton()
        ViewDetailsButton = detailsButton
        detailsButton.ApplyStyleSheetSkin(Me)
        detailsButton.ID = "ViewDetailsButton"
        detailsButton.ImageUrl = "~/images/grey-view-members-16.png"
        detailsButton.ImageAlign = ImageAlign.TextTop
        detailsButton.AlternateText = "Click to view membership of the selected Security Group"
        detailsButton.Width = Unit.Pixel(16)
        detailsButton.Height = Unit.Pixel(16)
        detailsButton.CausesValidation = False
        detailsButton.OnClientClick = "return viewSecurityGroupMembership();"
        detailsButton.Enabled = False
        CType(detailsButton, IAttributeAccessor).SetAttribute("style", "padding-left: 95px;")
        Return detailsButton
    End Function

    Private Function BuildRadAjaxPanel1() As Telerik.Web.UI.RadAjaxPanel
        Dim panel As New Telerik.Web.UI.RadAjaxPanel()
        RadAjaxPanel1 = panel
        panel.ApplyStyleSheetSkin(Me)
        panel.ID = "RadAjaxPanel1"
        panel.Width = Unit.Pixel(200)
        CType(panel, IAttributeAccessor).SetAttribute("style", "padding-top: 3px;")
        Dim parser As IParserAccessor = panel
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & Space(37)))
        parser.AddParsedSubObject(BuildSearchResultsListBox())
        parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & Space(32)))
        Return panel
    End Function

    Private Function BuildSearchResultsListBox() As Telerik.Web.UI.RadListBox
        Dim resultsList As New Telerik.Web.UI.RadListBox()
        SearchResultsListBox = resultsList
        resultsList.ApplyStyleSheetSkin(Me)
        resultsList.ID = "SearchResultsListBox"
        resultsList.Height = Unit.Pixel(350)
        resultsList.Width = Unit.Pixel(200)
        resultsList.Skin = "Metro"
        resultsList.SelectionMode = Telerik.Web.UI.ListBoxSelectionMode.Single
        resultsList.Sort = Telerik.Web.UI.RadListBoxSort.Ascending
        resultsList.AutoPostBack = True
        resultsList.OnClientSelectedIndexChanged = "clearFilterText"
        Return resultsList
    End Function

    Private Function BuildRadAjaxPanel5() As Telerik.Web.UI.RadAjaxPanel
        Dim panel As New Telerik.Web.UI.RadAjaxPanel()
        RadAjaxPanel5 = panel
        panel.ApplyStyleSheetSkin(Me)
        panel.ID = "RadAjaxPanel5"
        panel.Width = Unit.Pixel(300)
        CType(panel, IAttributeAccessor).SetAttribute("style", "padding-top: 3px;")
        Dim parser As IParserAccessor = panel
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf &
            Space(37) & "<table style=""position:relative;left:-3px;margin-bottom:2px;"">" & vbCrLf &
            Space(40) & "<tr>" & vbCrLf &
            Space(44) & "<td>" & vbCrLf &
            Space(49)))
        parser.AddParsedSubObject(BuildtbAvailableFilter())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(44) & "</td>" & vbCrLf &
            Space(44) & "<td>" & vbCrLf &
            Space(48)))
        parser.AddParsedSubObject(BuildrbtnClear())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            Space(44) & "</td>" & vbCrLf &
            Space(40) & "</tr>" & vbCrLf &
            Space(36) & "</table>" & vbCrLf &
            Space(37)))
        parser.AddParsedSubObject(BuildAvailablePasswordLists())
        parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & Space(32)))
        Return panel
    End Function

    Private Function BuildtbAvailableFilter() As Telerik.Web.UI.RadTextBox
        Dim filterBox As New Telerik.Web.UI.RadTextBox()
        tbAvailableFilter = filterBox
        filterBox.ApplyStyleSheetSkin(Me)
        filterBox.ID = "tbAvailableFilter"
        filterBox.Width = Unit.Pixel(270)
        filterBox.Height = Unit.Pixel(22)
        filterBox.EmptyMessage = "Filter ..."
        CType(filterBox, IAttributeAccessor).SetAttribute("autocomplete", "off")
        filterBox.AutoPostBack = True
        Return filterBox
    End Function

    Private Function BuildrbtnClear() As Telerik.Web.UI.RadButton
        Dim clearButton As New Telerik.Web.UI.RadButton()
        rbtnClear = clearButton
        clearButton.ApplyStyleSheetSkin(Me)
        clearButton.ID = "rbtnClear"
        clearButton.Width = Unit.Pixel(24)
        clearButton.AutoPostBack = True
        clearButton.Icon.PrimaryIconCssClass = "rbClear"
        Return clearButton
    End Function

    Private Function BuildAvailablePasswordLists() As Telerik.Web.UI.RadListBox
        Dim availableList As New Telerik.Web.UI.RadListBox()
        AvailablePasswordLists = availableList
        availableList.ApplyStyleSheetSkin(Me)
        availableList.ID = "AvailablePasswordLists"
        availableList.Height = Unit.Pixel(320)
        availableList.Width = Unit.Pixel(300)
        availableList.Skin = "Metro"
        availableList.SelectionMode = Telerik.Web.UI.ListBoxSelectionMode.Multiple
        availableList.Sort = Telerik.Web.UI.RadListBoxSort.Ascending
        Return availableList
    End Function

    Private Function CreateArrowButton(ByVal buttonId As String, ByVal buttonText As String) As Telerik.Web.UI.RadButton
        Dim arrowButton As New Telerik.Web.UI.RadButton()
        arrowButton.ApplyStyleSheetSkin(Me)
        arrowButton.ID = buttonId
        arrowButton.Width = Unit.Pixel(24)
        arrowButton.Height = Unit.Pixel(24)
        arrowButton.Skin = "Metro"
        arrowButton.Text = buttonText
        arrowButton.CausesValidation = False
        CType(arrowButton, IAttributeAccessor).SetAttribute("style", "margin-bottom: 5px; padding-left: 2px;")
        Return arrowButton
    End Function

    Private Function CreateAccessListBox(ByVal listBoxId As String, ByVal postBack As Boolean) As Telerik.Web.UI.RadListBox
        Dim accessList As New Telerik.Web.UI.RadListBox()
        accessList.ApplyStyleSheetSkin(Me)
        accessList.ID = listBoxId
        accessList.Height = Unit.Pixel(95)
        accessList.Width = Unit.Pixel(300)
        accessList.Skin = "Metro"
        accessList.SelectionMode = Telerik.Web.UI.ListBoxSelectionMode.Multiple
        accessList.AutoPostBack = postBack
        accessList.Sort = Telerik.Web.UI.RadListBoxSort.Ascending
        accessList.CausesValidation = False
        Return accessList
    End Function

    Private Function CreateAccessPanel(ByVal panelId As String, ByVal accessList As Telerik.Web.UI.RadListBox) As Telerik.Web.UI.RadAjaxPanel
        Dim panel As New Telerik.Web.UI.RadAjaxPanel()
        panel.ApplyStyleSheetSkin(Me)
        panel.ID = panelId
        panel.Width = Unit.Pixel(300)
        Dim parser As IParserAccessor = panel
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & Space(44)))
        parser.AddParsedSubObject(accessList)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(40)))
        Return panel
    End Function

    Private Function BuildMobileAccessDiv() As HtmlGenericControl
        Dim mobileDiv As New HtmlGenericControl("div")
        MobileAccessDiv = mobileDiv
        mobileDiv.ID = "MobileAccessDiv"
        Dim parser As IParserAccessor = mobileDiv
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(36) & "<b>Mobile Access</b>"))
        Image7 = CreateSpacerImage("Image7")
        parser.AddParsedSubObject(Image7)
        parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf &
            Space(36) & "Enabled Mobile Access for these permissions:" & vbCrLf &
            Space(36)))
        parser.AddParsedSubObject(BuildMobileAccess())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(36) & "<br />" & vbCrLf & Space(36)))
        Return mobileDiv
    End Function

    Private Function BuildMobileAccess() As RadioButtonList
        Dim mobileList As New RadioButtonList()
        MobileAccess = mobileList
        mobileList.ApplyStyleSheetSkin(Me)
        mobileList.ID = "MobileAccess"
        mobileList.RepeatDirection = RepeatDirection.Horizontal
        Dim yesItem As New ListItem()
        yesItem.Value = "True"
        yesItem.Text = "Yes"
        mobileList.Items.Add(yesItem)
        Dim noItem As New ListItem()
        noItem.Value = "False"
        noItem.Text = "No"
        mobileList.Items.Add(noItem)
        Return mobileList
    End Function

    Private Function BuildAccessNotes() As TextBox
        Dim notesBox As New TextBox()
        AccessNotes = notesBox
        notesBox.ApplyStyleSheetSkin(Me)
        notesBox.ID = "AccessNotes"
        notesBox.Width = Unit.Pixel(230)
        notesBox.Height = Unit.Pixel(271)
        notesBox.MaxLength = 8000
        notesBox.TextMode = TextBoxMode.MultiLine
        notesBox.Rows = 10
        notesBox.AutoPostBack = True
        notesBox.CausesValidation = False
        Return notesBox
    End Function

    Private Function BuildStatusLabel() As Label
        Dim statusText As New Label()
        StatusLabel = statusText
        statusText.ApplyStyleSheetSkin(Me)
        statusText.ID = "StatusLabel"
        statusText.Text = "Status: "
        Return statusText
    End Function

    Private Function BuildSaveButton() As LinkButton
        Dim saveLink As New LinkButton()
        SaveButton = saveLink
        saveLink.ApplyStyleSheetSkin(Me)
        saveLink.ID = "SaveButton"
        saveLink.CssClass = "stLink2"
        saveLink.CausesValidation = False
        saveLink.OnClientClick = "displayPopupMessage('Permissions successfully saved.');"
        CType(saveLink, IParserAccessor).AddParsedSubObject(New LiteralControl("Save"))
        Return saveLink
    End Function

    Private Function BuildBackButton() As LinkButton
        Dim backLink As New LinkButton()
        BackButton = backLink
        backLink.ApplyStyleSheetSkin(Me)
        backLink.ID = "BackButton"
        backLink.CssClass = "stLink2"
        backLink.CausesValidation = False
        CType(backLink, IParserAccessor).AddParsedSubObject(New LiteralControl("Cancel"))
        Return backLink
    End Function

    Private Function CreateLoadingImage(ByVal imageId As String) As Image
        Dim loadingImage As New Image()
        loadingImage.ApplyStyleSheetSkin(Me)
        loadingImage.ID = imageId
        loadingImage.ImageUrl = "~/images/loading.gif"
        loadingImage.CssClass = "loadingImage"
        Return loadingImage
    End Function

    Private Function BuildRadAjaxLoadingPanel1() As Telerik.Web.UI.RadAjaxLoadingPanel
        Dim loadingPanel As New Telerik.Web.UI.RadAjaxLoadingPanel()
        RadAjaxLoadingPanel1 = loadingPanel
        loadingPanel.ApplyStyleSheetSkin(Me)
        loadingPanel.ID = "RadAjaxLoadingPanel1"
        loadingPanel.Width = Unit.Pixel(220)
        loadingPanel.Height = Unit.Pixel(300)
        loadingImage1 = CreateLoadingImage("loadingImage1")
        CType(loadingPanel, IParserAccessor).AddParsedSubObject(loadingImage1)
        Return loadingPanel
    End Function

    Private Function BuildRadAjaxLoadingPanel2() As Telerik.Web.UI.RadAjaxLoadingPanel
        Dim loadingPanel As New Telerik.Web.UI.RadAjaxLoadingPanel()
        RadAjaxLoadingPanel2 = loadingPanel
        loadingPanel.ApplyStyleSheetSkin(Me)
        loadingPanel.ID = "RadAjaxLoadingPanel2"
        loadingPanel.Width = Unit.Pixel(220)
        loadingPanel.Height = Unit.Pixel(300)
        loadingImage2 = CreateLoadingImage("loadingImage2")
        CType(loadingPanel, IParserAccessor).AddParsedSubObject(loadingImage2)
        Return loadingPanel
    End Function

    Private Function CreateHiddenListBox(ByVal listBoxId As String, ByVal postBackAndSort As Boolean) As Telerik.Web.UI.RadListBox
        Dim hiddenList As New Telerik.Web.UI.RadListBox()
        hiddenList.ApplyStyleSheetSkin(Me)
        hiddenList.ID = listBoxId
        hiddenList.Height = Unit.Pixel(95)
        hiddenList.Width = Unit.Pixel(220)
        hiddenList.Skin = "Metro"
        hiddenList.SelectionMode = Telerik.Web.UI.ListBoxSelectionMode.Multiple
        If postBackAndSort Then
            hiddenList.AutoPostBack = True
            hiddenList.Sort = Telerik.Web.UI.RadListBoxSort.Ascending
        End If
        hiddenList.CausesValidation = False
        hiddenList.Visible = False
        Return hiddenList
    End Function
End Class
End Namespace
