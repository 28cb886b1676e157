''' <summary>
''' FrmDotInfo3, the default form, searches SAFER and shows each carrier's snapshot.
''' </summary>
Public Class FrmDotInfo3Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets its own form, created and shown on
    ''' the UI thread. Dispose closes every open form afterwards.
    ''' </summary>
    Private ReadOnly _Form As FrmDotInfo3 = Create(Function() New FrmDotInfo3())

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub MainOpensFrmDotInfo3()
        ' Main runs on its own thread and opens a second FrmDotInfo3 beside the test's, hence the
        ' count of 2.
        Dim main As New Thread(Sub() AppMain.Main())
        main.Start()
        WaitUntil(Function() Application.OpenForms.OfType(Of FrmDotInfo3)().Count() = 2)
        Dim started As FrmDotInfo3 = OpenForms(Of FrmDotInfo3)().First(Function(f) f IsNot _Form)
        ' The started form is closed through Invoke. Join then confirms that Main returns within
        ' ten seconds.
        started.Invoke(New Action(AddressOf started.Close))
        Assert.True(main.Join(10000))
    End Sub

    <Fact>
    Public Sub SearchByUsdotNumberShowsTheSnapshot()
        OnUi(Sub() _Form.txtDotNr.Text = "1234567")
        Dim r As FrmResults = Search(_Form.btnSearch).Single()
        Assert.Equal("ACME FREIGHT LINES INC", r.txtName.Text)
        Assert.Equal("1234567", r.lblDotNr.Text)
        Assert.Equal("MC-345678", r.lblDocket.Text)
        Assert.Equal("ACME EXPRESS", r.lblDBA.Text)
        Assert.Equal("DALLAS, TX", r.lblLocation.Text)
        Assert.Contains("L&I Carrier Report: ACME FREIGHT LINES INC", GetReport(r))
    End Sub

    <Fact>
    Public Sub SearchByMcMxNumber()
        OnUi(Sub() _Form.txtMcNr.Text = "401228")
        Dim r As FrmResults = Search(_Form.btnSearch).Single()
        Assert.Equal("SIERRA MADRE TRANSPORTES SA", r.txtName.Text)
        Assert.Equal("MONTERREY, NL", r.lblLocation.Text)
    End Sub

    <Fact>
    Public Sub SearchByNameShowsTheSnapshotOfEachMatch()
        OnUi(Sub() _Form.txtName.Text = "acme")
        ' A name search opens one result form per match in no fixed order, so the numbers are
        ' sorted before comparing.
        Assert.Equal({"1234567", "1234568"}, Search(_Form.btnSearch).Select(Function(r) r.lblDotNr.Text).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub NoInputOrNoRecordIsTold()
        Click(_Form.btnSearch)
        Assert.Equal("Can't search: Incomplete information entered, please try again", TakeMessage())
        ' A name with no match gets a different message from empty input.
        OnUi(Sub() _Form.txtName.Text = "Nobody")
        Click(_Form.btnSearch)
        Assert.Equal("Search: No carrier found, please check the spelling and try again", TakeMessage())
    End Sub

End Class
