''' <summary>
''' Default search form: looks a carrier up on SAFER by USDOT number, MC/MX number or name, through
''' the same InternetPageIO, SearchHelper and WorkPackage queue as FrmDotInfo.
''' </summary>
Public Class FrmDotInfo3
    Private Const _SaferPage As String = "http://safer.fmcsa.dot.gov/query.asp"
    ''' <summary>
    ''' {0} is USDOT, MC_MX or NAME; {1} the value typed.
    ''' </summary>
    Private Const _PostData As String = "searchtype=ANY&query_type=queryCarrierSnapshot&query_param={0}&query_string={1}"

    Private WithEvents IO As InternetPageIO
    ''' <summary>
    ''' Searches wait here. Only one runs at a time, and _CurrentWorkPackage is set for as long as
    ''' one is running.
    ''' </summary>
    Private _PendingWorkPackages As Queue(Of WorkPackage) = New Queue(Of WorkPackage)
    Private _CurrentWorkPackage As WorkPackage = Nothing
    Private WithEvents BackgroundThread As ComponentModel.BackgroundWorker
    Private Helper As SearchHelper

    Public Sub New()
        InitializeComponent()
        ' Replaces the shared AppMain.InternetPageIO with a new one whose requests fail after 5
        ' seconds. Helper is given this same instance, so IO.Cancel in btnSearch_Click ends the
        ' request that Helper is running.
        AppMain.InternetPageIO = New InternetPageIO(5)
        IO = AppMain.InternetPageIO
        Helper = New SearchHelper(Me, IO)
    End Sub

    Private Sub close_Click(sender As System.Object, e As System.EventArgs) Handles imgClose.Click
        Me.Close()
    End Sub

    Private Sub imgHelp_Click(sender As System.Object, e As System.EventArgs) Handles imgHelp.Click
        Dim help As New HelpDialog
        help.Show(Me)
    End Sub

    Private Sub Search()
        Dim wp As New WorkPackage With {.State = InternetPageIO.IOStatesENUM.NewPackage, .URI = New Uri(_SaferPage)}
        ' The first box that is not empty decides the search, in the order USDOT, then MC/MX, then
        ' name. For example, if both a USDOT number and a name are typed, only the USDOT number is
        ' searched. Each value is URL-encoded, so "A&B" is sent as "A%26B" and does not split the
        ' form data.
        If txtDotNr.Text <> "" Then
            wp.WorkCode = WorkPackage.WorkCodeENUM.GetForm3ByUSDOTNumber
            wp.postData = String.Format(_PostData, "USDOT", System.Net.WebUtility.UrlEncode(txtDotNr.Text))
        ElseIf txtMcNr.Text <> "" Then
            wp.WorkCode = WorkPackage.WorkCodeENUM.GetForm3ByMCMXNumber
            wp.postData = String.Format(_PostData, "MC_MX", System.Net.WebUtility.UrlEncode(txtMcNr.Text))
        ElseIf txtName.Text <> "" Then
            wp.WorkCode = WorkPackage.WorkCodeENUM.GetForm3ByName
            wp.postData = String.Format(_PostData, "NAME", System.Net.WebUtility.UrlEncode(txtName.Text))
        Else
            MessageBox.Show("Incomplete information entered, please try again", "Can't search")
            Exit Sub
        End If
        lblStatus.Text = "Starting..."
        lblStatus.Visible = True
        ' Lets the status label paint before the background work starts.
        Application.DoEvents()
        _PendingWorkPackages.Enqueue(wp)
        QuePendingWorkPackage()
    End Sub

    Private Sub QuePendingWorkPackage()
        If BackgroundThread Is Nothing Then BackgroundThread = New System.ComponentModel.BackgroundWorker
        Cursor = Cursors.WaitCursor
        ' Image 1 is "Cancel.gif": while it shows, a click cancels the request.
        btnSearch.ImageIndex = 1
        ' The worker is created once and reused. A package starts only when none is running;
        ' otherwise it stays queued until RunWorkerCompleted calls this again.
        If _CurrentWorkPackage Is Nothing Then BackgroundThread.RunWorkerAsync(_PendingWorkPackages.Dequeue)
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' ImageIndex also serves as the button's mode: 0 starts a search, and any other value
        ' cancels the running request.
        If btnSearch.ImageIndex = 0 Then
            Search()
        Else
            IO.Cancel()
        End If
    End Sub

    Private Sub BackgroundThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundThread.DoWork
        ' This runs on the worker thread. Helper.Run catches failures and records them in the
        ' package, so the package reaches RunWorkerCompleted as e.Result.
        _CurrentWorkPackage = CType(e.Argument, WorkPackage)
        Helper.Run(_CurrentWorkPackage)
        e.Result = _CurrentWorkPackage
    End Sub

    Private Sub BackgroundThread_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundThread.RunWorkerCompleted
        Cursor = Cursors.Default
        btnSearch.ImageIndex = 0
        _CurrentWorkPackage = Nothing
        ' The next queued package starts before ShowResults, so a message box shown for this
        ' result does not hold up the queue.
        If _PendingWorkPackages.Count > 0 Then QuePendingWorkPackage()
        Helper.ShowResults(CType(e.Result, WorkPackage))
    End Sub

    Private Sub UpdateStatus(ByVal newStatus As String)
        ' IO events are raised on the worker thread during Helper.Run, so the update is passed to
        ' the UI thread.
        If Me.lblStatus.InvokeRequired Then
            Me.lblStatus.Invoke(Sub() lblStatus.Text = newStatus)
        Else
            lblStatus.Text = newStatus
        End If
    End Sub

    Private Sub IO_Completed(ByVal Source As InternetPageIO, ByVal e As InternetPageIO.InternetPageIOEventArgs) Handles IO.Completed
        UpdateStatus("")
    End Sub

    Private Sub IO_Waiting(ByVal Source As InternetPageIO, ByVal e As InternetPageIO.InternetPageIOEventArgs) Handles IO.Cancelled, IO.Cancelling, IO.IO, IO.Starting, IO.StartingDownload, IO.Waiting
        ' The label shows the state name, for example "StartingDownload...". Completed is handled
        ' separately and clears the label.
        UpdateStatus(e.State.ToString & "...")
    End Sub

End Class
