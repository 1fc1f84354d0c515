' Loads an RSS document from a URL or path and copies the channel's title, link and description,
' plus the same three values from every item element, into public fields and a list of RSSItem
' values. All parsing happens in the constructor, so a reader is filled as soon as it exists.
Imports System.Xml

Public Structure RSSItem
    Public Property title() As String
        Get
            Return m_title
        End Get
        Set(ByVal value As String)
            m_title = value
        End Set
    End Property
    Private m_title As String
    Public Property link() As String
        Get
            Return m_link
        End Get
        Set(ByVal value As String)
            m_link = value
        End Set
    End Property
    Private m_link As String
    Public Property description() As String
        Get
            Return m_description
        End Get
        Set(ByVal value As String)
            m_description = value
        End Set
    End Property
    Private m_description As String
End Structure

Public Class RSSReader
    Public title As String
    Public link As String
    Public description As String
    Public items As New List(Of RSSItem)

    Public Sub New(ByVal url As String)
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(url)
        ' Each indexer returns the first child element with that name or Nothing, so a feed
        ' missing rss, channel or any element read below fails with a NullReferenceException.
        Dim channel As XmlElement = doc("rss")("channel")
        Dim item_elements As XmlNodeList = channel.GetElementsByTagName("item")
        Me.title = channel("title").InnerText
        Me.link = channel("link").InnerText
        Me.description = channel("description").InnerText
        For Each item_element As XmlNode In item_elements
            ' RSSItem is a structure, so the list stores a copy; fields set after Add would not
            ' reach it.
            Dim item As New RSSItem
            item.title = item_element("title").InnerText
            item.description = item_element("description").InnerText
            item.link = item_element("link").InnerText
            Me.items.Add(item)
        Next
    End Sub

End Class
