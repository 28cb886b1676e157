Public Class Constants
    <Flags()> _
    Public Enum PackedDataEntryFlagsENUM
        Quoted = &H1          'Entry is quoted
        UseSingleQuote = &H2  'Quotes, when present, are single quotes
        UserFlag = &H4        'User Flag was present
        IndexStartBit = &H8   'For Index, the start bit in the 16 bit int flags
        ''' <summary>
        ''' Bits 3 to 9 hold an index from 0 to 127, read as (flags And IndexMask) \ IndexStartBit.
        ''' Index 5 is stored as 5 * 8 = &amp;H28.
        ''' </summary>
        IndexMask = &H3F8     'For Index, the Bit Mask for extracting the Flags 
    End Enum

    <Flags()> _
    Public Enum FieldStateENUM
        ''' <summary>
        ''' Zero has no bit, so test Unchanged by equality, not with And.
        ''' </summary>
        Unchanged = 0
        Added = 1
        Modified = 2
        Deleted = 4
    End Enum

    <Flags()> _
    Public Enum PackedDataFormatsENUM
        FormatData = 1
        ''' <summary>
        ''' Value 3 includes the FormatData bit, so (format And FormatData) is also true for this
        ''' format.
        ''' </summary>
        FormatDataWithFldNames = 3
        FormatXML = 4
        FormatXMLNoHeaderBit = 8
        FormatXMLNonVerboseBit = 16
        FormatXMLUseXMLDocument = 32 'use new XMLDocument for serialize of XML
        FormatXMLCRLF = &H80 'include CRLF
        FormatEncrypted = &H400  'Format is encrypted
        CSVFormat = &H40
        CSVFormatHeader = &H100
        DataArray = &H200
        FormatAllowDupFldNames = &H800
        FormatHTTPPostData = &H1000
        FormatJSON = &H4000
        FormatJSONP = &H8000
        FormatXMLNoHeader = FormatXML Or FormatXMLNoHeaderBit
        FormatXMLNonVerbose = FormatXML Or FormatXMLNonVerboseBit
        ''' <summary>
        ''' These aliases share values, so a value turned into text may show either name.
        ''' </summary>
        PackedDataFormatData = FormatData
        PackedDataFormatDataWithFldNames = FormatDataWithFldNames
        PackedDataFormatXML = FormatXML
        PackedDataFormatXMLNoHeaderBit = FormatXMLNoHeaderBit
        PackedDataFormatXMLNoHeader = FormatXMLNoHeader
        PackedDataFormatXMLNonVerboseBit = FormatXMLNonVerboseBit
        PackedDataFormatXMLNonVerbose = FormatXMLNonVerbose
        PackedDataFormatXMLCRLF = FormatXMLCRLF
        PackedDataFormatEncrypted = FormatEncrypted
        PackedDataCSVFormat = CSVFormat
        PackedDataCSVFormatHeader = CSVFormatHeader
        PackedDataArray = DataArray
        PackedDataFormatAllowDupFldNames = FormatAllowDupFldNames
        PackedCSVComputed = 8192
    End Enum

End Class
