<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class PackedDataTests

    ' XML read (declaration, root attributes, fields, field attributes) and written in each format.
    <Fact>
    Public Sub XmlReadAndWrittenInEachFormat()
        Dim pd As New cPackedData("<?xml version=""1.0""?><rec id=""7""><Name type=""x"">Bob &amp; Co</Name><Age>42</Age></rec>")
        Assert.Equal("Bob & Co", pd.Value("Name"))
        Assert.Equal("7", pd.RootEntry.Attr("id"))
        Assert.Equal("x", pd.PackedEntry("Name").Attr("type"))
        Assert.Equal("<?xml version=""1.0"" encoding=""utf-8""?><rec id=""7""><Name type=""x"">Bob &amp; Co</Name><Age>42</Age></rec>", pd.XML)
        Assert.Equal("<Name type=""x"">Bob &amp; Co</Name><Age>42</Age>", pd.XML(False, PackedDataFormatsENUM.FormatXMLNoHeader))
        Assert.Equal("<?xml version=""1.0"" encoding=""utf-8""?><rec id=""7""><Name type=""x"">Bob &amp; Co</><Age>42</></rec>", pd.XML(False, PackedDataFormatsENUM.FormatXMLNonVerbose))
        Assert.Equal("<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<rec id=""7"">" & vbCrLf & "    <Name type=""x"">Bob &amp; Co</Name>" & vbCrLf & "    <Age>42</Age>" & vbCrLf & "</rec>" & vbCrLf,
                     pd.XML(False, PackedDataFormatsENUM.FormatXML Or PackedDataFormatsENUM.FormatXMLCRLF))
        Assert.Equal("<?xml version=""1.0""?><rec><Name>Bob &amp; Co</Name><Age>42</Age></rec>", pd.XML(False, PackedDataFormatsENUM.FormatXML Or PackedDataFormatsENUM.FormatXMLUseXMLDocument))
        Dim doc As Xml.XmlDocument = pd.GetXMLDocument(True)
        Assert.Equal("x", doc.DocumentElement.Item("Name").GetAttribute("type"))
        Assert.Equal("42", New cPackedData(pd.XML).Value("Age"))
        pd.RootEntry.Attr("title") = "a ""b"" & <c>"
        Assert.Equal("a ""b"" & <c>", New cPackedData(pd.XML).RootEntry.Attr("title"))
        Assert.Equal("hello", New cPackedData("<rec><data>hello</data></rec>").Value("data"))
    End Sub

    ' Text XmlDocument rejects goes to the hand parser, which keeps CDATA and skips comments.
    <Fact>
    Public Sub XmlFallbackParserKeepsCdataAndSkipsComments()
        Dim pd As New cPackedData("<data><Name>Bob</Name><Note><![CDATA[a<b]]></Note><Flag>x & y</Flag></data>")
        Assert.Equal("Bob", pd.Value("Name"))
        Assert.True(pd.PackedEntry("Note").HasCDATA)
        Assert.Equal("a<b", pd.PackedEntry("Note").CDATA)
        Assert.Equal("x & y", pd.Value("Flag"))
        Assert.Equal("Bob", New cPackedData("<data><!-- note --><Name>Bob</Name></data>").Value("Name"))
        Assert.Equal("1", New cPackedData("<?xml-stylesheet href='s.xsl'?><data><a>1</a></data>").Value("a"))
        Dim indented As New cPackedData(New cPackedData({"1", "two"}, {"a", "b"}).XML(False, PackedDataFormatsENUM.FormatXMLNonVerbose Or PackedDataFormatsENUM.FormatXMLCRLF))
        Assert.Equal({"1", "two"}, indented.Items)
    End Sub

    <Fact>
    Public Sub XmlFallbackParserErrors()
        Assert.Contains("?XML Parse Error", Assert.Throws(Of Exception)(Function() New cPackedData("<data><Name>Bob</Name>")).Message)
        Assert.Contains("Unterminated CDATA", Assert.Throws(Of Exception)(Function() New cPackedData("<data><A><![CDATA[x</A></data>")).Message)
        Assert.Contains("Invalid token or misformed comment", Assert.Throws(Of Exception)(Function() New cPackedData("<!DOCTYPE data><data><a>1</a></data>")).Message)
        Assert.Contains("Missing attribute start quote", Assert.Throws(Of Exception)(Function() New cPackedData("<data><A x=1>v</A></data>")).Message)
    End Sub

    ' The fixed-length layout without and with field names, and encrypted, both ways.
    <Fact>
    Public Sub PackedStringsBothWays()
        Dim plain As New cPackedData({"Bob", "42"})
        Assert.Equal("002003Bob00242", plain.PackedData)
        Dim back As New cPackedData("002003Bob00242", Nothing, PackedDataFormatsENUM.FormatData)
        Assert.Equal({"Bob", "42"}, back.Items)

        Dim named As New cPackedData({"Bob"}, {"Name"})
        Assert.Equal("N001004Name003Bob", named.PackedData)
        Assert.Equal("Bob", New cPackedData("N001004Name003Bob").Value("Name"))

        Dim secret As String = named.PackedData(PackedDataFormatsENUM.FormatDataWithFldNames Or PackedDataFormatsENUM.FormatEncrypted, "key1")
        Assert.StartsWith("#", secret)
        Dim opened As New cPackedData(secret, "key1")
        Assert.Equal("Bob", opened.Value("Name"))
        Assert.True((opened.PackedFormat And PackedDataFormatsENUM.FormatEncrypted) <> 0)
        Assert.Equal("Bob", New cPackedData(opened.PackedData(, "key1"), "key1").Value("Name"))
    End Sub

    <Fact>
    Public Sub PackedStringErrors()
        Dim secret As String = New cPackedData({"Bob"}, {"Name"}).PackedData(PackedDataFormatsENUM.FormatDataWithFldNames Or PackedDataFormatsENUM.FormatEncrypted, "key1")
        Assert.Equal("Unable to Decrypt packed data", Assert.Throws(Of Exception)(Function() New cPackedData(secret, "other key")).Message)
        Assert.Equal("Exception when parsing PackedData", Assert.Throws(Of Exception)(Function() New cPackedData("N002004Name003Bob")).Message)
    End Sub

    ' A CSV line read (quotes, empty fields, separator, names) and written.
    <Fact>
    Public Sub CsvReadAndWritten()
        Dim pd As New cPackedData("a,'b c',,""d""", Nothing, PackedDataFormatsENUM.CSVFormat, {"x", "y"})
        Assert.Equal({"x", "y", "003", "004"}, pd.FldNames)
        Assert.Equal({"a", "b c", "", "d"}, pd.Items)
        Assert.Equal("a,'b c',,""d""", pd.CSV)
        Assert.Equal(PackedDataEntryFlagsENUM.Quoted Or PackedDataEntryFlagsENUM.UseSingleQuote, pd.Flags(1))
        Assert.Equal(PackedDataEntryFlagsENUM.Quoted, pd.Flags(3))
        Dim semi As New cPackedData("1;two", Nothing, PackedDataFormatsENUM.CSVFormat, Nothing, ";")
        Assert.Equal({"1", "two"}, semi.Items)
        Assert.Equal("1;two", semi.CSV)
        Dim made As New cPackedData(PackedDataFormatsENUM.CSVFormat)
        made.CSV = "a,'b'" & vbCrLf
        Assert.Equal({"a", "b"}, made.Items)
        made.CSV = "a,b" & vbCrLf
        Assert.Equal({"a", "b"}, made.Items)
    End Sub

    <Fact>
    Public Sub CsvParseErrors()
        Assert.Contains("expecting", Assert.Throws(Of Exception)(Function() New cPackedData("'a'b", Nothing, PackedDataFormatsENUM.CSVFormat)).Message)
        Assert.Contains("?CSV Parse Error at position", Assert.Throws(Of Exception)(Function() New cPackedData("a,'open", Nothing, PackedDataFormatsENUM.CSVFormat)).Message)
    End Sub

    ' JSON in and out.
    <Fact>
    Public Sub JsonInAndOut()
        Dim pd As New cPackedData("{""rec"":{""Name"":""Bob"",""Age"":""42""}}")
        Assert.Equal("Bob", pd.Value("Name"))
        Assert.Equal("rec", pd.RootEntry.FldName)
        Dim json As String = pd.JSON
        Assert.Contains("""rec"":{""Name"":""Bob"",""Age"":""42""}", json)
        Dim back As New cPackedData()
        back.JSON = json
        Assert.Equal("42", back.Value("Age"))
    End Sub

    ' HTTP post data in and out.
    <Fact>
    Public Sub HttpPostDataInAndOut()
        Dim pd As New cPackedData("a=1&b=x%20y+z")
        Assert.Equal(PackedDataFormatsENUM.FormatHTTPPostData, pd.PackedFormat)
        Assert.Equal("x y z", pd.Value("b"))
        pd.Value("c") = "p&q=r"
        Dim back As New cPackedData()
        back.HTTPData = pd.HTTPData
        Assert.Equal(pd.List, back.List)
        Assert.Equal("p&q=r", back.Value("c"))
        Assert.Equal("?Parse Error for paramater #2", Assert.Throws(Of Exception)(Sub() back.HTTPData = "a=1&b").Message)
    End Sub

    ' Field access, repeated fields, lists and Clone.
    <Fact>
    Public Sub FieldsAndRepeatedFields()
        Dim pd As New cPackedData("<data><Name>Bob</Name><N>42</N><D>1.5</D><Color>red</Color><Color>blue</Color></data>", Nothing, Nothing, Nothing, ",", True)
        Assert.Equal("Bob", pd(0))
        Assert.Equal("Bob", pd("name"))
        Assert.Equal(42, pd.GetInteger("N"))
        Assert.Equal(CShort(42), pd.GetInt16(1))
        Assert.Equal(1.5, pd.GetDouble("D"), 3)
        Assert.Equal(7, pd.GetInteger("Name", 7))
        Assert.Equal("none", pd.GetString("Missing", "none"))
        Assert.Equal("blue", pd.Item("Color", 1))
        Assert.Equal(2, pd.ItemCount("Color"))
        Assert.Equal(2, pd.ItemCount(4))
        Assert.Equal(1, pd.ItemCount(0))
        Assert.Equal(PackedDataEntryFlagsENUM.IndexStartBit, pd.Flags(3))
        Assert.Equal({"Name", "N", "D", "Color", "Color_2"}, pd.FldNames)
        Assert.Equal("Color_2=blue", pd.List(4))
        Assert.Equal("<N>42</N>", pd.Entries()(1))
        Assert.True(pd.Exists("NAME"))
        Assert.True(pd.Contains("Name"))
        pd(0) = "Al"
        pd("Extra") = "x"
        Dim copy As cPackedData = CType(pd.Clone(), cPackedData)
        Assert.Equal("Al", copy.Value("Name"))
        Assert.Equal("x", copy.Value("Extra"))
        Assert.Equal("Duplicate fieldname:<A>2</A>", Assert.Throws(Of Exception)(Function() New cPackedData("<data><A>1</A><A>2</A></data>")).InnerException.Message)
    End Sub

    ' Change tracking.
    <Fact>
    Public Sub ChangeTrackingStates()
        Dim pd As New cPackedData(PackedDataFormatsENUM.FormatXML, False, "", True)
        Assert.True(pd.TrackChanges)
        pd.Value("Name") = "Bob"
        Dim e As cPackedDataEntry = pd.PackedEntry("Name")
        Assert.Equal(FieldStateENUM.Added, e.FieldState)
        pd.AcceptChanges()
        Assert.Equal(FieldStateENUM.Unchanged, e.FieldState)
        pd.Value("Name") = "Al"
        Assert.Equal(FieldStateENUM.Modified, e.FieldState)
        Assert.Equal("Bob", e.OriginalValue)
        pd.Value("Name") = "Bob"
        Assert.Equal(FieldStateENUM.Unchanged, e.FieldState)
        pd.Value("Name") = "Bob"
        Assert.Equal(FieldStateENUM.Unchanged, e.FieldState)
        pd.Value("Name") = ""
        Assert.Equal(FieldStateENUM.Modified, e.FieldState)
        pd.Value("Name") = "a ""b"""
        pd.AcceptChanges()
        pd.Value("Name") = "Cy"
        Dim doc As New Xml.XmlDocument()
        doc.LoadXml(pd.XML)
        Assert.Equal("a ""b""", doc.DocumentElement.Item("Name").GetAttribute("orivalue"))
        pd.TrackChanges = False
        Assert.Equal(FieldStateENUM.Unchanged, e.FieldState)
        Assert.Equal("Cy", e.OriginalValue)
    End Sub

End Class
