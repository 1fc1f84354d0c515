' Stand-in for the data binding of Mono's AdRotator, which throws NotImplementedException when it
' is bound to a DataSource. Web.config maps every asp:AdRotator onto this subclass: it keeps the
' bound rows and shows one at random, raising AdCreated as the framework does.
Imports System.Web.UI.WebControls

Public Class BoundAdRotator
    Inherits AdRotator

    Private Shared ReadOnly random As New Random
    Private ads As DataTable

    Protected Overrides Sub PerformSelect()
        ads = DirectCast(DataSource, DataSet).Tables(0)
    End Sub

    Protected Overrides Sub OnAdCreated(ByVal e As AdCreatedEventArgs)
        If ads IsNot Nothing AndAlso ads.Rows.Count > 0 Then
            Dim row As DataRow = ads.Rows(random.Next(ads.Rows.Count))
            e.ImageUrl = row("ImageUrl").ToString()
            e.AlternateText = row("AlternateText").ToString()
            If ads.Columns.Contains("NavigateUrl") Then e.NavigateUrl = row("NavigateUrl").ToString()
        End If
        MyBase.OnAdCreated(e)
    End Sub

End Class
