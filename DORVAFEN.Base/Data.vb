' Holds the string-level data model and parsers for packed field records. cPackedDataEntry stores
' one named value, plus a case-insensitive attribute dictionary that also carries change-tracking
' markers and CDATA. It renders that value as XML, length-prefixed data or CSV, depending on a
' format flag set. cParseLines splits a buffer into CR-delimited lines with page-break flags, and
' can split one line into cPackedDataEntry fields with a small state machine. cParseParams turns
' "name=value;name='value'" text into an ordered list. Utility holds a regex e-mail check.
Imports System.Text
Imports System.Xml

''' <summary>
''' One attribute of an entry: the name keeps its original casing for output, while the owning
''' entry's dictionary is keyed by the lower-cased name.
''' </summary>
Public Class cPackedDataAttribute
    Public AttrName As String
    Public AttrValue As String
    ''' <summary>
    ''' The value comes before the name, the reverse of how Entry prints them, so callers must pass
    ''' (value, name).
    ''' </summary>
    Sub New(ByVal AttrValue As String, ByVal AttrName As String)
        Me.AttrValue = AttrValue
        Me.AttrName = AttrName
    End Sub
    ReadOnly Property Entry As String
        Get
            ' Renders name="value" with the value passed through cHtmlEncoder.EncodeValue; Chr(34)
            ' supplies the double quotes around it.
            Return String.Format("{0}={1}{2}{1}", AttrName, Chr(34), cHtmlEncoder.EncodeValue(AttrValue))
        End Get
    End Property
