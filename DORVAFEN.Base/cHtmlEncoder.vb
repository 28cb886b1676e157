Namespace Global.DORVAFEN.Text

    ''' <summary>
    ''' Encodes a value as XML/HTML text and decodes it back.
    ''' </summary>
    Public Class cHtmlEncoder

        Public Shared Function EncodeValue(ByVal Value As String) As String
            Return System.Net.WebUtility.HtmlEncode(Value)
        End Function

        Public Shared Function DecodeValue(ByVal Value As String) As String
            Return System.Net.WebUtility.HtmlDecode(Value)
        End Function

    End Class

End Namespace
