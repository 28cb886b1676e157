' Drives FrmDotInfo on the shared UI thread and checks each search path: legal or DBA name with a
' state, USDOT number and MC number, each ending in FrmResults forms. Other tests cover the state
' check, the messages for empty input and no match, a second click cancelling a request that
' hangs, and a request that cannot connect. The report PDF is checked too. The hang and failure
' tests point the proxy at a local listener and restore the site port afterwards, since later
' searches depend on it.
Imports System.Net.Sockets

''' <summary>
''' FrmDotInfo searches the L&amp;I carrier list, driven as a user does: type, click, wait for the
''' worker, read the FrmResults that opened.
''' </summary>
Public Class FrmDotInfoTests
    Implements IDisposable

    Private ReadOnly _Form As FrmDotInfo = Create(Function() New FrmDotInfo())

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    Private Sub SetState(name As String)
        ' FindStringExact matches the full state name, and an unknown name gives -1, which clears
        ' the selection.
        OnUi(Sub() _Form.cboState.SelectedIndex = _Form.cboState.FindStringExact(name))
    End Sub

    <Fact>
    Public Sub SearchByLegalNameAndStateShowsEachCarrier()
        OnUi(Sub() _Form.txtName.Text = "acme")
        SetState("TEXAS")
        Dim results As List(Of FrmResults) = Search(_Form.btnSearch)
        ' Name plus state matches two carriers, sorted because forms open in no fixed order.
        Assert.Equal({"ACME FREIGHT LINES INC", "ACME HAULING LLC"}, results.Select(Function(r) r.txtName.Text).OrderBy(Function(n) n))
        Dim acme As FrmResults = results.First(Function(r) r.lblDotNr.Text = "1234567")
        Assert.Equal("MC345678", acme.lblDocket.Text)
        Assert.Equal("ACME EXPRESS", acme.lblDBA.Text)
        Assert.Equal("DALLAS, TX", acme.lblLocation.Text)
        ' Earlier result forms are closed first because Search returns every open FrmResults, not
        ' only new ones.
        OnUi(Sub()
                 results.ForEach(Sub(r) r.Close())
                 ' An ampersand in the name must reach the search intact.
                 _Form.txtName.Text = "A & B"
             End Sub)
        Assert.Equal("A & B TRANSPORT", Search(_Form.btnSearch).Single().txtName.Text)
    End Sub

    <Fact>
    Public Sub SearchByDbaNameUsesTheDbaField()
        OnUi(Sub()
                 _Form.txtName.Text = "SUN LINE"
                 ' Checking radioDBA matches against the DBA name instead of the legal name.
                 _Form.radioDBA.IsChecked = True
             End Sub)
        SetState("ARIZONA")
        Assert.Equal("DESERT SUN LOGISTICS LLC", Search(_Form.btnSearch).Single().txtName.Text)
    End Sub

    <Fact>
    Public Sub SearchByDotNumber()
        OnUi(Sub() _Form.txtDotNr.Text = "2045316")
        Dim r As FrmResults = Search(_Form.btnSearch).Single()
        Assert.Equal("MAPLE LEAF TRUCKING LTD", r.txtName.Text)
        Assert.Equal("TORONTO, ON", r.lblLocation.Text)
    End Sub

    <Fact>
    Public Sub SearchByMcNumber()
        OnUi(Sub() _Form.txtMcNr.Text = "401229")
        Dim r As FrmResults = Search(_Form.btnSearch).Single()
        Assert.Equal("TRIPLE CROWN EXPRESS", r.txtName.Text)
        Assert.Equal("2045319", r.lblDotNr.Text)
    End Sub

    <Fact>
    Public Sub NameWithoutStateSetsTheErrorAndSendsNothing()
        OnUi(Sub()
                 _Form.txtName.Text = "acme"
                 ' A DOT number is entered too, yet the name still requires a state.
                 _Form.txtDotNr.Text = "1234567"
             End Sub)
        Assert.True(OnUi(Function() _Form.cboState.Enabled))
        Click(_Form.btnSearch)
        Assert.Equal("State is required for Name search", OnUi(Function() _Form.ErrorProvider1.GetError(_Form.cboState)))
        ' Image index 0 and a hidden status label show that no request started.
        Assert.Equal(0, OnUi(Function() _Form.btnSearch.ImageIndex))
        Assert.False(OnUi(Function() _Form.lblStatus.Visible))
        OnUi(Sub() _Form.txtName.Text = "")
        Assert.False(OnUi(Function() _Form.cboState.Enabled))
    End Sub

    <Fact>
    Public Sub NothingEnteredOrNothingFoundIsTold()
        Click(_Form.btnSearch)
        Assert.Equal("Can't search: Incomplete information entered, please try again", TakeMessage())
        OnUi(Sub() _Form.txtDotNr.Text = "999")
        Click(_Form.btnSearch)
        Assert.Equal("Search: No carrier found, please check the spelling and try again", TakeMessage())
        Assert.Empty(OpenForms(Of FrmResults)())
    End Sub

    <Fact>
    Public Sub ClickWhileBusyCancelsTheRequest()
        ' The listener accepts connections but never answers, so the request stays busy (image 1,
        ' status "Starting...") until the second click cancels it.
        Dim silent As New TcpListener(Net.IPAddress.Loopback, 0)
        silent.Start()
        Try
            UseProxy(CType(silent.LocalEndpoint, Net.IPEndPoint).Port)
            OnUi(Sub() _Form.txtDotNr.Text = "1234567")
            Click(_Form.btnSearch)
            WaitUntil(Function() _Form.btnSearch.ImageIndex = 1)
            WaitUntil(Function() _Form.lblStatus.Text = "Starting...")
            Click(_Form.btnSearch)
            Assert.Equal("Search: The search was cancelled", TakeMessage())
            Assert.Equal("Cancelled...", OnUi(Function() _Form.lblStatus.Text))
            Assert.Equal(0, OnUi(Function() _Form.btnSearch.ImageIndex))
        Finally
            silent.Stop()
            ' The proxy is restored so the search below reaches the site again, showing the form
            ' recovers and clears its status.
            UseProxy(SitePort)
        End Try
        Assert.Equal("ACME FREIGHT LINES INC", Search(_Form.btnSearch).Single().txtName.Text)
        Assert.Equal("", OnUi(Function() _Form.lblStatus.Text))
    End Sub

    <Fact>
    Public Sub FailedRequestIsTold()
        Dim closed As New TcpListener(Net.IPAddress.Loopback, 0)
        closed.Start()
        ' The port comes from a listener that is then stopped, so connecting fails and the failure
        ' message follows.
        Dim port As Integer = CType(closed.LocalEndpoint, Net.IPEndPoint).Port
        closed.Stop()
        Try
            UseProxy(port)
            OnUi(Sub() _Form.txtDotNr.Text = "1234567")
            Click(_Form.btnSearch)
            Assert.StartsWith("Search: The search failed: ", TakeMessage())
        Finally
            UseProxy(SitePort)
        End Try
    End Sub

    <Fact>
    Public Sub HelpImageOpensHelpAndCloseImageCloses()
        Click(_Form.imgHelp)
        WaitUntil(Function() Application.OpenForms.OfType(Of HelpDialog)().Any())
        Click(_Form.imgClose)
        WaitUntil(Function() _Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub GetReportWritesTheReportToTheTempFolder()
        OnUi(Sub() _Form.txtDotNr.Text = "2045314")
        Dim r As FrmResults = Search(_Form.btnSearch).Single()
        Assert.Equal("GREAT LAKES TANK LINES", r.txtName.Text)
        Dim text As String = GetReport(r)
        ' The file is read as Latin-1, one character per byte, so the PDF header's high bytes
        ' compare as these characters.
        Assert.StartsWith("%PDF-1.4" & vbLf & "%" & ChrW(226) & ChrW(227) & ChrW(207) & ChrW(211) & vbLf, text)
        Assert.Contains("GREAT LAKES TANK LINES", text)
        Assert.Contains("MC401224", text)
    End Sub

End Class
