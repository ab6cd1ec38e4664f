' Drives the communications side of the DALI commissioning wizard. The form load restores timers,
' menus and identify and display styles from user settings and reads a dongle challenge, and the
' wizard page events keep m_Enhanced in step with the page being shown. Connecting goes through
' one of two links chosen by cboInterface: index 0 is a network controller in m_NetDali and index
' 1 is a serial interface in m_Dali, and m_Cyvetia is pointed at the same link. m_Connected is the
' shared flag that gates the cycle test, scan and find-new buttons, and Disconnect and
' StopCycleTest put the controls back into their unconnected state. The cycle test alternates
' broadcast minimum and maximum levels on tmrCycle, while DoScan and DoFindNew stop the other
' timers before starting tmrScan or tmrShortAddress.
Option Explicit On
Imports DaliComm.frmDaliComm
Imports DrameDex
Imports DeviceData.Globals_docVariables
Imports DeviceData.enums
Imports DeviceData.Globals_deviceDefs
Imports DeviceData.Globals_procedures
Imports UtilityLibrary.Globals_Utility
Imports System.Threading
Imports UtilityLibrary.frmSearch
Imports UtilityLibrary.Wizards

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves whether the welcome page should show next time; any failure while saving is swallowed
    ''' so closing always continues.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            My.Settings.ShowWelcome = Not (wizWelcome.DontShow)
            My.Settings.Save()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds the ECG and EDG arrays first, then applies user settings inside a single Try, so an
    ''' exception from any setting skips every setting after it, including DALI_DELAY.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateECGArray()
        CreateEDGArray()
        Try
            m_FileName = String.Empty
            m_SelectStart = Date.Now
            ' Screens 600 pixels tall or less start maximised.
            If Screen.PrimaryScreen.Bounds.Height <= 600 Then
                Me.WindowState = FormWindowState.Maximized
            End If

            ' settings that are held in user.config

            m_ClearLists = True
            ' Fast scan and the group display menu are exclusive: turning fast scan on disables
            ' mnuDisplayGroup.
            mnuControlFastScan.Checked = My.Settings.FastScan
            mnuDisplayGroup.Enabled = Not My.Settings.FastScan

            If My.Settings.ShowQuickConfig Then
                Me.mnuQuickConfigure.Enabled = True
                Me.mnuQuickConfigure.Visible = True
            Else
                Me.mnuQuickConfigure.Enabled = False
                Me.mnuQuickConfigure.Visible = False
            End If
            SetIdentifyStyle(CType(My.Settings.IdentifyStyle, IdentifyEnum))
            SetDisplayStyle(CType(My.Settings.DisplayStyle, DisplayEnum))
            SetEnhancedIdentifyMenu()
            m_FlashInterval = My.Settings.FlashInterval
            ' Intervals outside 0 to 10000 milliseconds only beep and leave the timers at their
            ' existing intervals; tmrConfig always follows tmrScan. A stored 0 passes this check
            ' but Timer.Interval refuses it with an exception, which ends this Try.
            If My.Settings.ScanInterval < 0 Or My.Settings.ScanInterval > 10000 Then
                Beep()
            Else
                tmrScan.Interval = My.Settings.ScanInterval
                tmrConfig.Interval = tmrScan.Interval
            End If
            If My.Settings.CycleInterval < 0 Or My.Settings.CycleInterval > 10000 Then
                Beep()
            Else
                tmrCycle.Interval = My.Settings.CycleInterval
                ' Integer division turns milliseconds into whole seconds for the spinner, e.g.
                ' 2500 gives 2; if that changes nudCycleRate, its ValueChanged handler writes 2000
                ' back into tmrCycle and tmrTarget.
                nudCycleRate.Value = CType(tmrCycle.Interval \ 1000, Decimal)
                tmrTarget.Interval = tmrCycle.Interval
            End If
            DALI_DELAY = My.Settings.DaliDelay
        Catch ex As Exception
        End Try

        ' If the dongle acquire call fails, neither m_ChallengeTime nor m_Challenge is recorded,
        ' because the exception is swallowed.
        m_ChallengeDiff = 60

        Try
            m_Dongle.PELTARODongleAcquire()
            m_ChallengeTime = Now
            m_Challenge = m_Dongle.PELTARODongleMakeChallengeIdentity()
        Catch ex As Exception
        End Try

        Try
            SetDisplayStyleEnhanced(CType(My.Settings.DisplayStyleEnhanced, DisplayEnum))
            ' DontShow is kept as the inverse of ShowWelcome, and when the welcome page is turned
            ' off the wizard is moved to page index 2.
            wizWelcome.DontShow = Not My.Settings.ShowWelcome
            If Not My.Settings.ShowWelcome Then
                DaliWizard.PageIndex = 2
            End If
        Catch ex As Exception

        End Try

        Try
            ' m_Cyvetia is given the network link object at startup;
            ' cboInterface_SelectedIndexChanged and butConnect_Click set it again later.
            m_Cyvetia.m_DaliSkt = m_NetDali
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Passes the index of the page being moved to, one below the current page, so the enhanced
    ''' flag matches the destination rather than the page being left.
    ''' </summary>
    Private Sub DaliWizard_Back(ByVal sender As Object, ByVal e As UtilityLibrary.Wizards.WizardForm.EventNextArgs) Handles DaliWizard.Back
        DaliWizardIndexChanged(e.CurrentPage.Index - 1)
    End Sub
    ''' <summary>
    ''' Every page change stops all timers first. m_Enhanced is true on page 6, true on page 3 only
    ''' when tabAnalyze is on a tab other than index 0, and false everywhere else; for example
    ''' moving back from page 4 gives nPage 3, and with tab 1 selected m_Enhanced becomes true.
    ''' </summary>
    Private Sub DaliWizardIndexChanged(ByVal nPage As Integer)
        StopAllTimers()
        If nPage = 6 Then
            m_Enhanced = True
        ElseIf nPage = 3 Then
            If tabAnalyze.SelectedIndex = 0 Then m_Enhanced = False Else m_Enhanced = True
        Else
            m_Enhanced = False
        End If
        Console.WriteLine("Enchanced = " & nPage.ToString & ":" & m_Enhanced.ToString)

    End Sub
    ''' <summary>
    ''' Forward navigation uses the current index plus one, mirroring DaliWizard_Back.
    ''' </summary>
    Private Sub DaliWizard_Next(ByVal sender As Object, ByVal e As UtilityLibrary.Wizards.WizardForm.EventNextArgs) Handles DaliWizard.Next
        DaliWizardIndexChanged(e.CurrentPage.Index + 1)
    End Sub
    ''' <summary>
    ''' The welcome setting is saved before the question, so it is kept even if the user then
    ''' chooses not to cancel.
    ''' </summary>
    Private Sub DaliWizard_Cancel(ByVal sender As Object, ByVal e As UtilityLibrary.Wizards.WizardForm.EventWizardCancelArgs) Handles DaliWizard.Cancel
        Console.WriteLine("Cancel")
        Try
            My.Settings.ShowWelcome = Not (wizWelcome.DontShow)
            My.Settings.Save()
        Catch ex As Exception
        End Try
        ' The End statement stops the process at once without raising FormClosing, so the setting
        ' is saved beforehand and an open link is closed here.
        If MsgBox("Do you really want to cancel the DALI Commissioning Wizard?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Cancel") = MsgBoxResult.Yes Then
            If m_Connected Then
                Disconnect()
            End If
            End
        End If
    End Sub
    ''' <summary>
    ''' Reloads the stored settings and writes them straight back; errors are ignored.
    ''' </summary>
    Private Sub RecreateSettings()
        Try
            My.Settings.Reload()
            My.Settings.Save()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Like Cancel and WizardClosed, saves the welcome flag and closes any open link itself,
    ''' because the End below terminates the program without running frmMain_FormClosing.
    ''' </summary>
    Private Sub DaliWizard_Finish(ByVal sender As Object, ByVal e As UtilityLibrary.Wizards.WizardForm.EventNextArgs) Handles DaliWizard.Finish
        Console.WriteLine("Finish")
        Try
            My.Settings.ShowWelcome = Not (wizWelcome.DontShow)
            My.Settings.Save()
        Catch ex As Exception
        End Try
        If m_Connected Then
            Disconnect()
        End If
        End
    End Sub
    ''' <summary>
    ''' Ends the program whenever the wizard closes, after the same save and disconnect steps as
    ''' DaliWizard_Finish.
    ''' </summary>
    Private Sub DaliWizard_WizardClosed(sender As Object, e As EventArgs) Handles DaliWizard.WizardClosed
        Console.WriteLine("WizardClosed")
        Try
            My.Settings.ShowWelcome = Not (wizWelcome.DontShow)
            My.Settings.Save()
        Catch ex As Exception
        End Try
        If m_Connected Then
            Disconnect()
        End If
        End
    End Sub
    ''' <summary>
    ''' Updates ShowWelcome in memory only; it reaches user.config when one of the handlers that
    ''' call My.Settings.Save runs.
    ''' </summary>
    Private Sub wizWelcome_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles wizWelcome.Leave
        Try
            My.Settings.ShowWelcome = Not (wizWelcome.DontShow)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub wizWelcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Fills both description areas of the welcome page each time it loads; the first goes through
    ''' the WizardPageBase Description property via a cast.
    ''' </summary>
    Private Sub wizWelcome_Load1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wizWelcome.Load
        Dim s As String
        s = "The DALI Configuration Wizard guides you through addressing and configuring control gear on a DALI line. "
        CType(wizWelcome, UtilityLibrary.Wizards.WizardPageBase).Description = s
        s = "DALI, Digital Addressable Lighting Interface, is an International Standard designed to allow interchangeability of lighting products from different manufacturers." & vbCrLf & vbCrLf & _
        "Advantages of DALI include:" & vbCrLf & _
        "  • Addressable control for individual device, group and broadcast" & _
        vbCrLf & "  • Individual device status including lamp and control gear failures" & _
        vbCrLf & "  • Configurable groups without rewiring" & _
        vbCrLf & "  • Integrated lighting and emergency lighting"
        wizWelcome.Description2 = s
    End Sub
    ''' <summary>
    ''' Sets the final page summary, listing the wizard's tasks as fixed text.
    ''' </summary>
    Private Sub wizFinal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wizFinal.Load
        Dim s As String
        s = "You have completed the DALI Commissioning Wizard."
        CType(wizFinal, UtilityLibrary.Wizards.WizardPageBase).Description = s
        s = "The tasks completed were:" & vbCrLf &
            "  • DALI Commissioning Prerequisites" & vbCrLf &
            "  • DALI Communications Test" & vbCrLf &
            "  • DALI Installation and Wiring Test" & vbCrLf &
            "  • DALI Line Analysis" & vbCrLf &
            "  • DALI New Device Installation" & vbCrLf &
            "  • DALI Device Addressing" & vbCrLf &
            "  • DALI Group Configuration" & vbCrLf &
            "  • DALI Scene Configuration" & vbCrLf &
            "  • DALI Settings Configuration" & vbCrLf &
            "  • DALI Line Functionality Test" & vbCrLf
        wizFinal.Description2 = s
    End Sub
    ''' <summary>
    ''' Fills the prerequisites page labels with fixed guidance text; nothing here depends on
    ''' connection state.
    ''' </summary>
    Private Sub wizPrerequisites_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wizPrerequisites.Load
        Dim s As String
        s = "Devices on a DALI line must be installed in accordance with the Digital Addressable Lighting Inteface (DALI) Standard and manufacturers instructions." & vbCrLf & vbCrLf & _
        "Installation prerequisites for DALI include:" & vbCrLf & _
        "  • A maximum of 64 addressable DALI devices including ballasts, inverters, transformers, drivers and relays" & _
         vbCrLf & "  • The current load of all devices on the DALI line must not exceed the rating of the DALI Power Supply" & _
        vbCrLf & "  • The total current available from DALI Power Supplies on a DALI line must not exceed 250mA" & _
        vbCrLf & "  • DALI devices are connected in a free topology with no closed loops according to local wiring regulations" & _
        vbCrLf & "  • The distance between the DALI Power Supply and the furthest device must be less than 300m for 1.5mm² cable"
        lblPreface.Text = s
        s = "To commission a DALI line you require the following equipment:" & vbCrLf & _
         "  • A Computer with Ethernet port configured to the same network address as the DCBM Line Controller" & vbCrLf & _
        "  • A DCBM Line Controller with associated interface or a DALI Serial Interface" & vbCrLf & _
        "  • Light fittings with DALI control gear including ballasts, inverters, transformers, drivers and relays" & vbCrLf & _
        "  • A DALI Power Supply in accordance with the DALI Standard." & vbCrLf & _
        "  • A DCBM-DALI Configuration Wizard Dongle."
        lblEquipment.Text = s
        lblWarning.Text = "IMPORTANT: If your DALI Interface includes a DALI Power Supply ensure that the total available current on the DALI line does not exceed 250mA."
    End Sub
    ''' <summary>
    ''' Re-enables Connect on entering the page only when a port or controller is selected and
    ''' Disconnect is disabled, which is the unconnected state.
    ''' </summary>
    Private Sub wizCommunications_Enter(sender As Object, e As EventArgs) Handles wizCommunications.Enter
        If cboComPort.SelectedIndex > -1 Then
            If Not butDisconnect.Enabled Then
                butConnect.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the page ends a running cycle test, so control gear is not left toggling while other
    ''' pages are used.
    ''' </summary>
    Private Sub wizCommunications_Leave(sender As Object, e As EventArgs) Handles wizCommunications.Leave
        If tmrCycle.Enabled Then
            StopCycleTest()
        End If
    End Sub
    ''' <summary>
    ''' cboInterface items are rebuilt in a fixed order that the rest of the file relies on: index 0
    ''' is the network path and index 1 the serial path.
    ''' </summary>
    Private Sub wizCommunications_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wizCommunications.Load
        Dim s As String
        s = "Select the Computer Interface you are using to communicate with the DALI line. " & vbCrLf &
             "Select a DCBM-DALI Line Controller from the dropdown list and click the Connect button."
        lblComms.Text = s
        s = "To test communications with DALI control gear connect the DALI interface to the DALI line. " & vbCrLf &
            "• Check the DALI Power Supply and DALI Interface for any error indication." & vbCrLf &
            "• To begin the wiring test click the Start button." & vbCrLf &
            "  Connected DALI control gear will be cycled between maximum and minimum arc power levels." & vbCrLf &
            "• Ensure that all control gear on the DALI line respond to the commands."
        lblWiring.Text = s
        lblCycleLevel.Text = ""
        cboInterface.Items.Clear()
        cboInterface.Items.Add("Network")
        cboInterface.Items.Add("Serial Port")
    End Sub
    ''' <summary>
    ''' Opens the selected link and sets m_Connected from a three-byte reply. On the serial path a
    ''' dongle challenge must pass first, retried once after re-acquiring the dongle, unless the
    ''' mode flag tested below is set and the date is not past dEndDate; then the port is opened and
    ''' initialised. On the network path the IP comes from cboComPort and a query is sent through
    ''' m_NetDali.DaliSend. The reply handling at the end is shared by both paths.
    ''' </summary>
    Private Sub butConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butConnect.Click
        Dim status As Boolean
        Dim RecBuff() As Byte = Nothing
        Dim dEndDate As Date = New Date(2014, 7, 31)
        Dim sChallenge As String, sStatus As String
        Try

            m_Dongle.PELTARODongleAcquire()

            ' The file lists are cleared only on the first connect after the interface choice
            ' changes, since cboInterface_SelectedIndexChanged sets m_ClearLists.
            If m_ClearLists Then
                m_ClearLists = False
                FileClear()
            End If
            ' Connect is disabled up front; every early Exit Sub below leaves it disabled, and
            ' only the final block sets it again from m_Connected.
            butConnect.Enabled = False
            m_Network = False
            Cursor.Current = Cursors.WaitCursor
            If cboInterface.SelectedIndex = 1 Then

                ' The challenge is required unless the mode flag is set and the current date is on
                ' or before dEndDate.
                If Not _CaltavelMode Or (Date.Now > dEndDate) Then
                    status = DoChallenge()
                    If Not status Then
                        m_Dongle.PELTARODongleAcquire()
                        status = DoChallenge()
                        DisplayTitle()
                        ' Failing the second challenge stops here with the dongle message and no
                        ' port opened.
                        If Not status Then
                            MessageBox.Show("No dongle found. Contact your Lorsalix representative.", "DALI Wizard")
                            Exit Sub
                        End If
                    End If

                    sChallenge = lblLicensed.Text
                    lblLicensed.Text = "Connecting..."
                    lblLicensed.Refresh()
                Else
                    lblLicensed.Text = "Licensed: Caltavel Seldelio"
                End If
                ' With no port selected the method only beeps and returns.
                If cboComPort.SelectedItem Is Nothing Then
                    Beep()
                    Exit Sub
                End If
                m_Dali.Port = cboComPort.SelectedItem.ID
                m_Cyvetia.m_DaliSkt = m_NetDali
                ' A failed Open reports the COM number and leaves m_Connected false.
                If Not m_Dali.Open() Then
                    sStatus = "Unable to open COM" & m_Dali.Port.ToString & "."
                    MsgBox(sStatus, MsgBoxStyle.Exclamation)
                    lblInterface.Text = "Port Failed"
                    m_Connected = False
                Else
                    ' Init's reply must be exactly three bytes; a missing or wrong-length reply
                    ' closes the port, while a three-byte reply leaves it open for the shared
                    ' check below to set m_Connected.
                    RecBuff = m_Dali.Init()
                    If IsNothing(RecBuff) Then
                        Beep()
                        lblInterface.Text = "None"
                        m_Dali.Close()
                        m_Connected = False
                    ElseIf RecBuff.Length <> 3 Then
                        lblInterface.Text = ""
                        m_Dali.Close()
                        m_Connected = False
                    End If
                End If
            Else    ' Using a network controller
                ' The loop index from cboLoop is sent as a byte, and the extracted IP is stored as
                ' LastIPAddress before opening, so it is kept even if the connection fails.
                m_NetDali.Loop = CType(cboLoop.SelectedIndex, Byte)
                m_NetDali.IPAddress = ExtractIPAddress()
                My.Settings.LastIPAddress = m_NetDali.IPAddress
                My.Settings.Save()
                ' m_Network follows the result of Open, and the shared check below accepts a
                ' network reply only when Open succeeded.
                m_Connected = m_NetDali.Open
                m_Network = m_Connected
                m_NetDali.DaliSend(2, 0, False, 144, RecBuff)
            End If

            ' Both paths end here: a three-byte buffer sets m_Connected true and names the
            ' interface from the top three bits of its first byte. For example &H47 And &HE0 gives
            ' &H40, shown as DALI-SCI, while &H65 gives &H60, falls to the default and shows the
            ' whole byte as DALI101.
            If Not IsNothing(RecBuff) Then
                If m_Network Or (cboInterface.SelectedIndex = 1) Then
                    If RecBuff.Length = 3 Then
                        Dim [Interface] As Integer
                        [Interface] = (RecBuff(0) And &HE0)
                        Select Case [Interface]
                            Case &H0
                                lblInterface.Text = "No interface!"
                            Case &H20
                                lblInterface.Text = "DALI-BM RS232"
                            Case &H40
                                lblInterface.Text = "DALI-SCI"
                            Case Else
                                lblInterface.Text = "DALI" & RecBuff(0).ToString
                        End Select
                        m_Connected = True
                    End If
                End If
            End If
            ' Link selection controls are locked while connected and released otherwise, with
            ' Connect and Disconnect always opposite.
            cboInterface.Enabled = Not m_Connected
            cboComPort.Enabled = Not m_Connected
            cboLoop.Enabled = Not m_Connected
            nudLevel.Enabled = Not m_Connected
            butConnect.Enabled = Not m_Connected
            butDisconnect.Enabled = m_Connected
            If m_Connected Then
                If cboInterface.SelectedIndex = 0 Then
                    lblLicensed.Text = "Connected (" + lblInterface.Text + ")"
                Else
                    lblLicensed.Text = "Connected"
                End If
                ' The cycle test may start only when the user has confirmed through optBusErrNo
                ' that the bus shows no error.
                butCycleStart.Enabled = optBusErrNo.Checked
            Else
                lblLicensed.Text = "Connection Failed"
                butCycleStart.Enabled = False
            End If
        Catch ex As Exception
            ' Any exception is shown to the user; the controls keep whatever state they had
            ' reached.
            MessageBox.Show(ex.Message, "Opening Error")
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub butDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDisconnect.Click
        Disconnect()
    End Sub
    ''' <summary>
    ''' Takes the controller text up to the first "(" and, if it contains a colon, drops its first
    ''' five characters before trimming. For example "12 : w.x.y.z (Line)" splits to "12 : w.x.y.z
    ''' ", contains a colon, so Substring(5) leaves "w.x.y.z " and Trim returns "w.x.y.z". Text with
    ''' its colon elsewhere is cut at the same fixed offset.
    ''' </summary>
    Private Function ExtractIPAddress() As String
        Dim sAll As String = cboComPort.Text
        Dim str() As String
        Dim strIP As String

        str = sAll.Split(New [Char]() {"("}, 2)
        Console.WriteLine(str(0))
        If str(0).Contains(":") Then
            strIP = str(0).Substring(5)
        Else
            strIP = str(0)
        End If

        Return strIP.Trim

    End Function
    ''' <summary>
    ''' Starts the cycle test with a broadcast minimum level labelled min; tmrCycle alternates from
    ''' there, and Start stays disabled until StopCycleTest sets it again.
    ''' </summary>
    Private Sub butCycleStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCycleStart.Click
        Dim RecBuf() As Byte = Nothing
        butCycleStart.Enabled = False
        lblCycleLevel.Text = "min"
        DaliSend(0, 0, False, [Enum].DeviceType.DT_MIN, RecBuf, False)
        tmrCycle.Start()
        butCycleStop.Enabled = True
    End Sub
    Private Sub butCycleStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCycleStop.Click
        StopCycleTest()
    End Sub
    ''' <summary>
    ''' For the network interface the entry is read as number, colon, address: the part before the
    ''' first colon becomes the search argument, and the part after it, minus its first character,
    ''' becomes the IP. For example "3: w.x.y.z" sets the IP to w.x.y.z and calls UDPSearch(3, 255).
    ''' Text without a colon makes str(1) throw, and the empty Catch then skips enabling Connect.
    ''' </summary>
    Private Sub cboComPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboComPort.SelectedIndexChanged
        Dim str() As String
        Dim i As Integer
        Try
            If cboComPort.SelectedIndex > -1 Then
                If cboInterface.SelectedIndex = 0 Then
                    str = cboComPort.Text.Split(New [Char]() {":"}, 2)
                    m_NetDali.IPAddress = str(1).Substring(1)
                    Console.WriteLine(str(1))
                    i = Convert.ToInt16(str(0))
                    UDPSearch(i, 255)
                End If
                butConnect.Enabled = True
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Switching interface disables Connect, marks the lists for clearing on the next connect and
    ''' rebinds m_Cyvetia. The network path searches on channel nudLevel plus 20 when chkFilter is
    ''' checked, e.g. 5 gives 25, or on 255 otherwise; the serial path starts tmrPorts to list the
    ''' ports.
    ''' </summary>
    Private Sub cboInterface_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboInterface.SelectedIndexChanged
        Dim channel As Byte
        If chkFilter.Checked Then channel = Convert.ToByte(nudLevel.Value + 20) Else channel = 255
        butConnect.Enabled = False
        m_ClearLists = True
        m_Cyvetia.m_DaliSkt = m_NetDali

        If cboInterface.SelectedIndex = 0 Then
            lblComport.Text = "Controller Address:"
            cboLoop.Visible = True
            UDPSearch(0, channel)
            ' This flag tells m_Cyvetia which link to use. The serial path also hands it the serial
            ' object.
            m_Cyvetia.SerialPort = False
        Else
            lblComport.Text = "Communications Port:"
            cboLoop.Visible = False
            tmrPorts.Start()
            m_Cyvetia.DALI232 = m_Dali
            m_Cyvetia.SerialPort = True
        End If
    End Sub
    ''' <summary>
    ''' The spinner is in seconds and the timers in milliseconds, so 1.5 gives 1500; tmrTarget
    ''' always shares tmrCycle's interval.
    ''' </summary>
    Private Sub nudCycleRate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudCycleRate.ValueChanged
        tmrCycle.Interval = Convert.ToInt32(nudCycleRate.Value * 1000)
        tmrTarget.Interval = tmrCycle.Interval
    End Sub
    ''' <summary>
    ''' Only enables Start; disabling it is left to StopCycleTest, which optBusErrYes_CheckedChanged
    ''' calls.
    ''' </summary>
    Private Sub optBusErrNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBusErrNo.CheckedChanged
        If m_Connected Then
            butCycleStart.Enabled = True
        End If
    End Sub
    Private Sub optBusErrYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBusErrYes.CheckedChanged
        StopCycleTest()
    End Sub
    ''' <summary>
    ''' Alternates between DT_MAX and DT_MIN on each tick and broadcasts the new level. CycleType is
    ''' Static, so it keeps its value between runs: the first tick after a restart sends whatever
    ''' follows the last level of the previous run. Ticks do nothing while disconnected.
    ''' </summary>
    Private Sub tmrCycle_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCycle.Tick
        Static CycleType As Byte
        Dim RecBuf() As Byte = Nothing
        If Not m_Connected Then Exit Sub
        If CycleType = [Enum].DeviceType.DT_MAX Then
            lblCycleLevel.Text = "min"
            CycleType = CType([Enum].DeviceType.DT_MIN, Byte)
        Else
            lblCycleLevel.Text = "MAX"
            CycleType = CType([Enum].DeviceType.DT_MAX, Byte)
        End If
        DaliSend(0, 0, False, CycleType, RecBuf, False)
    End Sub
    ''' <summary>
    ''' Runs once per start because it stops itself. Selecting index 0 raises
    ''' cboComPort_SelectedIndexChanged, which enables Connect; with no ports, answering Yes
    ''' restarts the timer for another check.
    ''' </summary>
    Private Sub tmrPorts_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPorts.Tick
        Dim sTxt As String
        tmrPorts.Stop()
        CheckPorts()
        If cboComPort.Items.Count > 0 Then
            cboComPort.SelectedIndex = 0
        Else
            sTxt = "No ports are available." & vbCrLf & "Do you want to re-test for available ports?"
            If MsgBox(sTxt, (MsgBoxStyle.YesNo Or MsgBoxStyle.Question), "Communications Port Error") = MsgBoxResult.Yes Then
                tmrPorts.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes whichever link cboInterface currently selects, which butConnect_Click keeps fixed by
    ''' disabling cboInterface while connected. The device, config and extended lists are cleared
    ''' and the link controls unlocked, and StopCycleTest runs last so that it sees Connect enabled
    ''' and disables Start.
    ''' </summary>
    Private Sub Disconnect()
        butDisconnect.Enabled = False
        lblLicensed.Text = "Disconnected"
        m_Connected = False
        If cboInterface.SelectedIndex = 0 Then
            m_NetDali.Close()
        Else
            m_Dali.Close()
        End If
        lvwDevices.Items.Clear()
        lvwConfig.Items.Clear()
        lvwExtended.Items.Clear()
        cboExtendedQuery.Items.Clear()
        cboExtendedCmd.Items.Clear()
        butConnect.Enabled = True
        cboInterface.Enabled = True
        cboComPort.Enabled = True
        cboLoop.Enabled = True
        lblInterface.Text = "None"
        nudLevel.Enabled = True
        StopCycleTest()
    End Sub
    ''' <summary>
    ''' Ends a running cycle by broadcasting the value 5 before stopping tmrCycle; with no test
    ''' running only the label and the Start button are updated. Connect being enabled is taken as
    ''' the sign of being disconnected.
    ''' </summary>
    Private Sub StopCycleTest()
        Dim RecBuf() As Byte = Nothing
        lblCycleLevel.Text = ""
        If tmrCycle.Enabled Then
            butCycleStop.Enabled = False
            DaliSend(0, 0, False, 5, RecBuf, False)
            tmrCycle.Stop()
        End If
        If butConnect.Enabled Then  ' If still disconnected
            butCycleStart.Enabled = False
        Else
            butCycleStart.Enabled = CBool(optBusErrNo.Checked And m_Connected)
        End If
    End Sub
    ''' <summary>
    ''' Handles special control characters typed into the controller box, then checks the text as a
    ''' network address. KeyPress is raised before the typed character reaches Text, so the address
    ''' check sees the text as it was before this key, except after character code 1, which first
    ''' replaces the text with LastIPAddress.
    ''' </summary>
    Private Sub cboComPort_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboComPort.KeyPress
        Dim b As Byte
        b = CByte(AscW(e.KeyChar))
        Console.WriteLine("Key = " + e.KeyChar + " " + b.ToString)
        If b = 1 Then
            'set last IP address as text
            cboComPort.Text = My.Settings.LastIPAddress
        ElseIf b = LVG_RESERVED Then
            'put controller into run mode
            Me.SetControllerMode(True)
        ElseIf b = LVW_GROUP_OFFSET Then
            'take controller out of run mode
            Me.SetControllerMode(False)
        End If

        ' Once the text has three dots it becomes the IP, and cboLoop is refilled with the two
        ' lines, selecting the first.
        If IsANetAddress(cboComPort.Text) Then
            m_NetDali.IPAddress = cboComPort.Text
            cboLoop.Items.Clear()
            cboLoop.Items.Add("Line A")
            cboLoop.Items.Add("Line B")
            cboLoop.SelectedIndex = 0
            butConnect.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Does nothing while disconnected; otherwise asks for confirmation and sends the run mode
    ''' request, always through m_NetDali.
    ''' </summary>
    Private Sub SetControllerMode(bMode As Boolean)

        Dim myResult As System.Windows.Forms.DialogResult
        Dim s As String
        If bMode Then
            s = "Do you really want to put the controller into run mode?"
        Else
            s = "Do you really want to take the controller out of run mode?"
        End If
        If m_Connected Then
            myResult = MessageBox.Show(s, "Controller Mode", MessageBoxButtons.YesNo)
            If myResult = DialogResult.Yes Then
                m_NetDali.SystemCmd_RunMode(1, bMode)
            End If
        End If
    End Sub
    Private Sub cboComPort_KeyUp(sender As Object, e As KeyEventArgs) Handles cboComPort.KeyUp
        Console.WriteLine("IP=" & m_NetDali.IPAddress)
    End Sub
    ''' <summary>
    ''' Counts dots only: any text with exactly three, such as "a.b.c.d", returns true, while
    ''' "a.b.c" or four dots return false.
    ''' </summary>
    Private Function IsANetAddress(sAddr As String) As Boolean
        Dim iDotCount As Integer = 0
        Dim str As Char
        IsANetAddress = False
        For Each str In sAddr
            If str = "." Then iDotCount += 1
        Next

        If iDotCount = 3 Then
            IsANetAddress = True
        End If
    End Function
    ''' <summary>
    ''' On entry the scan and address buttons follow m_Connected, Replace is also limited to the
    ''' first analyze tab, and refresh always starts disabled.
    ''' </summary>
    Private Sub wizAnalyze_Enter(sender As Object, e As EventArgs) Handles wizAnalyze.Enter
        butScan.Enabled = m_Connected
        butFindNew.Enabled = m_Connected
        butAddress.Enabled = m_Connected
        butReplace.Enabled = m_Connected And (tabAnalyze.SelectedIndex = 0)
        butClearAddresses.Enabled = m_Connected
        pbScan.Enabled = m_Connected
        butAnalyzeRefresh.Enabled = False
        RefreshListView()
    End Sub
    ''' <summary>
    ''' Stops scanning and identify flashing on leaving, resetting the progress bar only if a scan
    ''' was running.
    ''' </summary>
    Private Sub wizAnalyze_Leave(sender As Object, e As EventArgs) Handles wizAnalyze.Leave
        If tmrScan.Enabled Then
            tmrScan.Stop()
            pbScan.Value = 0
        End If
        tmrIdentify.Stop()
    End Sub
    Private Sub wizAnalyze_Load(sender As Object, e As EventArgs) Handles wizAnalyze.Load
        If m_Connected Then butScan.Enabled = True
    End Sub
    Private Sub butAnalyzeRefresh_Click(sender As Object, e As EventArgs) Handles butAnalyzeRefresh.Click
    End Sub
    ''' <summary>
    ''' Each scan restarts from m_ScanStartAddress and is then stepped by tmrScan; tmrIdentify is
    ''' stopped so its flashing does not overlap the scan.
    ''' </summary>
    Private Sub DoScan()
        ' m_Cyvetia is inhibited before scanning, and the device list is cleared only when StartScan
        ' accepts.
        m_Cyvetia.Inhibit()
        tmrIdentify.Stop()
        If StartScan() Then
            lvwDevices.Items.Clear()
            lvwDevices.Groups.Clear()
            m_ScanAddress = m_ScanStartAddress
            tmrScan.Start()
        End If
    End Sub
    ''' <summary>
    ''' Prepares a find-new search. Outside replace mode a dialog is preloaded from the identify
    ''' menu and the start address; its choice becomes the identify style, and Cancel resets
    ''' m_Cyvetia's inhibit and sends nothing. In replace mode the dialog is skipped and the stored
    ''' start address and style are used.
    ''' </summary>
    Private Sub DoFindNew()
        Dim frm As New frmFindNew
        Dim bCancel As Boolean
        Dim RecBuf() As Byte = Nothing

        frm.Enhanced = False
        m_Cyvetia.InitFindNew()
        ' The scan and identify timers are stopped so their traffic does not mix with the search.
        If tmrScan.Enabled Then tmrScan.Stop()
        If tmrIdentify.Enabled Then tmrIdentify.Stop()
        pbScan.Value = 0
        If Not m_ReplaceMode Then
            frm.nudAddress.Value = m_FindNewStartAddress
            If mnuIdentifyNone.Checked Then
                frm.optNone.Checked = True
            ElseIf mnuIdentifyMaxOff.Checked Then
                frm.optMaxOff.Checked = True
            ElseIf mnuIdentifyMaxMin.Checked Then
                frm.optMaxMin.Checked = True
            ElseIf mnuIdentifyMinMax.Checked Then
                frm.optMinMax.Checked = True
            End If
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                m_Cyvetia.InhibitReset()
                bCancel = True
            Else
                m_FindNewStartAddress = Convert.ToByte(frm.nudAddress.Value)
                If frm.optNone.Checked Then
                    SetIdentifyStyle(IdentifyEnum.IDENTIFY_NONE)
                ElseIf frm.optMaxOff.Checked Then
                    SetIdentifyStyle(IdentifyEnum.IDENTIFY_MAXOFF)
                ElseIf frm.optMaxMin.Checked Then
                    SetIdentifyStyle(IdentifyEnum.IDENTIFY_MAXMIN)
                ElseIf frm.optMinMax.Checked Then
                    SetIdentifyStyle(IdentifyEnum.IDENTIFY_MINMAX)
                Else
                    SetIdentifyStyle(IdentifyEnum.IDENTIFY_NONE)
                End If
            End If
            frm.Dispose()
        End If
        If Not bCancel Then
            ' A non-zero IdentifyStyle first broadcasts m_IdentifyMin.
            If My.Settings.IdentifyStyle <> 0 Then   ' none
                DaliSend(0, 0, False, m_IdentifyMin, RecBuf, False)
            End If
            m_SearchType = 1
            m_NewDevices = 0
            ' NextShortAddress is given the address before the start: start 10 passes 9. Start 0
            ' passes 255 instead, since 0 - 1 is -1, which cannot convert to a Byte.
            If m_FindNewStartAddress = 0 Then
                m_ShortAddress = NextShortAddress(255)
            Else
                m_ShortAddress = NextShortAddress(CType(m_FindNewStartAddress - 1, Byte))
            End If
            If m_Enhanced Then
                m_Cyvetia.EnableExtended()
            End If
            ' Initialise and Randomise are sent in that order, then tmrShortAddress takes over the
            ' search and SetFullSearch is called.
            DaliSend(3, [Enum].COMMAND2.CMD_INITIALISE, False, 255, RecBuf, False)
            DaliSend(3, [Enum].COMMAND2.CMD_RANDOMISE, False, 0, RecBuf, False)
            tmrShortAddress.Start()
            Me.SetFullSearch()
        End If
    End Sub
End Class
