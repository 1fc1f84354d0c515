Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' xUnit builds one SiteFixture for all tests in this class and disposes it after the last, so they
''' share one running site and database.
''' </summary>
Public Class SiteTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal fixture As SiteFixture)
        site = fixture
    End Sub

    ''' <summary>
    ''' Paths of Adr1.jpg to Adr4.jpg; each is later compared with the file named with an i before
    ''' .jpg.
    ''' </summary>
    Private Function AdImages() As String()
        Return {1, 2, 3, 4}.Select(Function(i) IO.Path.Combine(site.Root, "src/Pictures/General/Adr" & i & ".jpg")).ToArray()
    End Function

    <Fact>
    Public Sub AdNamesTopUserAndImagesAreRewritten()
        ' The first user has the most postings (12) and the second the most comments (25), while
        ' answered and liked tie at 1.
        site.SetUsers({"alice", 12, 1, 1, 1}, {"bob", 3, 25, 1, 1})
        For Each image As String In AdImages()
            ' Deleting the images first means any found afterwards were written during this page
            ' request.
            IO.File.Delete(image)
        Next
        ' Captures the alt text of the master page's rotator image, whichever of Adr1 to Adr4 it
        ' picked.
        Dim alt As String = Regex.Match(site.Download("/Success.aspx"), "id=""ctl00_adRotator""[^>]*><img src=""/Pictures/General/Adr\d.jpg"" alt=""([^""]*)""").Groups(1).Value
        ' One allowed text per statistic; for the tied answered and liked counts the expected text
        ' names the first user.
        Assert.Contains(alt, {"Blog User : alice has posted  maximum number of Posting : 12 and got Gift Vochures from Cricket Forum. ",
                              "Blog User : bob has posted  maximum number of Comments : 25 and got Gift Vochures from Cricket Forum. ",
                              "Blog User : alice has answered  maximum number of Questions : 1 and got Gift Vochures from Cricket Forum. ",
                              "Blog User : alice comments are liked by maximum number : 1 and got Gift Vochures from Cricket Forum. "})
        For Each image As String In AdImages()
            ' Each image must not be byte-identical to its i-named counterpart, so all four were
            ' rewritten.
            Assert.NotEqual(IO.File.ReadAllBytes(image.Replace(".jpg", "i.jpg")), IO.File.ReadAllBytes(image))
        Next
        ' Adr1.jpg shows its own row's text, so it stays the same when another row's text changes
        ' the order in which the database returns the rows.
        Dim first As Byte() = IO.File.ReadAllBytes(AdImages()(0))
        ' Raising only the second user's liked count from 1 to 9 changes the liked row's text.
        site.SetUsers({"alice", 12, 1, 1, 1}, {"bob", 3, 25, 1, 9})
        site.Download("/Success.aspx")
        Assert.Equal(first, IO.File.ReadAllBytes(AdImages()(0)))
    End Sub

    <Fact>
    Public Sub NoRowsRewritesNoImage()
        ' No arguments empties userprofile; the page must still render the rotator yet create none
        ' of the four images.
        site.SetUsers()
        For Each image As String In AdImages()
            IO.File.Delete(image)
        Next
        Assert.Contains("id=""ctl00_adRotator""", site.Download("/Success.aspx"))
        Assert.False(AdImages().Any(Function(image) IO.File.Exists(image)))
    End Sub

    <Fact>
    Public Sub TimerTickRefreshesTheAdPanel()
        site.SetUsers({"carol", 7, 7, 7, 7})
        ' The delta is pipe-separated, and its updatePanel segment for ctl00_up1 must hold a
        ' rotator whose alt text names the single user.
        Dim delta As String = site.Tick("/Success.aspx", "ctl00$up1", "ctl00$Timer1")
        Assert.Matches("updatePanel\|ctl00_up1\|[^|]*id=""ctl00_adRotator""[^>]*><img [^>]*alt=""Blog User : carol ", delta)
    End Sub

    <Fact>
    Public Sub MenuAndBreadcrumbListTheSiteMap()
        Dim page As String = site.Download("/Success.aspx")
        ' Singleline lets the lazy .*? cross lines, stopping at the first SkipLink after the
        ' menu's id so only menu markup is searched.
        Dim menu As String = Regex.Match(page, "id=""ctl00_NavigationMenu"".*?SkipLink", RegexOptions.Singleline).Value
        Assert.Contains("href=""/Thumbnail.aspx""", menu)
        Assert.Contains("href=""/Success.aspx""", menu)
        ' The breadcrumb must show the root title, the &gt; separator, and Success in a closing
        ' span.
        Assert.Matches("id=""ctl00_SiteMapPath1"".*Cricket Forum.*&gt;.*Success</span>", page)
    End Sub

    <Fact>
    Public Sub SuccessShowsMessageAndBothAds()
        site.SetUsers({"dave", 4, 4, 4, 4})
        Dim page As String = site.Download("/Success.aspx")
        Assert.Contains("Your request was completed successfully.", page)
        ' The content page's rotator uses alt text ending in "of the Cricket Forum", unlike the
        ' master rotator's per-user text.
        Assert.Matches("id=""ctl00_MainContent_adRotatorHome""[^>]*><img src=""/Pictures/General/Adr\d.jpg"" alt=""[^""]+ of the Cricket Forum""", page)
        Assert.Matches("id=""ctl00_adRotator""[^>]*><img [^>]*alt=""Blog User : dave ", page)
    End Sub

    <Fact>
    Public Sub SuccessTimerTickRefreshesItsAdPanel()
        ' Sets no users and checks only the image source inside the upHome segment of the delta.
        Dim delta As String = site.Tick("/Success.aspx", "ctl00$MainContent$upHome", "ctl00$MainContent$timerHome")
        Assert.Matches("updatePanel\|ctl00_MainContent_upHome\|[^|]*id=""ctl00_MainContent_adRotatorHome""[^>]*><img src=""/Pictures/General/Adr\d.jpg""", delta)
    End Sub

    <Fact>
    Public Sub ThumbnailShowsTitledGridOfLinkedThumbnails()
        ' orphan.jpg is a thumbnail with no full-size file, so it must not appear among the linked
        ' thumbnails.
        Dim orphan As String = IO.Path.Combine(site.Root, "src/Pictures/Thumbnails/orphan.jpg")
        IO.File.Copy(IO.Path.Combine(site.Root, "src/Pictures/Thumbnails/bat.jpg"), orphan, True)
        Try
            Dim page As String = site.Download("/Thumbnail.aspx")
            Assert.Contains(">Cricket Forum gallery</span>", page)
            Assert.Contains(">Click a picture to see it full size.</span>", page)
            Dim rows As String() = Regex.Matches(page, "<tr>\s*(<td><a .*?</td>)\s*</tr>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
            ' Four linked cells give a full row of 3 and a last row of 1.
            Assert.Equal({3, 1}, rows.Select(Function(row) Regex.Matches(row, "<td>").Count))
            Dim links As MatchCollection = Regex.Matches(page, "<a href=""Pictures/FullSize/(\w+).jpg""><img src=""Pictures/Thumbnails/(\w+).jpg""")
            Assert.Equal({"ball", "bat", "pitch", "stumps"}, links.Cast(Of Match)().Select(Function(m) m.Groups(1).Value).OrderBy(Function(n) n))
            ' Each thumbnail must link to the full-size picture of the same name.
            Assert.All(links.Cast(Of Match)(), Sub(m) Assert.Equal(m.Groups(1).Value, m.Groups(2).Value))
        Finally
            ' Removed in Finally so a failing assertion does not leave the extra thumbnail behind.
            IO.File.Delete(orphan)
        End Try
        Dim fullSize As String = IO.Path.Combine(site.Root, "src/Pictures/FullSize")
        ' With the FullSize folder renamed away no thumbnail has a match, so the page keeps its
        ' title but lists none; Finally moves the folder back.
        IO.Directory.Move(fullSize, fullSize & ".hidden")
        Try
            Dim page As String = site.Download("/Thumbnail.aspx")
            Assert.Contains(">Cricket Forum gallery</span>", page)
            Assert.DoesNotContain("Pictures/Thumbnails/", page)
        Finally
            IO.Directory.Move(fullSize & ".hidden", fullSize)
        End Try
    End Sub

End Class