End Class
Public Class cPackedDataEntry
        ' Represents either a normal field (FldNames combined with Value) or an
        ' Attribute (FldName is the attribute name, value the attriute value).
        ' A normal fld can have multiple attributes. The attribute-list is stored
        ' in a dictionary 
    Private _Value As String
    Private _FldName As String
    Private _Flags As PackedDataEntryFlagsENUM
    ''' <summary>
    ''' Created lazily and Nothing until the first attribute is set. Keys are lower-cased, and the
    ''' same dictionary also holds the reserved keys "orivalue", "added", "deleted" and "cdata".
    ''' Those therefore appear in XML output like any other attribute.
    ''' </summary>
    Private _Attrlist As Dictionary(Of String, cPackedDataAttribute) = Nothing
    Private _TrackChanges As Boolean = False
    Private _DupCnt As Integer = 0
    Private _rootIndex As Integer
    Private _index As Integer
    ''' <summary>
    ''' When set, the entry wraps this element: Value returns its OuterXml, the XML form of Entry
    ''' uses its InnerXml, and Value cannot be assigned.
    ''' </summary>
    Private _XMLElement As System.Xml.XmlElement = Nothing
    Sub New()
        _Value = String.Empty
        _FldName = String.Empty
    End Sub
    ''' <summary>
    ''' _Value is assigned directly first, so the isNew pass through the Value setter sees an
    ''' unchanged value and adds no "orivalue" marker. It only adds "added" when TrackChanges is
    ''' True.
    ''' </summary>
    Sub New(ByVal value As String, ByVal FldName As String, _
            Optional ByVal Flags As PackedDataEntryFlagsENUM = 0, _
            Optional ByVal isNew As Boolean = False, _
            Optional ByVal TrackChanges As Boolean = False)
        _Flags = Flags
        _Value = value
        Me.FldName = FldName
        _TrackChanges = TrackChanges
        If isNew Then
            Me.Value(isNew) = value
        End If
    End Sub
    ''' <summary>
    ''' The element name becomes the field name and _Value stays empty, because the content is read
    ''' from the element itself.
    ''' </summary>
    Sub New(ByVal Ele As System.Xml.XmlElement)
        _FldName = Ele.Name
        _Value = ""
        _XMLElement = Ele
    End Sub

    ''' <summary>
    ''' Drops only the three change-tracking markers; "cdata" and ordinary attributes are kept, so
    ''' FieldState reads Unchanged afterwards.
    ''' </summary>
    Public Sub AcceptChanges()
        If _Attrlist Is Nothing Then Exit Sub
        If _Attrlist.ContainsKey("orivalue") Then _Attrlist.Remove("orivalue")
        If _Attrlist.ContainsKey("added") Then _Attrlist.Remove("added")
        If _Attrlist.ContainsKey("deleted") Then _Attrlist.Remove("deleted")
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order, so an entry carrying both "added" and "orivalue" reports
    ''' Added. With tracking off, every entry reports Unchanged whatever markers it holds.
    ''' </summary>
    ReadOnly Property FieldState As FieldStateENUM
        Get
            If Not _TrackChanges Then Return FieldStateENUM.Unchanged
            If _Attrlist Is Nothing Then Return FieldStateENUM.Unchanged
            If _Attrlist.ContainsKey("added") Then Return FieldStateENUM.Added
            If _Attrlist.ContainsKey("orivalue") Then Return FieldStateENUM.Modified
            If _Attrlist.ContainsKey("deleted") Then Return FieldStateENUM.Deleted
            Return FieldStateENUM.Unchanged
        End Get
    End Property

    ''' <summary>
    ''' Behaves like the Attr setter: on an existing key only the value is replaced, so the name
    ''' casing from the first insert is kept.
    ''' </summary>
    Public Sub AddAttribute(AttrName As String, AttrValue As String)
        If _Attrlist Is Nothing Then _Attrlist = New Dictionary(Of String, cPackedDataAttribute)
        If _Attrlist.ContainsKey(AttrName.ToLower) Then
            _Attrlist(AttrName.ToLower).AttrValue = AttrValue
        Else
            _Attrlist.Add(AttrName.ToLower, New cPackedDataAttribute(AttrValue, AttrName))
        End If
    End Sub
    ''' <summary>
    ''' Positional access by copying the keys into an array in the dictionary's enumeration order.
    ''' Indexes at or past Count give Nothing, as does an entry with no attributes.
    ''' </summary>
    Default ReadOnly Property [Attribute](Index As Integer) As cPackedDataAttribute
        Get
            If _Attrlist Is Nothing Then Return Nothing
            If Index >= _Attrlist.Count Then Return Nothing
            Dim aKey(_Attrlist.Count - 1) As String
            _Attrlist.Keys.CopyTo(aKey, 0)
            Return _Attrlist(aKey(Index))
        End Get
    End Property

    ''' <summary>
    ''' Returns the live dictionary, not a copy, and it is Nothing when no attribute has been set.
    ''' </summary>
    ReadOnly Property Attributes As Dictionary(Of String, cPackedDataAttribute)
        Get
            Return _Attrlist
        End Get
    End Property

    Property TrackChanges() As Boolean
        Get
            Return Me._TrackChanges
        End Get
        Set(value As Boolean)
            ' Switching tracking off first clears the markers, so a later switch back on starts
            ' from Unchanged.
            If Not value Then AcceptChanges()
            Me._TrackChanges = value
        End Set
    End Property

    ''' <summary>
    ''' Lookup is case-insensitive through the lower-cased key; a missing attribute reads as
    ''' String.Empty, so an empty value and an absent one look the same.
    ''' </summary>
    Property Attr(Fieldname As String) As String
        Get
            If _Attrlist Is Nothing Then Return String.Empty
            Dim key As String = Fieldname.ToLower
            If _Attrlist.ContainsKey(key) Then
                Return _Attrlist(key).AttrValue
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If _Attrlist Is Nothing Then _Attrlist = New Dictionary(Of String, cPackedDataAttribute)
            Dim key As String = Fieldname.ToLower
            If _Attrlist.ContainsKey(key) Then
                _Attrlist(key).AttrValue = value
            Else
                _Attrlist.Add(key, New cPackedDataAttribute(value, Fieldname))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the casing stored on first insert, e.g. Attr("ID") = "7" followed by AttrName("id")
    ''' gives "ID".
    ''' </summary>
    ReadOnly Property AttrName(Fieldname As String) As String
        Get
            If _Attrlist Is Nothing Then Return String.Empty
            Dim key As String = Fieldname.ToLower
            If _Attrlist.ContainsKey(key) Then
                Return _Attrlist(key).AttrName
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds "Name=Value" strings without encoding, in dictionary order, including any tracking or
    ''' CDATA markers.
    ''' </summary>
    ReadOnly Property AttrList As String()
        Get
            If Not HasAttributes Then Return New String() {}
            Dim retarr(Me.AttributeCount - 1) As String
            Dim n As Integer = 0
            For Each kv As KeyValuePair(Of String, cPackedDataAttribute) In _Attrlist
                retarr(n) = String.Format("{0}={1}", kv.Value.AttrName, kv.Value.AttrValue)
                n += 1
            Next
            Return retarr
        End Get
    End Property

    ReadOnly Property HasCDATA As Boolean
        Get
            If _Attrlist Is Nothing Then Return False
            Return _Attrlist.ContainsKey("cdata")
        End Get
    End Property
    ''' <summary>
    ''' CDATA lives in the attribute dictionary under key "cdata" and name "CDATA", so it is also
    ''' written out as an attribute in XML output.
    ''' </summary>
    Property CDATA As String
        Get
            If Not HasCDATA Then Return String.Empty
            Return _Attrlist("cdata").AttrValue
        End Get
        Set(value As String)
            If _Attrlist Is Nothing Then _Attrlist = New Dictionary(Of String, cPackedDataAttribute)
            ' Replaces the whole attribute object rather than updating its value, so the stored
            ' name is always "CDATA".
            _Attrlist("cdata") = New cPackedDataAttribute(value, "CDATA")
        End Set
    End Property

    Property DupCnt As Integer
        Get
            Return Me._DupCnt
        End Get
        Set(value As Integer)
            Me._DupCnt = value
        End Set
    End Property

    Property Index As Integer
        Get
            Return Me._index
        End Get
        Set(value As Integer)
            Me._index = value
        End Set
    End Property

    Property RootIndex As Integer
        Get
            Return Me._rootIndex
        End Get
        Set(value As Integer)
            Me._rootIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The sequence number is packed inside _Flags: the getter keeps only the IndexMask bits and
    ''' divides by IndexStartBit to move them down to bit zero.
    ''' </summary>
    Property SeqNr As Integer
        Get
            Return (_Flags And PackedDataEntryFlagsENUM.IndexMask) \ PackedDataEntryFlagsENUM.IndexStartBit
        End Get
        Set(value As Integer)
            ' Clears the mask bits, then ORs in value multiplied by IndexStartBit, so the other
            ' flag bits such as Quoted survive.
            _Flags = (_Flags And Not PackedDataEntryFlagsENUM.IndexMask) Or (value * PackedDataEntryFlagsENUM.IndexStartBit)
        End Set
    End Property

    ReadOnly Property Flags As PackedDataEntryFlagsENUM
        Get
            Return Me._Flags
        End Get
    End Property
    ''' <summary>
    ''' True whenever any IndexMask bit is set, which is the same as SeqNr being non-zero.
    ''' </summary>
    ReadOnly Property isIndexedField As Boolean
        Get
            Return (_Flags And PackedDataEntryFlagsENUM.IndexMask) <> 0
        End Get
    End Property


    ReadOnly Property HasAttributes As Boolean
        Get
            If _Attrlist Is Nothing Then Return False

            Return _Attrlist.Count > 0
        End Get

    End Property

    ''' <summary>
    ''' Stores the caller's dictionary reference itself, so later changes on either side are seen by
    ''' both.
    ''' </summary>
    Friend Sub SetAttributeList(value As Dictionary(Of String, cPackedDataAttribute))
        _Attrlist = value
    End Sub
    Function GetAttributeList() As Dictionary(Of String, cPackedDataAttribute)
        Return _Attrlist
    End Function

    ReadOnly Property AttributeCount As Integer
        Get
            If _Attrlist Is Nothing Then Return 0
            Return _Attrlist.Count
        End Get
    End Property

    Property XMLElement() As System.Xml.XmlElement
        Get
            Return _XMLElement
        End Get
        Set(ByVal Value As System.Xml.XmlElement)
            _XMLElement = Value
        End Set
    End Property
    ReadOnly Property isXMLElement As Boolean
        Get
            Return _XMLElement IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' isNew only matters in the setter, where it marks the field as added while tracking is on.
    ''' </summary>
    Property Value(Optional isNew As Boolean = False) As String
        Get
            If isXMLElement Then Return _XMLElement.OuterXml
            Return _Value
        End Get
        Set(value As String)
            If isXMLElement Then Throw New System.Exception("Cannot set Value because value is an XMLElement")
            ' The state is captured before any marker is written; the restore step after the
            ' assignment depends on it.
            Dim s As FieldStateENUM = Me.FieldState
            ' On the first real change from Unchanged, the previous value is saved as "orivalue",
            ' which makes FieldState report Modified.
            If _TrackChanges Then
                If isNew Then Attr("added") = "true"
                ' Check for 1st modify
                If s = FieldStateENUM.Unchanged AndAlso Not value = _Value Then Attr("orivalue") = _Value
            End If
            ' If a Modified field is set back to its saved original, the marker is removed and it
            ' reads Unchanged again. For example "A" then "B" stores orivalue "A", "C" keeps it,
            ' and "A" removes it.
            _Value = value
            ' Remove the Orivale Attribute if orignal = new value
            If s = FieldStateENUM.Modified AndAlso _Value = Me.Attr("orivalue") Then _Attrlist.Remove("orivalue")
        End Set
    End Property

    ''' <summary>
    ''' Returns the saved "orivalue" when FieldState has the Modified bits set; otherwise the
    ''' current value is the original.
    ''' </summary>
    ReadOnly Property OriginalValue As String
        Get
            If FieldState And FieldStateENUM.Modified Then
                Return Me.Attr("orivalue")
            Else
                Return _Value
            End If
        End Get
    End Property

    Property FldName() As String
        Get
            Return Me._FldName
        End Get
        Set(ByVal Value As String)
            _FldName = Value
        End Set
    End Property

    ReadOnly Property Key() As String
        Get
            Return Me._FldName.ToLower
        End Get
    End Property

    ''' <summary>
    ''' Same opening tag as the XML branch of Entry, but always built from _Value (never from a
    ''' wrapped element) and without the closing tag, which GetXMLClosingEntry supplies.
    ''' </summary>
    Function GetXMLOpenEntry() As String
        Dim sb As New StringBuilder(_FldName)
        If Me._Attrlist IsNot Nothing Then
            For Each att As KeyValuePair(Of String, cPackedDataAttribute) In _Attrlist
                sb.Append(" " & att.Value.Entry)
            Next
        End If
        ' The element value and the attribute values are encoded. The closing tag comes from
        ' GetXMLClosingEntry.
        Return String.Format("<{0}>{1}", sb, cHtmlEncoder.EncodeValue(_Value))
    End Function

    Function GetXMLClosingEntry() As String
        Return String.Format("</{0}>", _FldName)
    End Function

    ''' <summary>
    ''' Branches are tested in order, so FormatData wins over CSVFormat when both bits are set. Any
    ''' format that passes none of the earlier tests is written as an XML element.
    ''' </summary>
    ReadOnly Property Entry(Optional ByVal Format As PackedDataFormatsENUM = PackedDataFormatsENUM.FormatXML) As String
        Get
            ' Length-prefixed output: with FldName "abc" and value "hello", FormatDataWithFldNames
            ' alone gives "003abc005hello", and any extra listed bit gives "005hello".
            If (Format And PackedDataFormatsENUM.FormatData) <> 0 Then
                If (Format And (PackedDataFormatsENUM.FormatDataWithFldNames Or PackedDataFormatsENUM.FormatXMLNonVerboseBit _
                                Or PackedDataFormatsENUM.FormatXMLUseXMLDocument Or PackedDataFormatsENUM.FormatXMLCRLF _
                                Or PackedDataFormatsENUM.CSVFormat Or PackedDataFormatsENUM.CSVFormatHeader _
                                Or PackedDataFormatsENUM.DataArray Or PackedDataFormatsENUM.FormatXMLNoHeader)) = _
                                PackedDataFormatsENUM.FormatDataWithFldNames _
                        Then
                    Return String.Format("{0}{1}{2}{3}", _FldName.Length.ToString("000"), FldName, _Value.Length.ToString("000"), _Value)
                Else
                    Return String.Format("{0}{1}", _Value.Length.ToString("000"), _Value)
                End If
            ElseIf (Format And PackedDataFormatsENUM.CSVFormat) <> 0 Then
                ' Rewraps the value in the quote character it was parsed with, as recorded in the
                ' Quoted and UseSingleQuote flags by ParseCSV. The value itself is not escaped.
                If (_Flags And PackedDataEntryFlagsENUM.Quoted) <> 0 Then
                    ' If the delimiter was Quote then no need to duplicate the quote
                    If (_Flags And PackedDataEntryFlagsENUM.UseSingleQuote) <> 0 Then
                        Return String.Format("'{0}'", _Value)
                    Else
                        Return String.Format("{0}{1}{0}", Chr(34), _Value)
                    End If
                Else
                    Return _Value
                End If
            ElseIf Format = PackedDataFormatsENUM.DataArray Then
                Return _Value
            ElseIf (Format And PackedDataFormatsENUM.PackedCSVComputed) <> 0 Then
                ' Replace any single quotes with backticks (otherwise could mess-up database
                Dim newVal As String = _Value.Replace("'", "`")
                ' If the value hold a ',' or '"' char then quote yhe value
                If newVal.IndexOf(",") >= 0 OrElse newVal.IndexOf(Chr(34)) >= 0 Then
                    ' For example O'Neil, J becomes "O`Neil, J": the apostrophe is swapped first,
                    ' and the comma then forces double quotes.
                    Return String.Format("{0}{1}{0}", Chr(34), newVal)
                Else
                    Return newVal
                End If
            Else
                ' XML element: name, then each attribute as name="encoded", then either the
                ' wrapped element's inner XML unencoded or the encoded plain value.
                Dim sb As New StringBuilder(_FldName)
                If Me._Attrlist IsNot Nothing Then
                    For Each att As KeyValuePair(Of String, cPackedDataAttribute) In _Attrlist
                        sb.Append(" " & att.Value.Entry)
                    Next
                End If
                Dim s As String
                If Me.isXMLElement Then
                    s = Me.XMLElement.InnerXml
                Else
                    s = cHtmlEncoder.EncodeValue(Value(False))
                End If
                ' The non-verbose form closes with a bare "</>" instead of repeating the field
                ' name.
                If (Format And PackedDataFormatsENUM.FormatXMLNonVerboseBit) <> 0 Then
                    Return String.Format("<{0}>{1}</>", sb, s)
                Else
                    Return String.Format("<{0}>{1}</{2}>", sb, s, _FldName)
                End If
            End If
        End Get
    End Property


    ''' <summary>
    ''' Uses only its argument: it returns the text before the first space, e.g. "fld a=1" gives
    ''' "fld", and text without a space comes back whole.
    ''' </summary>
    Function StripAttr(ByVal Value As String) As String

        Dim p As Integer = Value.IndexOf(" ")
        If p = -1 Then
            Return Value
        Else
            Return Value.Substring(0, p)
        End If
    End Function
End Class
''' <summary>
''' Line indexes are built once in the constructor and stay fixed, since the buffer is never
''' replaced. The CSV entries are rebuilt from scratch by each ParseCSV call.
''' </summary>
Public Class cParseLines
    Private _Buffer As String
    ''' <summary>
    ''' Scan cursor used only while ParseForLines runs.
    ''' </summary>
    Private _Offset As Integer
    ''' <summary>
    ''' Nothing until ParseCSV first runs; ItemCount allows for that, but Item and CSV need ParseCSV
    ''' called first.
    ''' </summary>
    Private _Entries As List(Of cPackedDataEntry)
    Private _Lines As List(Of lineptr)

    Sub New(ByVal Text As String)
        _Buffer = Text
        _Lines = New List(Of lineptr)
        ParseForLines()
    End Sub

    ReadOnly Property Buffer As String
        Get
            Return Me._Buffer
        End Get
    End Property

    ReadOnly Property LineCount As Integer
        Get
            Return _Lines.Count
        End Get
    End Property

    ReadOnly Property ItemCount As Integer
        Get
            If _Entries Is Nothing Then Return 0
            Return _Entries.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns a slice of a stored line. A Length of 0 or -1 means the whole line, a longer Length
    ''' is cut to the line, and an offset past the end gives empty. On "abcdef", offset 2 and Length
    ''' 3 give "cde", and offset 4 and Length 5 give "ef". An index past the last line gives
    ''' String.Empty.
    ''' </summary>
    Default ReadOnly Property Line(Index As Integer, Optional offset As Integer = 0, Optional Length As Integer = -1) As String
        Get
            If Index < _Lines.Count Then
                Dim retstr As String = _Buffer.Substring(_Lines(Index).offset, _Lines(Index).length)
                If retstr.Length = 0 Then Return retstr
                If Length = 0 Then Length = _Lines(Index).length
                If Length = -1 Then
                    Length = _Lines(Index).length
                Else
                    If Length > _Lines(Index).length Then Length = _Lines(Index).length
                End If
                If offset <> 0 Then
                    If offset + Length > _Lines(Index).length Then
                        If offset > _Lines(Index).length Then
                            Return String.Empty
                        Else
                            Return retstr.Substring(offset)
                        End If
                    Else
                        If offset + Length > _Lines(Index).length Then
                            Return retstr.Substring(offset)
                        Else
                            Return retstr.Substring(offset, Length)
                        End If
                    End If
                Else
                    Return retstr.Substring(0, Length)
                End If
            Else
                Return String.Empty
            End If
        End Get
    End Property


    ReadOnly Property IsNewPage(Index As Integer) As Boolean
        Get
            If Index < _Lines.Count Then
                If Index = 0 Then Return True
                Return _Lines(Index).newPage
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Splits on CR, taking one LF straight after a CR as part of the break. A bare LF does not
    ''' split a line, and a trailing CR adds no empty last line.
    ''' </summary>
    Private Sub ParseForLines()
        Dim newpage As Boolean = False

        ' A single leading CR is skipped, so it does not produce an empty first line.
        If _Buffer.StartsWith(vbCr) Then
            _Offset = 1
        Else
            _Offset = 0
        End If

        While _Offset < _Buffer.Length
            Dim p = _Buffer.IndexOf(vbCr, _Offset)
            If p <> -1 Then
                _Lines.Add(New lineptr(_Offset, p - _Offset, newpage))
                _Offset = p + 1
                If _Offset < _Buffer.Length AndAlso _Buffer.Substring(_Offset, 1) = vbLf Then
                    _Offset += 1
                End If
                ' A form feed right after the break flags the next line as a new page. For "a" CR
                ' LF FF "b" this gives lines "a" and "b", with "b" starting a page.
                If _Offset < _Buffer.Length AndAlso _Buffer.Substring(_Offset, 1) = vbFormFeed Then
                    newpage = True
                    _Offset += 1
                End If
            Else
                If _Offset < _Buffer.Length Then
                    _Lines.Add(New lineptr(_Offset, _Buffer.Length - _Offset, newpage))
                    _Offset = _Buffer.Length
                End If
            End If
        End While
    End Sub
    Private Structure lineptr

        ''' <summary>
        ''' NewPage is ByRef and cleared after it is stored, so the flag set by a form feed applies
        ''' to exactly one line.
        ''' </summary>
        Sub New(ByVal Offset As Integer, ByVal length As Integer, Optional ByRef NewPage As Boolean = False)
            Me.offset = Offset
            Me.length = length
            Me.newPage = NewPage
            NewPage = False
        End Sub

        Dim offset As Integer
        Dim length As Integer
        Dim newPage As Boolean
    End Structure


    ' Parsing CSV
    Private Enum ParseCSVStates
        ''' <summary>
        ''' Idle is never entered by ParseCSV, and reaching it lands in the invalid-state branch.
        ''' </summary>
        Idle = 0
        WaitingForData
        WaitingForDelim
        ReadingData
        ReadingQuotedData
    End Enum

    Private Sub ClearEntries()
        _Entries = New List(Of cPackedDataEntry)
    End Sub

    ReadOnly Property Item(Index As Integer) As String
        Get
            Return _Entries(Index).Value
        End Get
    End Property

    ''' <summary>
    ''' An out-of-range line number yields an empty string from Line and therefore no entries.
    ''' </summary>
    Sub ParseCSV(LineNr As Integer, Optional CSVSepChar As String = ",", Optional CSVFieldNames() As String = Nothing)
        ParseCSV(Me.Line(LineNr), CSVSepChar, CSVFieldNames)
    End Sub

    ''' <summary>
    ''' Joins each entry's CSV form with the separator; quoted fields come back in their original
    ''' quote character.
    ''' </summary>
    ReadOnly Property CSV(Optional CSVSepChar As String = ",") As String
        Get
            Dim sb As New StringBuilder("")
            Dim lastIndex As Integer = _Entries.Count - 1
            For i As Integer = 0 To _Entries.Count - 1
                sb.Append(_Entries(i).Entry(PackedDataFormatsENUM.CSVFormat))
                If i <> lastIndex Then sb.Append(CSVSepChar)
            Next
            Return sb.ToString
        End Get
    End Property

    Sub ParseCSV(value As String, Optional CSVSepChar As String = ",", Optional CSVFieldNames() As String = Nothing)
        Dim state As ParseCSVStates = ParseCSVStates.WaitingForData
        Dim ptr As Integer = 0
        Dim prevstart As Integer = 0
        ' Only the first character of CSVSepChar is used as the separator.
        Dim SepChar As Integer = AscW(CSVSepChar)
        Dim QuoteChar As Integer = -1
        Dim fldnr As Integer = 0

        ' Starts with a fresh list, so entries from an earlier parse are discarded even if this
        ' one throws.
        ClearEntries()

        Try
            While ptr < value.Length
                Dim chr As String = value.Substring(ptr, 1)
                Dim chrcode As Integer = AscW(chr)
                ptr += 1
                Select Case state
                    Case ParseCSVStates.WaitingForData
                        Select Case chrcode
                            ' A separator while waiting for data closes an empty field, e.g.
                            ' "a,,b" gives "a", "", "b". A trailing separator adds no empty last
                            ' field.
                            Case SepChar
                                fldnr += 1
                                _Entries.Add(New cPackedDataEntry("", GetCSVFieldName(fldnr, CSVFieldNames), 0, False, False))
                            Case AscW(""""), AscW("'")
                                ' prevstart lands one past the opening quote, so
                                ' Substring(prevstart - 1, ...) later starts at the first
                                ' character inside the quotes.
                                prevstart = ptr + 1
                                state = ParseCSVStates.ReadingQuotedData
                                QuoteChar = chrcode
                            ' Leading spaces and tabs are skipped, but spaces before a separator
                            ' inside unquoted data stay in the value.
                            Case AscW(" "), AscW(vbTab)
                            Case Else
                                prevstart = ptr
                                QuoteChar = -1
                                state = ParseCSVStates.ReadingData
                        End Select
                    ' After a closing quote only whitespace, LF or the separator may follow;
                    ' anything else throws, and the Catch wraps it.
                    Case ParseCSVStates.WaitingForDelim
                        If chrcode = SepChar Then
                            state = ParseCSVStates.WaitingForData
                        ElseIf chrcode = AscW(vbTab) OrElse chrcode = AscW(" ") OrElse chrcode = AscW(vbLf) Then
                        Else
                            Throw New System.Exception(String.Format("?CSV Parse Error, expecting '<' at position {0}", ptr))
                        End If

                    ' The first matching quote closes the field, so a quoted value cannot contain
                    ' its own quote character.
                    Case ParseCSVStates.ReadingQuotedData
                        If chrcode = QuoteChar Then
                            fldnr += 1
                            ' Quoted marks a quoted field, and UseSingleQuote is added when the
                            ' quote was a single quote.
                            _Entries.Add(New cPackedDataEntry(value.Substring(prevstart - 1, ptr - prevstart), GetCSVFieldName(fldnr, CSVFieldNames), _
                            CType(PackedDataEntryFlagsENUM.Quoted Or If(chrcode = AscW("'"), PackedDataEntryFlagsENUM.UseSingleQuote, 0), PackedDataEntryFlagsENUM), False, False))
                            state = ParseCSVStates.WaitingForDelim
                            QuoteChar = -1
                        End If
                    Case ParseCSVStates.ReadingData
                        ' A CR also ends unquoted data. The value runs from prevstart - 1 up to
                        ' just before the separator: in "ab,c", 'a' sets prevstart 1 and ',' at
                        ' index 2 gives Substring(0, 2) = "ab".
                        If chrcode = SepChar OrElse chrcode = AscW(vbCr) Then
                            fldnr += 1
                            _Entries.Add(New cPackedDataEntry(value.Substring(prevstart - 1, ptr - prevstart), GetCSVFieldName(fldnr, CSVFieldNames), 0, False, False))
                            state = ParseCSVStates.WaitingForData
                            QuoteChar = -1
                        End If
                    Case Else
                        Throw New System.Exception(String.Format("?CSV Parse Error (inv state) at position {0}", ptr))
                End Select
            End While

            ' Unquoted data running to the end of the text is closed here; the + 1 covers the
            ' final character, e.g. "cd" at index 3 gives Substring(3, 2). An unterminated quoted
            ' field ends the loop in ReadingQuotedData and throws.
            If state = ParseCSVStates.ReadingData Then
                fldnr += 1
                _Entries.Add(New cPackedDataEntry(value.Substring(prevstart - 1, ptr - prevstart + 1), GetCSVFieldName(fldnr, CSVFieldNames), 0, False, False))
                state = ParseCSVStates.WaitingForData
                QuoteChar = -1
            ElseIf state <> ParseCSVStates.WaitingForData And state <> ParseCSVStates.WaitingForDelim Then
                Throw New System.Exception(String.Format("?CSV Parse Error at position {0}", ptr))
            End If
        Catch ex As Exception
            ' Every failure is rethrown with the scan position and the original exception as
            ' InnerException.
            Throw New System.Exception(String.Format("Exception when Parsing CSV at position {0}", ptr), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Field numbers are 1-based. Without a names array, or past its end, the name is the number
    ''' padded to three digits, e.g. 4 gives "004".
    ''' </summary>
    Private Function GetCSVFieldName(ByVal FldNr As Integer, ByVal CSVFieldNames() As String) As String
        If CSVFieldNames Is Nothing Then
            Return (FldNr).ToString("d3")
        Else
            If CSVFieldNames.Length < FldNr Then
                Return (FldNr).ToString("d3")
            Else
                Return CSVFieldNames(FldNr - 1)
            End If
        End If
    End Function
End Class
''' <summary>
''' Parses once in the constructor; lookups then scan the list in insertion order, so with duplicate
''' names the first wins.
''' </summary>
Public Class cParseParams
    Private Enum ParseStates
        ReadingParamName = 1
        ReadingParamValue
    End Enum

    Public Class ParamEntry
        Public Property ParamName As String
        Public Property Value As String
    End Class
    Private _Params As List(Of ParamEntry)

    Sub New(ByVal ParamText As String)
        _Params = New List(Of ParamEntry)
        ParseParams(ParamText)
    End Sub
    ''' <summary>
    ''' Text before '=' becomes the name, and the value runs to the next ';' or the end of the text;
    ''' a quoted value runs to its closing quote. Later '=' characters stay in the value, and text
    ''' with no '=' yields no entries.
    ''' </summary>
    Private Sub ParseParams(ByVal ParamText As String)
        ' hasQuote is True while a value is being read, whether or not it is quoted; separatorChar
        ' holds the quote character only for quoted values.
        Dim [cchar] As String
        Dim name As String = ""
        Dim value As String = ""
        Dim bPtr As Integer = 0
        Dim separatorChar As String = ""
        Dim bufstart As Integer = 0
        Dim hasQuote As Boolean = False


        While bPtr < ParamText.Length
            [cchar] = ParamText.Substring(bPtr, 1)
            bPtr += 1

            ' Tracing "a=1;b='x;y';c=3" gives a/1, b/x;y and c/3. The ';' inside the quotes is
            ' ignored because separatorChar is set.
            If separatorChar <> "" AndAlso [cchar] = separatorChar Then
                separatorChar = ""
                ' The closing quote ends the value; the ";" after it is skipped.
                _Params.Add(New ParamEntry With {.ParamName = name, .Value = ParamText.Substring(bufstart, (bPtr - 1) - bufstart)})
                hasQuote = False
                ' Whatever character follows the closing quote is skipped, so it is expected to be
                ' the ';'.
                bPtr += 1
                bufstart = bPtr
                Continue While
            End If
            If Not hasQuote Then
                ' Names and values are not trimmed, so "a = 1" gives the name "a " and the value "
                ' 1".
                If [cchar] = "=" Then
                    name = ParamText.Substring(bufstart, (bPtr - 1) - bufstart)
                    hasQuote = True
                    bufstart = bPtr
                    ' Peeks at the first character of the value; if it is a quote, the value
                    ' starts after it and ends at the matching quote.
                    Dim t As String = ParamText.Substring(bufstart, 1)
                    If t = "'" OrElse t = Chr(34) Then
                        separatorChar = t
                        bPtr += 1
                        bufstart = bPtr
                    End If
                End If
            Else
                ' A value also ends at the last character of the text, which covers an unquoted
                ' last value and an unclosed quoted one.
                If ([cchar] = ";" AndAlso separatorChar = "") OrElse bPtr = ParamText.Length Then
                    If [cchar] = ";" Then
                        ' When ';' ends the value it is excluded; when the text simply ends, the
                        ' final character is included.
                        value = ParamText.Substring(bufstart, (bPtr - 1) - bufstart)
                    Else
                        value = ParamText.Substring(bufstart, bPtr - bufstart)
                    End If
                    hasQuote = False
                    _Params.Add(New ParamEntry With {.ParamName = name, .Value = value})
                    bufstart = bPtr
                End If
            End If
        End While
    End Sub

    ReadOnly Property Count As Integer
        Get
            Return _Params.Count
        End Get
    End Property


    ''' <summary>
    ''' The index is 1-based, and anything outside 1..Count gives String.Empty.
    ''' </summary>
    Default ReadOnly Property ParamName(Index As Integer) As String
        Get
            If Index > 0 And Index <= Count Then
                Return _Params(Index - 1).ParamName
            Else
                Return String.Empty
            End If

        End Get
    End Property

    ''' <summary>
    ''' Case-insensitive lookup that returns the name as stored, so it can test whether a name
    ''' exists and also recover its casing.
    ''' </summary>
    Default ReadOnly Property ParamName(PName As String) As String
        Get
            For Each p As ParamEntry In _Params
                If StrComp(PName, p.ParamName, CompareMethod.Text) = 0 Then
                    Return p.ParamName
                End If
            Next
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' The comparison ignores case, and a missing name gives String.Empty, the same as an empty
    ''' value.
    ''' </summary>
    ReadOnly Property Value(PName As String) As String
        Get
            For Each p As ParamEntry In _Params
                If StrComp(PName, p.ParamName, CompareMethod.Text) = 0 Then
                    Return p.Value
                End If
            Next
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Uses the same 1-based indexing as the integer ParamName indexer.
    ''' </summary>
    ReadOnly Property Value(Index As Integer) As String
        Get
            If Index > 0 And Index <= Count Then
                Return _Params(Index - 1).Value
            Else
                Return String.Empty
            End If
        End Get
    End Property
End Class

Public Class Utility

    Public Shared Function isEmail(ByVal inputEmail As String) As Boolean
        ' Check email
        Dim strRegex As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|" _
        + "(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"

        ' A new Regex is built on each call.
        Dim re As New System.Text.RegularExpressions.Regex(strRegex)

        If re.IsMatch(inputEmail) Then Return True
        Return False
    End Function
End Class
