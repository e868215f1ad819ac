Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's default form instances on one UI thread for all tests, answers the message
''' boxes and save dialogs that the jobs open (on any thread), and drives the board stand-in through
''' stubs/start-board.sh on a pseudo-terminal pair of its own.
''' </summary>
Public Module Ui
    Public Const PortLink As String = "/dev/ttyUSB97"
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "asb-tests")
    ''' <summary>Texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Buttons to press in the next message boxes; Yes, else OK, when empty.</summary>
    Public ReadOnly Answers As New Queue(Of String)
    ''' <summary>File name typed into the next open or save dialog; Nothing cancels it.</summary>
    Public FileName As String

    Private uiThread As Thread
    Private marshal As Control

    Private Function FindRoot() As String
        Dim d As String = AppContext.BaseDirectory
        Do Until Directory.Exists(Path.Combine(d, "stubs"))
            d = Path.GetDirectoryName(d.TrimEnd("/"c))
        Loop
        Return d
    End Function

    Public ReadOnly Property Main As MainFORM
        Get
            Return Global.ASB_Setter.My.MyProject.Forms.MainFORM
        End Get
    End Property

    Public ReadOnly Property Support As SupportFORM
        Get
            Return Global.ASB_Setter.My.MyProject.Forms.SupportFORM
        End Get
    End Property

    ''' <summary>Runs the action on the UI thread and rethrows what it throws.</summary>
    Public Sub Run(action As Action)
        If uiThread Is Nothing Then Start()
        Dim err As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim()
        marshal.BeginInvoke(Sub()
                                Try
                                    action()
                                Catch ex As Exception
                                    err = ExceptionDispatchInfo.Capture(ex)
                                End Try
                                done.Set()
                            End Sub)
        If Not done.Wait(TimeSpan.FromSeconds(120)) Then Throw New TimeoutException("UI action did not end")
        If err IsNot Nothing Then err.Throw()
    End Sub

    ''' <summary>Pumps the UI thread's messages until the condition holds; False on time-out.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > limit Then Return False
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Return True
    End Function

    Private Sub Start()
        Directory.CreateDirectory(Work)
        Dim ready As New ManualResetEventSlim()
        uiThread = New Thread(Sub()
                                  marshal = New Control()
                                  marshal.CreateControl()
                                  Dim closer As New Windows.Forms.Timer With {.Interval = 50}
                                  AddHandler closer.Tick, AddressOf AnswerDialogs
                                  closer.Start()
                                  ready.Set()
                                  Application.Run()
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.Wait()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso f.Tag Is Nothing Then
                f.Tag = "answered"
                f.BeginInvoke(Sub() AnswerMessage(f))
            ElseIf f.Visible AndAlso f.Tag Is Nothing AndAlso Buttons(f).Any(Function(b) b.Text = "Save" OrElse b.Text = "Open") Then
                f.Tag = "answered"
                f.BeginInvoke(Sub() AnswerSave(f))
            End If
        Next
    End Sub

    Private Function Buttons(c As Control) As IEnumerable(Of Button)
        Return AllControls(c).OfType(Of Button)()
    End Function

    Private Sub AnswerMessage(f As Form)
        Dim text As String = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
        SyncLock Messages
            Messages.Add(text)
        End SyncLock
        Dim want As String = If(Answers.Count > 0, Answers.Dequeue(), "Yes")
        Dim b As Button = Buttons(f).FirstOrDefault(Function(x) x.Text.Replace("&", "") = want)
        If b Is Nothing Then b = Buttons(f).First()
        ClickLater(b)
    End Sub

    Private Sub AnswerSave(f As Form)
        If FileName Is Nothing Then
            ClickLater(Buttons(f).First(Function(b) b.Text = "Cancel"))
            Return
        End If
        Dim name As ComboBox = AllControls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
        name.Text = FileName
        FileName = Nothing
        ClickLater(Buttons(f).First(Function(b) b.Text = "Save" OrElse b.Text = "Open"))
    End Sub

    ''' <summary>
    ''' Clicks a dialog's button as the mouse does: the button takes the focus first, so the caret
    ''' leaves the name box before the dialog closes, and the click follows as a posted message.
    ''' </summary>
    Private Sub ClickLater(b As Button)
        b.Focus()
        b.BeginInvoke(New Action(AddressOf b.PerformClick))
    End Sub

    ''' <summary>Clicks a button as the mouse does: it takes the focus, so no text box keeps a caret.</summary>
    Public Sub Click(button As Button)
        button.Focus()
        button.PerformClick()
    End Sub

    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>The texts of the message boxes answered since the last call.</summary>
    Public Function TakeMessages() As String()
        SyncLock Messages
            Dim r As String() = Messages.ToArray()
            Messages.Clear()
            Return r
        End SyncLock
    End Function

    ''' <summary>Writes a data file for a test and returns its path.</summary>
    Public Function DataFile(name As String, ParamArray lines() As String) As String
        Directory.CreateDirectory(Work)
        Dim p As String = Path.Combine(Work, name)
        File.WriteAllLines(p, lines)
        Return p
    End Function

    ''' <summary>(Re)starts the board stand-in of the given kind; "stop" switches it off.</summary>
    Public Sub Board(ParamArray args() As String)
        Dim psi As New ProcessStartInfo("bash", """" & Path.Combine(Root, "stubs", "start-board.sh") & """ " & String.Join(" ", args)) With {.UseShellExecute = False}
        psi.EnvironmentVariables("PORT_LINK") = PortLink
        psi.EnvironmentVariables("BOARD_LINK") = Path.Combine(Work, "board")
        psi.EnvironmentVariables("BOARD_LOG") = Path.Combine(Work, "board.log")
        psi.EnvironmentVariables("BOARD_PIDS") = Path.Combine(Work, "board.pids")
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>What the board stand-in has printed since it was started.</summary>
    Public Function BoardLog() As String
        Using fs As New FileStream(Path.Combine(Work, "board.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Return New StreamReader(fs).ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Starts a board of the kind, opens the port from the main window and waits until the poll
    ''' has learned the board's memories. Runs on the UI thread.
    ''' </summary>
    Public Sub Connect(kind As String, Optional flights As String = Nothing)
        If Not Main.Visible Then Main.Show()
        Main.timeout_timer.Interval = 100
        ' Closed for a few ticks, so the poll forgets the last board as it does after a user's close.
        If Main.SerialPort.IsOpen Then Main.Port_IO_Button.PerformClick()
        WaitFor(Function() False, 1)
        Board(kind, flights)
        Assert.True(WaitFor(Function() Main.cmbPortName.Items.Contains(PortLink)))
        Main.cmbPortName.SelectedItem = PortLink
        Main.Port_IO_Button.PerformClick()
        Assert.True(WaitFor(Function() Main.line_connecting AndAlso Main.flash_status <> 0 AndAlso Main.nvm_status <> 0), "board not learned")
    End Sub

    ''' <summary>Loads a data file as the "..." dialog does.</summary>
    Public Sub Load(file As String)
        If Not Main.Visible Then Main.Show()
        Main.filename_box.Text = file
        Main.gs_file_data = file_read.file_reader(file)
        button_control.renew_serial_communication_buttons(False)
    End Sub

    ''' <summary>Clicks a button and waits until the worker run it queued has ended.</summary>
    Public Sub RunJob(button As Button, Optional seconds As Integer = 60)
        Click(button)
        Assert.True(WaitFor(Function() Main.Stop_Button.Enabled, 10), "job did not start: " & button.Name & " enabled " & button.Enabled & " visible " & button.Visible)
        Assert.True(WaitFor(Function() Main.Oprat = 0 AndAlso Not Main.BackgroundWorker1.IsBusy AndAlso Not Main.Stop_Button.Enabled, seconds), "job did not end")
    End Sub
End Module
