Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports UtilityLibrary.Wizards

''' <summary>
''' One run of the wizard against the line controller stand-in (stubs/LineController, copied beside
''' the tests): the stand-in as a child process on 127.0.0.2, frmMain made and shown as the program
''' does, connected through the Communications page's own controls. Modal dialogs the jobs open are
''' answered by the handlers queued with Answer, in order. Dispose ends both.
''' </summary>
Friend NotInheritable Class WizardRun
    Implements IDisposable

    Public ReadOnly Main As DaliWizard.frmMain
    Public ReadOnly Wizard As WizardForm
    ReadOnly m_Line As Process
    ReadOnly m_Output As New StringBuilder()
    ReadOnly m_Answers As New Queue(Of Action(Of Form))()
    ReadOnly m_Timer As New System.Windows.Forms.Timer()
    ''' <summary>The titles of the dialogs answered so far.</summary>
    Public ReadOnly Answered As New List(Of String)()

    ''' <param name="enhanced">the stand-in's enhanced devices at addresses 0, 1 …</param>
    ''' <param name="more">further options of the stand-in (--type 1 …)</param>
    Public Sub New(Optional ByVal enhanced As String = "switch,sensor,pe,pir", Optional ByVal more As String = "")
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(WizardRun).Assembly.Location), "LineController.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ --ip 127.0.0.2 --id 1 --devices 4 --enhanced " & enhanced & " " & more)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        m_Line = New Process With {.StartInfo = psi}
        AddHandler m_Line.OutputDataReceived, Sub(s, e)
                                                   If e.Data IsNot Nothing Then SyncLock m_Output : m_Output.AppendLine(e.Data) : End SyncLock
                                               End Sub
        m_Line.Start()
        m_Line.BeginOutputReadLine()
        WaitFor(Function() Output.Contains(" listening on "), 15000)

        AddHandler m_Timer.Tick, AddressOf AnswerDialog
        m_Timer.Interval = 50
        m_Timer.Start()
        Main = New DaliWizard.frmMain()
        Main.Show()
        Application.DoEvents()
        Wizard = Find(Of WizardForm)("DaliWizard")
    End Sub

    ''' <summary>A run brought to where a test starts by the steps (connect, scan …); disposed if they fail.</summary>
    Public Shared Function Ready(ByVal enhanced As String, ByVal steps As Action(Of WizardRun), Optional ByVal more As String = "") As WizardRun
        Dim run As New WizardRun(enhanced, more)
        Try
            steps(run)
            run.Answered.Clear()
        Catch
            run.Dispose()
            Throw
        End Try
        Return run
    End Function

    ''' <summary>Everything the stand-in printed so far: every frame it got and its answer.</summary>
    Public ReadOnly Property Output As String
        Get
            SyncLock m_Output
                Return m_Output.ToString()
            End SyncLock
        End Get
    End Property

    Public Function Find(Of T As Control)(ByVal name As String) As T
        Return CType(Main.Controls.Find(name, True)(0), T)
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

    ''' <summary>Raises one of a control's events as Windows Forms does (OnClick, OnKeyPress …).</summary>
    Public Shared Sub Raise(ByVal target As Control, ByVal onEvent As String, ByVal e As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
            Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>A left click on the item of the list whose Tag is the address, as a user selects it.</summary>
    Public Shared Sub ClickItem(ByVal list As ListView, ByVal address As Byte)
        list.SelectedItems.Clear()
        Dim item As ListViewItem = list.Items.Cast(Of ListViewItem)().First(Function(i) CInt(i.Tag) = address)
        item.Selected = True
        item.Focused = True
        Raise(list, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Public Shared Sub Click(ByVal button As Button)
        button.PerformClick()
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

    ''' <summary>Queues the answer to the next modal dialog: the action gets the dialog and closes it.</summary>
    Public Sub Answer(ByVal act As Action(Of Form))
        m_Answers.Enqueue(act)
    End Sub

    ''' <summary>Queues a plain answer (Yes, OK …) to the next modal dialog, a message box included.</summary>
    Public Sub Answer(ByVal result As DialogResult)
        Answer(Sub(f) f.DialogResult = result)
    End Sub

    Private Sub AnswerDialog(ByVal sender As Object, ByVal e As EventArgs)
        If m_Answers.Count = 0 Then Exit Sub
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.Modal AndAlso f.Visible Then
                Answered.Add(f.Text)
                m_Answers.Dequeue()(f)
                Exit For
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

    ''' <summary>Next until the wizard shows the page at this position.</summary>
    Public Sub GoToPage(ByVal page As Integer)
        Dim butNext As Button = Find(Of Button)("butNext")
        Dim butBack As Button = Find(Of Button)("butBack")
        While Wizard.PageIndex <> page
            Click(If(Wizard.PageIndex < page, butNext, butBack))
        End While
    End Sub

    ''' <summary>Communications page: Network, the typed address 127.0.0.2, Connect.</summary>
    Public Sub Connect()
        GoToPage(2)
        Find(Of ComboBox)("cboInterface").SelectedIndex = 0
        Dim address As ComboBox = Find(Of ComboBox)("cboComPort")
        address.Text = "127.0.0.2"
        ' A typed address is recognised at the key press after it.
        Raise(address, "OnKeyPress", New KeyPressEventArgs(" "c))
        Click(Find(Of Button)("butConnect"))
        If Not Find(Of Control)("lblLicensed").Text.StartsWith("Connected") Then
            Throw New InvalidOperationException("not connected: " & Find(Of Control)("lblLicensed").Text)
        End If
    End Sub

    ''' <summary>
    ''' A scan of addresses 0-3 through the Scan Options dialog. On the Configure page Refresh
    ''' starts it (control gear); on the Analyze page Scan does, for the tab shown.
    ''' </summary>
    Public Sub Scan(ByVal start As Button)
        Answer(Sub(f)
                   CType(f.Controls.Find("optScanRange", True)(0), RadioButton).Checked = True
                   CType(f.Controls.Find("nudEndAddress", True)(0), NumericUpDown).Value = 3
                   CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
               End Sub)
        ' The Analyze page reports the devices found.
        If start.Name = "butScan" Then Answer(DialogResult.OK)
        Click(start)
        WaitFor(Function() m_Answers.Count = 0, 20000)
        WaitFor(Function() Not Timer("tmrConfig").Enabled AndAlso Not Timer("tmrScan").Enabled, 20000)
    End Sub

    ''' <summary>The wizard's settings (My.Settings), as its user configuration holds them.</summary>
    Public Shared ReadOnly Property Settings As System.Configuration.ApplicationSettingsBase
        Get
            Return CType(GetType(DaliWizard.frmMain).Assembly.GetType("DaliWizard.My.MySettings") _
                .GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary>One of frmMain's timers (scan, select poll …), which no control shows.</summary>
    Public Function Timer(ByVal name As String) As System.Windows.Forms.Timer
        Return CType(GetType(DaliWizard.frmMain).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Main), System.Windows.Forms.Timer)
    End Function

    ''' <summary>Waits until every queued answer was given.</summary>
    Public Function AllAnswered(Optional ByVal timeoutMs As Integer = 10000) As Boolean
        Return WaitFor(Function() m_Answers.Count = 0, timeoutMs)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        ' Dispose, not Close: closing the window ends the program.
        Main.Dispose()
        Try
            If Not m_Line.HasExited Then m_Line.Kill()
            m_Line.WaitForExit(5000)
        Catch ex As InvalidOperationException
        End Try
        m_Line.Dispose()
    End Sub
End Class
