Imports System.Configuration
Imports System.Xml

Namespace ObneBex
''' <summary>
''' Reads the product's announcement feed (RSS 2.0) from the address in the program's settings.
''' items(0) is the channel and items(1) onward its entries, newest first, so items(1).title is the
''' newest version announced. items_announcement(0 to 19) are the same entries from index 0.
''' Whatever cannot be read leaves its titles "".
''' </summary>
Public Class clsAnnouncementXML

    Public Class AnnouncementItem
        Public title As String = ""
        Public description As String = ""
    End Class

    Public items(20) As AnnouncementItem
    Public items_announcement(19) As AnnouncementItem

    Public Sub New(ByVal isLimitedEdition As Boolean)
        ClearItems()

        ' The limited edition has a feed of its own.
        Dim url As String = ConfigurationManager.AppSettings(If(isLimitedEdition, "AnnouncementFeedLimited", "AnnouncementFeed"))
        Try
            Dim doc As New XmlDocument
            doc.Load(url)
            items(0).title = doc.SelectSingleNode("/rss/channel/title").InnerText
            Dim nodes As XmlNodeList = doc.SelectNodes("/rss/channel/item")
            For i As Integer = 0 To Math.Min(nodes.Count, 20) - 1
                items(i + 1) = ReadItem(nodes(i))
                items_announcement(i) = items(i + 1)
            Next
        Catch ex As Exception
            Console.WriteLine("announcement: " + ex.Message)
            ClearItems()
        End Try
    End Sub

    Private Sub ClearItems()
        For i As Integer = 0 To 20
            items(i) = New AnnouncementItem
            If i > 0 Then items_announcement(i - 1) = items(i)
        Next
    End Sub

    Private Shared Function ReadItem(ByVal node As XmlNode) As AnnouncementItem
        Dim item As New AnnouncementItem
        item.title = node.SelectSingleNode("title").InnerText
        Dim description As XmlNode = node.SelectSingleNode("description")
        If description IsNot Nothing Then item.description = description.InnerText
        Return item
    End Function

End Class
End Namespace
