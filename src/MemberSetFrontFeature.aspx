<%@ Page Language="VB" AutoEventWireup="false" Inherits="Preferences_MemberSetFrontFeature" %>
<html>
<body>
    <a href="membersetfrontexpiration_edit.aspx?SettingFor=1">Add new member</a><br />
    <a href="membersetfrontexpiration_edit.aspx?SettingFor=2">Activate from imported member</a><br />
    <a href="membersetfrontexpiration_edit.aspx?SettingFor=3">ReNew/ Change Member Code</a>
</body>
</html>
