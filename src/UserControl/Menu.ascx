<%@ Control AutoEventWireup="false" Inherits="UserControl_Menu" %>
<div class="menu"><b>Inventory</b> | <a href="logout.aspx">Sign out</a></div>
