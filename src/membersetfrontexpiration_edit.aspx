<%@ Page Language="VB" AutoEventWireup="false" Inherits="Preferences_MemberSetFrontExpiration_Edit" %>
<html>
<head id="Head1" runat="server"></head>
<body>
    <form id="mainForm" runat="server">
        <div id="dvAccessDenied" runat="server"></div>
        <div id="showContent" runat="server">
            <asp:Label ID="lblHeader" runat="server" />
            <asp:HiddenField ID="settingForValue" runat="server" />
            <asp:HiddenField ID="settingIDValue" runat="server" />
            <div id="dvUpdateText" runat="server">
                <asp:Label ID="lblSettingDescription" runat="server" />
                <asp:TextBox ID="txtSettingDescription" runat="server" /><br />
                <asp:Label ID="lblExpireDateType" runat="server" /><br />
                <asp:RadioButton ID="optExpireDateManualSetting" runat="server" GroupName="ExpireDate" Checked="true" /><br />
                <asp:RadioButton ID="optExpireDateAutoSetting" runat="server" GroupName="ExpireDate" />
                <asp:TextBox ID="txtNumberExpireDate" runat="server" />
                <asp:DropDownList ID="cboExpireDateType" runat="server" />
                <asp:CheckBox ID="chkEndOfMonthYear" runat="server" />
                <asp:CheckBox ID="chkIsDefaultSetting" runat="server" /><br />
                <asp:Button ID="cmdUpdate" runat="server" />
                <asp:Button ID="cmdCancel" runat="server" />
            </div>
            <div id="dvErrorMsg" runat="server"></div>
        </div>
    </form>
</body>
</html>
