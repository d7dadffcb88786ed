<%@ Page Language="vb" AutoEventWireup="false" CodeFile="bulkpermissions.aspx.vb" Inherits="admin_passwords_bulkpermissions" EnableSessionState="True" ViewStateEncryptionMode="Always" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
<style type="text/css">
.loadingImage
{
    float: left;
    padding-top: 5px;
    padding-left: 5px;
}
.style1
    {
        height: 25px;
        width: 25px;
    }

.RadListBox span.rlbText em
{
    background-color: #E5E5E5;
    font-weight: bold;
    font-style: normal;
}
         
.rbClear
{
    background-image: url(/images/black-delete-16.png);
    background-position: center;
    background-repeat: no-repeat;
}
</style>
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-1.12.4.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8680.min.js"></script>
<title></title>
<asp:Literal runat="server" ID="litHead" />
<telerik:RadCodeBlock ID="RadCodeBlock2" runat="server">
<script type="text/javascript">

    var listBox1, listBox2, listBox3, listBox4 = null;
    function pageLoad() {
        listBox1 = $find("<%= SearchResultsListBox.ClientID %>");
           listBox2 = $find("<%= ViewPasswordsAccessListBox.ClientID %>");
           listBox3 = $find("<%= ModifyPasswordsAccessListBox.ClientID %>");
           listBox4 = $find("<%= ListAdminAccessListBox.ClientID %>");

        var textbox = $find('<%= tbAvailableFilter.ClientID %>');
           textbox.clear();
       }

     
   </script>
   </telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
    <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600">
    </telerik:RadScriptManager>
       <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" AsyncPostBackTimeout="3600">
        <AjaxSettings>
            <telerik:AjaxSetting AjaxControlID="SearchResultsListBox">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="SearchResultsListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="AvailablePasswordLists" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="ViewPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="ModifyPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="ListAdminAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="Hidden_ViewPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="Hidden_ModifyPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="Hidden_ListAdminAccessListBox" UpdatePanelRenderMode="Inline" />
               </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="tbAvailableFilter">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>    
            <telerik:AjaxSetting AjaxControlID="rbtnClear">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="SearchForRadioButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="GrantViewButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="RevokeViewButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="GrantModifyButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="RevokeModifyButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="GrantListAdminButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="RevokeListAdminButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="SearchButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="CountdownTimerRadioList">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="SaveButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="SaveButton" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="SearchResultsListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="AvailablePasswordLists" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="ViewPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="ModifyPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="ListAdminAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="Hidden_ViewPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="Hidden_ModifyPasswordsAccessListBox" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="Hidden_ListAdminAccessListBox" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>

        </AjaxSettings>
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel runat="server" ID="MainPanel" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
<div id="paddingContainer" class="paddingContainer">
    <div class="title"><asp:Image runat="server" ID="Image2" ImageUrl="~/images/black-bulk-permissions-16.png" ImageAlign="Baseline" />&nbsp;&nbsp;Administer Bulk Permissions for Password Lists</div> 
    <div class="line" style="width: 410px;"></div>  

    Administering Bulk Permissions is a three step process - 1. Search for a User or Security Group, 2. Apply new or modify existing permissions, and 3. Save the changes.
    <br /><br />
    <strong>Please Note:</strong> You cannot administer bulk permissions for Passwords Lists which have mandatory options set for Time Based Access, as this option require additional settings to be applied which isn't possible when administering permissions for more than one Password List at a time.
    <br /><br />

    <table border="0">
        <tr>
                <td>
                <telerik:RadTabStrip ID="RadTabStrip1" runat="server" Orientation="HorizontalTop" SelectedIndex="0" MultiPageID="RadMultiPage1" Skin="Metro" Width="1159px" CausesValidation="False">
		            <Tabs>
		                <telerik:RadTab Text="Access Permissions"></telerik:RadTab>
		            </Tabs>
                </telerik:RadTabStrip>
		    
		    <telerik:RadMultiPage ID="RadMultiPage1" runat="server" SelectedIndex="0" Width="1157px" CssClass="multiPage">

            <!-- Start of AccessPermissionsPage -->
		        <telerik:RadPageView ID="AccessPermissionsPage" runat="server">

	                   <div style="padding: 10px; padding-top: 25px;">
		            
                        Search for an appropriate user or security group (use * to search for all).
                    <br /><br />
                    <table style="padding-bottom: 10px;">
                    <tr>
                        <td style="width: 75px; vertical-align: top;">Site Location</td>
                        <td style="width: 10px; vertical-align: top;">&nbsp;:&nbsp;</td>
                        <td style="vertical-align: top;">
                            <telerik:RadComboBox runat="server" ID="Sites" Skin="Metro" Width="420px" MaxHeight="300px" DropDownWidth="420px" NoWrap="true" AutoPostBack="true" CausesValidation="False" Filter="Contains" AllowCustomText="false" MarkFirstMatch="false" />
                        </td>
                    </tr>
                    <tr>
                        <td style="vertical-align: middle;"><asp:Label runat="server" ID="Label9" Text="Search"></asp:Label>&nbsp;</td>
                        <td style="width: 15px; vertical-align: top;">&nbsp;:&nbsp;</td>
                        <td><asp:TextBox runat="server" ID="SearchTextBox" Width="416px" MaxLength="50" Text="*" onkeydown="if (event.keyCode == 13) { document.getElementById('SearchButton').click(); return false; }" ></asp:TextBox>&nbsp;<asp:ImageButton runat="server" ID="SearchButton" ImageAlign="AbsMiddle" ImageUrl="/images/search.gif" CausesValidation="False" OnClientClick="showLoadingPanel(this);"></asp:ImageButton></td>
                    </tr>
                    <tr>
                        <td style="vertical-align: middle;">Search For</td>
                        <td style="width: 15px; vertical-align: top;">&nbsp;:&nbsp;</td>
                        <td>
                            <asp:RadioButtonList ID="SearchForRadioButton" runat="server" RepeatDirection="Horizontal" AutoPostBack="true">
                                <asp:ListItem Value="User" Text="User" Selected="True"></asp:ListItem>
                                <asp:ListItem Value="Security Group" Text="Security Group"></asp:ListItem>
                            </asp:RadioButtonList>
                        </td>
                    </tr>
                   </table>
    
                    <div class="line" style="padding-bottom: 10px;"></div>  

                    <table cellpadding="0" cellspacing="0" style="position: relative;">
                            <tr>
                                <td style="width: 200px; vertical-align: top;"><b>Search Results</b><asp:Image runat="server" ID="VertSpacingImage1" ImageUrl="~/images/spacer.gif" ImageAlign="TextTop" Width="0px" Height="16px" /><asp:ImageButton runat="server" ID="ViewDetailsButton" ImageUrl="~/images/grey-view-members-16.png" ImageAlign="TextTop" AlternateText="Click to view membership of the selected Security Group" Width="16px" Height="16px" CausesValidation="False" OnClientClick="return viewSecurityGroupMembership();" style="padding-left: 95px;" Enabled="false" />
                                <telerik:RadAjaxPanel runat="server" ID="RadAjaxPanel1" Width="200px" style="padding-top: 3px;"> 
                                     <telerik:RadListBox runat="server" ID="SearchResultsListBox" Height="350px" Width="200px" Skin="Metro" SelectionMode="Single" Sort="Ascending" OnClientSelectedIndexChanged="clearFilterText" AutoPostBack="true" />   
                                </telerik:RadAjaxPanel> 
                                </td>
                                <td style="width: 300px; vertical-align: top; padding-left: 5px;">
                                   <b>Available Password Lists</b>
                                <telerik:RadAjaxPanel runat="server" ID="RadAjaxPanel5" Width="300px" style="padding-top: 3px;"> 
                                     <table style="position:relative;left:-3px;margin-bottom:2px;">
                                        <tr>
                                            <td>
                                                 <telerik:RadTextBox runat="server" ID="tbAvailableFilter" Width="270px" Height="22px" EmptyMessage="Filter ..." autocomplete="off" AutoPostBack="true" />
                                            </td>
                                            <td>
                                                <telerik:RadButton runat="server" ID="rbtnClear" AutoPostBack="True" Width="24px">
                                                        <Icon PrimaryIconCssClass="rbClear" />
                                                    </telerik:RadButton>
                                            </td>
                                        </tr>
                                    </table>
                                     <telerik:RadListBox runat="server" ID="AvailablePasswordLists" Height="320px" Width="300px" Skin="Metro" SelectionMode="Multiple" Sort="Ascending" />   
                                </telerik:RadAjaxPanel> 
                                   
                                   </td>
                                <td style="vertical-align: top;">
                                <table style="border-width: 0px; vertical-align: top;" border="0px" cellpadding="0px" cellspacing="0px">
                                    <tr>
                                        <td style="height: 18px; width: 30px; vertical-align: top;"></td>
                                        <td>&nbsp;</td>
                                        <td style="height: 18px; width: 125px; vertical-align: top;"><b>View Permissions</b></td>
	                                </tr>
	                                <tr>
                                    <td style="width: 30px;">
                                        <div style="text-align: center;" >
                                            <telerik:RadButton runat="server" ID="GrantViewButton" Width="24px" Height="24px" Skin="Metro" Text=">>"  style="margin-bottom: 5px; padding-left: 2px;" CausesValidation="false">
                                            </telerik:RadButton>
                                            <telerik:RadButton runat="server" ID="RevokeViewButton" Width="24px" Height="24px" Skin="Metro" Text="<<"  style="margin-bottom: 5px; padding-left: 2px;" CausesValidation="false">
                                            </telerik:RadButton>
                                         </div>
                                    </td>
                                    <td>&nbsp;</td>
                                    <td style="width: 125px; vertical-align: top;">
                                        <telerik:RadAjaxPanel runat="server" ID="RadAjaxPanel2" Width="300px"> 
                                            <telerik:RadListBox runat="server" ID="ViewPasswordsAccessListBox" Height="95px" Width="300px" Skin="Metro" SelectionMode="Multiple" AutoPostBack="true" Sort="Ascending" CausesValidation="false" />
                                        </telerik:RadAjaxPanel> 
                                    </td>
	                                </tr>
	                                <tr><td>&nbsp;</td><td>&nbsp;</td><td>&nbsp;</td></tr>
	                                <tr>
                                        <td style="height: 15px; width: 30px; vertical-align: top;"></td>
                                        <td></td>
                                        <td style="height: 15px; width: 150px; vertical-align: top;"><b>Modify Permissions</b></td>
	                                </tr>
	                                <tr>
                                    <td class="style1">
                                        <div style="text-align: center;" >
                                            <telerik:RadButton runat="server" ID="GrantModifyButton" Width="24px" Height="24px" Skin="Metro" Text=">>"  style="margin-bottom: 5px; padding-left: 2px;" CausesValidation="false">
                                            </telerik:RadButton>
                                            <telerik:RadButton runat="server" ID="RevokeModifyButton" Width="24px" Height="24px" Skin="Metro" Text="<<"  style="margin-bottom: 5px; padding-left: 2px;" CausesValidation="false">
                                            </telerik:RadButton>
                                            </div>
                                        </td>
                                    <td>
                                        &nbsp;</td>
                                        <td>
                                        <telerik:RadAjaxPanel runat="server" ID="RadAjaxPanel3" Width="300px"> 
                                            <telerik:RadListBox runat="server" ID="ModifyPasswordsAccessListBox" Height="95px" Width="300px" Skin="Metro" SelectionMode="Multiple" CausesValidation="false" Sort="Ascending" />
                                        </telerik:RadAjaxPanel> 
                                        </td>
	                                </tr><tr><td>&nbsp;</td><td>&nbsp;</td><td>&nbsp;</td></tr>
	                                    <tr>
                                        <td style="height: 15px; width: 30px; vertical-align: top;"></td>
                                        <td></td>
                                        <td style="height: 15px; width: 225px; vertical-align: top;"><b>Administrator Permissions</b></td>
	                                </tr>
	                                <tr>
                                    <td class="style1">
                                        <div style="text-align: center;" >
                                            <telerik:RadButton runat="server" ID="GrantListAdminButton" Width="24px" Height="24px" Skin="Metro" Text=">>"  style="margin-bottom: 5px; padding-left: 2px;" CausesValidation="false">
                                            </telerik:RadButton>
                                            <telerik:RadButton runat="server" ID="RevokeListAdminButton" Width="24px" Height="24px" Skin="Metro" Text="<<"  style="margin-bottom: 5px; padding-left: 2px;" CausesValidation="false">
                                            </telerik:RadButton>
                                            </div>
                                        </td>
                                    <td>
                                        &nbsp;</td>
                                        <td>
                                        <telerik:RadAjaxPanel runat="server" ID="RadAjaxPanel4" Width="300px"> 
                                            <telerik:RadListBox runat="server" ID="ListAdminAccessListBox" Height="95px" Width="300px" Skin="Metro" SelectionMode="Multiple" CausesValidation="false" Sort="Ascending" />
                                        </telerik:RadAjaxPanel> 
                                        </td>
	                                </tr>
                                </table>
                                </td>
                               <td style="width: 10px; vertical-align: top;"></td>
                                <td style="width: 280px; vertical-align: top;">
                                    <div runat="server" id="MobileAccessDiv">
                                    <b>Mobile Access</b><asp:Image runat="server" ID="Image7" ImageUrl="~/images/spacer.gif" ImageAlign="TextTop" Width="0px" Height="16px" /><br />
                                    Enabled Mobile Access for these permissions:
                                    <asp:RadioButtonList runat="server" id="MobileAccess" RepeatDirection="Horizontal">
                                    <asp:ListItem Value="True" Text="Yes"></asp:ListItem>
                                    <asp:ListItem Value="False" Text="No"></asp:ListItem>
                                    </asp:RadioButtonList>
                                    <br />
                                    </div>
                                    <b>Reason for Access</b><asp:Image runat="server" ID="Image5" ImageUrl="~/images/spacer.gif" ImageAlign="TextTop" Width="0px" Height="16px" /><br />
                                    <asp:TextBox runat="server" ID="AccessNotes" Width="230px" Height="271px" MaxLength="8000" TextMode="MultiLine" Rows="10" AutoPostBack="True" CausesValidation="False" />
                                </td>
                            </tr>

                        </table>
			        </div>  
            </telerik:RadPageView>
		    <!-- End of AccessPermissionsPage -->

             </telerik:RadMultiPage>
	        </td>
        </tr>
        <tr><td>
                <table style="width: 1162px; margin-top: 3px;">
                   <tr><td><div style="text-align: left"><asp:Label runat="server" ID="StatusLabel" Text="Status: "></asp:Label></div></td>
                   <td><div style="text-align: right">
                    <asp:LinkButton runat="server" ID="SaveButton" CssClass="stLink2" CausesValidation="False" OnClientClick="displayPopupMessage('Permissions successfully saved.');">Save</asp:LinkButton>
                    <asp:LinkButton runat="server" ID="BackButton" CssClass="stLink2" CausesValidation="False">Cancel</asp:LinkButton>
                    </div>
                       </td>
                   </tr>
                </table>
                </td>
        </tr>
