''' <summary>
''' Checks the support classes by what they visibly do. cConfig saves and reloads a temp file with
''' encrypted values and hidden names, and raises change events. cCrypto round-trips text with
''' several kinds of key. cParseLines and cParseParams split text, Utility.isEmail checks addresses,
''' and cPackedDataEntry renders one value in each packed format. The config tests name their file
''' with a new GUID and delete it in Finally.
''' </summary>
Public Class SupportTests

    ' A config file saved and loaded, with encrypted names and values and its events.
    <Fact>
    Public Sub ConfigSavedAndLoaded()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".config")
        Try
            Dim cfg As New cConfig("Test", file)
            Dim changed As New List(Of String)
            Dim dirty As New List(Of Boolean)
            AddHandler cfg.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
            ' Events are collected in order, so the asserts can check both which properties
            ' changed and the sequence of dirty transitions.
            AddHandler cfg.DirtyChanged, Sub(s, e) dirty.Add(e.Dirty)
            cfg("Count") = "12"
            cfg.SetConfigProperty("Rate", "2.5", 0, False)
            cfg.SetConfigProperty("On", "true", 0, False)
            ' Flag &H800 hides the property name in the saved file, which the '>User<' assert
            ' below checks.
            cfg.SetConfigProperty("User", "bob", &H800, False)
            ' Flag &H400 encrypts the value.
            cfg.SetConfigProperty("Password", "s3cret", &H400)
            Assert.Equal({"Count", "Rate", "On", "User", "Password"}, changed)
            ' Five changes raise only four dirty events, so at least one change made no
            ' transition.
            Assert.Equal({True, False, True, False}, dirty)
            cfg.SetConfigProperty("Pin", "p1n-code", 0, False)
            ' Setting the same value again with &H400 must replace the plain copy with an
            ' encrypted one.
            cfg.SetConfigProperty("Pin", "p1n-code", &H400)
            Dim text As String = IO.File.ReadAllText(file)
            Assert.DoesNotContain("s3cret", text)
            Assert.DoesNotContain("p1n-code", text)
            Assert.DoesNotContain(">User<", text)

            ' A third argument of True loads the file at construction.
            Dim loaded As New cConfig("Test", file, True)
            Assert.Equal("s3cret", loaded("Password"))
            Assert.Equal("bob", loaded("User"))
            Assert.Equal(12, loaded.toInteger("Count"))
            Assert.Equal(2.5, loaded.toDouble("Rate"))
            Assert.True(loaded.toBoolean("On"))
            Assert.Equal(CShort(12), loaded.toInt16("Count"))
            Assert.Equal(5, loaded.toInteger("Missing", 5))
            Assert.Equal("-", loaded.toString("Missing", "-"))
            Assert.False(loaded.Dirty)
            ' 1024 is &H400 in decimal, and the loaded XML shows the value decrypted.
            Assert.Equal("<Password flags=""1024"">s3cret</Password>", loaded.Properties("Password").XML)
            ' XML(False) gives the short form closed by </> and escapes < as &lt;.
            Assert.Equal("<Count>1 &lt; 2</>", New cConfig.cConfigProperty("Count", "1 < 2").XML(False))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ConfigLoadOfMissingFileSavesDefaults()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".config")
        Try
            ' A missing file is reported as "?FNF" rather than thrown.
            Assert.Equal("?FNF", New cConfig("Test", file).LoadConfig())
            ' Loading with True on a missing file writes one with defaults.
            Dim cfg As New cConfig("Test", file, True)
            Assert.True(IO.File.Exists(file))
            Assert.Equal("", cfg("Anything"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' Encryption with the default key, a string key and a key with IV; CDATA; bad input.
    <Fact>
    Public Sub CryptoRoundTrips()
        Dim def As cCrypto = cCrypto.CreateCrypto()
        Assert.Equal("hello", def.Decrypt(def.Encrypt("hello")))
        Dim keyed As cCrypto = cCrypto.CreateCrypto("my key")
        Dim cipher As String = keyed.Encrypt("hello")
        Assert.NotEqual(def.Encrypt("hello"), cipher)
        Assert.Equal("hello", keyed.Decrypt(cipher))
        ' Creating another crypto leaves keyed's key unchanged, so the earlier cipher text still
        ' decrypts.
        cCrypto.CreateCrypto("another key")
        Assert.Equal("hello", keyed.Decrypt(cipher))
        Dim kv As cCrypto = cCrypto.CreateCrypto(New Byte() {9, 9, 9, 9, 1, 1, 1, 1}, New Byte() {1, 2, 3, 4, 5, 6, 7, 8})
        ' True wraps the cipher text in CDATA, and Decrypt accepts either form.
        Dim wrapped As String = kv.Encrypt("hello", True)
        Assert.StartsWith("<![CDATA[", wrapped)
        Assert.EndsWith("]]>", wrapped)
        Assert.Equal("hello", kv.Decrypt(wrapped))
        ' A second argument of True to CreateCrypto makes CDATA wrapping the default.
        Assert.StartsWith("<![CDATA[", cCrypto.CreateCrypto("k", True).Encrypt("x"))
        ' Input that is not Base64, or is too short to be cipher text, returns the marker instead
        ' of throwing.
        Assert.Equal("?Decrypt Failed", kv.Decrypt("not base64!"))
        Assert.Equal("?Decrypt Failed", kv.Decrypt(Convert.ToBase64String(New Byte() {1, 2, 3})))
    End Sub

    ' Lines split on CR, pages, parts of a line and CSV of a line.
    <Fact>
    Public Sub ParseLinesSplitsPagesAndCsv()
        Dim pl As New cParseLines("A" & vbCrLf & vbFormFeed & "B,'x y',3" & vbCr & "Cdef")
        Assert.Equal(3, pl.LineCount)
        Assert.Equal("A", pl(0))
        Assert.True(pl.IsNewPage(1))
        Assert.False(pl.IsNewPage(2))
        ' Positions are zero-based: from "Cdef", start 1 length 2 gives "de". With no length the
        ' rest of the line is taken, and out of range gives "".
        Assert.Equal("de", pl.Line(2, 1, 2))
        Assert.Equal("ef", pl.Line(2, 2))
        Assert.Equal("", pl.Line(2, 9, 2))
        Assert.Equal("", pl.Line(99))
        ' Single quotes group "x y" into one item and are stripped from it, while CSV rebuilds the
        ' line with them.
        pl.ParseCSV(1)
        Assert.Equal(3, pl.ItemCount)
        Assert.Equal("x y", pl.Item(1))
        Assert.Equal("B,'x y',3", pl.CSV)
        Assert.Equal("B;'x y';3", pl.CSV(";"))
        Assert.Throws(Of Exception)(Sub() pl.ParseCSV("'open"))
    End Sub

    ' Parameters by index and by name.
    <Fact>
    Public Sub ParseParamsByIndexAndName()
        ' Pairs split on ';' and each pair on its first '=', so last has the value "a=b".
        Dim pp As New cParseParams("name=value;other='x';last=a=b")
        Assert.Equal(3, pp.Count)
        ' Indexes are one-based, and 0 gives "".
        Assert.Equal("name", pp(1))
        Assert.Equal("value", pp.Value(1))
        ' Name lookup ignores case, and pp("Other") returns the stored spelling.
        Assert.Equal("x", pp.Value("OTHER"))
        Assert.Equal("a=b", pp.Value("last"))
        Assert.Equal("other", pp("Other"))
        Assert.Equal("", pp(0))
        Assert.Equal("", pp.Value("missing"))
        ' Within quotes, ';' and '=' stay part of the value.
        pp = New cParseParams("host=db.local;pass='p;w=d';port=5432")
        Assert.Equal(3, pp.Count)
        Assert.Equal("p;w=d", pp.Value("pass"))
        Assert.Equal("5432", pp.Value("port"))
        Assert.Equal("x", New cParseParams("a='x'").Value("a"))
    End Sub

    <Fact>
    Public Sub IsEmail()
        Assert.True(Utility.isEmail("bob.smith@mail.example.com"))
        Assert.False(Utility.isEmail("bob@"))
    End Sub

    ' An entry alone: attributes, Entry in each format and CDATA.
    <Fact>
    Public Sub EntryAttributesAndFormats()
        Dim e As New cPackedDataEntry("Bob's, ""B""", "Name")
        e.AddAttribute("Type", "a")
        ' Attr ignores case, so this overwrites Type and keeps its first spelling.
        e.Attr("TYPE") = "b"
        e.Attr("lang") = "en"
        Assert.Equal("b", e.Attr("type"))
        Assert.Equal({"Type=b", "lang=en"}, e.AttrList)
        Assert.Equal("lang", e(1).AttrName)
        Assert.Equal("<Name Type=""b"" lang=""en"">Bob&#39;s, &quot;B&quot;</Name>", e.Entry)
        Assert.Equal("<Name Type=""b"" lang=""en"">Bob&#39;s, &quot;B&quot;</>", e.Entry(PackedDataFormatsENUM.FormatXMLNonVerbose))
        ' Each part gets a three-digit length prefix: "Name" is 4 characters and the value is 10.
        Assert.Equal("004Name010Bob's, ""B""", e.Entry(PackedDataFormatsENUM.FormatDataWithFldNames))
        Assert.Equal("010Bob's, ""B""", e.Entry(PackedDataFormatsENUM.FormatData))
        Assert.Equal("Bob's, ""B""", e.Entry(PackedDataFormatsENUM.CSVFormat))
        ' The apostrophe becomes a backtick and the value is wrapped in double quotes, with the
        ' inner ones not doubled.
        Assert.Equal("""Bob`s, ""B""""", e.Entry(PackedDataFormatsENUM.PackedCSVComputed))
        Assert.Equal("'x'", New cPackedDataEntry("x", "F", PackedDataEntryFlagsENUM.Quoted Or PackedDataEntryFlagsENUM.UseSingleQuote).Entry(PackedDataFormatsENUM.CSVFormat))
        Assert.Empty(New cPackedDataEntry("x", "F").AttrList)
        Assert.Equal("td", e.StripAttr("td class=x"))
        Assert.False(e.HasCDATA)
        e.CDATA = "a<b"
        Assert.True(e.HasCDATA)
        Assert.Equal("a<b", e.CDATA)
    End Sub

End Class
