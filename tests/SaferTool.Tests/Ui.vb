Imports System.Net
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the forms on one thread with its own message loop, as the program does, and points the
''' program's requests at the FMCSA stand-in through the proxy setting. Clicks are posted to that
''' thread, so a message box they open does not block the test.
''' </summary>
Public Module Ui

    Private _Host As Form
    Public ReadOnly SitePort As Integer

    Sub New()
        SitePort = CType(FmcsaSite.Site.Start(0).LocalEndpoint, IPEndPoint).Port
        UseProxy(SitePort)
        ' The thread must not touch this module's fields while its initializer runs.
        Dim ready As New ManualResetEvent(False)
        Dim host As Form = Nothing
        Dim t As New Thread(Sub()
                                host = New Form()
                                Dim handle As IntPtr = host.Handle
                                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.WaitOne()
        _Host = host
    End Sub

    Public Sub UseProxy(port As Integer)
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", port)
    End Sub

    Public Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(_Host.Invoke(f), T)
    End Function

    Public Sub OnUi(a As Action)
        _Host.Invoke(a)
    End Sub

    Public Function Create(Of T As Form)(make As Func(Of T)) As T
        Return OnUi(Function()
                        Dim f As T = make()
                        f.Show()
                        Return f
                    End Function)
    End Function

    Public Sub Click(c As Control)
        _Host.BeginInvoke(New Action(Sub() c.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})))
    End Sub

    ''' <summary>
    ''' Clicks the search button and returns the result forms that open.
    ''' </summary>
    Public Function Search(button As Control) As List(Of FrmResults)
        Click(button)
        WaitUntil(Function() Application.OpenForms.OfType(Of FrmResults)().Any())
        Return OpenForms(Of FrmResults)()
    End Function

    Public Sub WaitUntil(condition As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until OnUi(condition)
            If Now > limit Then Throw New TimeoutException("The form did not reach the expected state")
            Thread.Sleep(50)
        Loop
    End Sub

    Public Function OpenForms(Of T As Form)() As List(Of T)
        Return OnUi(Function() Application.OpenForms.OfType(Of T)().ToList())
    End Function

    Private Function MessageBoxForm() As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
    End Function

    ''' <summary>
    ''' Waits for a message box, closes it and returns "caption: text".
    ''' </summary>
    Public Function TakeMessage() As String
        WaitUntil(Function() MessageBoxForm() IsNot Nothing)
        Return OnUi(Function()
                        Dim box As Form = MessageBoxForm()
                        Dim text As Object = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                        box.Close()
                        Return box.Text & ": " & CStr(text)
                    End Function)
    End Function

    ''' <summary>
    ''' Clicks Get Report and returns the PDF file it wrote to the temp folder, a character a byte. With no
    ''' PDF viewer on the machine, the program's "can't open" message is taken too.
    ''' </summary>
    Public Function GetReport(r As FrmResults) As String
        Dim before As String() = Directory.GetFiles(Path.GetTempPath(), "*.pdf")
        Click(r.btnGetReport)
        WaitUntil(Function() Directory.GetFiles(Path.GetTempPath(), "*.pdf").Length > before.Length)
        Dim pdf As String = Directory.GetFiles(Path.GetTempPath(), "*.pdf").Except(before).Single()
        If Not File.Exists("/usr/bin/xdg-open") Then Assert.StartsWith("Unable to open PDF file: ", TakeMessage())
        WaitUntil(Function() r.lblStatus.Text = "Ready" AndAlso Not r.lblStatus.Visible)
        Dim text As String = File.ReadAllText(pdf, System.Text.Encoding.GetEncoding(28591))
        File.Delete(pdf)
        Return text
    End Function

    Public Sub CloseAll()
        OnUi(Sub()
                 For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                     f.Close()
                 Next
             End Sub)
    End Sub

End Module
