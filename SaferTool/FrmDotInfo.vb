' Builds a carrier search request from the form's inputs, queues it as a work package and runs it
' on a background worker through a shared search helper, then hands the finished package back to
' the helper for display. The constructor creates the page IO object and the helper before filling
' the state list, and the IO object's events drive the status label. Search picks one criterion in
' a fixed order: a name with a state, then a DOT number, then an MC number. Only one package runs
' at a time: a queued package starts when the worker is idle, or after the running one completes.
' The search button's image index doubles as the idle or busy flag, so the same button starts a
' search or cancels one.
Imports MIL.Html
Imports MIL.HTMLParsingSupport
Imports System.Web

''' <summary>
''' The form owns the queue of pending work packages and the single background worker that runs
''' them, and it tracks the running package in _CurrentWorkPackage.
''' </summary>
Public Class FrmDotInfo
    ' We need the path for a base page...
    Friend Const _BasePage As String = "http://li-public.fmcsa.dot.gov/LIVIEW/pkg_carrquery.prc_carrlist"
    ''' <summary>
    ''' Placeholders in order: {0} DOT number, {1} prefix, {2} docket number, {3} legal name, {4}
    ''' DBA name, {5} state code. Search fills only one of {0}, {2}, {3} or {4}; the prefix is
    ''' always "MC". Values go in URL-encoded.
    ''' </summary>
    Friend Const _PostData As String = "n_dotno={0}&s_prefix={1}&n_docketno={2}&s_legalname={3}&s_dbaname={4}&s_state={5}&pv_vpath=LIVIEW"
    ''' <summary>
    ''' Filled by LoadStates and read by InitControls to build the combo box items; it is replaced
    ''' with a fresh list on each load.
    ''' </summary>
    Dim StateList As List(Of state)

    ''' <summary>
    ''' Pairs the code sent in the post data with the name shown to the user; ToString returns the
    ''' name, so anything that displays the object as text shows the name.
    ''' </summary>
    Private Class state
        Property StateCode As String
        Property StateName As String
        Overrides Function ToString() As String
            Return StateName
        End Function
    End Class

    ''' <summary>
    ''' InitializeComponent must run before lblAbout or cboState is touched, and IO must exist
    ''' before the helper is given it.
    ''' </summary>
    Public Sub New()

        ' Достигува кога е креиран формуларот. 

        ' Повикај го InitializeComponent по додавање на некој код.
        InitializeComponent()
        lblAbout.Text = String.Format("V{0}.{1}-{2} (DORVAFEN) - © 2013 MelveVik.com", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Revision)

        ' The new IO object is kept on AppMain for shared use, and assigning it to the WithEvents
        ' field IO connects the form's Handles IO.* methods to its events.
        AppMain.InternetPageIO = New InternetPageIO(5)
        IO = AppMain.InternetPageIO

        ' The helper gets both the form and the same IO instance; DoWork calls its Run and
        ' RunWorkerCompleted calls its ShowResults.
        Helper = New SearchHelper(Me, IO)
        InitControls()  'get states

    End Sub

    ''' <summary>
    ''' Used to initiate the asynchronous results of loading the Html
    ''' </summary>
    ''' <param name="newValue">The new status of the Html Loading process</param>
    Public Delegate Sub UpdateStatusDelegate(ByVal newValue As String)

    ''' <summary>
    ''' Clears the combo box before adding, so calling this again rebuilds the list instead of
    ''' doubling it; each item's value is the state code that Search later reads through
    ''' SelectedValue.
    ''' </summary>
    Public Sub InitControls()
        LoadStates()
        cboState.Items.Clear()
        For Each s As state In StateList
            ' Text is the display name and value is the code, for example "ALABAMA" with value
            ' "ALUS".
            Dim ldi As New Telerik.WinControls.UI.RadListDataItem(s.StateName, s.StateCode)
            ldi.TextWrap = True
            cboState.Items.Add(ldi)
        Next
    End Sub


    ''' <summary>
    ''' Declared WithEvents so the IO_* handlers below receive Cancelling, Completed and the status
    ''' events through their Handles clauses.
    ''' </summary>
    Private WithEvents IO As InternetPageIO
    Private _Entries As List(Of Entry)

    Private _CurHTMLDoc As HtmlDocument
    ''' <summary>
    ''' Passed as is to AppMain.DumpCurNodes by DumpCurNodes.
    ''' </summary>
    Private _CurNodes As List(Of HtmlNode)
    ''' <summary>
    ''' Packages waiting to run, in arrival order; QuePendingWorkPackage takes one off the front
    ''' only when no package is running.
    ''' </summary>
    Private _PendingWorkPackages As Queue(Of WorkPackage) = New Queue(Of WorkPackage)
    ''' <summary>
    ''' Nothing means the worker is idle; DoWork sets it and RunWorkerCompleted clears it.
    ''' </summary>
    Private _CurrentWorkPackage As WorkPackage = Nothing
    ''' <summary>
    ''' Created on first use in QuePendingWorkPackage and reused for every later package.
    ''' </summary>
    Private WithEvents BackgroundThread As ComponentModel.BackgroundWorker
    Private Helper As SearchHelper

    Private Sub close_Click(sender As System.Object, e As System.EventArgs) Handles imgClose.Click
        Me.Close()
    End Sub

    Private Sub imgHelp_Click(sender As System.Object, e As System.EventArgs) Handles imgHelp.Click
        Dim help As New HelpDialog
        help.Show(Me)
    End Sub
    Private Sub txtName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtName.TextChanged
        ' The state list is usable only while a name is entered. A state picked earlier stays
        ' selected but is sent only with a name search.
        cboState.Enabled = txtName.Text <> ""
    End Sub
    ''' <summary>
    ''' Starts the logo's web address through the shell, so the default browser opens it.
    ''' </summary>
    Private Sub imgLogo_Click(sender As System.Object, e As System.EventArgs) Handles imgLogo.Click
        System.Diagnostics.Process.Start("HTTP://www.MelveVik.com")
    End Sub
    ''' <summary>
    ''' Every search starts as a new package aimed at the base page. For example, the legal name
    ''' "ACME TRUCKING" with Texas selected posts
    ''' n_dotno=&amp;s_prefix=MC&amp;n_docketno=&amp;s_legalname=ACME+TRUCKING&amp;s_dbaname=&amp;s_state=TXUS&amp;pv_vpath=LIVIEW,
    ''' because UrlEncode turns the space into "+".
    ''' </summary>
    Private Sub Search()
        Dim wp As New WorkPackage With {.State = InternetPageIO.IOStatesENUM.NewPackage, .WorkCode = WorkPackage.WorkCodeENUM.GetBasePage}
        ' Clears the marker left by an earlier failed name search before the new input is checked.
        ErrorProvider1.SetError(cboState, "")

        If txtName.Text <> "" Then
            ' Tests the combo box text, not its selection; if it is empty, the method returns
            ' before anything is queued or the status changes.
            If cboState.Text <> "" Then
                ' The radio button decides whether the name fills the legal-name slot or the DBA
                ' slot; the other slot stays empty.
                If radioLegalName.IsChecked Then
                    wp.postData = String.Format(_PostData, "", "MC", "", System.Net.WebUtility.UrlEncode(txtName.Text), "", cboState.SelectedValue)
                Else
                    wp.postData = String.Format(_PostData, "", "MC", "", "", System.Net.WebUtility.UrlEncode(txtName.Text), cboState.SelectedValue)
                End If
            Else
                ErrorProvider1.SetError(cboState, "State is required for Name search")
                Exit Sub
            End If

        End If

        ' DOT and MC searches send no state: the state list is disabled while no name is typed.
        If wp.postData = "" AndAlso txtDotNr.Text <> "" Then
            '                                              DOt,  Type, MC,  Legal, DBA,           State 
            wp.postData = String.Format(_PostData, System.Net.WebUtility.UrlEncode(txtDotNr.Text), "MC", "", "", "", "")
        End If

        ' Reached with an empty postData only when no name was typed and the DOT field was empty,
        ' so an MC number counts only when both other criteria are missing. An unset postData
        ' (Nothing) compares equal to "" in Visual Basic, so this test also holds for a package
        ' whose postData was never set.
        If wp.postData = "" AndAlso txtMcNr.Text <> "" Then
            '                                              DOt, Type, MC,              Legal, DBA, State 
            wp.postData = String.Format(_PostData, "", "MC", System.Net.WebUtility.UrlEncode(txtMcNr.Text), "", "", "")
        End If

        ' Nothing was filled in, so no package is queued and the status label is left as it was.
        If wp.postData = "" Then
            MessageBox.Show("Incomplete information entered, please try again", "Can't search")
        Else
            lblStatus.Text = "Starting..."
            lblStatus.Visible = True
            ' Lets the label repaint before queuing, because the queue call switches the cursor
            ' and the button straight away.
            Application.DoEvents()
            ' The URI is the same for every search; only the posted data carries the criteria.
            wp.URI = New Uri(_BasePage)
            QueueWorkPackage(wp)
        End If

    End Sub
    ''' <summary>
    ''' Adds the package at the back of the queue and then tries to start it at once; it stays
    ''' queued if another package is running.
    ''' </summary>
    Private Sub QueueWorkPackage(WorkPackage As WorkPackage)
        _PendingWorkPackages.Enqueue(WorkPackage)
        QuePendingWorkPackage()
    End Sub

    Private Sub QuePendingWorkPackage()
        ' Enables progress reports and cancellation on the worker when it is first created; later
        ' calls reuse the same worker.
        If BackgroundThread Is Nothing Then
            BackgroundThread = New System.ComponentModel.BackgroundWorker
            BackgroundThread.WorkerReportsProgress = True
            BackgroundThread.WorkerSupportsCancellation = True
        End If
        ' Switches to the busy cursor and to image index 1, which btnSearch_Click reads as cancel
        ' mode. A package is dequeued and started only when none is current; otherwise it waits
        ' until RunWorkerCompleted calls this method again.
        SyncLock GetType(FrmDotInfo)
            Cursor = Cursors.WaitCursor
            btnSearch.ImageIndex = 1
            If _CurrentWorkPackage Is Nothing Then
                BackgroundThread.RunWorkerAsync(_PendingWorkPackages.Dequeue)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Image index 0 means idle, so the click starts a search; any other index means a run is in
    ''' progress, and the click asks the IO object to cancel.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        If btnSearch.ImageIndex = 0 Then
            Search()
        Else
            IO.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; Helper.Run finishes before this returns, and the same package
    ''' object goes back through e.Result for RunWorkerCompleted.
    ''' </summary>
    Private Sub BackgroundThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundThread.DoWork
        _CurrentWorkPackage = CType(e.Argument, WorkPackage)
        Helper.Run(_CurrentWorkPackage)
        e.Result = _CurrentWorkPackage
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns. The UI is reset and the current package cleared
    ''' first, so the next pending package can start before this one's results are shown.
    ''' </summary>
    Private Sub BackgroundThread_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundThread.RunWorkerCompleted
        Cursor = Cursors.Default
        btnSearch.ImageIndex = 0
        _CurrentWorkPackage = Nothing
        If _PendingWorkPackages.Count > 0 Then QuePendingWorkPackage()
        Helper.ShowResults(CType(e.Result, WorkPackage))
    End Sub

    ''' <summary>
    ''' Passes the current node list and an optional note, which is blank by default, on to
    ''' AppMain.DumpCurNodes.
    ''' </summary>
    Private Sub DumpCurNodes(Optional ByVal PageNotes As String = "")
        AppMain.DumpCurNodes(_CurNodes, PageNotes)
    End Sub

    ''' <summary>
    ''' Adds "..." to the text and sets the label directly, so it must be called on the UI thread.
    ''' </summary>
    Public Sub UpdateStatusFromThread(ByVal newStatus As String)
        lblStatus.Text = newStatus & "..."
    End Sub

    ''' <summary>
    ''' Can be called from any thread: off the UI thread, the change is marshalled with Invoke,
    ''' which waits until the label is updated. The message pump then runs so the new text paints
    ''' during long work.
    ''' </summary>
    Public Sub UpdateStatus(ByVal newStatus As String)


        If Me.lblStatus.InvokeRequired Then
            Me.lblStatus.Invoke(Sub() lblStatus.Text = newStatus)

        Else
            lblStatus.Text = newStatus
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows the state name followed by "..." while a cancel is in progress, setting the label
    ''' directly and pumping messages so it appears at once.
    ''' </summary>
    Private Sub IO_Cancelling(ByVal Source As InternetPageIO, ByVal e As InternetPageIO.InternetPageIOEventArgs) Handles IO.Cancelling
        lblStatus.Text = e.State.ToString & "..."
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears the status label by sending an empty string through UpdateStatus when the IO object
    ''' reports completion.
    ''' </summary>
    Private Sub IO_Completed(ByVal Source As InternetPageIO, ByVal e As InternetPageIO.InternetPageIOEventArgs) Handles IO.Completed
        UpdateStatus("")
    End Sub

    ''' <summary>
    ''' One handler serves five IO events; each shows the event's state name followed by "...", so a
    ''' state named Waiting shows "Waiting...". It goes through UpdateStatus, which can be called
    ''' from any thread.
    ''' </summary>
    Private Sub IO_Waiting(ByVal Source As InternetPageIO, ByVal e As InternetPageIO.InternetPageIOEventArgs) Handles IO.Cancelled, IO.IO, IO.Starting, IO.StartingDownload, IO.Waiting
        UpdateStatus(e.State.ToString & "...")
    End Sub

    ''' <summary>
    ''' Builds a new list on every call, in the order it will appear in the combo box: United States
    ''' entries sorted by name, then Mexican states, then Canadian provinces. Each code is a
    ''' two-letter region followed by a two-letter country suffix: US, MX or CA.
    ''' </summary>
    Private Sub LoadStates()

        StateList = New List(Of state)
        StateList.Add(New state With {.StateCode = "ALUS", .StateName = "ALABAMA"})
        StateList.Add(New state With {.StateCode = "AKUS", .StateName = "ALASKA"})
        StateList.Add(New state With {.StateCode = "ASUS", .StateName = "AMERICAN SAMOA"})
        StateList.Add(New state With {.StateCode = "AZUS", .StateName = "ARIZONA"})
        StateList.Add(New state With {.StateCode = "ARUS", .StateName = "ARKANSAS"})
        StateList.Add(New state With {.StateCode = "CAUS", .StateName = "CALIFORNIA"})
        StateList.Add(New state With {.StateCode = "COUS", .StateName = "COLORADO"})
        StateList.Add(New state With {.StateCode = "CTUS", .StateName = "CONNECTICUT"})
        StateList.Add(New state With {.StateCode = "DEUS", .StateName = "DELAWARE"})
        StateList.Add(New state With {.StateCode = "DCUS", .StateName = "DISTRICT OF COLUMBIA"})
        StateList.Add(New state With {.StateCode = "FMUS", .StateName = "FEDERATED STATES OF MICRONESIA"})
        StateList.Add(New state With {.StateCode = "FLUS", .StateName = "FLORIDA"})
        StateList.Add(New state With {.StateCode = "GAUS", .StateName = "GEORGIA"})
        StateList.Add(New state With {.StateCode = "GUUS", .StateName = "GUAM"})
        StateList.Add(New state With {.StateCode = "HIUS", .StateName = "HAWAII"})
        StateList.Add(New state With {.StateCode = "IDUS", .StateName = "IDAHO"})
        StateList.Add(New state With {.StateCode = "ILUS", .StateName = "ILLINOIS"})
        StateList.Add(New state With {.StateCode = "INUS", .StateName = "INDIANA"})
        StateList.Add(New state With {.StateCode = "IAUS", .StateName = "IOWA"})
        StateList.Add(New state With {.StateCode = "KSUS", .StateName = "KANSAS"})
        StateList.Add(New state With {.StateCode = "KYUS", .StateName = "KENTUCKY"})
        StateList.Add(New state With {.StateCode = "LAUS", .StateName = "LOUISIANA"})
        StateList.Add(New state With {.StateCode = "MEUS", .StateName = "MAINE"})
        StateList.Add(New state With {.StateCode = "MHUS", .StateName = "MARSHALL ISLANDS"})
        StateList.Add(New state With {.StateCode = "MDUS", .StateName = "MARYLAND"})
        StateList.Add(New state With {.StateCode = "MAUS", .StateName = "MASSACHUSETTS"})
        StateList.Add(New state With {.StateCode = "MIUS", .StateName = "MICHIGAN"})
        StateList.Add(New state With {.StateCode = "MNUS", .StateName = "MINNESOTA"})
        StateList.Add(New state With {.StateCode = "MSUS", .StateName = "MISSISSIPPI"})
        StateList.Add(New state With {.StateCode = "MOUS", .StateName = "MISSOURI"})
        StateList.Add(New state With {.StateCode = "MTUS", .StateName = "MONTANA"})
        StateList.Add(New state With {.StateCode = "NEUS", .StateName = "NEBRASKA"})
        StateList.Add(New state With {.StateCode = "NVUS", .StateName = "NEVADA"})
        StateList.Add(New state With {.StateCode = "NHUS", .StateName = "NEW HAMPSHIRE"})
        StateList.Add(New state With {.StateCode = "NJUS", .StateName = "NEW JERSEY"})
        StateList.Add(New state With {.StateCode = "NMUS", .StateName = "NEW MEXICO"})
        StateList.Add(New state With {.StateCode = "NYUS", .StateName = "NEW YORK"})
        StateList.Add(New state With {.StateCode = "NCUS", .StateName = "NORTH CAROLINA"})
        StateList.Add(New state With {.StateCode = "NDUS", .StateName = "NORTH DAKOTA"})
        StateList.Add(New state With {.StateCode = "MPUS", .StateName = "NORTHERN MARIANA ISLANDS"})
        StateList.Add(New state With {.StateCode = "OHUS", .StateName = "OHIO"})
        StateList.Add(New state With {.StateCode = "OKUS", .StateName = "OKLAHOMA"})
        StateList.Add(New state With {.StateCode = "ORUS", .StateName = "OREGON"})
        StateList.Add(New state With {.StateCode = "PWUS", .StateName = "PALAU"})
        StateList.Add(New state With {.StateCode = "PAUS", .StateName = "PENNSYLVANIA"})
        StateList.Add(New state With {.StateCode = "PRUS", .StateName = "PUERTO RICO"})
        StateList.Add(New state With {.StateCode = "RIUS", .StateName = "RHODE ISLAND"})
        StateList.Add(New state With {.StateCode = "SCUS", .StateName = "SOUTH CAROLINA"})
        StateList.Add(New state With {.StateCode = "SDUS", .StateName = "SOUTH DAKOTA"})
        StateList.Add(New state With {.StateCode = "TNUS", .StateName = "TENNESSEE"})
        StateList.Add(New state With {.StateCode = "TXUS", .StateName = "TEXAS"})
        StateList.Add(New state With {.StateCode = "UMUS", .StateName = "U.S. MINOR OUTLYING ISLANDS"})
        StateList.Add(New state With {.StateCode = "XXUS", .StateName = "UNKNOWN STATE"})
        StateList.Add(New state With {.StateCode = "AAUS", .StateName = "US ARMED FORCES - AMERICAS"})
        StateList.Add(New state With {.StateCode = "AEUS", .StateName = "US ARMED FORCES - EUROPE"})
        StateList.Add(New state With {.StateCode = "APUS", .StateName = "US ARMED FORCES - PACIFIC"})
        StateList.Add(New state With {.StateCode = "UTUS", .StateName = "UTAH"})
        StateList.Add(New state With {.StateCode = "VTUS", .StateName = "VERMONT"})
        StateList.Add(New state With {.StateCode = "VIUS", .StateName = "VIRGIN ISLANDS"})
        StateList.Add(New state With {.StateCode = "VAUS", .StateName = "VIRGINIA"})
        StateList.Add(New state With {.StateCode = "WAUS", .StateName = "WASHINGTON"})
        StateList.Add(New state With {.StateCode = "WVUS", .StateName = "WEST VIRGINIA"})
        StateList.Add(New state With {.StateCode = "WIUS", .StateName = "WISCONSIN"})
        StateList.Add(New state With {.StateCode = "WYUS", .StateName = "WYOMING"})

        ' The Mexican entries use the MX suffix and add ", MEXICO" to the name, so, for example,
        ' "AGMX" shows as "AGUASCALIENTES, MEXICO".
        StateList.Add(New state With {.StateCode = "AGMX", .StateName = "AGUASCALIENTES, MEXICO"})
        StateList.Add(New state With {.StateCode = "BAMX", .StateName = "BAJA CALIFORNIA, MEXICO"})
        StateList.Add(New state With {.StateCode = "BCMX", .StateName = "BAJA CALIFORNIA SUR, MEXICO"})
        StateList.Add(New state With {.StateCode = "CAMX", .StateName = "CAMPECHE, MEXICO"})
        StateList.Add(New state With {.StateCode = "CPMX", .StateName = "CHIAPAS, MEXICO"})
        StateList.Add(New state With {.StateCode = "CHMX", .StateName = "CHIHUAHUA, MEXICO"})
        StateList.Add(New state With {.StateCode = "COMX", .StateName = "COAHUILA, MEXICO"})
        StateList.Add(New state With {.StateCode = "CLMX", .StateName = "COLIMA, MEXICO"})
        StateList.Add(New state With {.StateCode = "DFMX", .StateName = "DISTRITO FEDERAL, MEXICO"})
        StateList.Add(New state With {.StateCode = "DUMX", .StateName = "DURANGO, MEXICO"})
        StateList.Add(New state With {.StateCode = "GJMX", .StateName = "GUANAJUATO, MEXICO"})
        StateList.Add(New state With {.StateCode = "GRMX", .StateName = "GUERRERO, MEXICO"})
        StateList.Add(New state With {.StateCode = "HDMX", .StateName = "HIDALGO, MEXICO"})
        StateList.Add(New state With {.StateCode = "JLMX", .StateName = "JALISCO, MEXICO"})
        StateList.Add(New state With {.StateCode = "MXMX", .StateName = "MEXICO, MEXICO"})
        StateList.Add(New state With {.StateCode = "MCMX", .StateName = "MICHOACAN, MEXICO"})
        StateList.Add(New state With {.StateCode = "MRMX", .StateName = "MORELOS, MEXICO"})
        StateList.Add(New state With {.StateCode = "NAMX", .StateName = "NAYARIT, MEXICO"})
        StateList.Add(New state With {.StateCode = "NLMX", .StateName = "NUEVO LEON, MEXICO"})
        StateList.Add(New state With {.StateCode = "OAMX", .StateName = "OAXACA, MEXICO"})
        StateList.Add(New state With {.StateCode = "PUMX", .StateName = "PUEBLA, MEXICO"})
        StateList.Add(New state With {.StateCode = "QUMX", .StateName = "QUERETARO, MEXICO"})
        StateList.Add(New state With {.StateCode = "QRMX", .StateName = "QUINTANA ROO, MEXICO"})
        StateList.Add(New state With {.StateCode = "SLMX", .StateName = "SAN LUIS POTOSI, MEXICO"})
        StateList.Add(New state With {.StateCode = "SIMX", .StateName = "SINALOA, MEXICO"})
        StateList.Add(New state With {.StateCode = "SOMX", .StateName = "SONORA, MEXICO"})
        StateList.Add(New state With {.StateCode = "TAMX", .StateName = "TABASCO, MEXICO"})
        StateList.Add(New state With {.StateCode = "TMMX", .StateName = "TAMAULIPAS, MEXICO"})
        StateList.Add(New state With {.StateCode = "TLMX", .StateName = "TLAXCALA, MEXICO"})
        StateList.Add(New state With {.StateCode = "VEMX", .StateName = "VERACRUZ, MEXICO"})
        StateList.Add(New state With {.StateCode = "YUMX", .StateName = "YUCATAN, MEXICO"})
        StateList.Add(New state With {.StateCode = "ZAMX", .StateName = "ZACATECAS, MEXICO"})
        ' The Canadian entries use the CA suffix and add ", CANADA" to the name; they are the last
        ' group in the list.
        StateList.Add(New state With {.StateCode = "ABCA", .StateName = "ALBERTA, CANADA"})
        StateList.Add(New state With {.StateCode = "BCCA", .StateName = "BRITISH COLUMBIA, CANADA"})
        StateList.Add(New state With {.StateCode = "CACA", .StateName = "CANADA, CANADA"})
        StateList.Add(New state With {.StateCode = "MBCA", .StateName = "MANITOBA, CANADA"})
        StateList.Add(New state With {.StateCode = "NBCA", .StateName = "NEW BRUNSWICK, CANADA"})
        StateList.Add(New state With {.StateCode = "NLCA", .StateName = "NEWFOUNDLAND, CANADA"})
        StateList.Add(New state With {.StateCode = "NTCA", .StateName = "NORTHWEST TERRITORIES, CANADA"})
        StateList.Add(New state With {.StateCode = "NSCA", .StateName = "NOVA SCOTIA, CANADA"})
        StateList.Add(New state With {.StateCode = "NUCA", .StateName = "NUNAVUT, CANADA"})
        StateList.Add(New state With {.StateCode = "ONCA", .StateName = "ONTARIO, CANADA"})
        StateList.Add(New state With {.StateCode = "PECA", .StateName = "PRINCE EDWARD ISLAND, CANADA"})
        StateList.Add(New state With {.StateCode = "QCCA", .StateName = "PROVINCE OF QUEBEC, CANADA"})
        StateList.Add(New state With {.StateCode = "SKCA", .StateName = "SASKATCHEWAN, CANADA"})
        StateList.Add(New state With {.StateCode = "YTCA", .StateName = "YUKON TERRITORY, CANADA"})


    End Sub

End Class
