Imports Xunit

Public Class RSSReaderTests

    ''' <summary>
    ''' Writes a minimal RSS 2.0 document to a new temp file and returns its path: a channel with a
    ''' fixed title, link and description, wrapped around whatever item markup the caller passes.
    ''' </summary>
    Private Shared Function WriteFeed(ByVal items As String) As String
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "<rss version=""2.0""><channel><title>Cricket news</title><link>http://example.org/</link>" &
            "<description>Match reports</description>" & items & "</channel></rss>")
        Return file
    End Function

    <Fact>
    Public Sub ReadsChannelAndItems()
        Dim feed As New CricketForum.RSSReader(WriteFeed(
            "<item><title>Day 1</title><link>http://example.org/1</link><description>Rain</description></item>" &
            "<item><title>Day 2</title><link>http://example.org/2</link><description>Sun</description></item>"))
        Assert.Equal("Cricket news", feed.title)
        Assert.Equal("http://example.org/", feed.link)
        Assert.Equal("Match reports", feed.description)
        Assert.Equal(2, feed.items.Count)
        ' Index 1 checks that items keep document order, since the second item element is the one
        ' titled Day 2.
        Assert.Equal("Day 2", feed.items(1).title)
        Assert.Equal("http://example.org/2", feed.items(1).link)
        Assert.Equal("Sun", feed.items(1).description)
    End Sub

    <Fact>
    Public Sub ItemLackingAChildThrows()
        Dim file As String = WriteFeed("<item><title>Day 1</title><description>Rain</description></item>")
        ' The only item has no link element, and the test pins that the reader's constructor fails
        ' on it with NullReferenceException.
        Assert.Throws(Of NullReferenceException)(Function() New CricketForum.RSSReader(file))
    End Sub

End Class
