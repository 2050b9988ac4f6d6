' Handles the enquiry form's submit button. It HTML-encodes the four form fields into table rows
' of an HTML email and sends the email through an SMTP server on the local host. After the send
' returns, it redirects the browser to the thank-you page. If sending throws, no redirect happens.
Imports System.Net.Mail

Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Using Mail As MailMessage = New MailMessage("no-reply@company.example", "enquiries@company.example")

            Mail.Subject = "NEW ENQUIRY FROM WEBSITE"
            Dim Body As String = "<table style='font-family: Century Gothic; font-size: 12pt' cellpadding='0' cellspacing='5' border='0'>"
            ' Each field value passes through Server.HtmlEncode so that user input shows as text
            ' rather than being parsed as markup in the HTML body.
            Body &= "<tr><td style='color: #000000; min-width: 200px'><b>&nbsp; Name: </b></td><td style='color: #4897fe'>" & Server.HtmlEncode(txtName.Value) & vbFormFeed & "</td></tr>"
            Body &= "<tr><td style='color: #000000'><b>&nbsp; Email Address: </b></td><td style='color: #4897fe'>" & Server.HtmlEncode(txtEmail.Value) & vbFormFeed & "</td></tr>"
            Body &= "<tr><td style='color: #000000'><b>&nbsp; Contact Number: </b></td><td style='color: #4897fe'>" & Server.HtmlEncode(txtNumber.Value) & vbFormFeed & "</td></tr>"
            Body &= "<tr><td style='color: #000000'><b>&nbsp; Message: </b></td><td style='color: #4897fe'>" & Server.HtmlEncode(txtMessage.Value) & vbFormFeed & "</td></tr>"
            Body &= vbFormFeed

            Body &= "</table>"
            Mail.Body = Body
            Mail.IsBodyHtml = True
            Using Smtp As SmtpClient = New SmtpClient
                Smtp.Host = "localhost"
                Smtp.Send(Mail)
            End Using
        End Using

        ' The redirect sits outside both Using blocks, so the message and client are disposed
        ' before the response ends.
        Response.Redirect("ThankYou.aspx")
    End Sub
End Class
