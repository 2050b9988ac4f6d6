<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ThankYou.aspx.vb" Inherits="DalreDex.ThankYou" %>
<!DOCTYPE html>
<html>
<head>
    <title>Thank you</title>
</head>
<body>
    <form id="form1" runat="server">
        <p>Thank you for your enquiry. We will be in touch soon.</p>
    </form>
</body>
</html>
