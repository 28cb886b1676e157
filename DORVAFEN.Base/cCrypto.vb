Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' cCrypto uses DESCryptoServiceProvider to implement an Encrypt and Decrypt Function
''' </summary>
''' <remarks></remarks>
Public Class cCrypto

    Private _KeyProvider As New DESCryptoServiceProvider()
    Private _UseCDATA As Boolean
    Private _KeyIV(7) As Byte

    ''' <summary>
    ''' CreateCrypto 
    ''' - Generates a Default Crypto using the Base KeyIV and Key
    ''' - Each cCrypto created this way uses this KeyIV and Key for its
    ''' encryption/decryptions
    ''' - Should use a Sharedsecret exchange (PKCS5) to generate a session key for stronger security.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateCrypto() As cCrypto
        Dim key() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}
        Dim KeyIV() As Byte = {8, 7, 6, 5, 4, 3, 2, 1}
        Return New cCrypto(KeyIV, key)
    End Function 'CreateCrypto

    ''' <summary>
    ''' CreateCrypto - Generates a Default Crypto using the 8-byte Key with this 
    ''' KeyIV. Encrypt-decrypt through this cCrypto will use this
    ''' KeyIV and Key for Security.
    ''' </summary>
    ''' <param name="KY"></param>
    ''' <param name="iv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateCrypto(ByVal KY() As Byte, ByVal iv() As Byte) As cCrypto
        Return New cCrypto(iv, KY)
    End Function

    ''' <summary>
    ''' Creates a cCrypto Object with a Default Key. Uses a String to provide a unique
    ''' 8-byte key and 8-byte vector for DES Symmetric key security. Crypto only extends
    ''' across processes by sharing these values persistently. Can use CreateCrypto() to use
    ''' cCrypto's Default Key
    ''' </summary>
    ''' <param name="StrKey">a string of any length from which a unique 8-byte KY and 8-byte IV is created</param>
    ''' <returns>cCrypto using this Derived Key</returns>
    ''' <remarks>DES Symmetric Encryption Key must be exchanged between
    ''' individual processes to share sensitive information securely.
    ''' </remarks>
    Public Shared Function CreateCrypto(ByVal StrKey As String, Optional UseCDATA As Boolean = False) As cCrypto
        Dim Ky(7) As Byte
        Dim IV(7) As Byte
        If StrKey Is Nothing Then Return CreateCrypto()
        If InitKey(StrKey, Ky, IV) Then
            Return New cCrypto(IV, Ky, UseCDATA)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Provide the KeyIV and Key for Cryptography Use
    ''' </summary>
    ''' <param name="KeyIV"></param>
    ''' <param name="Key"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal KeyIV() As Byte, ByVal Key() As Byte, Optional UseCDATA As Boolean = False)
        _KeyProvider.Key = Key
        _KeyIV = KeyIV
        _UseCDATA = UseCDATA
    End Sub

    ''' <summary>
    ''' Encrypt a String - Fucntion will return the entire ciphertext in one convenient String
    ''' </summary>
    ''' <param name="Value">Value to Encrypt</param>
    ''' <returns>Base64String for Ciphertext</returns>
    ''' <remarks></remarks>
    Public Function Encrypt(ByVal Value As String, Optional UseCDATA As Boolean = False) As String
        'Encrypt the given string.

        'Encrypt to this IV
        _KeyProvider.IV = _KeyIV
        'Generate the encryption stream
        Dim ms As New MemoryStream()
        Dim encStream As New CryptoStream(ms, _KeyProvider.CreateEncryptor(), CryptoStreamMode.Write)
        Dim sw As New StreamWriter(encStream)
        'Add the string to the stream
        sw.Write(Value)
        sw.Close()
        encStream.Close()
        'Copy the encrypted data
        Dim NewString As String = Convert.ToBase64String(ms.ToArray())
        ms.Close()
        If _UseCDATA Or UseCDATA Then
            Return "<![CDATA[" & NewString & "]]>"
        Else
            Return NewString
        End If
    End Function

    ''' <summary>
    ''' Decrypt a String - Can interpret &lt;![CDATA["base64 encoded"]]&gt; tags to remove diplicate end-of-line characters
    ''' </summary>
    ''' <param name="value">Base64String for the Ciphertext</param>
    ''' <returns>Decrypted String, or "?Decrypt Failed" if decryption fails</returns>
    ''' <remarks></remarks>
    Public Function Decrypt(ByVal value As String) As String
        _KeyProvider.IV = _KeyIV
        Try
            'we rebuild the encryption stream using our provider

            Dim ms As MemoryStream
            If value.StartsWith("<![CDATA[") Then
                ms = New MemoryStream(Convert.FromBase64String(value.Substring(9, value.Length - 12)))
            Else
                ms = New MemoryStream(Convert.FromBase64String(value))
            End If

            Dim encStream As New CryptoStream(ms, _KeyProvider.CreateDecryptor(), CryptoStreamMode.Read)

            Dim sr As New StreamReader(encStream)

            ' we copy the decrypted data into our restart
            Dim NewString As String = sr.ReadToEnd()
            sr.Close()
            encStream.Close()
            ms.Close()
            Return NewString
        Catch ex As Exception
            Return "?Decrypt Failed"
        End Try

    End Function


#Region "Internal Code"

    ''' <summary>
    ''' InitKey 
    ''' - Builds a set of strong encyrption keys using an SHA1 hash from any given string
    ''' - Once Set, stays constant between instantiations and between processes.
    ''' - Represents a Significant Security Weakness until Replaced with Dynamic Session Key Exchange Protocol
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <param name="Ky"></param>
    ''' <param name="IV"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function InitKey(ByVal strKey As String, ByRef Ky() As Byte, ByRef IV() As Byte) As Boolean
        Dim temp() As Byte
        Try
            ' create buffer with enough room for the null 
            ReDim temp(strKey.Length)

            ' convert string to ASCII byte array
            Dim ascii As New System.Text.ASCIIEncoding
            'there will be a 0 at the end of the array 
            ascii.GetBytes(strKey, 0, strKey.Length, temp, 0)

            ' calculate SHA1 fingerprint (should give us 20 bytes)

            Dim Sha As New SHA1CryptoServiceProvider()
            Dim res() As Byte = Sha.ComputeHash(temp)

            ' move the first bytes to key and then next ones
            Dim i As Integer = 0
            While i < 8
                Ky(i) = res(i)
                i += 1
            End While
            i = 8
            While i < 16
                IV(i - 8) = res(i)
                i += 1
            End While

            Return True

        Catch
            Return False
        End Try

    End Function

#End Region

End Class
'class
