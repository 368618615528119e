<%@ Control Language="C#" AutoEventWireup="false" Inherits="UserControl_Footer" %>
<hr />
<div class="footer">Inventory</div>
