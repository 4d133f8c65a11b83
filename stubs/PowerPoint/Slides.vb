' Part of the plain stand-in for PowerPoint (see Application.vb): slides, masters, notes pages
' and their shapes, read from p:spTree. p:sp is a text shape (placeholder, text box or autoshape;
' a:t text, paragraphs joined with vbCr), p:graphicFrame with a:tbl a table, p:grpSp a group,
' a chart frame a chart, p:pic a picture, anything else a plain shape without text. Backgrounds
' give only p:bg's solid srgbClr colour (a slide without one takes its slide master's, a master
' without one is white). Left out: slide layouts, theme and scheme colours, other fills, text
' formatting, diagrams (HasDiagram is False), embedded objects, mc:AlternateContent.
Imports System.Xml

Namespace PowerPoint

' A 1-based collection, as PowerPoint's are: Count, Item(index) and For Each.
Public Class ItemList(Of T)
    Implements IEnumerable

    Friend ReadOnly Items As New List(Of T)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As T
        Get
            Return Items(Index - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function

End Class

' A slide master, notes master, handout master or notes page: its shapes and its background.
' A part the package does not have gives no shapes and a white background.
Public Class Master

    Public ReadOnly Property Shapes As ItemList(Of Shape)
    Public ReadOnly Property Background As ShapeRange

    ' A sheet without a background colour of its own takes parent's, or white without a parent.
    Friend Sub New(ByVal doc As XmlDocument, ByVal parent As Master)
        Dim rgb As Integer = &HFFFFFF
        If parent IsNot Nothing Then rgb = parent.Background.Fill.ForeColor.RGB
        If doc IsNot Nothing Then
            Shapes = Shape.ReadShapes(doc.SelectSingleNode("/*/p:cSld/p:spTree", Ns))
            Dim clr As XmlElement = doc.SelectSingleNode("/*/p:cSld/p:bg/p:bgPr/a:solidFill/a:srgbClr", Ns)
            If clr IsNot Nothing Then
                ' "RRGGBB" becomes PowerPoint's R + G * 256 + B * 65536.
                Dim v As Integer = Convert.ToInt32(clr.GetAttribute("val"), 16)
                rgb = (v >> 16) Or (v And &HFF00) Or ((v And &HFF) << 16)
            End If
        Else
            Shapes = New ItemList(Of Shape)
        End If
        Background = New ShapeRange(rgb)
    End Sub

End Class

Public Class Slide
    Inherits Master

    Private ReadOnly mIndex As Integer

    Public ReadOnly Property NotesPage As Master

    Friend Sub New(ByVal index As Integer, ByVal doc As XmlDocument, ByVal notes As XmlDocument, ByVal slideMaster As Master)
        MyBase.New(doc, slideMaster)
        mIndex = index
        NotesPage = New Master(notes, Nothing)
    End Sub

    ' There is no window to show the slide in, so selecting it is only reported.
    Public Sub [Select]()
        Console.WriteLine("PowerPoint stand-in: slide " & mIndex & " selected")
    End Sub

End Class

' A background; only its solid fill colour is kept.
Public Class ShapeRange
    Public ReadOnly Property Fill As FillFormat
    Friend Sub New(ByVal rgb As Integer)
        Fill = New FillFormat With {.ForeColor = New ColorFormat With {.RGB = rgb}}
    End Sub
End Class

Public Class FillFormat
    Public Property ForeColor As ColorFormat
End Class

Public Class ColorFormat
    Public Property RGB As Integer
End Class

Public Class Shape

    ' Nothing when the shape has no text frame.
    Private ReadOnly mText As String
    Private ReadOnly mTable As Table
    Private ReadOnly mGroupItems As ItemList(Of Shape)

    Public ReadOnly Property Name As String = ""

    ' PowerPoint's MsoShapeType: 1 autoshape, 3 chart, 6 group, 13 picture, 14 placeholder,
    ' 17 text box, 19 table.
    Public ReadOnly Property Type As Integer = 1

    Public ReadOnly Property HasDiagram As Boolean = False

    ' The shape of a table cell: text only.
    Friend Sub New(ByVal text As String)
        mText = text
    End Sub

    Friend Sub New(ByVal el As XmlElement)
        Dim cNvPr As XmlElement = el.SelectSingleNode("*/p:cNvPr", Ns)
        If cNvPr IsNot Nothing Then Name = cNvPr.GetAttribute("name")
        Dim isPlaceholder As Boolean = el.SelectSingleNode("*/p:nvPr/p:ph", Ns) IsNot Nothing

        Select Case el.LocalName
            Case "sp"
                mText = BodyText(el.SelectSingleNode("p:txBody", Ns))
                If isPlaceholder Then
                    Type = 14
                ElseIf el.SelectSingleNode("p:nvSpPr/p:cNvSpPr[@txBox='1' or @txBox='true']", Ns) IsNot Nothing Then
                    Type = 17
                End If
            Case "grpSp"
                Type = 6
                mGroupItems = ReadShapes(el)
            Case "graphicFrame"
                Dim tbl As XmlNode = el.SelectSingleNode("a:graphic/a:graphicData/a:tbl", Ns)
                If tbl IsNot Nothing Then
                    Type = 19
                    mTable = New Table(tbl)
                ElseIf el.SelectSingleNode("a:graphic/a:graphicData[substring(@uri, string-length(@uri) - 5) = '/chart']", Ns) IsNot Nothing Then
                    Type = 3
                End If
            Case "pic"
                Type = If(isPlaceholder, 14, 13)
        End Select
    End Sub

    ' The shapes directly inside a p:spTree or p:grpSp, in drawing order.
    Friend Shared Function ReadShapes(ByVal tree As XmlNode) As ItemList(Of Shape)
        Dim list As New ItemList(Of Shape)
        If tree IsNot Nothing Then
            For Each el As XmlElement In tree.SelectNodes("p:sp | p:grpSp | p:graphicFrame | p:pic | p:cxnSp", Ns)
                list.Items.Add(New Shape(el))
            Next
        End If
        Return list
    End Function

    ' The text of a p:txBody or a:txBody: a:t runs, a:br as PowerPoint's line break (Chr(11)),
    ' paragraphs joined with vbCr. No body gives "".
    Friend Shared Function BodyText(ByVal body As XmlNode) As String
        Dim paras As New List(Of String)
        If body IsNot Nothing Then
            For Each para As XmlNode In body.SelectNodes("a:p", Ns)
                Dim s As String = ""
                For Each n As XmlNode In para.SelectNodes(".//a:t | .//a:br", Ns)
                    s &= If(n.LocalName = "br", Chr(11), n.InnerText)
                Next
                paras.Add(s)
            Next
        End If
        Return String.Join(vbCr, paras)
    End Function

    Public ReadOnly Property HasTextFrame As Boolean
        Get
            Return mText IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property TextFrame As TextFrame
        Get
            If mText Is Nothing Then Throw New InvalidOperationException("This shape has no text frame.")
            Return New TextFrame(mText)
        End Get
    End Property

    Public ReadOnly Property Table As Table
        Get
            If mTable Is Nothing Then Throw New InvalidOperationException("This shape is not a table.")
            Return mTable
        End Get
    End Property

    Public ReadOnly Property GroupItems As ItemList(Of Shape)
        Get
            If mGroupItems Is Nothing Then Throw New InvalidOperationException("This shape is not a group.")
            Return mGroupItems
        End Get
    End Property

End Class

Public Class TextFrame

    Public ReadOnly Property TextRange As TextRange

    Friend Sub New(ByVal text As String)
        TextRange = New TextRange(text)
    End Sub

    Public ReadOnly Property HasText As Boolean
        Get
            Return TextRange.Text <> ""
        End Get
    End Property

End Class

Public Class TextRange

    Public ReadOnly Property Text As String

    Friend Sub New(ByVal text As String)
        Me.Text = text
    End Sub

    ' The first place where FindWhat occurs, case ignored, as a range of its own; Nothing when
    ' it does not occur.
    Public Function Find(ByVal FindWhat As String) As TextRange
        Dim i As Integer = Text.IndexOf(FindWhat, StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Return Nothing
        Return New TextRange(Text.Substring(i, FindWhat.Length))
    End Function

End Class

' A table: rows of cells, each cell with a text shape.
Public Class Table

    Public ReadOnly Property Rows As New ItemList(Of Row)

    Friend Sub New(ByVal tbl As XmlNode)
        For Each tr As XmlNode In tbl.SelectNodes("a:tr", Ns)
            Dim r As New Row
            For Each tc As XmlNode In tr.SelectNodes("a:tc", Ns)
                r.Cells.Items.Add(New Cell With {.Shape = New Shape(Shape.BodyText(tc.SelectSingleNode("a:txBody", Ns)))})
            Next
            Rows.Items.Add(r)
        Next
    End Sub

End Class

Public Class Row
    Public ReadOnly Property Cells As New ItemList(Of Cell)
End Class

Public Class Cell
    Public Property Shape As Shape
End Class

End Namespace
