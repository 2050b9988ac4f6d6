''' <summary>
''' Code-behind for a second master page. Its Load handler is empty.
''' </summary>
Public Class MasterNoHeader
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