</table>
        <telerik:RadAjaxLoadingPanel runat="server" ID="RadAjaxLoadingPanel1" Width="220px" Height="300px">
        <asp:Image runat="server" ID="loadingImage1" ImageUrl="~/images/loading.gif" CssClass="loadingImage" />
        </telerik:RadAjaxLoadingPanel>
        <telerik:RadAjaxLoadingPanel runat="server" ID="RadAjaxLoadingPanel2" Width="220px" Height="300px">
        <asp:Image runat="server" ID="loadingImage2" ImageUrl="~/images/loading.gif" CssClass="loadingImage" />
        </telerik:RadAjaxLoadingPanel> 

         <!-- Beginning of Hidden Listboxes -->

         <telerik:RadListBox runat="server" ID="Hidden_ViewPasswordsAccessListBox" Height="95px" Width="220px" Skin="Metro" SelectionMode="Multiple" AutoPostBack="true" Sort="Ascending" CausesValidation="false" Visible="false">
         </telerik:RadListBox>
         <telerik:RadListBox runat="server" ID="Hidden_ModifyPasswordsAccessListBox" Height="95px" Width="220px" Skin="Metro" SelectionMode="Multiple" CausesValidation="false" Visible="false">
         </telerik:RadListBox>
         <telerik:RadListBox runat="server" ID="Hidden_ListAdminAccessListBox" Height="95px" Width="220px" Skin="Metro" SelectionMode="Multiple" CausesValidation="false" Visible="false">
         </telerik:RadListBox>

         <!-- End of Hidden Listboxes -->
       </div>
            </div>
      </telerik:RadAjaxPanel>

     

    </div>
    </form>
</body>
</html>
