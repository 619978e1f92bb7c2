Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading

''' <summary>
''' Runs the tests' window work on one thread, as the program runs all its forms on one, and holds
''' what the tests share: the main window, made once from a JallaLix.ini written here, and the SNMP
''' device stand-in from stubs/ that its panels poll.
''' </summary>
Friend Module TestHost

    Public Const DevicePort As Integer = 16161
    Public Const Root As String = "1.3.6.1.4.1.16557.3.1."

    ''' <summary>
    ''' Panels 1 to 5, as rows of JallaLix.ini: Object ID, title, rows, H/V, slot, community, IP
    ''' address, port, top, left. Panel 3's OID is not held by the stand-in, and panel 4 polls
    ''' port DevicePort + 1, where a test starts and stops a second stand-in.
    ''' </summary>
    Private ReadOnly Panels()() As String = {
        New String() {Root & "1", "Lights", "3", "V", "1", "public", "127.0.0.1", CStr(DevicePort), "40", "30"},
        New String() {Root & "2", "Modes", "7", "H", "11", "private", "127.0.0.1", CStr(DevicePort), "200", "30"},
        New String() {Root & "9", "Missing", "2", "V", "3", "public", "127.0.0.1", CStr(DevicePort), "40", "600"},
        New String() {Root & "4", "Silent", "2", "V", "4", "public", "127.0.0.1", CStr(DevicePort + 1), "200", "600"},
        New String() {Root & "5", "Tray", "2", "V", "5", "public", "127.0.0.1", CStr(DevicePort), "40", "900"}}
    Private ReadOnly Titles As String = "/0,2,Off,Dim,Bright/1,6,A,B,C,D,E,F,G/2,1,X,Y/3,1,X,Y/4,1,X,Y"

    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread
    Private Main As frmMain
    Private Device As Process

    ''' <summary>
    ''' Runs body on the window thread and rethrows what it throws.
    ''' </summary>
    Public Sub OnUi(ByVal body As Action)
        SyncLock Work
            If UiThread Is Nothing Then
                UiThread = New Thread(Sub()
                                          For Each item As Action In Work.GetConsumingEnumerable()
                                              item()
                                          Next
                                      End Sub)
                UiThread.IsBackground = True
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Pumps window messages until condition holds or the time runs out; returns the condition.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 10) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > deadline
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    Public Sub Pump(ByVal seconds As Double)
        WaitFor(Function() False, seconds)
    End Sub

    Public ReadOnly Property ProgramFolder As String
        Get
            Return Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        End Get
    End Property

    ''' <summary>
    ''' The main window, made as My.MyApplication makes it (the default instance) and shown, after
    ''' JallaLix.ini is written beside the program and the stand-in is started. Call on the window
    ''' thread.
    ''' </summary>
    Public Function MainWindow() As frmMain
        If Main Is Nothing Then
            Dim rows As New List(Of String)
            For i As Integer = 0 To 9
                rows.Add(String.Join(",", If(i < Panels.Length, Panels(i), New String(9) {})))
            Next
            File.WriteAllText(Path.Combine(ProgramFolder, "JallaLix.ini"), String.Join(",", rows) & Titles)
            Device = StartDevice(DevicePort, Root & "1.0=2", Root & "2.0=6", Root & "5.0=1")
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Device.Kill()
            Main = Global.prjControlPanel.My.MyProject.Forms.frmMain
            Main.Show()
            Pump(0.5)
        End If
        Return Main
    End Function

    ''' <summary>
    ''' Clicks panel n's "Show CPn" button and returns the panel that it opens.
    ''' </summary>
    Public Function ShowPanel(ByVal n As Integer) As frmCP
        CType(MainWindow().Controls("btnShowCP" & n), Button).PerformClick()
        Pump(0.2)
        Return PanelInfo(n - 1).ptPanel
    End Function

    ''' <summary>
    ''' The lines that the stand-ins have printed, one for each value set.
    ''' </summary>
    Public ReadOnly DeviceLog As New BlockingCollection(Of String)

    ''' <summary>
    ''' Starts the device stand-in under Mono, as the README starts it, and waits until it listens.
    ''' </summary>
    Public Function StartDevice(ByVal port As Integer, ByVal ParamArray values() As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(ProgramFolder, "SnmpDevice.exe") & """ " & port & " " & String.Join(" ", values))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim started As Process = Process.Start(info)
        AddHandler started.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then DeviceLog.Add(e.Data)
        started.BeginOutputReadLine()
        Dim line As String = Nothing
        DeviceLog.TryTake(line, 10000)
        Return started
    End Function

    ''' <summary>
    ''' Runs body while a timer answers the modal dialogs that it opens: each new one's caption and
    ''' text go into the returned list, and the next of answers is applied to it. Each call has its
    ''' own timer, so an answer can open and answer dialogs of its own. A dialog left without an
    ''' answer, or after an answer failed, is dismissed, and the failure is thrown at the end.
    ''' </summary>
    Public Function Answering(ByVal body As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim messages As New List(Of String)
        Dim handled As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim failure As Exception = Nothing
        Using watch As New Windows.Forms.Timer()
            watch.Interval = 50
            AddHandler watch.Tick, Sub()
                                       For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If open.Modal AndAlso open.Visible AndAlso Not handled.Contains(open) Then
                                               handled.Add(open)
                                               Dim text As Reflection.FieldInfo = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                               messages.Add(open.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(open))))
                                               Try
                                                   If failure IsNot Nothing Or pending.Count = 0 Then Dismiss(open) Else pending.Dequeue()(open)
                                               Catch ex As Exception
                                                   failure = ex
                                                   Dismiss(open)
                                               End Try
                                           End If
                                       Next
                                   End Sub
            watch.Start()
            body()
            watch.Stop()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Return messages
    End Function

    ''' <summary>
    ''' Closes a dialog: a message box by its Yes or OK button, a form by Close, dismissing what
    ''' that opens in turn.
    ''' </summary>
    Public Sub Dismiss(ByVal dialog As Form)
        If Not dialog.Visible Then Return
        Dim button As Button = If(FindButton(dialog, "Yes"), FindButton(dialog, "OK"))
        Answering(Sub()
                      If button IsNot Nothing Then button.PerformClick() Else dialog.Close()
                  End Sub)
    End Sub

    ''' <summary>
    ''' Calls a method that the window system or the framework calls, such as a control's OnClick,
    ''' where a test has no public way in.
    ''' </summary>
    Public Sub CallProtected(ByVal target As Object, ByVal method As String, ByVal ParamArray arguments() As Object)
        Dim types() As Type = arguments.Select(Function(argument) argument.GetType()).ToArray()
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, types, Nothing).Invoke(target, arguments)
    End Sub

    ''' <summary>
    ''' An answer that presses the dialog's button with this text.
    ''' </summary>
    Public Function Press(ByVal caption As String) As Action(Of Form)
        Return Sub(dialog As Form) FindButton(dialog, caption).PerformClick()
    End Function

    Private Function FindButton(ByVal parent As Control, ByVal caption As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text.Replace("&", "") = caption Then Return CType(child, Button)
            Dim inner As Button = FindButton(child, caption)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

End Module
