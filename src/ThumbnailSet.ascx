<%@ Control Language="VB" AutoEventWireup="true" CodeBehind="ThumbnailSet.ascx.vb" Inherits="CricketForum.ThumbnailSet" %>
<table id="ThumbRootTable" runat="server">
    <tr><td><asp:Label ID="StartTitleLabel" runat="server" /></td></tr>
    <tr><td><asp:Table ID="ThumbTable" runat="server" /></td></tr>
    <tr><td><asp:Label ID="EndTitleLabel" runat="server" /></td></tr>
</table>
