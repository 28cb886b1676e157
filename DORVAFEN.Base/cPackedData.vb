' Holds an ordered set of named string fields and converts it to and from several text forms.
' These are a length-prefixed packed layout (optionally with names and a leading "N"), XML, JSON
' (through an XmlDocument and Newtonsoft), CSV and URL-style name=value pairs, with optional
' encryption marked by a leading "#". Every parser fills the entries through AddEntry, which keeps
' a case-insensitive SortedDictionary and an insertion-ordered list in step and turns repeated
' names into numbered fields when indexed fields are allowed. Parsers report failure by returning
' a message starting with "?" instead of "OK", and the public setters turn that into an exception.
' Change tracking is a "trackchanges" attribute on the root entry that is pushed down to every
' entry. XML input goes first through XmlDocument and falls back to a hand-written state machine
' when the document is rejected or has a shape the DOM copy cannot map.
Imports DORVAFEN.Base.Constants
Imports System.Xml
Imports System.Text
Imports Newtonsoft.Json
Public Class cPackedData
    Inherits System.Object

    Implements System.ICloneable

    ''' <summary>
    ''' Written by BuildXML before the root element unless the format has the no-header bit; it
    ''' always names utf-8 as the encoding.
    ''' </summary>
    Private Const XMLVersionHeader As String = "<?xml version=""1.0"" encoding=""utf-8""?>"
    ''' <summary>
    ''' Raised by ParseXMLInternal after it adds a field or a later "&lt;?xml ...?&gt;" token; the
    ''' other parse paths add entries without raising it.
    ''' </summary>
    Public Event EntryAdded(ByVal entry As cPackedDataEntry)
    ''' <summary>
    ''' Raised only when LoggingEnabled is True, at the start of ParseXMLInternal.
    ''' </summary>
    Public Event Log(ByVal Value As String)
    ''' <summary>
    ''' Keyed by the lower-cased field name, so lookups are case-insensitive. Holds every added
    ''' entry, including the numbered copies AddEntry creates for repeated names, and shares its
    ''' entry objects with _FldNames.
    ''' </summary>
    Private _Entries As SortedDictionary(Of String, cPackedDataEntry)
    'entries sorted by fldname, only root entries
    Private _FldNames As List(Of cPackedDataEntry)
    'indexed (by FldNr) list of entries, also subentries.
    Private _PackedFormat As PackedDataFormatsENUM
    'Fields etc, for CSV support
    Private _CSVFieldNames() As String
    ''' <summary>
    ''' Parsing uses only the first character as the separator (through AscW), while BuildCSV
    ''' inserts the whole string between fields.
    ''' </summary>
    Private _CSVSepChar As String = ","
    'insert later as property -> no slack param
    Private vbQuote As String = """"
    'supporting file earlier versions
    Private _Dirty As Boolean
    ''' <summary>
    ''' Read by AddEntry: False makes a repeated field name throw, True turns it into name_2, name_3
    ''' and so on. The XML setter overwrites it with its own argument.
    ''' </summary>
    Private _AllowIndexedFields As Boolean = False
    ''' <summary>
    ''' DOM from the last ParseXML call, read by CopyXMLDocToPackedData; set back to Nothing when
    ''' ParseXML falls back to the internal parser.
    ''' </summary>
    Private _XMLDoc As XmlDocument = Nothing
    ''' <summary>
    ''' Set by CopyXMLDocToPackedData when a field element holds a single non-text child. Once True
    ''' it makes GetXMLDocument reload the built XML text instead of building a flat document, and
    ''' nothing in this class sets it back.
    ''' </summary>
    Private _HasNestedElements As Boolean = False

    ''' <summary>
    ''' Only gates the Log event raised when ParseXMLInternal starts.
    ''' </summary>
    Public Property LoggingEnabled As Boolean = False
    ''' <summary>
    ''' Names the outer XML element and carries the root attributes, including the trackchanges
    ''' marker. It is not stored in _Entries or _FldNames and is replaced by the packed-layout and
    ''' XML parsers.
    ''' </summary>
    Public Property RootEntry As cPackedDataEntry


    ''' <summary>
    ''' Goes through the string constructor with empty text, which ParseData handles as XML built
    ''' from the root entry's own XML form, leaving FormatXML as the format.
    ''' </summary>
    Public Sub New()
        Me.New("", Nothing, Nothing, Nothing, ",", False, "")
    End Sub
    ''' <summary>
    ''' Values get generated names from their position: three values become Fld000, Fld001 and
    ''' Fld002.
    ''' </summary>
    Public Sub New(ByVal Data() As String, Optional ByVal RootName As String = "", Optional ByVal TrackChanges As Boolean = False)
        MyBase.New()
        _PackedFormat = PackedDataFormatsENUM.FormatData
        ClearEntries()
        CreateRootEntry(RootName, TrackChanges)
        For i As Integer = 0 To Data.Length - 1
            Me.AddEntry(New cPackedDataEntry(Data(i), "Fld" & i.ToString("000"), 0, False, False))
        Next
        _Dirty = False
        _AllowIndexedFields = False
    End Sub
    ''' <summary>
    ''' Duplicate names in FieldNames throw from AddEntry, since _AllowIndexedFields still holds its
    ''' initial False while the loop runs and is only set afterwards.
    ''' </summary>
    Public Sub New(ByVal Data() As String, ByVal FieldNames() As String, Optional ByVal RootName As String = "", Optional ByVal TrackChanges As Boolean = False)
        MyBase.New()
        If Data.Length <> FieldNames.Length Then
            Throw New Exception("FieldNames() length must equal Data() length")
        End If
        ClearEntries()
        CreateRootEntry(RootName, TrackChanges)
        _PackedFormat = PackedDataFormatsENUM.FormatDataWithFldNames
        For i As Integer = 0 To Data.Length - 1
            Me.AddEntry(New cPackedDataEntry(Data(i), FieldNames(i), 0, False, False))
        Next
        _Dirty = False
        _AllowIndexedFields = False
    End Sub

    ''' <summary>
    ''' Creates an empty container with a preset format, which later becomes the default output
    ''' format of PackedData.
    ''' </summary>
    Public Sub New(ByVal Format As PackedDataFormatsENUM, Optional ByVal AllowIndexedFields As Boolean = False, Optional ByVal RootName As String = "", Optional ByVal TrackChanges As Boolean = False)
        MyBase.New()
        ClearEntries()
        CreateRootEntry(RootName, TrackChanges)
        _PackedFormat = Format
        _Dirty = False
        _AllowIndexedFields = AllowIndexedFields
    End Sub
    ''' <summary>
    ''' The CSV bit of Format selects CSV, and a FormatData Format is kept, so digits without "N" read
    ''' as the unnamed layout. Every other format is detected from the first character of the text.
    ''' </summary>
    Public Sub New(ByVal PackedData As String, Optional ByVal Key As String = Nothing, Optional ByVal Format As PackedDataFormatsENUM = Nothing,
               Optional ByVal CSVFieldNames() As String = Nothing, Optional ByVal CSVSepChar As String = ",", Optional ByVal AllowIndexedFields As Boolean = False, Optional ByVal RootName As String = "", Optional ByVal TrackChanges As Boolean = False)
        MyBase.New()
        ClearEntries()
        CreateRootEntry(RootName, TrackChanges)
        ' CSV names, separator and the indexed-fields switch are stored before ParseData, because
        ' the CSV parser and AddEntry read them while parsing.
        _CSVFieldNames = CSVFieldNames
        _CSVSepChar = CSVSepChar
        _AllowIndexedFields = AllowIndexedFields
        ParseData(PackedData, Key, Format, Nothing)
        _Dirty = False
    End Sub
    ''' <summary>
    ''' Builds a fresh root with no value; an empty name becomes "data". Tracking is recorded as a
    ''' trackchanges attribute whose mere presence the TrackChanges getter checks.
    ''' </summary>
    Private Sub CreateRootEntry(ByVal rootname As String, ByVal TrackChanges As Boolean)
        If rootname = "" Then rootname = "data"
        Me.RootEntry = New cPackedDataEntry("", rootname, 0, False, False)
        If TrackChanges Then
            Me.RootEntry.AddAttribute("trackchanges", "true")
        End If
    End Sub
    ''' <summary>
    ''' The getter only checks that the attribute exists, not its value. The setter adds or removes
    ''' it and pushes the value to every current entry; entries added later get it only where the
    ''' adding code copies it.
    ''' </summary>
    Public Property TrackChanges As Boolean
        Get
            If Me.RootEntry.Attributes Is Nothing Then Return False
            Return Me.RootEntry.Attributes.ContainsKey("trackchanges")
        End Get
        Set(value As Boolean)
            If value Then
                Me.RootEntry.AddAttribute("trackchanges", "true")
            Else
                If Not (Me.RootEntry.Attributes Is Nothing) AndAlso (Me.RootEntry.Attributes.ContainsKey("trackchanges")) Then
                    Me.RootEntry.Attributes.Remove("trackchanges")
                End If
            End If
            For Each packedentry As cPackedDataEntry In _FldNames
                packedentry.TrackChanges = value
            Next
        End Set
    End Property
    ''' <summary>
    ''' Re-applies the root's tracking flag to each entry before accepting, so entries added without
    ''' it are brought in line first.
    ''' </summary>
    Public Sub AcceptChanges()
        Dim TC As Boolean = TrackChanges
        For Each pentry As cPackedDataEntry In _FldNames
            pentry.TrackChanges = TC
            pentry.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Changing it affects only later AddEntry calls; fields already numbered keep their suffixed
    ''' names.
    ''' </summary>
    Public Property AllowIndexFields As Boolean
        Get
            Return _AllowIndexedFields
        End Get
        Set(value As Boolean)
            _AllowIndexedFields = value
        End Set
    End Property
    ''' <summary>
    ''' Counts every entry in _Entries, numbered duplicates included, and equals _FldNames.Count as
    ''' long as entries are added only through AddEntry.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            If _Entries Is Nothing Then Return 0
            Return _Entries.Count
        End Get
    End Property
    ''' <summary>
    ''' Detects the layout and fills the entries. Order matters: the CSV bit in Format wins
    ''' outright, empty text becomes XML, and a leading "#" is stripped and decrypted first. The
    ''' decrypted text is then classified by its first character: "&lt;" XML, "{" JSON, "N" named
    ''' packed layout. Anything else is the unnamed packed layout if a FormatData format was passed,
    ''' or else URL-style name=value data.
    ''' </summary>
    Private Sub ParseData(ByVal PackedData As String, Optional ByVal Key As String = Nothing, Optional ByVal Format As PackedDataFormatsENUM = Nothing,
               Optional ByVal CSVFieldNames() As String = Nothing)
        Dim pEntry As cPackedDataEntry
        Dim NrOfEntries As Integer
        Dim Pntr As Integer = 0
        Dim bEncrypted As Boolean = False
        Dim FieldLen As Integer
        'Remove syrious spaces etc
        PackedData = PackedData.Trim
        ' Only a Format carrying the FormatData bit is kept. Other values leave _PackedFormat as
        ' the constructor found it, which for the string constructor is 0 and lets the later test
        ' pick HTTP data.
        If (Format And PackedDataFormatsENUM.FormatData) <> 0 Then _PackedFormat = Format
        'Decrypt if needed
        If (Format And PackedDataFormatsENUM.CSVFormat) <> 0 Then
            ' Here a key decrypts the text whenever one is given; CSV input has no "#" marker
            ' test.
            If Key IsNot Nothing Then PackedData = cCrypto.CreateCrypto(Key, False).Decrypt(PackedData)
            Me.CSV = PackedData
        Else
            If PackedData.Length = 0 Then
                _PackedFormat = PackedDataFormatsENUM.FormatXML
                ' The root entry's own XML form is parsed back in as the starting document;
                ' passing False also clears _AllowIndexedFields.
                Me.XML(False) = Me.RootEntry.Entry(PackedDataFormatsENUM.FormatXML)
            Else
                If PackedData.StartsWith("#") Then
                    bEncrypted = True
                    'if ok, remove tag and decrypt
                    PackedData = cCrypto.CreateCrypto(Key, False).Decrypt(PackedData.Substring(1))
                    ' A decrypted result beginning with "?" is taken as a failed decryption.
                    If PackedData.StartsWith("?") Then
                        Throw New Exception("Unable to Decrypt packed data")
                    End If
                End If
                If PackedData.StartsWith("<") Then
                    'XML
                    _PackedFormat = PackedDataFormatsENUM.FormatXML
                    ' Passing the current setting through keeps the caller's AllowIndexedFields,
                    ' because the XML setter otherwise stores its default of False.
                    XML(_AllowIndexedFields) = PackedData
                Else
                    If PackedData.StartsWith("{") Then
                        _PackedFormat = PackedDataFormatsENUM.FormatJSON
                        ' The JSON setter goes through the XML setter with its default argument,
                        ' so _AllowIndexedFields ends up False after JSON input.
                        Me.JSON = PackedData
                    Else
                        ' Text starting with "N" is always read as the named packed layout, never
                        ' as name=value data.
                        If PackedData.StartsWith("N") Then
                            _PackedFormat = PackedDataFormatsENUM.FormatDataWithFldNames
                            Pntr += 1 'skip N
                        Else
                            ' 0 here means no FormatData format was passed, so undecorated text is
                            ' handed to the HTTP parser and the packed-layout code below is
                            ' skipped.
                            If _PackedFormat = 0 Then
                                'try & make a guess since no format key provided

                                _PackedFormat = PackedDataFormatsENUM.FormatHTTPPostData
                                Pntr = 0
                                Me.HTTPData = PackedData
                                Exit Sub
                            Else
                                _PackedFormat = PackedDataFormatsENUM.FormatData
                            End If
                        End If
                        ' The encrypted bit is recorded only for the packed layouts, so
                        ' PackedData() writes them encrypted again by default, given a key; XML
                        ' and JSON input decrypted above keep a plain format.
                        If bEncrypted Then _PackedFormat = _PackedFormat Or PackedDataFormatsENUM.FormatEncrypted
                        ' The layout is a three-digit count, then per entry an optional
                        ' three-digit name length and name, then a three-digit value length and
                        ' value. "N002003abc002xy001a001b" reads as abc=xy and a=b;
                        ' "002002hi003foo" gives Fld001=hi and Fld002=foo.
                        NrOfEntries = Integer.Parse(PackedData.Substring(Pntr, 3))
                        Pntr += 3
                        ' The root and entries are rebuilt here, so the RootName and TrackChanges
                        ' given to the constructor do not survive this layout.
                        ClearEntries()
                        CreateRootEntry("data", False)
                        Try
                            For i As Integer = 0 To (NrOfEntries - 1)
                                pEntry = New cPackedDataEntry
                                pEntry.TrackChanges = Me.TrackChanges
                                ' True only when the named bit is set and none of the other listed
                                ' bits is. BuildPackedData uses the same test to decide whether to
                                ' write the "N".
                                If (_PackedFormat And (PackedDataFormatsENUM.FormatDataWithFldNames Or PackedDataFormatsENUM.FormatXMLNonVerboseBit Or PackedDataFormatsENUM.FormatXMLUseXMLDocument Or PackedDataFormatsENUM.FormatXMLCRLF _
                                        Or PackedDataFormatsENUM.CSVFormat Or PackedDataFormatsENUM.CSVFormatHeader Or PackedDataFormatsENUM.DataArray Or PackedDataFormatsENUM.FormatXMLNoHeader)) = PackedDataFormatsENUM.FormatDataWithFldNames Then
                                    FieldLen = Integer.Parse(PackedData.Substring(Pntr, 3))
                                    Pntr += 3
                                    pEntry.FldName = PackedData.Substring(Pntr, FieldLen)
                                    Pntr += FieldLen
                                Else
                                    ' Unnamed fields are numbered from 1 here, while the array
                                    ' constructor starts at Fld000.
                                    pEntry.FldName = "Fld" & (_Entries.Count + 1).ToString("000")
                                End If
                                FieldLen = Integer.Parse(PackedData.Substring(Pntr, 3))
                                Pntr += 3
                                pEntry.Value = PackedData.Substring(Pntr, FieldLen)
                                Pntr += FieldLen
                                AddEntry(pEntry)
                            Next
                        Catch ex As Exception
                            ' Short or non-numeric length fields fail in Substring or
                            ' Integer.Parse and surface here wrapped, with the entries read so far
                            ' left in place.
                            Throw New Exception("Exception when parsing PackedData", ex)
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter writes name=value pairs joined by "&amp;" with URL-encoded values. The setter
    ''' replaces all entries and throws with the parser's "?" message on bad input.
    ''' </summary>
    Public Property HTTPData As String
        Get
            Return BuildHTTPData()

        End Get
        Set(value As String)
            Dim Res As String = ParseHTTPData(value)
            If Res <> "OK" Then Throw New Exception(Res)
        End Set
    End Property

    ''' <summary>
    ''' The getter always builds with CSVFormat, whatever format the object holds; the setter
    ''' replaces all entries.
    ''' </summary>
    Public Property CSV As String
        Get
            Return BuildCSV(PackedDataFormatsENUM.CSVFormat)
        End Get
        Set(value As String)
            Dim Res As String = ParseCSV(value)
            If Res <> "OK" Then Throw New Exception(Res)
        End Set
    End Property


    ''' <summary>
    ''' The getter ignores AllowIndexedFields, and a zero XMLFormat means FormatXML. The setter
    ''' clears the entries, stores AllowIndexedFields for AddEntry, then parses.
    ''' </summary>
    Public Property XML(Optional ByVal AllowIndexedFields As Boolean = False, Optional ByVal XMLFormat As PackedDataFormatsENUM = Nothing) As String
        Get
            If XMLFormat = Nothing Then XMLFormat = PackedDataFormatsENUM.FormatXML
            Return BuildXML(XMLFormat)
        End Get
        Set(value As String)
            ClearEntries()
            _AllowIndexedFields = AllowIndexedFields
            Dim Result As String = ParseXML(value, Nothing)
            If Result <> "OK" Then
                Throw New Exception(Result)
            End If
            'is this an array?
            If (_Entries.Count = 1 AndAlso _FldNames(0).FldName = "data" AndAlso _Entries("data").Value.TrimStart().StartsWith("<")) Then
                'yes, try copy out data
                Result = ParseXML(_Entries("data").Value, Nothing)
                ' Checks the second pass, which runs when the first produced a single field named
                ' data whose value is markup. The internal parser reads
                ' "<data><x>1</x><y>2</y></data>" as one such field, and reparsing its value
                ' yields x=1 and y=2. The second pass does not clear first: ParseXMLInternal
                ' clears by itself, while the DOM copy adds to the existing entries.
                If Result <> "OK" Then
                    Throw New Exception(Result)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter converts the document from GetXMLDocument with Newtonsoft's SerializeXmlNode, and
    ''' a failure comes back as "?" plus the message instead of an exception. The setter turns JSON
    ''' into XML text and feeds it to the XML setter; IncludeAttributes matters only to the getter.
    ''' </summary>
    Public Property JSON(Optional ByVal IncludeAttributes As Boolean = False) As String
        Get
            Try
                Return JsonConvert.SerializeXmlNode(GetXMLDocument(IncludeAttributes))
            Catch ex As Exception
                Return "?" & ex.Message
            End Try

        End Get
        Set(value As String)
            Try
                Me.XML = JsonConvert.DeserializeXmlNode(value).InnerXml
            Catch ex As Exception
                Throw New Exception("Unable to parse JSON string", ex)
            End Try

        End Set
    End Property


    ''' <summary>
    ''' Joins each entry's CSVFormat text with the separator, none after the last; with no entries
    ''' the result is empty.
    ''' </summary>
    Private Function BuildCSV(ByVal Format As PackedDataFormatsENUM) As String
        Dim sb As New System.Text.StringBuilder("")
        Dim J As Integer = _FldNames.Count - 1
        For I As Integer = 0 To J
            sb.Append(_FldNames(I).Entry(Format))
            If I <> J Then sb.Append(_CSVSepChar)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' FldNr is 1-based. With names {"id","name"}, field 2 is "name" and field 3 falls back to
    ''' "003"; with no names every field gets its zero-padded number.
    ''' </summary>
    Private Function GetCSVFieldName(ByVal FldNr As Integer) As String
        If _CSVFieldNames Is Nothing Then Return FldNr.ToString("d3")
        If _CSVFieldNames.Length < FldNr Then Return FldNr.ToString("d3")
        Return _CSVFieldNames(FldNr - 1)
    End Function
    Public Property CSVFieldNames As String()
        Get
            Return _CSVFieldNames
        End Get
        Set(value As String())
            _CSVFieldNames = value
        End Set
    End Property


    ''' <summary>
    ''' Only values are URL-encoded and names are written as stored; with no entries the result is
    ''' an empty string.
    ''' </summary>
    Private Function BuildHTTPData() As String
        Dim Params(_FldNames.Count - 1) As String
        For I As Integer = 0 To _FldNames.Count - 1
            Params(I) = _FldNames(I).FldName & "=" & System.Net.WebUtility.UrlEncode(_FldNames(I).Value)
        Next
        Return String.Join("&", Params)
    End Function
    ''' <summary>
    ''' Each "&amp;" part must split into exactly two pieces on "=". "a=1&amp;b=x%3Dy" works, but
    ''' "b=x=y", a part with no "=", and empty input return a "?" message naming the 1-based part.
    ''' Entries added before the bad part stay, since clearing happens first.
    ''' </summary>
    Private Function ParseHTTPData(ByVal Value As String) As String
        Dim Params() As String = Value.Split({"&"c})
        Dim fields() As String
        Dim pEntry As cPackedDataEntry
        Dim bTrackChanges As Boolean

        ClearEntries()
        ' Read after ClearEntries, which is harmless because tracking lives on the root entry and
        ' clearing does not touch it.
        bTrackChanges = TrackChanges
        For i As Integer = 0 To (Params.Length - 1)
            fields = Params(i).Split({"="c})
            If fields.Length <> 2 Then Return "?Parse Error for paramater #" & i + 1
            pEntry = New cPackedDataEntry(DecodeHTTPString(fields(1)), fields(0), 0, False, False)
            pEntry.TrackChanges = bTrackChanges
            Me.AddEntry(pEntry)
        Next
        Return "OK"
    End Function
    ''' <summary>
    ''' Values are HTML-decoded first, then "+" becomes a space and "%XX" becomes one character. A
    ''' "%" not followed by two hex digits is kept as is.
    ''' </summary>
    Private Function DecodeHTTPString(ByVal Value As String) As String
        Dim decodedChar As String = ""
        Dim html As String = cHtmlEncoder.DecodeValue(Value)

        Dim sRet As New System.Text.StringBuilder("")
        Dim iPointer As Integer = 0
        Dim sChar As String
        Try
            ' Walks the HTML-decoded text one character at a time: "a%41+b" becomes "aA b".
            While iPointer < html.Length
                sChar = html.Substring(iPointer, 1)
                iPointer += 1
                Select Case sChar
                    Case "%"
                        ' The length test needs two characters after the "%" before HexToChr is
                        ' tried; "%4" at the end or "%zz" keeps the "%" and reads the following
                        ' characters normally.
                        If (html.Length - iPointer) >= 2 AndAlso HexToChr(html.Substring(iPointer, 2), decodedChar) Then
                            'ok
                            iPointer += 2
                            sRet.Append(decodedChar)
                        Else
                            sRet.Append(sChar)
                        End If
                    Case "+"
                        sRet.Append(" ")
                    Case Else
                        sRet.Append(sChar)
                End Select
            End While
        Catch ex As Exception
            ' An exception stops decoding and the text built so far is returned; the break happens
            ' only with a debugger attached.
            If Debugger.IsAttached Then Debugger.Break()
        End Try
        Return sRet.ToString
    End Function
    ''' <summary>
    ''' Returns False instead of throwing when the two characters are not hex; ASCIIChr is set only
    ''' on success, through Chr of the parsed number.
    ''' </summary>
    Private Function HexToChr(ByVal HexValue As String, ByRef ASCIIChr As String) As Boolean
        Try
            ASCIIChr = Chr(Convert.ToInt32(HexValue, 16))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' States of ParseCSV: WaitingForData lies between fields, ReadingData and ReadingQuotedData
    ''' are inside a value, and WaitingForDelim follows a closing quote.
    ''' </summary>
    Private Enum ParseCSVStates As Integer
        Idle = 0
        WaitingForData
        WaitingForDelim
        ReadingData
        ReadingQuotedData
    End Enum
    ''' <summary>
    ''' Reads one flat run of fields: a separator or CR ends an unquoted value, so several lines
    ''' simply continue the numbering, while a lone LF stays in the value. With no names set,
    ''' "ab,'c,d' , ,x" gives 001=ab, 002=c,d (quoted), 003 empty and 004=x. A separator after the
    ''' last value adds nothing, and a quoted value ends at the next matching quote character.
    ''' </summary>
    Private Function ParseCSV(ByVal value As String) As String
        Dim pEntry As cPackedDataEntry
        Dim State As ParseCSVStates = cPackedData.ParseCSVStates.WaitingForData
        Dim Pntr As Integer = 0
        Dim PosFirst As Integer = 0
        Dim SepCode As Integer = AscW(_CSVSepChar)
        Dim ValueDelimitor As Integer = -1
        Dim FldNr As Integer = 0
        Dim CurrChar As String
        Dim CurrCharCode As Integer
        Dim TrackChanges As Boolean

        ' Tracking is read from the root before clearing and copied to each new entry.
        TrackChanges = Me.TrackChanges
        ClearEntries()
        Try
            While Pntr < value.Length
                'Get currchar (as string and code) and increment pointer
                CurrChar = value.Substring(Pntr, 1)
                CurrCharCode = AscW(CurrChar)
                Pntr += 1
                Select Case State
                    Case ParseCSVStates.WaitingForDelim
                        'We supress lines and outside values for now
                        Select Case CurrCharCode
                            Case SepCode
                                State = ParseCSVStates.WaitingForData
                            Case 9, 32, 10, 13 'ignore tab,space,line ends. Let them = end of data
                            Case Else
                                ' Anything after a closing quote other than whitespace or the
                                ' separator aborts the parse; the fields read so far remain.
                                Return String.Format("?CSV Parse Error, expecting '<' at position {0}", Pntr)
                        End Select
                    Case ParseCSVStates.WaitingForData
                        Select Case CurrCharCode
                            Case SepCode
                                'allow entiny empty values
                                FldNr += 1
                                ' A separator with no value before it makes an empty field, so
                                ' ",a" yields an empty 001 and a as 002.
                                pEntry = New cPackedDataEntry("", GetCSVFieldName(FldNr), 0, False, False)
                                pEntry.TrackChanges = TrackChanges
                                AddEntry(pEntry)

                            Case 39, 34
                                'start quote
                                PosFirst = Pntr + 1
                                State = ParseCSVStates.ReadingQuotedData
                                'need to read until closing quote
                                ValueDelimitor = CurrCharCode

                            Case 32, 9, 10, 13 'ignore tab,space,line ends

                            Case Else
                                ' Pntr is already past this character, so PosFirst - 1 is its
                                ' index and the character belongs to the value.
                                PosFirst = Pntr
                                ValueDelimitor = -1
                                State = ParseCSVStates.ReadingData
                        End Select

                    Case ParseCSVStates.ReadingQuotedData
                        'closing quote results in added entry
                        If CurrCharCode = ValueDelimitor Then
                            FldNr += 1
                            ' For 'ab' the quotes sit at 0 and 3, PosFirst is 2 and Pntr 4, so
                            ' Substring(1, 2) is "ab". And binds tighter than Or and True converts
                            ' to -1, so the flags are Quoted, plus UseSingleQuote when the quote
                            ' was a single one.
                            pEntry = New cPackedDataEntry(value.Substring(PosFirst - 1, Pntr - PosFirst), GetCSVFieldName(FldNr), PackedDataEntryFlagsENUM.Quoted Or PackedDataEntryFlagsENUM.UseSingleQuote And (CurrCharCode = 39), False, False)
                            pEntry.TrackChanges = TrackChanges
                            AddEntry(pEntry)
                            State = ParseCSVStates.WaitingForDelim
                            ValueDelimitor = -1
                        End If
                    Case ParseCSVStates.ReadingData
                        'comma OR linefeed results in added entry
                        If CurrCharCode = SepCode Or CurrCharCode = 13 Then
                            FldNr += 1
                            ' The separator sits at Pntr - 1 and is left out, but spaces before it
                            ' are kept, so "a ,b" gives "a ".
                            pEntry = New cPackedDataEntry(value.Substring(PosFirst - 1, Pntr - PosFirst), GetCSVFieldName(FldNr), 0, False, False)
                            pEntry.TrackChanges = TrackChanges
                            AddEntry(pEntry)
                            State = ParseCSVStates.WaitingForData
                            ValueDelimitor = -1
                        End If
                    Case Else
                        Return String.Format("?CSV Parse Error (inv state) at position {0}", Pntr)
                End Select
            End While
            'end of values. Anything left to add?
            If State = ParseCSVStates.ReadingData Then
                FldNr += 1
                ' At the end no terminator was read, so the length needs one more: for "ab,c"
                ' PosFirst and Pntr are both 4 and Substring(3, 1) is "c".
                pEntry = New cPackedDataEntry(value.Substring(PosFirst - 1, Pntr - PosFirst + 1), GetCSVFieldName(FldNr), 0, False, False)
                pEntry.TrackChanges = TrackChanges
                AddEntry(pEntry)
                State = ParseCSVStates.WaitingForData
                ValueDelimitor = -1
            Else
                ' Reaching the end inside a quoted value is the only state treated as an error
                ' here.
                If State <> ParseCSVStates.WaitingForData And State <> ParseCSVStates.WaitingForDelim Then
                    Return String.Format("?CSV Parse Error at position {0}", Pntr)
                End If
            End If
        Catch ex As Exception
            ' Pntr is incremented before each character is handled, so it is the 1-based position
            ' of the failing character.
            Throw New Exception(String.Format("Exception when Parsing CSV at position {0}", Pntr), ex)
        End Try
        Return "OK"
    End Function

    ''' <summary>
    ''' True only when the format equals exactly that two-bit combination; any extra bit makes it
    ''' False.
    ''' </summary>
    Private Function HasFieldNames() As Boolean
        Return _PackedFormat = (PackedDataFormatsENUM.FormatDataWithFldNames Or PackedDataFormatsENUM.FormatXML)
    End Function
    ''' <summary>
    ''' With nested elements present, the document is loaded from the built XML text so nested
    ''' markup survives, and IncludeAttributes has no effect on that route. A load failure falls
    ''' through to the flat build: a declaration, a root element named after RootEntry, and one
    ''' element with a text child per entry, in list order.
    ''' </summary>
    Public ReadOnly Property GetXMLDocument(Optional ByVal IncludeAttributes As Boolean = False) As System.Xml.XmlDocument
        Get
            Dim doc As New XmlDocument
            If _HasNestedElements Then
                Try
                    ' With no resolver, external DTDs and entities are not fetched while loading.
                    doc.XmlResolver = Nothing
                    doc.LoadXml(Me.XML)
                    Return doc
                Catch ex As Exception
                    If Debugger.IsAttached Then Debugger.Break()
                End Try
            End If
            Dim declaration As System.Xml.XmlNode = doc.CreateNode(XmlNodeType.XmlDeclaration, "", "")
            ' The declaration is appended before the root element because XmlDocument accepts a
            ' declaration only as its first node.
            doc.AppendChild(declaration)
            Dim itemElement As System.Xml.XmlElement
            ' root element


            Dim data As cPackedDataEntry = RootEntry
            ' Element names come straight from FldName, so a name that is not a valid XML name
            ' makes CreateElement throw; the JSON getter turns that into a "?" message.
            itemElement = doc.CreateElement(String.Empty, data.FldName, String.Empty)

            If IncludeAttributes AndAlso (data.HasAttributes) Then
                'rootentry attributes
                For Each pAttr As KeyValuePair(Of String, cPackedDataAttribute) In data.Attributes
                    itemElement.SetAttribute(pAttr.Value.AttrName, pAttr.Value.AttrValue)
                Next
            End If
            data = Nothing

            ' Items
            For I As Integer = 0 To Count - 1
                ' Count is _Entries.Count, equal to _FldNames.Count by AddEntry's check, so every
                ' listed entry is visited in insertion order.
                data = _FldNames(I)
                Dim element As System.Xml.XmlElement = doc.CreateElement(data.FldName)
                ' A text node escapes its content when written, so a "<" in a value appears as
                ' "&lt;" in the output.
                Dim text As System.Xml.XmlText = doc.CreateTextNode(data.Value)
                element.AppendChild(text)
                If IncludeAttributes AndAlso (data.HasAttributes) Then
                    For Each pAttr As KeyValuePair(Of String, cPackedDataAttribute) In data.Attributes
                        element.SetAttribute(pAttr.Value.AttrName, pAttr.Value.AttrValue)
                    Next
                End If
                itemElement.AppendChild(element)
                data = Nothing
            Next

            doc.AppendChild(itemElement)
            Return doc
        End Get
    End Property
    ''' <summary>
    ''' Builds XML by concatenating each entry's own Entry(Format) text, unless the
    ''' FormatXMLUseXMLDocument bit routes it through GetXMLDocument without attributes. The
    ''' no-header bit drops both the declaration and the root tags, leaving only the field elements.
    ''' The CRLF bit puts every part on its own line and indents each field by four spaces.
    ''' </summary>
    Private Function BuildXML(ByVal Format As PackedDataFormatsENUM) As String
        'using StringBuilder.append is approx 20 times faster than StringBuilder.Insert (since insert translate to moving memory)
        Dim sb As New System.Text.StringBuilder("")
        If (Format And PackedDataFormatsENUM.FormatXMLUseXMLDocument) <> 0 Then
            Return GetXMLDocument(False).InnerXml
        End If
        'XML header
        If (Format And PackedDataFormatsENUM.FormatXMLNoHeaderBit) = 0 Then
            If (Format And PackedDataFormatsENUM.FormatXMLCRLF) <> 0 Then
                sb.Append(XMLVersionHeader & vbNewLine)
                sb.Append(RootEntry.GetXMLOpenEntry() & vbNewLine)
            Else
                sb.Append(XMLVersionHeader)
                sb.Append(RootEntry.GetXMLOpenEntry())
            End If
        End If

        Dim J As Integer = _FldNames.Count - 1
        For I As Integer = 0 To J
            If (Format And PackedDataFormatsENUM.FormatXMLCRLF) <> 0 Then

                sb.Append(String.Format("    {0}{1}", _FldNames(I).Entry(Format), vbNewLine))
            Else
                sb.Append(_FldNames(I).Entry(Format))
            End If
        Next
        If (Format And PackedDataFormatsENUM.FormatXMLNoHeaderBit) = 0 Then
            'closing root element
            If (Format And PackedDataFormatsENUM.FormatXMLCRLF) <> 0 Then
                sb.Append(RootEntry.GetXMLClosingEntry() & vbNewLine)
            Else
                sb.Append(RootEntry.GetXMLClosingEntry())
            End If
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Maps the loaded _XMLDoc onto the entries: the single root element becomes RootEntry with its
    ''' attributes, and each child element becomes one entry with its attributes. It returns
    ''' "UseInternal" for shapes it cannot map (a second root, other top-level node types,
    ''' non-element children), which ParseXML treats as a cue to reparse with ParseXMLInternal. It
    ''' needs ParseXML to have loaded _XMLDoc first and adds to the existing entries without
    ''' clearing them.
    ''' </summary>
    Public Function CopyXMLDocToPackedData() As String
        If Not _XMLDoc.HasChildNodes Then
            Return True
        End If
        Dim RootElement As XmlElement = Nothing
        For Each X As Object In _XMLDoc.ChildNodes
            If TypeOf X Is XmlElement Then
                If RootElement Is Nothing Then
                    RootElement = CType(X, XmlElement)
                Else
                    Debug.Print("CPackedData.CopyXMLDocToPackedData,(too many roots)")
                    Return "UseInternal"
                End If
                Continue For
            End If
            ' Declarations and comments at the top level are skipped; with PreserveWhitespace left
            ' False, LoadXml drops insignificant whitespace, so it does not reach this test.
            If TypeOf X Is XmlDeclaration Or TypeOf X Is XmlComment Then Continue For
            Debug.Print("CPackedData.CopyXMLDocToPackedData,Unknown node type")
            Return "UseInternal"
        Next
        With RootElement
            ' Replacing RootEntry means tracking afterwards depends on whether the document's root
            ' carries a trackchanges attribute.
            RootEntry = New cPackedDataEntry("", .Name, 0, False, False)
            For Each a As XmlAttribute In .Attributes
                RootEntry.AddAttribute(a.Name, a.Value)
            Next
        End With
        Dim childElement As XmlElement
        Dim NewEntry As cPackedDataEntry
        For Each child As Object In RootElement.ChildNodes
            ' Text, comments or CDATA directly under the root send the whole document to the
            ' internal parser.
            If Not TypeOf child Is XmlElement Then
                Return "UseInternal"
            End If
            childElement = CType(child, XmlElement)
            ' Branches by child count: "<a/>" gives an empty value and "<a>1</a>" gives that text.
            ' Both more than one child and a single non-text child, as in "<a><b/></a>", build the
            ' entry from the element itself, and only the single non-text case marks
            ' _HasNestedElements.
            If childElement.ChildNodes.Count = 0 Then
                NewEntry = New cPackedDataEntry("", childElement.Name, 0, False, False)
            ElseIf childElement.ChildNodes.Count <> 1 Then
                NewEntry = New cPackedDataEntry(childElement)
            ElseIf TypeOf childElement.ChildNodes(0) Is XmlText Then
                NewEntry = New cPackedDataEntry(childElement.ChildNodes(0).Value, childElement.Name, 0, False, False)
            Else
                NewEntry = New cPackedDataEntry(childElement)
                _HasNestedElements = True
            End If
            For Each a As XmlAttribute In childElement.Attributes
                NewEntry.AddAttribute(a.Name, a.Value)
            Next
            Me.AddEntry(NewEntry)
        Next
        ' Accepting here makes the loaded values the unchanged baseline for tracking.
        AcceptChanges()
        Return "OK"
    End Function
    ''' <summary>
    ''' Tries the DOM route first. A load error, an exception while copying, or "UseInternal" falls
    ''' back to ParseXMLInternal on the same text, and any other result of the copy, "OK" included,
    ''' is returned as is.
    ''' </summary>
    Private Function ParseXML(ByVal Value As String, Optional ByVal format As PackedDataFormatsENUM = Nothing) As String
        Try
            _XMLDoc = New XmlDocument
            ' With no resolver, DTDs and external entities are not fetched.
            _XMLDoc.XmlResolver = Nothing
            _XMLDoc.LoadXml(Value)
            Dim Res As String = CopyXMLDocToPackedData()
            If Res <> "UseInternal" Then Return Res
        Catch ex As Exception
            Debug.Print(ex.Message)
            If Debugger.IsAttached Then Debugger.Break()
            'ignore errors and fallback to custom parser
        End Try
        _XMLDoc = Nothing
        ' ParseXMLInternal clears the entries and rebuilds the root itself, so anything the failed
        ' DOM copy added is dropped.
        Return ParseXMLInternal(Value, format)
    End Function
    ''' <summary>
    ''' The main states drive ParseXMLInternal; the attribute states are held in attrState while the
    ''' main state is ReadingAttrList.
    ''' </summary>
    Private Enum ParseXMLStates
        Idle = 0
        WaitingForToken
        ReadingToken
        ReadingAttrList
        ReadingValue
        WaitingForEndTokenSlash
        ReadingEndToken
        ReadingInLineEndToken
        ReadingCDATA
        ReadingXMLDeclaration
        EndParse
        ReadingComment
        WaitingForAttrToken
        ReadingAttrToken
        WaitingAttrStartQuote
        ReadingAttrValue
        WaitingAttrEndQuote
    End Enum
    ''' <summary>
    ''' Character-by-character parser for two levels: each top-level element becomes one field, and
    ''' anything inside it, even other elements, is kept as raw text in its value. LenChk counts
    ''' nested tags, so a field ends only at a closing tag matching TagName with the count back at
    ''' zero. "&lt;a&gt;1&lt;/a&gt;&lt;b&gt;2&lt;/b&gt;" gives a=1 and b=2, while
    ''' "&lt;data&gt;&lt;x&gt;1&lt;/x&gt;&lt;/data&gt;" gives one field data with value
    ''' "&lt;x&gt;1&lt;/x&gt;".
    ''' </summary>
    Private Function ParseXMLInternal(ByVal Value As String, Optional ByVal format As PackedDataFormatsENUM = Nothing) As String
        Dim state As ParseXMLStates = cPackedData.ParseXMLStates.WaitingForToken
        Dim PntrThis As Integer = 0
        Dim PntrNext As Integer = 0
        Dim TokenLen As Integer
        Dim TokenStart As Integer = 0
        Dim AttrNameStart As Integer
        Dim AttrNameLen As Integer
        Dim AttrValueStart As Integer
        Dim AttrValueLen As Integer
        Dim attrState As ParseXMLStates = cPackedData.ParseXMLStates.Idle
        Dim ValueStart As Integer = 0
        Dim ValueLen As Integer = 0
        Dim EndTokenLen As Integer = 0
        Dim EndTokenStart As Integer = 0
        Dim CurrChar As String
        Dim TagName As String = String.Empty
        Dim LineNr As Integer = 1
        Dim CurPos As Integer = 0
        Dim LenChk As Integer = 0
        Dim TrackChanges As Boolean = Me.TrackChanges
        Dim tagStack As New Stack(Of cPackedDataEntry)
        Dim AttributeList As Dictionary(Of String, cPackedDataAttribute) = Nothing
        Dim CommentStage As Short
        If LoggingEnabled Then
            RaiseEvent Log("ParseXML Started")
        End If
        ' Only a declaration at the very start is skipped, up to its first ">". A later "<?xml
        ' ...?>" with attributes is read as a token and stored as a field named ?xml.
        If Value.Substring(PntrThis).StartsWith("<?xml") Then
            PntrThis = Value.Substring(PntrThis).IndexOf(">") + 1
        End If

        ' The root is always reset to "data" here, so a root element in the text is read as an
        ' ordinary field, not as RootEntry.
        ClearEntries()
        CreateRootEntry("data", False)
        Dim pEntry As cPackedDataEntry
        CurPos = PntrThis
        Try
            While PntrThis < Value.Length
                CurrChar = Value.Substring(PntrThis, 1)
                PntrThis += 1
                CurPos += 1
                Select Case state
                    Case ParseXMLStates.WaitingForToken
                        Select Case CurrChar
                            Case "<"
                                state = ParseXMLStates.ReadingToken
                                TokenStart = PntrThis
                                AttributeList = Nothing
                            ' CR and LF each advance LineNr, so a CRLF line break adds two to the
                            ' line shown in error messages.
                            Case vbCr, vbLf
                                LineNr += 1
                                CurPos = 0
                            ' Only single spaces, hyphens and line ends may sit between elements;
                            ' a tab or stray text returns the error below.
                            Case " ", "  ", "-" 'ignore spaces and ,lazily, hyphens between tokens
                            Case Else
                                Return String.Format("?XML Parse Error, expecting '<' at position {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1)
                        End Select
                    Case ParseXMLStates.ReadingToken
                        'token end when char is close tag,space (xmlns etc) or linefeed
                        Select Case CurrChar
                            Case ">", " "

                                ' TokenStart is the index after "<" and PntrThis is one past the
                                ' ending character, so for "<ab>" at the start TokenStart is 1,
                                ' PntrThis 4 and TokenLen 2.
                                TokenLen = (PntrThis - TokenStart - 1)
                                TagName = Value.Substring(TokenStart, TokenLen)
                                'if ">" entry ends, othervise we read attributes (or a special token)
                                If CurrChar = ">" Then
                                    ' A bare "<?xml>" is skipped; one with attributes is handled
                                    ' in the attribute-list state instead.
                                    If TagName.ToUpper = "?XML" Then
                                        'skip deckaration
                                        state = ParseXMLStates.WaitingForToken
                                    Else
                                        state = ParseXMLStates.ReadingValue
                                        attrState = ParseXMLStates.Idle
                                        ValueStart = PntrThis
                                    End If
                                Else
                                    state = ParseXMLStates.ReadingAttrList
                                    AttrNameStart = PntrThis
                                    attrState = ParseXMLStates.WaitingForAttrToken
                                End If
                            'close
                            Case "/"
                                ' Only for exactly FormatXML: "</data>" met where a new element
                                ' should start ends the parse at the next character, returning OK
                                ' without the AcceptChanges call of the normal end.
                                If _PackedFormat = PackedDataFormatsENUM.FormatXML Then
                                    If PntrThis = (TokenStart + 1) AndAlso Value.Substring(PntrThis, 5) = "data>" Then
                                        state = ParseXMLStates.EndParse
                                    End If
                                End If
                            Case "!"
                                'Must be "<!...", read token until >
                                If PntrThis - TokenStart <> 1 Then
                                    Return String.Format("?XML Parse Error,Invalid char '!' at offset {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1)
                                Else
                                    ' "<!" must be followed by "--". Stages 1 and 2 check the two
                                    ' hyphens, and stages 3 to 5 scan for "-->", dropping back to
                                    ' 3 on any near miss, so "<!-- a - b -->" is skipped whole.
                                    state = ParseXMLStates.ReadingComment
                                    CommentStage = 1
                                End If
                        End Select
                    Case ParseXMLStates.ReadingComment
                        Select Case CommentStage
                            Case 1, 2
                                If CurrChar <> "-" Then
                                    Return String.Format("?XML Parse Error,Invalid token or misformed comment at offset {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1)
                                End If
                                CommentStage += 1S
                            Case 3
                                'waiting for first hyphen
                                If CurrChar = "-" Then CommentStage += 1S
                            Case 4
                                'second hyphen (must be followed by ">")
                                If CurrChar = "-" Then
                                    CommentStage += 1S
                                Else
                                    'no, something wrong.. Let it end anyway
                                    CommentStage = 3
                                End If
                            Case 5
                                If CurrChar = ">" Then
                                    state = ParseXMLStates.WaitingForToken
                                Else
                                    CommentStage = 3
                                End If
                            Case Else
                                Throw New Exception(String.Format("*Bug*Invalid CommentStage {0}", CommentStage))
                        End Select
                    Case ParseXMLStates.WaitingForEndTokenSlash
                        'Could be EndTag </tagname> OR value 
                        'Test if we're indeed reading a new endtag <tagname>
                        Select Case CurrChar
                            Case "/"
                                state = ParseXMLStates.ReadingEndToken
                                EndTokenStart = PntrThis
                            ' A second "<" straight after a "<" in a value pushes an entry for the
                            ' current tag and starts a new token; any later such pair returns the
                            ' too-many-levels message.
                            Case "<"
                                If tagStack.Count >= 1 Then
                                    Return String.Format("?XML Parse Error,Too many levels (root+data only) at position {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1)
                                End If
                                pEntry = New cPackedDataEntry("", TagName, 0, False, False)
                                pEntry.SetAttributeList(AttributeList)
                                tagStack.Push(pEntry)
                                state = ParseXMLStates.ReadingToken
                                TokenStart = PntrThis
                                AttributeList = Nothing
                            Case "!"
                                'Test for <![CDATA[xxxxxx]]>
                                If PntrThis + 7 <= Value.Length Then
                                    If Value.Substring(PntrThis, 7) = "[CDATA[" Then
                                        Dim CDataEnd As Integer = Value.IndexOf("]]>", PntrThis)
                                        If CDataEnd = -1 Then 'error
                                            Return String.Format("?XML Parse Error,Unterminated CDATA at position {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1)
                                        End If
                                        If AttributeList Is Nothing Then
                                            AttributeList = New Dictionary(Of String, cPackedDataAttribute)
                                        End If
                                        If AttributeList.ContainsKey("cdata") Then
                                            Return String.Format("?XML Parse Error,Multiple CDATA defined at position {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1)
                                        End If
                                        AttributeList.Add("cdata", New cPackedDataAttribute(Value.Substring(PntrThis + 7, CDataEnd - PntrThis - 7), "CDATA"))
                                        PntrThis = CDataEnd + 3
                                        state = ParseXMLStates.ReadingValue
                                    Else
                                        'not CDATA, just normal value
                                        state = ParseXMLStates.ReadingValue
                                    End If
                                Else
                                    state = ParseXMLStates.ReadingValue
                                End If
                            Case Else
                                ' Any other character means the "<" opened a nested tag inside the
                                ' value; LenChk counts it so its closing tag is not taken for the
                                ' end of the field.
                                LenChk += 1
                                state = ParseXMLStates.ReadingValue
                        End Select

                    Case ParseXMLStates.ReadingEndToken
                        Select Case CurrChar
                            Case ">"
                                'end of end token
                                EndTokenLen = PntrThis - EndTokenStart - 1
                                state = ParseXMLStates.WaitingForToken
                                ' A closing tag with another name closes a nested tag and lowers
                                ' LenChk. An empty name (from "<a />") or the matching name ends
                                ' the field when LenChk is zero.
                                If EndTokenLen > 0 AndAlso (TagName <> Value.Substring(EndTokenStart, EndTokenLen)) Then
                                    'hmm, <.../> tag?
                                    state = ParseXMLStates.ReadingValue
                                    LenChk -= 1
                                Else
                                    ' A nested tag of the same name is handled by the count: in
                                    ' "<a><a>1</a></a>" the first "</a>" only brings LenChk from 1
                                    ' to 0, and the second ends field a with value "<a>1</a>".
                                    If LenChk = 0 Then
                                        'no tags in value
                                        If (_PackedFormat And PackedDataFormatsENUM.FormatXML) <> 0 Then
                                            pEntry = New cPackedDataEntry(cHtmlEncoder.DecodeValue(Value.Substring(ValueStart, ValueLen)), TagName, 0, False, False)
                                        Else
                                            pEntry = New cPackedDataEntry(Value.Substring(ValueStart, ValueLen), TagName, 0, False, False)
                                        End If
                                        pEntry.SetAttributeList(AttributeList)
                                        AddEntry(pEntry)
                                        RaiseEvent EntryAdded(pEntry)
                                    Else
                                        LenChk -= 1
                                        'keep as value
                                        state = ParseXMLStates.ReadingValue
                                    End If
                                End If
                        End Select

                    Case ParseXMLStates.ReadingAttrList
                        Select Case attrState
                            Case ParseXMLStates.WaitingForAttrToken
                                Select Case CurrChar
                                    Case ">"
                                        'end of attributes
                                        state = ParseXMLStates.ReadingValue
                                        ValueStart = PntrThis
                                        attrState = ParseXMLStates.Idle
                                        ' An "<?xml ...?>" token with attributes becomes a field
                                        ' of its own, and the parser goes back to waiting for the
                                        ' next element.
                                        If TagName.ToUpper = "?XML" Then
                                            Dim pDeclEntry As New cPackedDataEntry("", TagName, 0, False, False)
                                            pDeclEntry.SetAttributeList(AttributeList)
                                            AddEntry(pDeclEntry)
                                            RaiseEvent EntryAdded(pDeclEntry)
                                            state = ParseXMLStates.WaitingForToken
                                        End If
                                    Case " "
                                    Case "?" 'allow for "ending" within < at the end..
                                        If TagName.ToUpper <> "?XML" Then
                                            Throw New Exception(String.Format("Found '?' when not in <?xml> token at position {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1))
                                        End If
                                    ' A "/" among attributes marks a self-closing tag such as "<a
                                    ' />" or "<a id="1"/>", which ends as a field with an empty
                                    ' value and the attributes read so far.
                                    Case "/"
                                        'Start end
                                        state = ParseXMLStates.ReadingEndToken
                                        EndTokenStart = PntrThis
                                        ValueLen = 0
                                    Case Else
                                        ' The attribute name starts at this character;
                                        ' AttrNameStart is one past it, hence the - 1 when the
                                        ' name is cut out.
                                        attrState = ParseXMLStates.ReadingAttrToken
                                        AttrNameStart = PntrThis
                                End Select
                            Case ParseXMLStates.ReadingAttrToken
                                Select Case CurrChar
                                    Case "="
                                        ' The name runs up to the "=" and is trimmed later, so
                                        ' spaces before "=" are tolerated, but the next character
                                        ' must be a double quote: a single quote or a space after
                                        ' "=" throws.
                                        AttrNameLen = PntrThis - AttrNameStart
                                        attrState = ParseXMLStates.WaitingAttrStartQuote
                                End Select
                            Case ParseXMLStates.WaitingAttrStartQuote
                                If CurrChar = vbQuote Then
                                    attrState = ParseXMLStates.ReadingAttrValue
                                    AttrValueStart = PntrThis
                                Else
                                    Throw New Exception(String.Format("Missing attribute start quote at offset {0},Line {1}.{2}", PntrThis, LineNr, CurPos + 1))
                                End If
                            Case ParseXMLStates.ReadingAttrValue
                                If CurrChar = vbQuote Then
                                    AttrValueLen = PntrThis - AttrValueStart - 1
                                    attrState = ParseXMLStates.WaitingForAttrToken
                                    If AttributeList Is Nothing Then AttributeList = New Dictionary(Of String, cPackedDataAttribute)
                                    ' Names are compared lower-cased, so id and ID on one element
                                    ' count as duplicates.
                                    Dim attrName As String = Value.Substring(AttrNameStart - 1, AttrNameLen).ToLower.Trim
                                    If AttributeList.ContainsKey(attrName) Then
                                        Throw New Exception(String.Format("Duplicate attribute {0}  at offset {1},Line {2}.{3}, last token:{4}", attrName, PntrThis, LineNr, CurPos + 1, TagName))
                                    End If
                                    AttributeList.Add(attrName, New cPackedDataAttribute(Value.Substring(AttrValueStart, AttrValueLen), attrName))

                                End If
                        End Select
                    ' Everything up to the next "<" belongs to the value. ValueLen is fixed there
                    ' and extended at each later "<" while the value contains nested tags.
                    Case ParseXMLStates.ReadingValue 'Linefeed etc in value
                        Select Case CurrChar
                            Case "<"
                                ValueLen = PntrThis - ValueStart - 1
                                state = ParseXMLStates.WaitingForEndTokenSlash
                        End Select
                    Case ParseXMLStates.EndParse
                        Return "OK" 'and stop parsing...
                    Case Else
                        'ignore for now
                End Select
            End While
        Catch ex As Exception
            ' Every exception, including those thrown by the attribute states, is rewrapped with
            ' the position, line and last tag name.
            Throw New Exception(String.Format("Exception when Parsing XML at position {0},Line {1}.{2}, Last Token:{3}" & vbNewLine & ex.Message, PntrThis, LineNr, CurPos + 1, TagName), ex)
        End Try
        ' Only ending between elements counts as complete; ending inside a tag, value or comment
        ' returns the incomplete-termination message.
        If state = ParseXMLStates.WaitingForToken Then
            AcceptChanges()
            Return "OK"
        End If
        'xml parse eror, ender state (don't wanna look up literals ATM :o)
        Return String.Format("?XML Parse Error, incomplete termination at position {0},Line {1}.{2}, Last Token:{3}", PntrThis, LineNr, CurPos + 1, TagName)
    End Function

    ''' <summary>
    ''' Picks the output by bits in order: the XML bit wins, then CSV, else the packed layout, with
    ''' "N" written only under the same named-only test ParseData uses. The count is written with
    ''' "000" and ParseData reads exactly three digits, so the layout reads back only with at most
    ''' 999 entries. The encrypted bit wraps any of these as "#" plus the encrypted text.
    ''' </summary>
    Private Function BuildPackedData(ByVal Format As PackedDataFormatsENUM, Optional ByVal Key As String = Nothing) As String
        Dim sb As New System.Text.StringBuilder("")
        If _Entries Is Nothing Then Return String.Empty
        If (Format And PackedDataFormatsENUM.FormatXML) <> 0 Then
            sb.Append(BuildXML(Format))
        Else
            If (Format And PackedDataFormatsENUM.CSVFormat) <> 0 Then
                ' The CSV property builds with CSVFormat, so other bits in Format do not change
                ' CSV output.
                sb.Append(CSV)
            Else
                If (Format And (PackedDataFormatsENUM.FormatDataWithFldNames Or PackedDataFormatsENUM.FormatXMLNonVerboseBit Or PackedDataFormatsENUM.FormatXMLUseXMLDocument Or PackedDataFormatsENUM.FormatXMLCRLF _
                                Or PackedDataFormatsENUM.CSVFormat Or PackedDataFormatsENUM.CSVFormatHeader Or PackedDataFormatsENUM.DataArray Or PackedDataFormatsENUM.FormatXMLNoHeader)) = PackedDataFormatsENUM.FormatDataWithFldNames Then
                    sb.Append("N")
                End If
                sb.Append(_FldNames.Count.ToString("000"))
                Try
                    For I As Integer = 0 To _FldNames.Count - 1
                        sb.Append(_FldNames(I).Entry(Format))
                    Next
                Catch ex As Exception
                    Throw New Exception("Exception when creating PackedData", ex)
                End Try

            End If
        End If
        'Encrypt if requested
        If (Format And PackedDataFormatsENUM.FormatEncrypted) <> 0 Then
            ' The "#" marker is what ParseData looks for before decrypting.
            Return "#" & cCrypto.CreateCrypto(Key, False).Encrypt(sb.ToString, False)
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' PackedData() with no argument writes in this format.
    ''' </summary>
    Public ReadOnly Property PackedFormat As PackedDataFormatsENUM
        Get
            Return _PackedFormat
        End Get
    End Property
    ''' <summary>
    ''' Case-insensitive, like every name lookup here, because keys are stored lower-cased.
    ''' </summary>
    Public Function Contains(ByVal fldname As String) As Boolean
        If _Entries Is Nothing Then Return False
        Return _Entries.ContainsKey(fldname.ToLower)
    End Function
    ''' <summary>
    ''' A missing name gives an empty string, the same as a field that is present but empty.
    ''' </summary>
    Public ReadOnly Property [GetValue](ByVal FldName As String) As String
        Get
            If _Entries Is Nothing Then Return String.Empty
            If _Entries.ContainsKey(FldName.ToLower) Then Return _Entries(FldName.ToLower).Value
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Set only by the Value setter within this class; callers may set or clear it freely.
    ''' </summary>
    Public Property Dirty As Boolean
        Get
            Return _Dirty
        End Get
        Set(value As Boolean)
            _Dirty = value
        End Set
    End Property
    ''' <summary>
    ''' The setter updates an existing field or appends a new one at the end of the list, and marks
    ''' the object dirty. With indexed fields on, setting a repeated name changes its first
    ''' occurrence rather than adding a copy.
    ''' </summary>
    Public Property Value(ByVal FieldName As String) As String
        Get
            Return GetValue(FieldName)
        End Get
        Set(value As String)
            If _Entries.ContainsKey(FieldName.ToLower) Then
                _Entries(FieldName.ToLower).Value = value
            Else
                AddEntry(New cPackedDataEntry(value, FieldName, Nothing, True, TrackChanges))
            End If
            _Dirty = True
        End Set
    End Property

    ''' <summary>
    ''' -1 means the stored format; Key is only needed when the chosen format has the encrypted bit.
    ''' </summary>
    Public ReadOnly Property PackedData(Optional ByVal ReturnFormat As PackedDataFormatsENUM = -1, Optional ByVal Key As String = Nothing) As String
        Get
            If ReturnFormat = -1 Then
                Return BuildPackedData(_PackedFormat, Key)
            Else
                Return BuildPackedData(ReturnFormat, Key)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Out-of-range reads give an empty string and out-of-range writes are ignored; writes through
    ''' this indexer do not set Dirty.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As String
        Get
            If Index < 0 Or Index >= _FldNames.Count Then Return String.Empty
            Return _FldNames(Index).Value
        End Get
        Set(value As String)
            If Index >= 0 And Index < _FldNames.Count Then
                _FldNames(Index).Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Index 0 reads the field itself, and a higher Index reads the numbered copy AddEntry made:
    ''' after three x fields, Item("x", 1) reads x_2, Item("x", 2) reads x_3 and Item("x", 3) is
    ''' empty. A missing name with Index above 0 throws from the dictionary indexer. The setter
    ''' ignores Index and always writes the base name.
    ''' </summary>
    Default Public Property Item(ByVal FieldName As String, Optional ByVal Index As Integer = 0) As String
        Get
            If Index = 0 Then Return Value(FieldName)
            Dim FldEntry As cPackedDataEntry = _Entries(FieldName.ToLower)
            If Not FldEntry.isIndexedField Then
                Return String.Empty
            End If
            If Index >= FldEntry.DupCnt Then Return String.Empty 'accept 1 but not 0!
            Return _Entries(FieldName.ToLower & "_" & (Index + 1)).Value
        End Get
        Set(value As String)
            Me.Value(FieldName) = value
        End Set
    End Property
    ''' <summary>
    ''' An empty value or an out-of-range index returns ValueIfNull.
    ''' </summary>
    Public Function GetString(ByVal Index As Integer, Optional ByVal ValueIfNull As String = "") As String
        If Item(Index).Length = 0 Then Return ValueIfNull
        Return Item(Index)
    End Function
    Public Function GetString(ByVal FieldName As String, Optional ByVal ValueIfNull As String = "", Optional ByVal Index As Integer = 0) As String
        If Item(FieldName, Index).Length = 0 Then Return ValueIfNull
        Return Item(FieldName, Index)
    End Function
    ''' <summary>
    ''' Text that Integer.TryParse rejects, including empty or out-of-range text, returns
    ''' ValueIfNull.
    ''' </summary>
    Public Function GetInteger(ByVal Index As Integer, Optional ByVal ValueIfNull As Integer = 0) As Integer
        Dim RetVal As Integer
        If Not Integer.TryParse(Item(Index), RetVal) Then Return ValueIfNull
        Return RetVal
    End Function
    Public Function GetInteger(ByVal FieldName As String, Optional ByVal ValueIfNull As Integer = 0, Optional ByVal Index As Integer = 0) As Integer
        Dim RetVal As Integer
        If Not Integer.TryParse(Item(FieldName, Index), RetVal) Then Return ValueIfNull
        Return RetVal
    End Function
    ''' <summary>
    ''' ValueIfNull is an Integer converted to Short on return, so it must lie within the Short
    ''' range.
    ''' </summary>
    Public Function GetInt16(ByVal Index As Integer, Optional ByVal ValueIfNull As Integer = 0) As Short
        Dim RetVal As Short
        If Not Short.TryParse(Item(Index), RetVal) Then Return ValueIfNull
        Return RetVal
    End Function
    Public Function GetInt16(ByVal FieldName As String, Optional ByVal ValueIfNull As Integer = 0, Optional ByVal Index As Integer = 0) As Short
        Dim RetVal As Short
        If Not Short.TryParse(Item(FieldName, Index), RetVal) Then Return ValueIfNull
        Return RetVal
    End Function

    ''' <summary>
    ''' Double.TryParse uses the current culture, so the accepted decimal separator depends on the
    ''' thread's culture.
    ''' </summary>
    Public Function GetDouble(ByVal Index As Integer, Optional ByVal ValueIfNull As Double = 0.0R) As Double
        Dim RetVal As Double
        If Not Double.TryParse(Item(Index), RetVal) Then Return ValueIfNull
        Return RetVal
    End Function
    Public Function GetDouble(ByVal FieldName As String, Optional ByVal ValueIfNull As Double = 0.0R, Optional ByVal Index As Integer = 0) As Double
        Dim RetVal As Double
        If Not Double.TryParse(Item(FieldName, Index), RetVal) Then Return ValueIfNull
        Return RetVal
    End Function
    ''' <summary>
    ''' SeqNr 0 marks a field with no copies, SeqNr 1 the first field of a repeated group, and
    ''' higher values its copies, which find the group's count through RootIndex. With three x
    ''' fields, each of their indexes returns 3.
    ''' </summary>
    Public ReadOnly Property ItemCount(ByVal Index As Integer) As Integer
        Get
            If Index < 0 Or Index >= _FldNames.Count Then Return 0
            With _FldNames(Index)
                If .SeqNr = 0 Then Return 1
                If .SeqNr = 1 Then Return .DupCnt
                Return _FldNames(.RootIndex).DupCnt
            End With
        End Get
    End Property

    ''' <summary>
    ''' An unknown name returns 0, the function's default value when no Return runs.
    ''' </summary>
    Public ReadOnly Property ItemCount(ByVal Fieldname As String) As Integer
        Get
            If _Entries.ContainsKey(Fieldname.ToLower) Then
                Return ItemCount(_Entries(Fieldname.ToLower).Index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Out of range gives Nothing, that is, no flags.
    ''' </summary>
    Public ReadOnly Property Flags(ByVal Index As Integer) As PackedDataEntryFlagsENUM
        Get
            If Index < 0 Or Index >= _FldNames.Count Then Return Nothing
            Return _FldNames(Index).Flags
        End Get
    End Property
    ''' <summary>
    ''' There is no range check, so an invalid index throws from the list.
    ''' </summary>
    Public ReadOnly Property PackedEntry(ByVal index As Integer) As cPackedDataEntry
        Get
            Return _FldNames(index)
        End Get
    End Property
    ''' <summary>
    ''' Unknown names give Nothing instead of throwing.
    ''' </summary>
    Public ReadOnly Property PackedEntry(ByVal FieldName As String) As cPackedDataEntry
        Get
            If Exists(FieldName.ToLower) Then
                Return _Entries(FieldName.ToLower)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the entry's XML text form, whatever the object's format.
    ''' </summary>
    Public ReadOnly Property Entry(ByVal index As Integer) As String
        Get
            Return _FldNames(index).Entry(PackedDataFormatsENUM.FormatXML)
        End Get
    End Property
    Public ReadOnly Property Entry(ByVal FieldName As String) As String
        Get
            If Exists(FieldName) Then
                Return _Entries(FieldName.ToLower).Entry(PackedDataFormatsENUM.FormatXML)
            End If
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' One string per entry in list order, each built in the requested format.
    ''' </summary>
    Public ReadOnly Property Entries(Optional ByVal Format As PackedDataFormatsENUM = PackedDataFormatsENUM.FormatXML) As String()
        Get
            Dim RetVal(_FldNames.Count - 1) As String
            For I As Integer = 0 To _FldNames.Count - 1
                RetVal(I) = _FldNames(I).Entry(Format)
            Next
            Return RetVal
        End Get
    End Property
    Public ReadOnly Property Items() As String()
        Get
            Dim RetVal(_FldNames.Count - 1) As String
            For I As Integer = 0 To _FldNames.Count - 1
                RetVal(I) = Item(I)
            Next
            Return RetVal
        End Get

    End Property
    ''' <summary>
    ''' There is no range check here, unlike Item.
    ''' </summary>
    Public ReadOnly Property FldName(ByVal Index As Integer) As String
        Get
            Return _FldNames(Index).FldName
        End Get

    End Property
    ''' <summary>
    ''' Names come in insertion order, with numbered copies included under their _n suffix.
    ''' </summary>
    Public ReadOnly Property FldNames() As String()
        Get
            Dim RetVal(_FldNames.Count - 1) As String
            For I As Integer = 0 To _FldNames.Count - 1
                RetVal(I) = _FldNames(I).FldName
            Next
            Return RetVal
        End Get
    End Property
    ''' <summary>
    ''' Replaces both collections together so they stay in step; RootEntry and the format are left
    ''' as they are.
    ''' </summary>
    Private Sub ClearEntries()
        _Entries = New SortedDictionary(Of String, cPackedDataEntry)
        _FldNames = New List(Of cPackedDataEntry)
    End Sub
    ''' <summary>
    ''' Keys on the lower-cased name, and a repeat is refused unless indexed fields are allowed.
    ''' When they are, the first field becomes the group's SeqNr 1 entry and the new one is renamed
    ''' with the next number: adding x three times stores x, x_2 and x_3, with DupCnt 3 on x. The
    ''' passed entry itself is renamed and given its Index, the position it takes in _FldNames.
    ''' </summary>
    Public Sub AddEntry(ByVal Entry As cPackedDataEntry)
        Dim LastEntry As cPackedDataEntry
        'Check/handler dupes first.
        'if exits try add _nr
        If _Entries.ContainsKey(Entry.FldName.ToLower) Then
            If _AllowIndexedFields Then
                LastEntry = _Entries(Entry.FldName.ToLower)
                With LastEntry
                    'if not alrweady indexed, similate entry "0"
                    If .DupCnt = 0 Then .DupCnt = 1
                    .DupCnt += 1
                    .SeqNr = 1 'default to 1 (root)
                End With
                With Entry
                    .FldName &= "_" & LastEntry.DupCnt
                    .SeqNr = LastEntry.DupCnt
                    .RootIndex = LastEntry.Index
                End With
            Else
                Throw New Exception("Duplicate fieldname:" & Entry.Entry(PackedDataFormatsENUM.FormatXML))
            End If
        Else
            Entry.SeqNr = 0
        End If
        Entry.Index = _Entries.Count
        ' If the numbered name already exists as a real field, such as one literally called x_2,
        ' SortedDictionary.Add throws before anything reaches _FldNames.
        _Entries.Add(Entry.FldName.ToLower, Entry)
        _FldNames.Add(Entry)
        ' Guards the rule every positional accessor relies on: both collections hold the same
        ' entries in the same number.
        If _Entries.Count <> _FldNames.Count Then
            Throw New Exception("(*BUG*)PackeData:Entries and FldNames out of sync in cConfig.AddEntry")
        End If
    End Sub
    ''' <summary>
    ''' Same case-insensitive test as Contains.
    ''' </summary>
    Public Function Exists(ByVal FieldName As String) As Boolean
        Return _Entries.ContainsKey(FieldName.ToLower)
    End Function
    ''' <summary>
    ''' Plain name=value strings in list order, with neither part escaped.
    ''' </summary>
    Public ReadOnly Property List() As String()
        Get
            Dim RetVal(_FldNames.Count - 1) As String
            For I As Integer = 0 To _FldNames.Count - 1
                RetVal(I) = _FldNames(I).FldName & "=" & _FldNames(I).Value
            Next
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' Copies by writing this object as XML and parsing it into a new one, so no entry objects are
    ''' shared. The copy starts from the empty-text constructor and reports FormatXML, and the XML
    ''' setter's default leaves indexed fields off. Event handlers, CSV settings and LoggingEnabled
    ''' are not carried over.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim XMLData As String = Me.XML
        Dim NewPData As New cPackedData("", Nothing, Nothing, Nothing, ",", False, "", False)
        NewPData.XML = XMLData
        Return NewPData
    End Function


End Class
