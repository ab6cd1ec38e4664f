Imports System.Collections.Generic
Imports System.Configuration
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports UtilityLibrary.Wizards

''' <summary>
''' The wizard as the program makes it (frmMain, shown), with the line controller stand-in
''' (stubs/LineController, copied beside the tests) as a child process on 127.0.0.2. The modal
''' dialogs a job opens are answered in turn by the answers queued with Answer. Dispose ends both;
''' frmMain is disposed, not closed, since closing it ends the process.
''' </summary>
Friend NotInheritable Class WizardHarness
    Implements IDisposable

    Public Const PAGE_COMMUNICATIONS As Integer = 2
    Public Const PAGE_ANALYZE As Integer = 3
    Public Const PAGE_ADDRESSING As Integer = 4
    Public Const PAGE_CONFIGURE As Integer = 5
    Public Const PAGE_ENHANCED As Integer = 6

    Public ReadOnly Main As DaliWizard.frmMain
    Public ReadOnly Wizard As WizardForm
    ''' <summary>The text of every dialog answered, in order: its title, ": ", what it shows.</summary>
    Public ReadOnly Dialogs As New List(Of String)()
    ReadOnly m_Line As Process
    ReadOnly m_Output As New StringBuilder()
    ReadOnly m_Answers As New Queue(Of Action(Of Form))()
    ReadOnly m_Answered As New HashSet(Of Form)()
    ReadOnly m_Timer As New System.Windows.Forms.Timer With {.Interval = 50}

    ''' <param name="line">the stand-in's options after its address, e.g. "--devices 4 --new 2"</param>
    ''' <param name="nextStart">
    ''' start from the settings the runs before saved, as the program's next start does; else from
    ''' the settings' defaults, as its first start does
    ''' </param>
    Public Sub New(Optional ByVal line As String = "--devices 4", Optional ByVal nextStart As Boolean = False)
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(WizardHarness).Assembly.Location), "LineController.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ --ip 127.0.0.2 --id 1 " & line) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        m_Line = New Process With {.StartInfo = psi}
        AddHandler m_Line.OutputDataReceived, Sub(s, e)
                                                   SyncLock m_Output
                                                       If e.Data IsNot Nothing Then m_Output.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        m_Line.Start()
        m_Line.BeginOutputReadLine()
        If Not WaitFor(Function() Output.Contains(" listening on "), 15000) Then
            m_Line.Kill()
            Throw New InvalidOperationException("The line controller stand-in did not start: " & Output)
        End If
        If Not nextStart Then
            For Each p As SettingsProperty In Settings.Properties
                Settings(p.Name) = Convert.ChangeType(p.DefaultValue, p.PropertyType)
            Next
        End If
        AddHandler m_Timer.Tick, AddressOf AnswerDialog
        m_Timer.Start()
        Main = New DaliWizard.frmMain()
        Main.Show()
        Application.DoEvents()
        Wizard = Find(Of WizardForm)("DaliWizard")
    End Sub

    ''' <summary>A run brought to where a test starts by the steps (connect, scan …); disposed if they fail.</summary>
    Public Shared Function Ready(ByVal line As String, ByVal steps As Action(Of WizardHarness), Optional ByVal nextStart As Boolean = False) As WizardHarness
        Dim w As New WizardHarness(line, nextStart)
        Try
            steps(w)
        Catch
            w.Dispose()
            Throw
        End Try
        Return w
    End Function

    ''' <summary>The dialogs answered so far, one text.</summary>
    Public ReadOnly Property Said As String
        Get
            Return String.Join(" | ", Dialogs)
        End Get
    End Property

    ''' <summary>The titles of the dialogs answered so far.</summary>
    Public ReadOnly Property Titles As String()
        Get
            Return Dialogs.Select(Function(d) d.Substring(0, d.IndexOf(": "))).ToArray()
        End Get
    End Property

    ''' <summary>What the stand-in printed: every frame it got, with its answer.</summary>
    Public ReadOnly Property Output As String
        Get
            SyncLock m_Output
                Return m_Output.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>The stand-in's output after the mark (a length of Output taken before).</summary>
    Public Function Since(ByVal mark As Integer) As String
        Return Output.Substring(mark)
    End Function

    Public Function Find(Of T As Control)(ByVal name As String) As T
        Return CType(Main.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Calls one of frmMain's own (private) methods.</summary>
    Public Function [Call](ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return GetType(DaliWizard.frmMain).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Main, args)
    End Function

    ''' <summary>One of frmMain's menu items or timers, which no control holds.</summary>
    Public Function Member(Of T)(ByVal name As String) As T
        Return CType(GetType(DaliWizard.frmMain).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Main), T)
    End Function

    ''' <summary>The item of a control's context menu (or its submenus) with this text.</summary>
    Public Shared Function MenuItem(ByVal owner As Control, ByVal text As String) As MenuItem
        Dim items As New Stack(Of MenuItem)(owner.ContextMenu.MenuItems.Cast(Of MenuItem)())
        While items.Count > 0
            Dim item As MenuItem = items.Pop()
            If item.Text = text Then Return item
            For Each child As MenuItem In item.MenuItems
                items.Push(child)
            Next
        End While
        Throw New ArgumentException("no menu item " & text)
    End Function

    ''' <summary>The wizard's My.Settings: Settings("FastScan"), Settings.Reload() …</summary>
    Public Shared ReadOnly Property Settings As ApplicationSettingsBase
        Get
            Return CType(GetType(DaliWizard.frmMain).Assembly.GetType("DaliWizard.My.MySettings") _
                .GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary>Raises a control's event as Windows Forms does (OnClick, OnKeyPress …).</summary>
    Public Shared Sub Raise(ByVal target As Control, ByVal onEvent As String, ByVal e As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
            Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
        Application.DoEvents()
    End Sub

    Public Sub Click(ByVal name As String)
        Find(Of Button)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the action with Ctrl held: Mono's X11 keyboard, which Control.ModifierKeys reads, marks
    ''' the Ctrl key down (VK_CONTROL) as a key press from the X server would.
    ''' </summary>
    Public Shared Sub HoldingCtrl(ByVal act As Action)
        Dim keyboard As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11") _
            .GetField("Keyboard", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim keys As Byte() = CType(keyboard.GetType().GetField("key_state_table", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(keyboard), Byte())
        keys(&H11) = &H80
        Try
            act()
        Finally
            keys(&H11) = 0
        End Try
    End Sub

    ''' <summary>Queues the answer to the next modal dialog; the action gets the dialog and closes it.</summary>
    Public Sub Answer(ByVal act As Action(Of Form))
        m_Answers.Enqueue(act)
    End Sub

    ''' <summary>Queues a plain answer (OK, Yes, No …) to the next dialog, a message box included.</summary>
    Public Sub Answer(ByVal result As DialogResult)
        Answer(Sub(f) f.DialogResult = result)
    End Sub

    ''' <summary>Queues the answer to an input box: the text typed, then OK.</summary>
    Public Sub AnswerInput(ByVal text As String)
        Answer(Sub(f)
                   f.Controls.OfType(Of TextBox)().First().Text = text
                   f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' The answer to one of the program's dialogs: each named control set to the value after it
    ''' (a slider's level, a list's index, a box's text), then its OK button.
    ''' </summary>
    Public Shared Function OK(ByVal ParamArray values As Object()) As Action(Of Form)
        Return Sub(f)
                   For i As Integer = 0 To values.Length - 1 Step 2
                       Dim c As Control = f.Controls.Find(CStr(values(i)), True)(0)
                       If TypeOf c Is TrackBar Then
                           CType(c, TrackBar).Value = CInt(values(i + 1))
                       ElseIf TypeOf c Is ListBox Then
                           CType(c, ListBox).SelectedIndex = CInt(values(i + 1))
                       Else
                           c.Text = CStr(values(i + 1))
                       End If
                   Next
                   CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Clicks the button with the answers to its dialogs queued in order: a DialogResult, the text
    ''' for an input box, or an Action(Of Form). True once every answer was given.
    ''' </summary>
    Public Function Job(ByVal button As String, ByVal ParamArray answers As Object()) As Boolean
        For Each a As Object In answers
            If TypeOf a Is DialogResult Then
                Answer(CType(a, DialogResult))
            ElseIf TypeOf a Is String Then
                AnswerInput(CStr(a))
            Else
                Answer(CType(a, Action(Of Form)))
            End If
        Next
        Click(button)
        Return AllAnswered()
    End Function

    Private Sub AnswerDialog(ByVal sender As Object, ByVal e As EventArgs)
        If m_Answers.Count = 0 Then Exit Sub
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToArray()
            If f.Modal AndAlso f.Visible AndAlso m_Answered.Add(f) Then
                ' Mono draws a message box's text itself: it is read from the box.
                Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Dialogs.Add(f.Text & ": " & If(message Is Nothing, "", message.GetValue(f) & " ") &
                    String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                m_Answers.Dequeue()(f)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Runs the form's events until the condition holds; False after the timeout.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 10000) As Boolean
        Dim ends As Date = Date.Now.AddMilliseconds(timeoutMs)
        While Date.Now < ends
            If condition() Then Return True
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ''' <summary>Waits until every queued answer was given.</summary>
    Public Function AllAnswered(Optional ByVal timeoutMs As Integer = 20000) As Boolean
        Return WaitFor(Function() m_Answers.Count = 0, timeoutMs)
    End Function

    ''' <summary>Next or Back until the wizard shows the page at this position.</summary>
    Public Sub GoToPage(ByVal page As Integer)
        While Wizard.PageIndex <> page
            Click(If(Wizard.PageIndex < page, "butNext", "butBack"))
        End While
    End Sub

    ''' <summary>Communications: Network, the controller's address typed in, Connect.</summary>
    Public Sub Connect()
        GoToPage(PAGE_COMMUNICATIONS)
        Find(Of ComboBox)("cboInterface").SelectedIndex = 0
        Dim address As ComboBox = Find(Of ComboBox)("cboComPort")
        address.Text = "127.0.0.2"
        ' The address box looks at its text at each key press: here the last one typed.
        Raise(address, "OnKeyPress", New KeyPressEventArgs("2"c))
        Click("butConnect")
        If Not Find(Of Control)("lblLicensed").Text.StartsWith("Connected") Then
            Throw New InvalidOperationException("not connected: " & Find(Of Control)("lblLicensed").Text)
        End If
    End Sub

    ''' <summary>
    ''' A scan of addresses 0 to last, serial numbers read, through the Scan Options dialog: the
    ''' Analyze page's Scan (the tab shown), whose closing message is answered, or the Configure
    ''' page's Refresh (control gear). Returns when the scan has ended.
    ''' </summary>
    Public Sub Scan(Optional ByVal last As Integer = 3, Optional ByVal button As String = "butScan")
        Dim options As Action(Of Form) = Sub(f)
                                             CType(f.Controls.Find("optScanRange", True)(0), RadioButton).Checked = True
                                             CType(f.Controls.Find("nudStartAddress", True)(0), NumericUpDown).Value = 0
                                             CType(f.Controls.Find("nudEndAddress", True)(0), NumericUpDown).Value = last
                                             CType(f.Controls.Find("chkFastscan", True)(0), CheckBox).Checked = False
                                             CType(f.Controls.Find("chkSerialNum", True)(0), CheckBox).Checked = True
                                             f.DialogResult = DialogResult.OK
                                         End Sub
        Dim answers As Object() = {options}
        If button = "butScan" Then
            GoToPage(PAGE_ANALYZE)
            ' The Analyze page reports what it found.
            answers = {options, DialogResult.OK}
        End If
        Dim scanning As Func(Of String, Boolean) = Function(t) Member(Of System.Windows.Forms.Timer)(t).Enabled
        If Not Job(button, answers) OrElse Not WaitFor(Function() Not scanning("tmrConfig") AndAlso Not scanning("tmrScan"), 20000) Then
            Throw New TimeoutException("scan: " & Said)
        End If
    End Sub

    ''' <summary>The list's items: address, then the text of each column.</summary>
    Public Function Items(ByVal list As String) As String()
        Return Find(Of ListView)(list).Items.Cast(Of ListViewItem)().Select(
            Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>Selects the item of the list whose Tag is the address, as a left click does.</summary>
    Public Sub ClickItem(ByVal list As String, ByVal address As Byte)
        Dim view As ListView = Find(Of ListView)(list)
        view.SelectedItems.Clear()
        Dim item As ListViewItem = view.Items.Cast(Of ListViewItem)().First(Function(i) CByte(i.Tag) = address)
        item.Selected = True
        item.Focused = True
        Raise(view, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>The serial number the device at this address holds on the line (0 for none).</summary>
    Public Function SerialAt(ByVal address As Byte) As UInteger
        Return CUInt([Call]("ReadSerialNum", address, CByte(0)))
    End Function

    ''' <summary>True if control gear answers at this short address on the line.</summary>
    Public Function GearAt(ByVal address As Byte) As Boolean
        Return CBool([Call]("QueryControlGear", address))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        ' The discovery listener on UDP 1235 lives on for seconds after a search: closed here, the
        ' next wizard can bind the port.
        Dim listener As Object = GetType(DaliWizard.frmMain).GetField("Listener", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Main)
        If listener IsNot Nothing Then CType(listener, Net.Sockets.UdpClient).Close()
        Main.Dispose()
        Try
            If Not m_Line.HasExited Then m_Line.Kill()
            m_Line.WaitForExit(5000)
        Catch ex As InvalidOperationException
        End Try
        m_Line.Dispose()
    End Sub
End Class
