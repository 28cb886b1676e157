' Shows one looked-up entry and fetches that entry's report as a PDF. The constructor keeps the
' entry and shows its reference number. The report button then posts the entry's report number to
' a web report service, writes the reply to a temp file and opens that file with the system's
' default viewer. LoadDetails posts the same number to a details page, parses the HTML reply and
' dumps its nodes.
Imports MIL.Html
Imports SaferTool.AppMain
Imports System.Drawing.Text

Public Class FrmResults
    Inherits Telerik.WinControls.UI.ShapedForm

    Const _detailsPage As String = "http://li-public.fmcsa.dot.gov/LIVIEW/pkg_carrquery.prc_getdetail "
    ''' <summary>
    ''' In both format strings, {0} takes the entry's "rptNr" item.
    ''' </summary>
    Const _detailsPostData As String = "pv_apcant_id={0}&pv_vpath=LIVIEW"
    Const _rptPage As String = "http://li-public.fmcsa.dot.gov/reports/rwservlet"
    Const _rptPostData As String = "hidden_run_parameters=lirpt&report=%2Fu01%2Foracle%2Flirpts%2Fli_carrier.rdf&p_apcant={0}&p_user=WEBLIVIEW"
    ''' <summary>
    ''' Set once in the constructor, so later clicks post this entry's report number.
    ''' </summary>
    Private _Entry As Entry

    Public Sub New(ByVal Entry As Entry)
        InitializeComponent()
        Me._Entry = Entry

        Me.lblDotNr.Text = Entry.GetRef("DOTNr")

    End Sub

    Private Sub LoadDetails(ByVal Entry As Entry)
        Dim pd As New Uri(_detailsPage)

        Dim pdPostData As String = String.Format(_detailsPostData, Entry.GetItem("rptNr"))
        Dim s As String = AppMain.InternetPageIO.GetPostedPage(pd, pdPostData, Nothing, True)

        Dim doc As HtmlDocument = HtmlDocument.Create(s, False)

        Dim headers As List(Of HtmlNode) = AppMain.GetNodeList(doc.Nodes, False)

        AppMain.DumpCurNodes(headers, "")

    End Sub

    Private Sub imgClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgClose.Click
        Me.Close()
    End Sub

    Private Sub btnGetReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetReport.Click
        Me.lblStatus.Text = "Loading PDF file..."
        Me.lblStatus.Visible = True
        Dim rptPage As New Uri(_rptPage)
        Dim rptPostData As String = String.Format(_rptPostData, Me._Entry.GetItem("rptNr"))
        ' The post runs synchronously in the click handler, so the form waits until the whole
        ' reply arrives.
        Dim result As String = AppMain.InternetPageIO.GetPostedPage(rptPage, rptPostData, Nothing, True)
        Dim tempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp
        ' A new GUID on each click gives every report its own file, so a report still open in a
        ' viewer is not overwritten.
        Dim pdfFileName As String = String.Format("{0}\{1}.pdf", tempFolder, Guid.NewGuid.ToString())

        ' Output to a file, a byte for each character, as InternetPageIO read the reply.
        My.Computer.FileSystem.WriteAllText(pdfFileName, result, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))

        Try
            ' Starting a file path opens it with whatever application is associated with .pdf
            ' files. If that fails, the message is shown, and Finally resets the status label
            ' either way.
            Process.Start(pdfFileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Unable to open PDF file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.lblStatus.Visible = False
            Me.lblStatus.Text = "Ready"
        End Try


    End Sub

End Class
