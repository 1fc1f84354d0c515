<%@ Page Title="Thumbnails" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Thumbnail.aspx.vb" Inherits="CricketForum.Thumbnail" %>
<%@ Register TagPrefix="uc" TagName="ThumbnailSet" Src="~/ThumbnailSet.ascx" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <uc:ThumbnailSet ID="ThumbnailSet1" runat="server" StartTitle="Cricket Forum gallery" EndTitle="Click a picture to see it full size."
        ThumbSrc="~/Pictures/Thumbnails" ImgSrc="~/Pictures/FullSize" />
</asp:Content>
