Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Posts form data to a web page and returns the page, raising an event as the request passes
''' through each state. Cancel ends a running request from another thread.
''' </summary>
Public Class InternetPageIO

    Public Enum IOStatesENUM
        NewPackage
        Waiting
        Starting
        StartingDownload
        IO
        Completed
        Cancelling
        Cancelled
    End Enum

    Public Class InternetPageIOEventArgs
        Inherits EventArgs
        Public Property State As IOStatesENUM
    End Class

    Public Event Waiting(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)
    Public Event Starting(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)
    Public Event StartingDownload(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)
    Public Event IO(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)
    Public Event Completed(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)
    Public Event Cancelling(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)
    Public Event Cancelled(ByVal Source As InternetPageIO, ByVal e As InternetPageIOEventArgs)

    Private ReadOnly _TimeoutSeconds As Integer
    Private _Request As HttpWebRequest
    Private _Cancelled As Boolean

    ''' <summary>
    ''' A request that has no answer after TimeoutSeconds fails.
    ''' </summary>
    Public Sub New(ByVal TimeoutSeconds As Integer)
        _TimeoutSeconds = TimeoutSeconds
    End Sub

    ''' <summary>
    ''' Posts postData as a form to uri and returns the page, or Nothing when Cancel ended the
    ''' request. Failures other than cancelling are thrown. With RaiseEvents False no event is raised.
    ''' A reply without a charset is read a character for each byte (Latin-1), so a binary reply such
    ''' as a PDF keeps its bytes.
    ''' </summary>
    Public Function GetPostedPage(ByVal uri As Uri, ByVal postData As String, ByVal Referer As Uri, ByVal RaiseEvents As Boolean) As String
        _Cancelled = False
        SetState(IOStatesENUM.Waiting, RaiseEvents)
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(uri), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.Timeout = _TimeoutSeconds * 1000
            request.ReadWriteTimeout = _TimeoutSeconds * 1000
            If Referer IsNot Nothing Then request.Referer = Referer.ToString
            _Request = request
            SetState(IOStatesENUM.Starting, RaiseEvents)
            Dim body() As Byte = Encoding.ASCII.GetBytes(postData)
            request.ContentLength = body.Length
            Using s As Stream = request.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
            Using response As WebResponse = request.GetResponse()
                SetState(IOStatesENUM.StartingDownload, RaiseEvents)
                Dim charset As String = CType(response, HttpWebResponse).CharacterSet
                Using reader As New StreamReader(response.GetResponseStream(), Encoding.GetEncoding(If(String.IsNullOrEmpty(charset), "ISO-8859-1", charset)))
                    SetState(IOStatesENUM.IO, RaiseEvents)
                    Dim page As String = reader.ReadToEnd()
                    SetState(IOStatesENUM.Completed, RaiseEvents)
                    Return page
                End Using
            End Using
        Catch ex As WebException When _Cancelled
            SetState(IOStatesENUM.Cancelled, RaiseEvents)
            Return Nothing
        Finally
            _Request = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Ends the running request, if any; GetPostedPage then returns Nothing.
    ''' </summary>
    Public Sub Cancel()
        Dim request As HttpWebRequest = _Request
        If request Is Nothing Then Exit Sub
        _Cancelled = True
        SetState(IOStatesENUM.Cancelling, True)
        request.Abort()
    End Sub

    Private Sub SetState(ByVal NewState As IOStatesENUM, ByVal RaiseEvents As Boolean)
        If Not RaiseEvents Then Exit Sub
        Dim e As New InternetPageIOEventArgs With {.State = NewState}
        Select Case NewState
            Case IOStatesENUM.Waiting : RaiseEvent Waiting(Me, e)
            Case IOStatesENUM.Starting : RaiseEvent Starting(Me, e)
            Case IOStatesENUM.StartingDownload : RaiseEvent StartingDownload(Me, e)
            Case IOStatesENUM.IO : RaiseEvent IO(Me, e)
            Case IOStatesENUM.Completed : RaiseEvent Completed(Me, e)
            Case IOStatesENUM.Cancelling : RaiseEvent Cancelling(Me, e)
            Case IOStatesENUM.Cancelled : RaiseEvent Cancelled(Me, e)
        End Select
    End Sub

End Class
