Imports MIL.Html

''' <summary>
''' Runs a search WorkPackage through the InternetPageIO and reads the carriers on the page into
''' the package's Entries: items Name, DBA, Location and rptNr (the L&amp;I applicant id that
''' FrmResults posts for the report), refs DOTNr and DocketNr. ShowResults shows them to the user.
''' </summary>
Public Class SearchHelper

    Private ReadOnly _Owner As Form
    Private ReadOnly _IO As InternetPageIO

    Public Sub New(ByVal Owner As Form, ByVal IO As InternetPageIO)
        _Owner = Owner
        _IO = IO
    End Sub

    ''' <summary>
    ''' Fetches the package's page and reads it by its WorkCode; runs on the background worker.
    ''' A SAFER snapshot fetches the L&amp;I carrier list of its USDOT number (GetPDFPart1) for the
    ''' applicant id, and a SAFER name list fetches the snapshot of each match (GetForm3Detail).
    ''' </summary>
    Public Sub Run(ByVal wp As WorkPackage)
        Try
            Fetch(wp)
            wp.Success = wp.Entries.Count > 0
            If Not wp.Success Then wp.Message = "No carrier found, please check the spelling and try again"
        Catch ex As OperationCanceledException
            wp.State = InternetPageIO.IOStatesENUM.Cancelled
            wp.Message = "The search was cancelled"
        Catch ex As Exception
            wp.Message = "The search failed: " & ex.Message
        End Try
    End Sub

    Private Sub Fetch(ByVal wp As WorkPackage)
        wp.Results = _IO.GetPostedPage(wp.URI, wp.postData, Nothing, True)
        If wp.Results Is Nothing Then Throw New OperationCanceledException()
        wp.State = InternetPageIO.IOStatesENUM.Completed
        wp.CurNodes = GetNodeList(HtmlDocument.Create(wp.Results, False).Nodes)
        Select Case wp.WorkCode
            Case WorkPackage.WorkCodeENUM.GetBasePage, WorkPackage.WorkCodeENUM.GetPDFPart1
                ReadCarrierList(wp)
            Case WorkPackage.WorkCodeENUM.GetForm3ByName
                ReadNameList(wp)
            Case Else
                ReadSnapshot(wp)
        End Select
    End Sub

    ''' <summary>
    ''' Shows each carrier found in its FrmResults, or tells why there is none.
    ''' </summary>
    Public Sub ShowResults(ByVal wp As WorkPackage)
        If Not wp.Success Then
            MessageBox.Show(wp.Message, "Search")
            Exit Sub
        End If
        For Each e As Entry In wp.Entries
            Dim results As New FrmResults(e)
            results.txtName.Text = e.GetItem("Name")
            results.lblDocket.Text = e.GetRef("DocketNr")
            results.lblDBA.Text = e.GetItem("DBA")
            results.lblLocation.Text = e.GetItem("Location")
            results.Show(_Owner)
        Next
    End Sub

    ''' <summary>
    ''' L&amp;I carrier list: a row per carrier of USDOT, docket, legal name, DBA name, city, state
    ''' and a form holding the applicant id.
    ''' </summary>
    Private Sub ReadCarrierList(ByVal wp As WorkPackage)
        For Each node As HtmlNode In wp.CurNodes
            Dim cells As List(Of HtmlElement) = GetCells(node)
            If cells Is Nothing OrElse cells.Count < 7 OrElse cells(0).Name <> "td" Then Continue For
            Dim e As New Entry
            e.SetRef("DOTNr", CellText(cells(0)))
            e.SetRef("DocketNr", CellText(cells(1)))
            e.SetItem("Name", CellText(cells(2)))
            e.SetItem("DBA", CellText(cells(3)))
            e.SetItem("Location", CellText(cells(4)) & ", " & CellText(cells(5)))
            e.SetItem("rptNr", GetValueString(cells(6).HTML()))
            wp.Entries.Add(e)
        Next
    End Sub

    ''' <summary>
    ''' SAFER snapshot: rows of a label and its value.
    ''' </summary>
    Private Sub ReadSnapshot(ByVal wp As WorkPackage)
        Dim e As New Entry
        For Each node As HtmlNode In wp.CurNodes
            Dim cells As List(Of HtmlElement) = GetCells(node)
            If cells Is Nothing OrElse cells.Count <> 2 OrElse cells(0).Name <> "th" Then Continue For
            Dim value As String = CellText(cells(1))
            Select Case CellText(cells(0))
                Case "Legal Name:" : e.SetItem("Name", value)
                Case "DBA Name:" : e.SetItem("DBA", value)
                Case "Physical Address:" : e.SetItem("Location", value)
                Case "USDOT Number:" : e.SetRef("DOTNr", value)
                Case "MC/MX/FF Number(s):" : e.SetRef("DocketNr", value)
            End Select
        Next
        If e.GetRef("DOTNr") = "" Then Exit Sub
        Dim part As New WorkPackage With {.WorkCode = WorkPackage.WorkCodeENUM.GetPDFPart1, .URI = New Uri(FrmDotInfo._BasePage),
                                          .postData = String.Format(FrmDotInfo._PostData, System.Net.WebUtility.UrlEncode(e.GetRef("DOTNr")), "MC", "", "", "", "")}
        Fetch(part)
        If part.Entries.Count > 0 Then e.SetItem("rptNr", part.Entries(0).GetItem("rptNr"))
        wp.Entries.Add(e)
    End Sub

    ''' <summary>
    ''' SAFER name search: a link to the snapshot of each match.
    ''' </summary>
    Private Sub ReadNameList(ByVal wp As WorkPackage)
        For Each node As HtmlNode In wp.CurNodes
            Dim link As HtmlElement = TryCast(node, HtmlElement)
            If link Is Nothing OrElse link.Name <> "a" Then Continue For
            Dim href As String = System.Net.WebUtility.HtmlDecode(GetAttributeValueFromNode(link, "href"))
            Dim detail As New WorkPackage With {.WorkCode = WorkPackage.WorkCodeENUM.GetForm3Detail, .URI = wp.URI,
                                                .postData = href.Substring(href.IndexOf("?") + 1)}
            Fetch(detail)
            wp.Entries.AddRange(detail.Entries)
        Next
    End Sub

    Private Function GetCells(ByVal node As HtmlNode) As List(Of HtmlElement)
        Dim row As HtmlElement = TryCast(node, HtmlElement)
        If row Is Nothing OrElse row.Name <> "tr" Then Return Nothing
        Return GetElementListFromNode(row)
    End Function

    Private Function CellText(ByVal cell As HtmlNode) As String
        Return System.Net.WebUtility.HtmlDecode(GetValueFromNode(cell)).Trim()
    End Function

End Class
