''' <summary>
''' Page class whose Page_Load handler is empty, so loading runs no code.
''' </summary>
Public Class Thumbnail
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
