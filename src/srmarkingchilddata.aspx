<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="srmarkingchilddata.aspx.vb" Inherits="Store_SRMarkingChildData" %>
<!DOCTYPE html>
<html>
<head>
	<script src="Scripts/jquery-1.10.2.min.js"></script>
	<script>
		function DrawMaster() { $('#tblItems tr:odd').css('background', '#eee'); }
		function ParentDialogClose() { $(window.frameElement || document.body).hide(); }
		function ParentDialogShow() { $(window.frameElement || document.body).show(); }
	</script>
</head>
<body>
<form id="form1" runat="server">
	<asp:ScriptManager ID="ScriptManager1" runat="server" />
	<div id="divMessage" style="display: none"></div>
	<asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
		<asp:UpdateProgress ID="divLoadMessage" runat="server"><ProgressTemplate>Loading...</ProgressTemplate></asp:UpdateProgress>
		<table id="tblItems">
			<asp:Repeater ID="RptChildItemDetails" runat="server"><ItemTemplate>
			<tr>
				<td><input type="checkbox" id="chkmarkchild" runat="server" />
					<input type="hidden" id="hidItCode" runat="server" value='<%# Eval("it_code") %>' />
					<input type="hidden" id="hidDocNo" runat="server" value='<%# Eval("itc_doc_no") %>' />
					<input type="hidden" id="hidDocType" runat="server" value='<%# Eval("itc_doc_type") %>' />
					<input type="hidden" id="hidItcSlno" runat="server" value='<%# Eval("itc_slno") %>' />
					<input type="hidden" id="hidSicSlno" runat="server" value='<%# Eval("sic_slno") %>' /></td>
				<td><%# Eval("it_code") %></td><td><%# Eval("it_name") %></td><td><%# Eval("qty") %></td>
			</tr>
			</ItemTemplate></asp:Repeater>
		</table>
		<asp:Button ID="BtnSave" runat="server" Text="Save" />
	</ContentTemplate></asp:UpdatePanel>
</form>
</body>
</html>
