' STAND-IN for the Microsoft HTML Object Library interop (mshtml), which no package registry
' serves. Only the members 001 calls exist. HTMLDocument parses the markup given to write() into
' an element tree; the elements read and change it (innerText, innerHTML, title, tagName, all,
' tags). A document made this way has no user selection, so its selection gives an empty range.
Imports System.Collections
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.mshtml

    Public Interface IHTMLElement
        Property title() As String
        Property innerText() As String
        Property innerHTML() As String
        ReadOnly Property tagName() As String
        ReadOnly Property all() As Object
    End Interface

    Public Interface IHTMLElementCollection
        Inherits IEnumerable
        ReadOnly Property length() As Integer
        Function tags(ByVal tagName As Object) As Object
    End Interface

    Public Interface IHTMLTxtRange
        Property text() As String
    End Interface

    Public Interface IHTMLSelectionObject
        Function createRange() As Object
    End Interface

    Public Interface IHTMLDocument2
        Sub write(ParamArray psarray As Object())
        Sub close()
        ReadOnly Property body() As IHTMLElement
    End Interface

    Public Interface DispHTMLDocument
        ReadOnly Property body() As IHTMLElement
        ReadOnly Property selection() As IHTMLSelectionObject
    End Interface

    Public Class HTMLDocument
        Implements IHTMLDocument2, DispHTMLDocument

        Private ReadOnly _source As New StringBuilder()
        Private _body As HtmlElement

        Public Sub write(ParamArray psarray As Object()) Implements IHTMLDocument2.write
            For Each part As Object In psarray
                _source.Append(Convert.ToString(part))
            Next
            _body = Nothing
        End Sub

        Public Sub close() Implements IHTMLDocument2.close
            Dim root As New HtmlElement("BODY")
            root.Parse(_source.ToString())
            _body = If(root.FindFirst("BODY"), root)
        End Sub

        Public ReadOnly Property body() As IHTMLElement Implements IHTMLDocument2.body, DispHTMLDocument.body
            Get
                If _body Is Nothing Then close()
                Return _body
            End Get
        End Property

        Public ReadOnly Property selection() As IHTMLSelectionObject Implements DispHTMLDocument.selection
            Get
                Return New EmptySelection()
            End Get
        End Property

        Private NotInheritable Class EmptySelection
            Implements IHTMLSelectionObject, IHTMLTxtRange
            Private _text As String
            Public Function createRange() As Object Implements IHTMLSelectionObject.createRange
                Return Me
            End Function
            Public Property text() As String Implements IHTMLTxtRange.text
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>An element of the parsed tree; its children are elements or text (String).</summary>
    Friend NotInheritable Class HtmlElement
        Implements IHTMLElement

        Private Shared ReadOnly VoidTags As String() = {"AREA", "BASE", "BR", "COL", "EMBED", "HR", "IMG", "INPUT", "LINK", "META", "PARAM", "SOURCE", "TRACK", "WBR"}
        Private Shared ReadOnly TokenPattern As New Regex("<!--.*?-->|<![^>]*>|</\s*([A-Za-z][A-Za-z0-9]*)\s*>|<([A-Za-z][A-Za-z0-9]*)((?:\s+[^\s=/>]+(?:\s*=\s*(?:""[^""]*""|'[^']*'|[^\s>]+))?)*)\s*(/?)>", RegexOptions.Singleline)
        Private Shared ReadOnly AttributePattern As New Regex("([^\s=/>]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")

        Private ReadOnly _tag As String
        Private ReadOnly _attributes As New List(Of KeyValuePair(Of String, String))
        Friend ReadOnly Children As New List(Of Object)

        Friend Sub New(ByVal tag As String)
            _tag = tag.ToUpperInvariant()
        End Sub

        ''' <summary>Replaces the children with the nodes parsed from markup.</summary>
        Friend Sub Parse(ByVal markup As String)
            Children.Clear()
            Dim open As New List(Of HtmlElement) From {Me}
            Dim position As Integer = 0
            For Each token As Match In TokenPattern.Matches(markup)
                If token.Index > position Then open(open.Count - 1).Children.Add(WebUtility.HtmlDecode(markup.Substring(position, token.Index - position)))
                position = token.Index + token.Length
                If token.Groups(1).Success Then
                    Dim closing As String = token.Groups(1).Value.ToUpperInvariant()
                    For i As Integer = open.Count - 1 To 1 Step -1
                        If open(i)._tag = closing Then
                            open.RemoveRange(i, open.Count - i)
                            Exit For
                        End If
                    Next
                ElseIf token.Groups(2).Success Then
                    Dim element As New HtmlElement(token.Groups(2).Value)
                    For Each attribute As Match In AttributePattern.Matches(token.Groups(3).Value)
                        Dim value As String = attribute.Groups(2).Value & attribute.Groups(3).Value & attribute.Groups(4).Value
                        element._attributes.Add(New KeyValuePair(Of String, String)(attribute.Groups(1).Value, WebUtility.HtmlDecode(value)))
                    Next
                    open(open.Count - 1).Children.Add(element)
                    If token.Groups(4).Value = String.Empty AndAlso Array.IndexOf(VoidTags, element._tag) < 0 Then open.Add(element)
                End If
            Next
            If position < markup.Length Then open(open.Count - 1).Children.Add(WebUtility.HtmlDecode(markup.Substring(position)))
        End Sub

        Friend Function FindFirst(ByVal tag As String) As HtmlElement
            For Each element As HtmlElement In Descendants()
                If element._tag = tag Then Return element
            Next
            Return Nothing
        End Function

        Friend Iterator Function Descendants() As IEnumerable(Of HtmlElement)
            For Each child As Object In Children
                Dim element As HtmlElement = TryCast(child, HtmlElement)
                If element IsNot Nothing Then
                    Yield element
                    For Each inner As HtmlElement In element.Descendants()
                        Yield inner
                    Next
                End If
            Next
        End Function

        Public ReadOnly Property tagName() As String Implements IHTMLElement.tagName
            Get
                Return _tag
            End Get
        End Property

        Public Property title() As String Implements IHTMLElement.title
            Get
                For Each attribute As KeyValuePair(Of String, String) In _attributes
                    If String.Equals(attribute.Key, "title", StringComparison.OrdinalIgnoreCase) Then Return attribute.Value
                Next
                Return String.Empty
            End Get
            Set(ByVal value As String)
                _attributes.RemoveAll(Function(a) String.Equals(a.Key, "title", StringComparison.OrdinalIgnoreCase))
                _attributes.Add(New KeyValuePair(Of String, String)("title", value))
            End Set
        End Property

        Public Property innerText() As String Implements IHTMLElement.innerText
            Get
                Dim text As New StringBuilder()
                For Each child As Object In Children
                    Dim element As HtmlElement = TryCast(child, HtmlElement)
                    If element Is Nothing Then
                        text.Append(CStr(child))
                    ElseIf element._tag = "BR" Then
                        text.Append(vbCrLf)
                    ElseIf element._tag <> "SCRIPT" AndAlso element._tag <> "STYLE" Then
                        text.Append(element.innerText)
                    End If
                Next
                Return text.ToString()
            End Get
            Set(ByVal value As String)
                Children.Clear()
                Children.Add(value)
            End Set
        End Property

        Public Property innerHTML() As String Implements IHTMLElement.innerHTML
            Get
                Dim markup As New StringBuilder()
                For Each child As Object In Children
                    Dim element As HtmlElement = TryCast(child, HtmlElement)
                    If element Is Nothing Then markup.Append(WebUtility.HtmlEncode(CStr(child))) Else element.WriteOuter(markup)
                Next
                Return markup.ToString()
            End Get
            Set(ByVal value As String)
                Parse(value)
            End Set
        End Property

        Private Sub WriteOuter(ByVal markup As StringBuilder)
            markup.Append("<"c).Append(_tag)
            For Each attribute As KeyValuePair(Of String, String) In _attributes
                markup.Append(" "c).Append(attribute.Key).Append("=""").Append(WebUtility.HtmlEncode(attribute.Value)).Append(""""c)
            Next
            markup.Append(">"c)
            If Array.IndexOf(VoidTags, _tag) >= 0 Then Return
            markup.Append(innerHTML).Append("</").Append(_tag).Append(">"c)
        End Sub

        Public ReadOnly Property all() As Object Implements IHTMLElement.all
            Get
                Return New ElementCollection(Descendants())
            End Get
        End Property
    End Class

    Friend NotInheritable Class ElementCollection
        Implements IHTMLElementCollection

        Private ReadOnly _items As List(Of HtmlElement)

        Friend Sub New(ByVal items As IEnumerable(Of HtmlElement))
            _items = New List(Of HtmlElement)(items)
        End Sub

        Public ReadOnly Property length() As Integer Implements IHTMLElementCollection.length
            Get
                Return _items.Count
            End Get
        End Property

        Public Function tags(ByVal tagName As Object) As Object Implements IHTMLElementCollection.tags
            Dim wanted As String = Convert.ToString(tagName).ToUpperInvariant()
            Return New ElementCollection(_items.FindAll(Function(e) e.tagName = wanted))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

End Namespace
