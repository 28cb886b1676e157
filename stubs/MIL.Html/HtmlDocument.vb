' Stand-in for the MIL.Html parser (not served by any registry): the members SaferTool calls, over
' the tree that HtmlAgilityPack parses.

''' <summary>
''' A parsed page; Nodes holds its top-level nodes.
''' </summary>
Public Class HtmlDocument

    Public ReadOnly Property Nodes As New HtmlNodeCollection

    ''' <summary>
    ''' With wantSpaces False, text nodes that hold only white space are left out.
    ''' </summary>
    Public Shared Function Create(html As String, wantSpaces As Boolean) As HtmlDocument
        Dim parsed As New HtmlAgilityPack.HtmlDocument()
        parsed.LoadHtml(html)
        Dim doc As New HtmlDocument()
        doc.Nodes.AddFrom(parsed.DocumentNode.ChildNodes, wantSpaces)
        Return doc
    End Function

End Class

Public Class HtmlNodeCollection
    Inherits List(Of HtmlNode)

    Friend Sub AddFrom(source As HtmlAgilityPack.HtmlNodeCollection, wantSpaces As Boolean)
        For Each n As HtmlAgilityPack.HtmlNode In source
            Select Case n.NodeType
                Case HtmlAgilityPack.HtmlNodeType.Element
                    Dim element As New HtmlElement(n, Me)
                    element.Nodes.AddFrom(n.ChildNodes, wantSpaces)
                    Add(element)
                Case HtmlAgilityPack.HtmlNodeType.Text
                    If wantSpaces OrElse n.InnerText.Trim() <> "" Then Add(New HtmlText(n, Me))
            End Select
        Next
    End Sub

End Class

Public MustInherit Class HtmlNode

    Private ReadOnly _Source As HtmlAgilityPack.HtmlNode
    Private ReadOnly _Siblings As HtmlNodeCollection

    Friend Sub New(source As HtmlAgilityPack.HtmlNode, siblings As HtmlNodeCollection)
        _Source = source
        _Siblings = siblings
    End Sub

    ''' <summary>
    ''' The node's HTML text.
    ''' </summary>
    Public Function HTML() As String
        Return _Source.OuterHtml
    End Function

    Public Overridable ReadOnly Property FirstChild As HtmlNode
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The next sibling, or Nothing after the last.
    ''' </summary>
    Public ReadOnly Property [Next] As HtmlNode
        Get
            Dim i As Integer = _Siblings.IndexOf(Me) + 1
            Return If(i < _Siblings.Count, _Siblings(i), Nothing)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return HTML()
    End Function

End Class

Public Class HtmlElement
    Inherits HtmlNode

    Friend Sub New(source As HtmlAgilityPack.HtmlNode, siblings As HtmlNodeCollection)
        MyBase.New(source, siblings)
        Name = source.Name
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property Nodes As New HtmlNodeCollection

    Public Overrides ReadOnly Property FirstChild As HtmlNode
        Get
            Return If(Nodes.Count > 0, Nodes(0), Nothing)
        End Get
    End Property

End Class

Public Class HtmlText
    Inherits HtmlNode

    Friend Sub New(source As HtmlAgilityPack.HtmlNode, siblings As HtmlNodeCollection)
        MyBase.New(source, siblings)
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return HTML()
        End Get
    End Property

End Class
