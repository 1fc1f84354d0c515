Public Class Success
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' A tick does no work here.
    ''' </summary>
    Protected Sub timerHome_Tick(sender As Object, e As EventArgs) Handles timerHome.Tick

    End Sub

End Class
