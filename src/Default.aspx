<%@ Page Language="vb" AutoEventWireup="false" ValidateRequest="false" CodeBehind="Default.aspx.vb" Inherits="DalreDex._Default" %>
<!DOCTYPE html>
<html>
<head>
    <title>Enquiry</title>
</head>
<body>
    <form id="form1" runat="server">
        <p><label for="txtName">Name</label> <input type="text" id="txtName" runat="server" /></p>
        <p><label for="txtEmail">Email Address</label> <input type="text" id="txtEmail" runat="server" /></p>
        <p><label for="txtNumber">Contact Number</label> <input type="text" id="txtNumber" runat="server" /></p>
        <p><label for="txtMessage">Message</label> <textarea id="txtMessage" runat="server"></textarea></p>
        <asp:Button ID="btnSubmit" runat="server" Text="Submit" />
    </form>
</body>
</html>
