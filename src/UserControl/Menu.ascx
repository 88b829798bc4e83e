<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControl_Menu" %>
<div class="menu"><a href="../logout.aspx">Logout</a></div>
