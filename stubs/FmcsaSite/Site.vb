' Stand-in for the two FMCSA web sites that SaferTool reads: the L&I carrier search and report
' (li-public.fmcsa.dot.gov) and the SAFER company snapshot (safer.fmcsa.dot.gov). It listens on the
' loopback address and answers the proxy-form requests that arrive when SaferTool runs with
' http_proxy=http://127.0.0.1:8401, writing out these pages from carriers.csv:
' - POST /LIVIEW/pkg_carrquery.prc_carrlist: a table with a header row and a row per carrier (USDOT,
'   docket, legal name, DBA name, city, state, and a form posting pv_apcant_id to prc_getdetail).
' - POST /reports/rwservlet (p_apcant): a one-page binary PDF naming the carrier.
' - POST /query.asp (query_param USDOT, MC_MX or NAME, query_string): the snapshot of a carrier, a
'   list of links to the snapshots of the carriers whose name starts with the text, or
'   "Record Not Found".
' Usage: mono FmcsaSite.exe [port]   (port 8401 when none is given)
Imports System.Net.Sockets

Public Module Site

    Private Class Carrier
        Public ApplicantId, DotNr, DocketNr, LegalName, DbaName, City, State As String
    End Class

    Public Sub Main(args() As String)
        Dim listener As TcpListener = Start(If(args.Length > 0, Integer.Parse(args(0)), 8401))
        Console.WriteLine("FMCSA stand-in listening on {0}", listener.LocalEndpoint)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts answering on the loopback address; port 0 takes a free port.
    ''' </summary>
    Public Function Start(port As Integer) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Threading.Thread(Sub()
                                          Do
                                              Dim client As TcpClient = listener.AcceptTcpClient()
                                              Threading.ThreadPool.QueueUserWorkItem(Sub(o) Serve(client))
                                          Loop
                                      End Sub)
        t.IsBackground = True
        t.Start()
        Return listener
    End Function

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim headers As New List(Of String)
            Dim line As String = ReadLine(stream)
            Do
                Dim h As String = ReadLine(stream)
                If h = "" Then Exit Do
                headers.Add(h)
            Loop
            Dim length As Integer = 0
            For Each h As String In headers
                If h.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then length = Integer.Parse(h.Substring(15).Trim())
                If h.StartsWith("Expect: 100-continue", StringComparison.OrdinalIgnoreCase) Then Send(stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            Next
            Dim body(length - 1) As Byte
            Dim read As Integer = 0
            While read < length
                Dim n As Integer = stream.Read(body, read, length - read)
                If n = 0 Then Exit While
                read += n
            End While
            Dim parts() As String = line.Split(" "c)
            Dim status As String = "200 OK"
            Dim type As String = "text/html"
            Dim page As String = Nothing
            If parts.Length >= 2 AndAlso parts(0) = "POST" Then
                Dim form As Dictionary(Of String, String) = ParseForm(Encoding.ASCII.GetString(body))
                Dim uri As New Uri(parts(1))
                Select Case uri.Host.ToLower() & uri.AbsolutePath
                    Case "li-public.fmcsa.dot.gov/LIVIEW/pkg_carrquery.prc_carrlist"
                        page = CarrierList(form)
                    Case "li-public.fmcsa.dot.gov/reports/rwservlet"
                        page = Report(Field(form, "p_apcant"))
                        If page IsNot Nothing Then type = "application/pdf" Else page = "<html><body><h1>REP-0004: No carrier found for this report</h1></body></html>"
                    Case "safer.fmcsa.dot.gov/query.asp"
                        page = Snapshot(form)
                End Select
            End If
            If page Is Nothing Then
                status = "404 Not Found"
                page = "<html><body>Not Found</body></html>"
            End If
            ' Latin-1 writes each character as the one byte of the same code.
            Dim bytes() As Byte = Encoding.GetEncoding(28591).GetBytes(page)
            Send(stream, String.Format("HTTP/1.1 {0}{1}Content-Type: {2}{1}Content-Length: {3}{1}Connection: close{1}{1}", status, vbCrLf, type, bytes.Length))
            stream.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    Private Function ReadLine(stream As NetworkStream) As String
        Dim sb As New StringBuilder()
        Do
            Dim b As Integer = stream.ReadByte()
            If b = -1 OrElse b = 10 Then Exit Do
            If b <> 13 Then sb.Append(ChrW(b))
        Loop
        Return sb.ToString()
    End Function

    Private Sub Send(stream As NetworkStream, text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Function ParseForm(body As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair As String In body.Split("&"c)
            Dim eq As Integer = pair.IndexOf("="c)
            If eq > 0 Then form(pair.Substring(0, eq)) = WebUtility.UrlDecode(pair.Substring(eq + 1)).Trim()
        Next
        Return form
    End Function

    Private Function Field(form As Dictionary(Of String, String), name As String) As String
        Return If(form.ContainsKey(name), form(name), "")
    End Function

    ''' <summary>
    ''' Read on every request, so a change to the file shows at once.
    ''' </summary>
    Private Function Carriers() As List(Of Carrier)
        Dim list As New List(Of Carrier)
        For Each row As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "carriers.csv"))
            Dim f() As String = row.Split(","c)
            If f.Length = 7 Then list.Add(New Carrier With {.ApplicantId = f(0), .DotNr = f(1), .DocketNr = f(2), .LegalName = f(3), .DbaName = f(4), .City = f(5), .State = f(6)})
        Next
        Return list
    End Function

    Private Function StartsWith(value As String, text As String) As Boolean
        Return text <> "" AndAlso value.StartsWith(text, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function CarrierList(form As Dictionary(Of String, String)) As String
        Dim state As String = Field(form, "s_state")
        Dim sb As New StringBuilder("<html><body><table border=""1"">" & vbCrLf &
            "<tr><th>USDOT</th><th>Docket</th><th>Legal Name</th><th>DBA Name</th><th>City</th><th>State</th><th>Details</th></tr>" & vbCrLf)
        For Each c As Carrier In Carriers()
            Dim match As Boolean = (c.DotNr = Field(form, "n_dotno") OrElse c.DocketNr = Field(form, "n_docketno") OrElse
                StartsWith(c.LegalName, Field(form, "s_legalname")) OrElse StartsWith(c.DbaName, Field(form, "s_dbaname"))) AndAlso
                (state = "" OrElse state = c.State)
            If match Then
                sb.AppendFormat("<tr><td>{0}</td><td>{1}{2}</td><td>{3}</td><td>{4}</td><td>{5}</td><td>{6}</td>" &
                    "<td><form method=""post"" action=""pkg_carrquery.prc_getdetail""><input type=""hidden"" name=""pv_apcant_id"" value=""{7}""><input type=""submit"" value=""HTML""></form></td></tr>{8}",
                    c.DotNr, Field(form, "s_prefix"), c.DocketNr, c.LegalName, c.DbaName, c.City, c.State.Substring(0, 2), c.ApplicantId, vbCrLf)
            End If
        Next
        Return sb.Append("</table></body></html>").ToString()
    End Function

    Private Function Report(applicantId As String) As String
        Dim c As Carrier = Carriers().FirstOrDefault(Function(x) x.ApplicantId = applicantId)
        If c Is Nothing Then Return Nothing
        Dim text As String = String.Format("BT /F1 14 Tf 50 740 Td (L&I Carrier Report: {0}) Tj 0 -24 Td (USDOT Number: {1}) Tj 0 -24 Td (Docket Number: MC{2}) Tj ET", c.LegalName, c.DotNr, c.DocketNr)
        Dim objects() As String = {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
            String.Format("<< /Length {0} >>{1}stream{1}{2}{1}endstream", text.Length, vbLf, text),
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        ' The second line is a comment of bytes above 127, as PDF writers add to mark a binary file.
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf & "%" & ChrW(226) & ChrW(227) & ChrW(207) & ChrW(211) & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Length - 1
            offsets.Add(pdf.Length)
            pdf.AppendFormat("{0} 0 obj{1}{2}{1}endobj{1}", i + 1, vbLf, objects(i))
        Next
        Dim xref As Integer = pdf.Length
        pdf.AppendFormat("xref{0}0 {1}{0}0000000000 65535 f {0}", vbLf, objects.Length + 1)
        For Each o As Integer In offsets
            pdf.AppendFormat("{0:0000000000} 00000 n {1}", o, vbLf)
        Next
        pdf.AppendFormat("trailer{0}<< /Size {1} /Root 1 0 R >>{0}startxref{0}{2}{0}%%EOF{0}", vbLf, objects.Length + 1, xref)
        Return pdf.ToString()
    End Function

    Private Function Snapshot(form As Dictionary(Of String, String)) As String
        Dim text As String = Field(form, "query_string")
        Dim found As List(Of Carrier)
        Select Case Field(form, "query_param").ToUpper()
            Case "USDOT"
                found = Carriers().Where(Function(c) c.DotNr = text).ToList()
            Case "MC_MX"
                found = Carriers().Where(Function(c) c.DocketNr = text).ToList()
            Case "NAME"
                found = Carriers().Where(Function(c) StartsWith(c.LegalName, text)).ToList()
                If found.Count > 0 Then
                    Dim sb As New StringBuilder("<html><body><table>" & vbCrLf)
                    For Each c As Carrier In found
                        sb.AppendFormat("<tr><td><a href=""query.asp?searchtype=ANY&query_type=queryCarrierSnapshot&query_param=USDOT&query_string={0}"">{1}</a></td><td>{2}, {3}</td></tr>{4}",
                                        c.DotNr, c.LegalName, c.City, c.State.Substring(0, 2), vbCrLf)
                    Next
                    Return sb.Append("</table></body></html>").ToString()
                End If
            Case Else
                Return Nothing
        End Select
        If found.Count = 0 Then Return "<html><body><p>Record Not Found</p></body></html>"
        Dim carrier As Carrier = found(0)
        Return String.Format("<html><body><table>{0}<tr><th>Legal Name:</th><td>{1}</td></tr>{0}<tr><th>DBA Name:</th><td>{2}</td></tr>{0}" &
            "<tr><th>Physical Address:</th><td>{3}, {4}</td></tr>{0}<tr><th>USDOT Number:</th><td>{5}</td></tr>{0}" &
            "<tr><th>MC/MX/FF Number(s):</th><td>MC-{6}</td></tr>{0}</table></body></html>",
            vbCrLf, carrier.LegalName, carrier.DbaName, carrier.City, carrier.State.Substring(0, 2), carrier.DotNr, carrier.DocketNr)
    End Function

End Module
