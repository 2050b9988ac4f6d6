''' <summary>
''' Code-behind for the page reached after an enquiry is sent. Its Load handler is empty.
''' </summary>
Public Class ThankYou
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
