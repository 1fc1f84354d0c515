' Fills the master page's AdRotator with award banners on every page load and again on each Timer1
' tick. FetchAdsFromDB queries the top user for each of four counters and draws each row's
' AlternateText onto a template picture. It saves the result under the file named by that row's
' ImageUrl and returns the DataSet, which is then bound to the rotator. The banner files are
' rewritten on disk at each binding, so all requests share the same four files.
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Partial Class Site
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs on postbacks too, so every request redraws and rebinds the banners.
        adRotator.DataSource = FetchAdsFromDB()
        adRotator.DataBind()
    End Sub

    ''' <summary>
    ''' Repeats the load-time query and redraw so the banners follow the current counters.
    ''' </summary>
    Protected Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        adRotator.DataSource = FetchAdsFromDB()
        adRotator.DataBind()
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object; the caller only needs something the
    ''' rotator's DataSource accepts, here the whole DataSet.
    ''' </summary>
    Private Function FetchAdsFromDB()
        Dim statement As String

        ' Each subquery picks the single user with the highest value of one counter. Rows are
        ' matched to images by their own ImageUrl below, whatever order the database returns them in.
        statement = "(select top 1 'Blog User : ' & username & ' has posted  maximum number of Posting : '  & max(PostedInfo) & ' and got Gift Vochures from Cricket Forum. ' as AlternateText , '~/Pictures/General/Adr1.jpg' as ImageUrl  from userprofile group by username order by max(PostedInfo) desc) Union " & _
     "(select top 1 'Blog User : ' & username & ' has posted  maximum number of Comments : '  & max(PostedComments) & ' and got Gift Vochures from Cricket Forum. ' as AlternateText  , '~/Pictures/General/Adr2.jpg' as ImageUrl  from userprofile group by username order by max(PostedComments) desc) Union " & _
     "(select top 1 'Blog User : ' & username & ' has answered  maximum number of Questions : '  & max(QuariesAnswered) & ' and got Gift Vochures from Cricket Forum. '  as AlternateText ,  '~/Pictures/General/Adr3.jpg' as ImageUrl  from userprofile group by username order by max(QuariesAnswered) desc) " & _
    " Union " & _
     "(select top 1 'Blog User : ' & username & ' comments are liked by maximum number : '  & max(CommentsLikedByOthers) & ' and got Gift Vochures from Cricket Forum. ' as AlternateText,  '~/Pictures/General/Adr4.jpg' as ImageUrl from userprofile group by username order by max(CommentsLikedByOthers) desc) "

        ' Table 0 holds the union's rows, at most one per subquery, each with the AlternateText
        ' and ImageUrl columns the rotator reads.
        Dim ds As DataSet = DataAccessLayer.ExecuteDataSet(statement)
        Dim dataRows As DataTable = ds.Tables(0)

        ' With fewer than four rows, only their images are rewritten and the rest keep their
        ' earlier text.
        For index As Integer = 0 To dataRows.Rows.Count - 1

            ' For example, the PostedInfo row reads Adr1i.jpg, draws its text at (10, 10) in bold
            ' purple 12-point Arial, and overwrites Adr1.jpg. Because the i template is never
            ' written, repeated redraws do not stack text on one another.
            If dataRows.Rows(index).Item("ImageUrl").ToString() = "~/Pictures/General/Adr1.jpg" Then
                TextOnImage("~/Pictures/General/Adr1i.jpg", "~/Pictures/General/Adr1.jpg", dataRows.Rows(index).Item("AlternateText").ToString(), Imaging.ImageFormat.Jpeg, New Font("Arial", 12, FontStyle.Bold), Color.Purple, New Point(10, 10))
            End If
            If dataRows.Rows(index).Item("ImageUrl").ToString() = "~/Pictures/General/Adr2.jpg" Then
                TextOnImage("~/Pictures/General/Adr2i.jpg", "~/Pictures/General/Adr2.jpg", dataRows.Rows(index).Item("AlternateText").ToString(), Imaging.ImageFormat.Jpeg, New Font("Arial", 12, FontStyle.Bold), Color.Purple, New Point(10, 10))
            End If
            If dataRows.Rows(index).Item("ImageUrl").ToString() = "~/Pictures/General/Adr3.jpg" Then
                TextOnImage("~/Pictures/General/Adr3i.jpg", "~/Pictures/General/Adr3.jpg", dataRows.Rows(index).Item("AlternateText").ToString(), Imaging.ImageFormat.Jpeg, New Font("Arial", 12, FontStyle.Bold), Color.Purple, New Point(10, 10))
            End If
            If dataRows.Rows(index).Item("ImageUrl").ToString() = "~/Pictures/General/Adr4.jpg" Then
                TextOnImage("~/Pictures/General/Adr4i.jpg", "~/Pictures/General/Adr4.jpg", dataRows.Rows(index).Item("AlternateText").ToString(), Imaging.ImageFormat.Jpeg, New Font("Arial", 12, FontStyle.Bold), Color.Purple, New Point(10, 10))
            End If
        Next

        Return ds
    End Function

    Protected Sub adRotator_AdCreated(sender As Object, e As AdCreatedEventArgs) Handles adRotator.AdCreated
        ' This fires once per ad shown but restyles the whole rotator, setting bold text and the
        ' banner CSS class.
        adRotator.ControlStyle.Font.Bold = True
        adRotator.CssClass = "AddRotatorBanner"
    End Sub

    ''' <summary>
    ''' Setting the class at Init applies it before any AdCreated event runs.
    ''' </summary>
    Protected Sub adRotator_Init(sender As Object, e As EventArgs) Handles adRotator.Init
        adRotator.CssClass = "AddRotatorBanner"
    End Sub

    Private Sub TextOnImage(ByVal OldImage As String, ByVal NewImage As String, ByVal Text As String, ByVal Format As System.Drawing.Imaging.ImageFormat, ByVal Font As System.Drawing.Font, ByVal Color As System.Drawing.Color, ByVal Position As System.Drawing.Point)
        Dim Canvas As System.Drawing.Graphics
        Dim Image As System.Drawing.Image
        Dim Banner As System.Drawing.Bitmap
        Dim TextBrush As System.Drawing.SolidBrush
        ' MapPath turns the app-relative ~ path into a disk path; FromFile keeps that file open
        ' until Image is disposed.
        Image = System.Drawing.Image.FromFile(Server.MapPath(OldImage))
        TextBrush = New SolidBrush(Color)
        ' Drawing happens on this new bitmap copy, so the loaded template image itself is never
        ' changed.
        Banner = New System.Drawing.Bitmap(Image, Image.Size)
        Canvas = System.Drawing.Graphics.FromImage(Banner)
        Canvas.DrawString(Text, Font, TextBrush, Position)
        Banner.Save(Server.MapPath(NewImage), Format)
        Canvas.Dispose()
        Banner.Dispose()
        Image.Dispose()
        TextBrush.Dispose()
        ' The Font argument is disposed here, so each caller must pass a Font it no longer needs,
        ' as the callers above do with New Font.
        Font.Dispose()
    End Sub

End Class
