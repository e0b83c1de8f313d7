<%@ Page Codebehind="Ch8_Two_Tables_Read_OnlyForm.aspx.vb" AutoEventWireup="false" Inherits="Ch8_Two_Tables_Read_Only.WebForm1" %>
<%-- No Language: the markup holds no code of its own, and the host here has no VB page compiler. --%>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<HTML>
	<HEAD>
		<title>Ch8_Two_Tables_Read_OnlyForm</title>
	</HEAD>
	<body>
		<form id="Form1" method="post" runat="server">
			<asp:DropDownList id="ddlState" runat="server" AutoPostBack="True" DataSource='<%# DsStatesGuests1 %>' DataMember="States" DataTextField="StateCode" DataValueField="StateCode"></asp:DropDownList>
			<asp:Label id="Label1" runat="server">State Name:</asp:Label>
			<asp:TextBox id="txtStateCode" runat="server"></asp:TextBox>
			<asp:DataGrid id="dgGuests" runat="server"></asp:DataGrid>
		</form>
	</body>
</HTML>
