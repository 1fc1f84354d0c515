<%@ Page Title="Success" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Success.aspx.vb" Inherits="CricketForum.Success" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="Label1" runat="server" Text="Your request was completed successfully." />
    <asp:Timer ID="timerHome" runat="server" Interval="10000" />
    <asp:UpdatePanel ID="upHome" runat="server">
        <Triggers><asp:AsyncPostBackTrigger ControlID="timerHome" EventName="Tick" /></Triggers>
        <ContentTemplate><asp:AdRotator ID="adRotatorHome" runat="server" AdvertisementFile="~/App_Data/Ads.xml" /></ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
