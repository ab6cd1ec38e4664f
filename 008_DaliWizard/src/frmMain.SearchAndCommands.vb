Imports RepeatButton.RepeatButton
Imports UtilityLibrary
Imports DaliComm
Imports System.Text
Imports System.Net
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO.Ports
Imports DaliWizard.ClsECG
Imports RenleLio.DeviceCode
Imports SensorEdit.Comms
Imports System.Runtime.InteropServices
Imports UtilityLibrary.Wizards
Imports DrameDex
Imports System.Globalization

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Constants and Variables"

    ' Target and Swap Addresses

    ' This is for the dongle

#End Region

    '**************************************************************************************************
    ' Subroutine:   nudTarget_ValueChanged
    '**************************************************************************************************
    Private Sub nudTarget_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTarget.ValueChanged
        ' Convert.ToByte throws for values outside 0–255.
        m_TargetAddress = Convert.ToByte(nudTarget.Value)
        ' m_SwapAddress is 255 when no swap gear is chosen. In that case the target can never
        ' exceed it, so the swap address stays unset.
        If m_TargetAddress > m_SwapAddress Then
            m_SwapAddress = NextKnownAddress(m_TargetAddress)
            txtSwap.Text = m_SwapAddress.ToString
        End If
    End Sub

    '**************************************************************************************************
    ' Subroutine:   ChangeSwapAddress
    '**************************************************************************************************
    Private Sub ChangeSwapAddress(ByVal Amount As Integer)
        ' Any value other than -1 moves forward.
        If Amount = -1 Then 'Go backward
            m_SwapAddress = PrevKnownAddress(m_SwapAddress)
        Else                'Go forward
            m_SwapAddress = NextKnownAddress(m_SwapAddress)
        End If
        txtSwap.Text = m_SwapAddress.ToString
        Identify(m_SwapAddress)
    End Sub

    '**************************************************************************************************
    ' Subroutine:   FindSerialNum
    '**************************************************************************************************
    Private Sub FindSerialNum()
        Dim AddressCount As Byte
        Dim SNumber As UInt32
        Dim Msg As String

        'If the serial number is zero length, we have not found the units address of if there was an
        '   error reading it.
        If Not IsNumeric(txtSerialNum.Text) Or txtSerialNum.Text.Length = 0 Then
            Beep()
            Exit Sub
        End If

        ' IsNumeric accepts text such as "-5" or "1.5". Convert.ToUInt32 then throws, and the
        ' Catch reports the number as invalid.
        Try
            SNumber = Convert.ToUInt32(txtSerialNum.Text)
            ' A serial number of 0 returns without any message.
            If SNumber > 0 Then

                ' Clearing txtSwap first lets its empty text below mean "not found".
                m_SwapAddress = 255
                txtSwap.Text = ""
                For AddressCount = 0 To 63
                    ' When serial numbers are duplicated, the lowest address wins.
                    If ECGArray(AddressCount).SerialNumber = SNumber Then
                        m_SwapAddress = AddressCount
                        txtSwap.Text = AddressCount.ToString
                        Identify(AddressCount)
                        butSetAddress.Focus()
                        Exit For
                    End If
                Next

                If txtSwap.Text.Length = 0 Then
                    txtSerialNum.SelectAll()
                    txtSerialNum.Focus()
                    Beep()
                    Msg = "Serial Number not found. Try another number."
                    MessageBox.Show(Msg, "Serial Number", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception

            txtSerialNum.SelectAll()
            txtSerialNum.Focus()
            Beep()
            Msg = "Serial Number is invalid. Try another number."
            MessageBox.Show(Msg, "Serial Number", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    '**************************************************************************************************
    ' Subroutine:   NextTargetAddress
    ' Purpose:      Return the next known short address
    '**************************************************************************************************
    Private Function NextTargetAddress(ByVal CurrentAddress As Byte) As Byte
        Dim StartAddress As Integer
        Dim Counter As Integer

        If CurrentAddress = 255 Then
            StartAddress = 0
        Else
            StartAddress = CurrentAddress + 1
        End If

        ' Any status other than reserved counts. When CurrentAddress is 63 the loop is empty and
        ' 63 is returned.
        For Counter = StartAddress To 63
            If ECGArray(Counter).QueryResult <> clsECG.ResultEnum.RESULT_RESERVED Then
                Return Counter
            End If
        Next

        Return CurrentAddress
    End Function

    '**************************************************************************************************
    ' Subroutine:   NextKnownAddress
    ' Purpose:      Return the next known short address of the type requested
    '               255 = all addresses
    '**************************************************************************************************
    Private Function NextKnownAddress(ByVal CurrentAddress As Byte) As Byte
        Dim StartAddress As Integer
        Dim EndAddress As Integer
        Dim Counter As Integer

        If CurrentAddress = 255 Then
            StartAddress = 0
        Else
            StartAddress = CurrentAddress + 1
        End If
        ' EndAddress ends up equal to CurrentAddress, or -1 when CurrentAddress is 255, in which
        ' case the wrap pass is skipped.
        EndAddress = StartAddress - 1

        For Counter = StartAddress To 63
            If ECGArray(Counter).QueryResult = clsECG.ResultEnum.RESULT_FOUND Then
                Return Counter
            End If
        Next

        ' The wrap never goes below m_TargetAddress and includes CurrentAddress itself. For
        ' example, with target 10, current 40 and found gear only at 12 and 40, the first pass
        ' (41–63) finds nothing, so 12 is returned.
        For Counter = m_TargetAddress To EndAddress
            If ECGArray(Counter).QueryResult = clsECG.ResultEnum.RESULT_FOUND Then
                Return Counter
            End If
        Next

        ' If no found gear exists in either range, the address is left unchanged.
        Return CurrentAddress
    End Function

    '**************************************************************************************************
    ' Subroutine:   PrevKnownAddress
    ' Purpose:      Return the previous known short address of the type requested.
    '               255 = all addresses
    '**************************************************************************************************
    Private Function PrevKnownAddress(ByVal CurrentAddress As Byte) As Byte
        Dim StartAddress As Integer
        Dim EndAddress As Integer
        Dim Counter As Integer

        ' Byte minus Integer is Integer, so a current address of 0 gives -1 rather than an
        ' overflow.
        StartAddress = CurrentAddress - 1
        EndAddress = StartAddress + 1

        For Counter = StartAddress To m_TargetAddress Step -1
            If ECGArray(Counter).QueryResult = clsECG.ResultEnum.RESULT_FOUND Then
                Return Counter
            End If
        Next

        ' The wrap runs from 63 down to CurrentAddress inclusive. For example, with target 10,
        ' current 10 and gear at 50, the first loop is empty and 50 is returned.
        For Counter = 63 To EndAddress Step -1
            If ECGArray(Counter).QueryResult = clsECG.ResultEnum.RESULT_FOUND Then
                Return Counter
            End If
        Next

        Return CurrentAddress
    End Function

    Private Sub butBrowser_Click(sender As Object, e As EventArgs)
        OpenUrl(m_NetDali.IPAddress)
    End Sub

    Private Sub butVersion_Click(sender As Object, e As EventArgs)
        'Pops up the program version screen in response to a button click.
        frmAbout.ShowDialog()
    End Sub

    Private Sub pbController_Click(sender As Object, e As EventArgs)
        m_CancelPrime = True
    End Sub

    ''' <summary>
    ''' Precede url text by http:// before opening it.
    ''' </summary>
    Private Sub OpenUrl(url As String)
        Try
            ' The prefix is added inside the Try so that the failure message shows the full URL.
            url = "http://" + url
            Process.Start(url)
        Catch
            Dim s As String = "Status"
            Dim msg As String = "Unable to open " + url + "."
            MessageBox.Show(msg, s, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#Region "UDP Search"

    ''' <summary>
    ''' Creates a UDP listener thread. This thread is independent of the calling code, so will run
    ''' asynchronously. The results are stored in the ECG class, so process complete can be monitored
    ''' there
    ''' </summary>
    Private Sub StartListener()
        ' Failure to bind, for example because the port is still held by an earlier listener, is
        ' silently ignored. Replies to the search that follows are then not received by a new
        ' listener.
        Try
            'This constructor arranges for the underlying socket to be bound to the specified port on all local IP addresses of this host. 
            Listener = New UdpClient(listenerIP)
            ' The thread is left as a foreground thread at the highest priority. It runs until a
            ' receive fails or times out.
            m_PollThread = New Thread(AddressOf NetPoll)
            m_PollThread.Priority = ThreadPriority.Highest
            m_PollThread.Start()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Send a UDP request to let the Cyvetia return its status. This should cause the informaiton to
    ''' be displayed in the object so users can refresh status at any time
    ''' </summary>
    ''' <param name="ControllerID">The ID of the Cyvetia, 0 for a broadcast request</param>
    ''' <param name="Floor">The valu of the floor byte</param>
    ''' <remarks></remarks>
    Private Sub UDPSearch(Optional ByVal ControllerID As Integer = 0, Optional Floor As Integer = 255)
        Dim Msg As String
        Dim FloorStr As String
        Dim ex As Exception
        ' The listener is started before the request is sent so that early replies are not missed.
        StartListener()
        ' m_FullUdpSearch is set before sending because the poll thread reads it while parsing
        ' replies. A full search fills cboComPort, and a single search fills cboLoop.
        If ControllerID = 0 Then
            m_FullUdpSearch = True
            cboComPort.Items.Clear()
        Else
            m_FullUdpSearch = False
        End If
        cboLoop.Items.Clear()

        Try
            FloorStr = Floor.ToString("X2")
            ' For ControllerID 0 and Floor 255 the message is "$00050200400FF00*". Floor must be
            ' 0–255 to stay two hex digits.
            Msg = "$" & ControllerID.ToString("000") & "50200400" & FloorStr & "00*"
            NetSend(Msg)
        Catch ex
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Send a UDP request to let the Cyvetia return its status. This should cause the informaiton to
    ''' be displayed in the object so users can refresh status at any time
    ''' </summary>
    ''' <param name="message">The message to be sent to the Cyvetia</param>
    ''' <remarks></remarks>
    Private Sub NetSend(ByVal message As String)
        Dim sendBuff As [Byte]()
        ' A separate UdpClient is used for each send, so the send does not share the listener's
        ' bound port.
        Dim sender As New UdpClient()

        ' Send the message immediately to the designated port on the Cyvetia
        Dim endPoint As New IPEndPoint(m_IPAddress, m_UDPPort)
        Try
            Console.WriteLine("Sending datagram : {0}", message)
            sendBuff = Encoding.ASCII.GetBytes(message)
            sender.Send(sendBuff, sendBuff.Length, endPoint)
            sender.Close()

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Monitors the UDP reply channel. Stays in a loop until disposed
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NetPoll()
        ' The loop ends on the first exception from Receive, including the 5 s receive timeout.
        ' Each search therefore needs a fresh StartListener.
        Do While True
            Try
                Receive(Listener)

            Catch ex As Exception
                Listener.Close()
                Exit Do
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Reads and decodes a UDP reply, if any. This sub is invoked by the listener poll thread
    ''' </summary>
    ''' <param name="udpRead">The UPD connection to read from</param>
    ''' <remarks></remarks>
    Private Sub Receive(ByVal udpRead As UdpClient)
        Dim ep As New IPEndPoint(IPAddress.Any, 0)
        Dim buffer As [Byte]()

        Try
            ' A timeout of 5000 ms means 5 seconds with no reply ends listening.
            Listener.Client.ReceiveTimeout = 5000
            buffer = Listener.Receive(ep)

        Catch ex As Exception
            'Timeout
            Console.WriteLine(ex.Message)
            Throw
        End Try
        ' Message is received
        Dim s As String = Encoding.ASCII.GetString(buffer, 0, buffer.Length)
        Console.WriteLine("Received {0} bytes, s = '{1}', s.Length = {2}", buffer.Length, s, s.Length)
        ' Both conditions are always evaluated, because And does not short-circuit. A reply
        ' shorter than 7 characters throws here, and that ends the poll loop. Characters 4–6 are
        ' the same "502" code the request puts at that position.
        If (s.Substring(4, 3) = "502") And s.Length > 40 Then
            ParseWhoAreYou(s)
        End If
    End Sub

    ''' <summary>
    ''' The returned information is added or updated in the ECG object. frmMain is refreshed when
    ''' the process is complete.
    ''' </summary>
    ''' <param name="Msg">The raw UDP message to unpack</param>
    ''' <remarks></remarks>
    Private Sub ParseWhoAreYou(Msg As String)
        Dim ID As Integer
        Dim Test, LoopAName, LoopBName, TipLine As String
        Dim Loop0, Loop1, Loop2, Loop3 As Integer
        Dim i As Integer

        ' Characters 1–3 hold the controller ID in decimal. An ID of 0 is ignored.
        ID = Integer.Parse(Msg.Substring(1, 3))

        If ID < 1 Then
            Beep()
            Exit Sub
        End If

        i = 24 'skip the header
        Loop0 = Byte.Parse(Msg.Substring(i, 2), NumberStyles.HexNumber)
        i += 2
        Loop1 = Byte.Parse(Msg.Substring(i, 2), NumberStyles.HexNumber)
        i += 2
        Loop2 = Byte.Parse(Msg.Substring(i, 2), NumberStyles.HexNumber)
        i += 2
        Loop3 = Byte.Parse(Msg.Substring(i, 2), NumberStyles.HexNumber)
        i += 2

        ' The parse reads up to character 91, and up to 121 when the search was for one
        ' controller. A reply of 41–90 characters passes the length test above but throws on the
        ' poll thread, which stops listening.
        TipLine = Msg.Substring(81, 10).Trim

        Test = ID.ToString("000") & ": " & Loop0.ToString & "." & Loop1.ToString & "." & Loop2.ToString & "." & Loop3.ToString
        If TipLine.Length <> 0 Then
            Test = Test & " (" & TipLine & ")"
        End If

        If m_FullUdpSearch Then
            AddTIPCombo(Test)
        Else
            ' Two 10-character loop names follow at 101 and 111. A blank name is shown as "-".
            i = 101
            LoopAName = Msg.Substring(i, 10).Trim
            LoopBName = Msg.Substring(i + 10, 10).Trim
            If LoopAName.Length = 0 Then LoopAName = "-"
            If LoopBName.Length = 0 Then LoopBName = "-"
            AddToLoop("DALI A (" & LoopAName & ")", "DALI B (" & LoopBName & ")")
        End If
    End Sub

    Private Sub AddToLoop(LoopA As String, LoopB As String)
        ' Both combos belong to the UI thread, so testing cboComPort is enough to decide whether
        ' cboLoop must be marshalled. Invoke blocks the poll thread until the UI has added the
        ' items.
        If cboComPort.InvokeRequired Then
            Dim d As New AddToLoopDelegate(AddressOf AddToLoop)
            cboLoop.Invoke(d, New Object() {LoopA, LoopB})
        Else
            cboLoop.Items.Add(LoopA)
            cboLoop.Items.Add(LoopB)
            ' Each reply adds another A/B pair, because repeated replies are not merged.
            cboLoop.SelectedIndex = 0
        End If
    End Sub

    Private Sub AddTIPCombo(IP As String)

        If cboComPort.InvokeRequired Then
            Dim d As New AddTIPComboDelegate(AddressOf AddTIPCombo)
            cboComPort.Invoke(d, New Object() {IP})
        Else
            ' A full search adds plain strings here, while CheckPorts adds ListItem objects. The
            ' combo's item type depends on which filled it last.
            cboComPort.Items.Add(IP)
        End If
    End Sub


#End Region

    '**************************************************************************************************
    ' Subroutine:   CheckPorts
    ' Purpose:      Find any available com ports and update the combo box
    '**************************************************************************************************
    Private Sub CheckPorts()
        Dim LoopCount As Integer
        Dim NewPort As ListItem

        cboComPort.Items.Clear()

        ' Only COM1 to COM32 are scanned.
        For LoopCount = 1 To 32
            If IsPortAvailable(LoopCount) Then
                ' Ports that answer an AT command are left out of the list.
                If IsPortAModem(LoopCount) = True Then Continue For
                NewPort = New ListItem("COM" & LoopCount.ToString, LoopCount)
                cboComPort.Items.Add(NewPort)
            End If
        Next
    End Sub

    '**************************************************************************************************
    ' Subroutine:   IsPortAvailable(ByVal ComPort As Integer)
    ' Purpose:      Test whether the comm port exists and can be opened
    '**************************************************************************************************
    Private Function IsPortAvailable(ByVal ComPort As Integer) As Boolean
        Try
            SerialPort1.PortName = "COM" & ComPort.ToString
            SerialPort1.BaudRate = 115200
            SerialPort1.Parity = Parity.None
            SerialPort1.DataBits = 8
            SerialPort1.StopBits = StopBits.One
            ' A port held by another program fails to open and counts as unavailable. SerialPort1
            ' keeps the last settings tried.
            SerialPort1.Open()
            SerialPort1.Close()
            Return True
        Catch ex As Exception
            'Port either doesn't exist or is being used.
            Return False
        End Try
    End Function
    '**************************************************************************************************
    ' Subroutine:   IsPortAModem
    ' Purpose:      Test the comm port to see if it is attached to a modem.
    '**************************************************************************************************
    Private Function IsPortAModem(ByVal port As Integer) As Boolean
        Try
            m_CommPort.Open(port, 115200, 8, RS232.DataParity.Parity_None, RS232.DataStopBit.StopBit_1, 4096)

            m_CommPort.Write(Encoding.ASCII.GetBytes("AT" & vbCr))
            ' Any byte that arrives within about 200 ms is taken as a modem reply.
            System.Threading.Thread.Sleep(200)
            ' DoEvents lets queued UI events run here while the port is open.
            Application.DoEvents()
            Try
                ' If the read throws, the port is taken as not a modem. If Open fails, the outer
                ' Catch also returns False, so the port stays listed.
                m_CommPort.Read(1)
                m_CommPort.ClearInputBuffer()
                m_CommPort.Close()
                Return True
            Catch ex As Exception
                m_CommPort.Close()
                Return False
            End Try
        Catch ex As Exception

            Return False
        End Try
    End Function

    '**************************************************************************************************
    ' Subroutine:   tmrWatchdog_Tick
    ' Purpose:      Used to send out the keep alive packet
    '**************************************************************************************************
    Private Sub tmrWatchdog_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrWatchdog.Tick
        Dim ElapsedTime As TimeSpan

        Try
            ' The keep-alive is sent only while connected over the network. Errors are ignored so
            ' that the timer keeps ticking.
            If m_Connected And m_Network Then
                m_NetDali.ClockTick()
                Console.WriteLine("Ticked: " & DateTime.Now.ToString())
            End If
        Catch ex As Exception

        End Try

        Try
            If cboInterface.SelectedIndex = 1 Then
                'Challenge the dongle every hour or so.
                ElapsedTime = DateTime.Now - m_ChallengeTime
                ' Minutes is only the minutes part of the TimeSpan (0–59), not TotalMinutes. An
                ' elapsed time of 1 h 05 m gives 5 here.
                If ElapsedTime.Minutes > m_ChallengeDiff Then
                    If Not DoChallenge() Then
                        ' The timer is disabled before the message box so that further ticks
                        ' cannot challenge again while it is open.
                        tmrWatchdog.Enabled = False
                        MessageBox.Show("Dongle not found. Contact your Lorsalix representative.", "DALI Wizard")
                        Disconnect()
                        m_Connected = False
                        Application.Exit()
                        Me.Close()
                    End If
                    ' Rnd() is in [0, 1), so the result before conversion is in (45, 60]. It is
                    ' then rounded to an Integer. For example, Rnd 0.4 gives 60 - 6 = 54 minutes.
                    m_ChallengeDiff = 60.0F - (15.0F * CSng(Rnd()))
                    m_ChallengeTime = DateTime.Now
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DisplayTitle()
        Dim Networks As Long

        Dim Header As String = "Building Monitor"
        Dim Product As String = "DCBMLIC-"
        Dim Title As String

        Try
            ' FindProduct returns a dongle index, and a value of 4 or more means not found (the
            ' same rule as DoChallenge).
            If m_Dongle.PELTARODongleFindProduct(PELTARODongle.TCISProtectedProduct.PELTAROProductDCWizard) < 4 Then
                Product = "DCCOM/1-"

            End If
            Title = "DALI Configuration Wizard - DALIcontrol"

            ' Uses m_CurrentDongle, which DoChallenge sets, so DoChallenge must run first.
            Select Case m_Dongle.PELTARODongleGetOpMode(m_CurrentDongle)
                Case PELTARODongle.TCISOperatingMode.PELTAROModeBeta
                    Product = Product & "FSM"
                Case PELTARODongle.TCISOperatingMode.PELTAROModeInstaller
                    Product = Product & "INST"
                Case PELTARODongle.TCISOperatingMode.PELTAROModeNormal
                    Header = Header & " Dongle"
                    Networks = m_Dongle.PELTARODongleGetNetworks(m_CurrentDongle)
                    Select Case Networks

                        ' More than 1000 networks is shown as "U", otherwise as the count.
                        Case Is > 1000
                            Product = Product & "U"
                        Case Else
                            Product = Product & Format(Networks, "0")

                    End Select

                Case Else

                    Header = "Unlicenced demonstration mode"
                    Product = "No dongle present"


            End Select
            Me.Text = Title & " - " & Product

        Catch ex As Exception

        End Try
    End Sub

    Private Function DoChallenge() As Boolean

        Dim Result As Boolean

        ' Products are tried in order (wizard, building monitor, all, then beta). The first index
        ' below 4 wins, and the challenge is sent to that dongle.
        Result = True
        'See if we can find any of these dongle. The X-wizard dongle is given first preference
        m_CurrentDongle = m_Dongle.PELTARODongleFindProduct(PELTARODongle.TCISProtectedProduct.PELTAROProductDCWizard)
        'if not, then try the X-MENU dongles
        If m_CurrentDongle >= 4 Then
            ' m_CurrentDongle is overwritten at each step and keeps the last index tried, even
            ' when all fail.
            m_CurrentDongle = m_Dongle.PELTARODongleFindProduct(PELTARODongle.TCISProtectedProduct.PELTAROProductDCBuildingMonitor)
            If m_CurrentDongle >= 4 Then
                m_CurrentDongle = m_Dongle.PELTARODongleFindProduct(PELTARODongle.TCISProtectedProduct.PELTAROProductAll)

                If m_CurrentDongle >= 4 Then
                    m_CurrentDongle = m_Dongle.PELTARODongleFindBeta()

                    If m_CurrentDongle >= 4 Then
                        Result = False
                    End If

                End If

            End If
        End If

        If (Result) Then
            If Not (m_Dongle.PELTARODongleChallenge(m_CurrentDongle, m_Challenge)) Then
                Result = False
            End If
        End If
        Return Result
    End Function

#Region "Direct DALI Control Commands"
    '**************************************************************************************************
    ' Function:     DaliSend
    ' Purpose:      Send a DALI command and return the status of the reply.
    ' Arguments:    AddrType, Addr - the address to send a DALI command to.
    '               Cmd - the command to send
    ' Returns:      The status bits of the reply, 2 if there was no valid response.
    '**************************************************************************************************
    Private Function DaliSend(AddrType As Byte, Addr As Byte, Direct As Boolean, Cmd As Byte, ByRef bytData As Byte(), Optional bForceRepeat As Boolean = False) As Byte
        'Sends a DALI command to the specified address and returns any data.
        Dim intRetries As Integer
        Dim Result As Byte = 2

        'Attempt to send the command three times for the USB interface
        If cboInterface.SelectedIndex = 0 Then
            ' This branch is taken only for interface index 0. Each failed attempt waits
            ' DALI_DELAY ms before retrying, giving at most three attempts.
            Do
                'Send the command
                m_NetDali.DaliSendEx(AddrType, Addr, Direct, Cmd, bForceRepeat, bytData)

                ' Check the result
                If IsNothing(bytData) Then
                    Threading.Thread.Sleep(DALI_DELAY)
                    intRetries += 1
                    Console.WriteLine("Retries 1: {0} AddressType: {1} Cmd: {2} ", intRetries.ToString, AddrType.ToString, Cmd.ToString)
                ElseIf (bytData(0) = 0) And m_NetDali.ExpectResult(AddrType, Cmd) Then
                    ' If the result is meaningful
                    Threading.Thread.Sleep(DALI_DELAY)
                    ' A status byte of 0 counts as a failure only for commands that ExpectResult
                    ' says should answer. For other commands, 0 is returned as the result.
                    intRetries += 1
                    Console.WriteLine("Retries 2: {0} AddressType: {1} Cmd: {2} ", intRetries.ToString, AddrType.ToString, Cmd.ToString)
                    Result = 2
                Else
                    ' Setting the count to 3 is how success leaves the loop. Each failure adds
                    ' exactly 1, so the count never passes 3 and the <> test is enough. After
                    ' three failures Result stays 2, and bytData holds the last reply or Nothing.
                    intRetries = 3
                    ' Only the low two bits of the first reply byte carry the status (0–3).
                    Result = bytData(0) And 3
                End If

            Loop While intRetries <> 3
        Else
            ' Netdali -> Retries are taken care of in the DLL so one pass and you're done.
            m_NetDali.DaliSendEx(AddrType, Addr, Direct, Cmd, bForceRepeat, bytData)
            If (Not IsNothing(bytData)) Then
                ' In this single-pass branch a status byte of 0 is always reported as 2, whatever
                ' the command.
                If bytData(0) = 0 Then
                    Result = 2
                Else
                    Result = bytData(0) And 3
                End If
            End If
        End If
        Return Result
    End Function

    '**************************************************************************************************
    ' Function:     QueryCommand
    ' Purpose:      Send a DALI command and return with the result and if there is any data present.
    ' Arguments:    bytAddress - the short address of the ECG to send a DALI command to.
    '                   bytCommand - the command to send
    '               returnData - if the data is returned, put it in this variable.
    ' Returns:      0 if it all goes ok, 1 if no data returned, 2 serious error,
    '                3 if DA was interfered with
    '**************************************************************************************************
    Private Function QueryCommand(bytAddress As Byte, bytCommand As Byte, ByRef returnData As Byte) As RenleLio.Comms.DaliReturn
        Dim daliReply As Byte()
        Dim lngResults As RenleLio.Comms.DaliReturn
        Dim daliStatus As Byte
        Dim Msg As String

        ' Both early returns give daliInvalidData and show a message box, so this must run on the
        ' UI thread.
        lngResults = RenleLio.Comms.DaliReturn.daliInvalidData
        returnData = 0
        daliReply = Nothing
        DaliSend(2, bytAddress, False, bytCommand, daliReply)

        If IsNothing(daliReply) Then
            Msg = "Unable to read from DALI line." & vbCrLf & "Check the network connection."
            MessageBox.Show(Msg, APP_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return lngResults
        End If

        ' The reply has three bytes: status in the low two bits of byte 0, data in byte 1.
        If daliReply.Length <> 3 Then
            Msg = "Invalid response from DALI Interface." & vbCrLf & _
            "Check the connection with the DALI Interface."
            MessageBox.Show(Msg, APP_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return lngResults
        End If

        daliStatus = daliReply(0) And 3
        If bytCommand = 153 And daliReply(1) = 255 Then
            Console.WriteLine("Here")
        End If
        Select Case daliStatus
            Case 0
                'The command was successful
                lngResults = RenleLio.Comms.DaliReturn.daliOK
            Case 1
                'The command was successful and data has been returned.
                lngResults = RenleLio.Comms.DaliReturn.daliReply
                ' returnData is set only for status 1 and stays 0 otherwise.
                returnData = daliReply(1)
            Case 2
                'The command was not successful and no data returned.
                lngResults = RenleLio.Comms.DaliReturn.daliSendFailed
            Case 3
                'The command was interfered with. Note: the response goes in daliReply[1]
                'Whilst in this state, it is possible that the command was successful.
                lngResults = RenleLio.Comms.DaliReturn.daliUncertain
        End Select
        Return lngResults
    End Function
#End Region

    '**************************************************************************************************
    ' Subroutine:   SetIdentifyLevels
    ' Purpose:      Sets the levels used to flash when identifying
    '**************************************************************************************************
    Private Sub SetIdentifyLevels()
        Select Case My.Settings.IdentifyStyle
            Case 0 'Show address currently flashing
            Case 1 'Positive going identify
                ' These values are passed by Identify as DALI command bytes, not as light levels.
                ' Style 0 and styles above 3 leave the previous values unchanged.
                m_IdentifyMin = 0 : m_IdentifyMax = 5
            Case 2 'Negative going identify
                m_IdentifyMin = 6 : m_IdentifyMax = 5
            Case 3 'Narrow pulse identify
                m_IdentifyMin = 5 : m_IdentifyMax = 6
        End Select
    End Sub

    '**************************************************************************************************
    ' Subroutine:   Identify
    ' Purpose:      Use the preferred method to pick out a driver, then return it to its original
    '               state.
    '**************************************************************************************************
    Private Sub Identify(ByVal bytAddress As Byte)
        Dim daliReply As Byte()

        daliReply = Nothing

        ' The timer is stopped first so that a running cycle does not continue against the new
        ' address.
        tmrIdentify.Stop()
        m_FlashType = False
        Select Case My.Settings.IdentifyStyle
            Case 0 'Show address currently flashing
            Case Else 'Flash the ecg
                ' The minimum command is broadcast to all gear before the device-type branch.
                ' Types 9, 234 and unknown types therefore still receive it.
                DaliSend(0, 0, False, m_IdentifyMin, daliReply)
                ' bytAddress indexes ECGArray directly, so it must be a short address from 0 to
                ' 63. The value 255 cannot be passed.
                Select Case ECGArray(bytAddress).DeviceType
                    Case 0 'Generic lamp driver
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                        m_FlashType = True
                    Case 1 'Philips eDim
                        ' Types 1 and 2 send the device type with 193, then 240 with forced
                        ' repeat. The timer is then given 10 s instead of the flash interval.
                        DaliSend(3, 193, False, ECGArray(bytAddress).DeviceType, daliReply)
                        DaliSend(2, bytAddress, False, 240, daliReply, True)
                        tmrIdentify.Interval = 10000 : tmrIdentify.Start()
                    Case 2 'Lutron.
                        DaliSend(3, 193, False, ECGArray(bytAddress).DeviceType, daliReply)
                        DaliSend(2, bytAddress, False, 240, daliReply, True)
                        tmrIdentify.Interval = 10000 : tmrIdentify.Start()
                    Case 3 'Thorn
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                        m_FlashType = True
                    Case 4 'Helvar
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                        m_FlashType = True
                    Case 5 'Osram
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                    Case 6 'Tridonic
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                        m_FlashType = True
                    Case 7 'OLC (OSRAM)
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                    Case 8 'Tridonic
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                    Case 9 'Biro
                    Case 10 'Shanghai Fudan Microelectronics
                        DaliSend(2, bytAddress, False, m_IdentifyMax, daliReply)
                    Case 234
                    Case DALI_DEVICETYPE_MSENSOR
                        DaliSend(2, bytAddress, False, 5, daliReply)
                    Case Else
                        Beep()
                End Select
                ' Types 5, 7, 8, 10 and the sensor type send one command and start no timer.
                If m_FlashType Then
                    tmrIdentify.Interval = m_FlashInterval : tmrIdentify.Start()
                End If
        End Select
    End Sub

    '**************************************************************************************************
    ' Subroutine:   IdentifyEnhanced
    ' Purpose:      Flash the light at the specified address, if possible. Careful, this DALI
    '               extension is still in the discussion stages.
    '**************************************************************************************************
    Private Sub IdentifyEnhanced(ByVal bytAddress As Byte)
        tmrIdentify.Stop()
        ' Only setting 6 does anything. Any other value just leaves the timer stopped.
        Select Case My.Settings.EnhancedIdentify
            Case 6 'Cyvetia enabled identify
                m_Cyvetia.Identify(bytAddress)
                tmrIdentify.Interval = 10000 : tmrIdentify.Start()
        End Select
    End Sub

    '**************************************************************************************************
    ' Function:     MoveAddress
    ' Purpose:      Move an ECG from one lamp address to another.
    ' Arguments:    bytFrom - target address.
    '               bytTo - Address to move target to.
    ' Returns:      True if successful.
    '**************************************************************************************************
    Private Function MoveAddress(bytFrom As Byte, bytTo As Byte) As Boolean
        Dim bytBuffer As Byte
        Dim daliReply As Byte()

        daliReply = Nothing

        'First, set the search address to 0xFFFFFF
        DaliSend(3, 165, False, 255, daliReply)
        'Next, program the new address into this register
        bytBuffer = bytTo * 2 + 1
        ' bytBuffer is bytTo shifted left one bit with the low bit set. For example, address 12
        ' gives 25 (0x19). Values of bytTo above 127 overflow the Byte and throw.
        DaliSend(3, 163, False, bytBuffer, daliReply)
        'Now... to avoid mishaps, deselect every other driver on the network
        DaliSend(2, bytFrom, False, 128, daliReply)
        'And program the address into the one that is selected
        DaliSend(3, 161, False, 255, daliReply)

        ' MoveData runs before the result below is known, so it is called even if nothing answers
        ' at bytTo.
        MoveData(bytFrom, bytTo)

        ' The move is reported as successful only if gear answers 255 at bytTo.
        Return QueryControlGear(bytTo)
    End Function

    ''' <summary>
    ''' Move an ECG from one lamp address to another using the CYVETIA Enhancements
    ''' </summary>
    ''' <param name="bytFrom">Target address.</param>
    ''' <param name="bytTo">Address to move target to.</param>
    ''' <returns>True if successful</returns>
    ''' <remarks></remarks>
    Private Function MoveAddressEnhanced(bytFrom As Byte, bytTo As Byte) As Boolean
        Dim daliReply As Byte()
        Dim Result As Boolean

        daliReply = Nothing

        ' Start by inhibiting the Macos on the system
        m_Cyvetia.Inhibit()
        'First, set the search address to 0xFFFFFF
        DaliSend(3, 165, False, 255, daliReply)
        ' Now start setting up the broadcast message to tell the Macos to change the address
        m_Cyvetia.PreProgramExtended()
        m_Cyvetia.ChangeShortAddressEnhanced(bytFrom, bytTo)
        'And program the address into the one that is selected
        DaliSend(3, 161, False, 255, daliReply)

        MoveDataEnhanced(bytFrom, bytTo)

        Result = QueryControlGearEnhanced(bytTo)

        ' InhibitReset is reached only if nothing between here and Inhibit throws.
        m_Cyvetia.InhibitReset()
        Return Result
    End Function

    '**************************************************************************************************
    ' Function:     QueryAddress
    ' Purpose:      Query whether there is control gear at the address.
    ' Arguments:    bytAddress - the short address of the ECG to test
    ' Returns:      If an address has been set, return it.
    '**************************************************************************************************
    Private Function QueryAddress(ByVal bytAddress As Byte) As Byte
        Dim daliReply As Byte()
        Dim Msg As String

        daliReply = Nothing
        DaliSend(2, bytAddress, False, 145, daliReply)

        ' No reply returns 0 without a message. A wrong length shows a box first.
        If IsNothing(daliReply) Then Return 0

        If daliReply.Length <> 3 Then
            Msg = "Invalid response from DALI Interface." & vbCrLf & _
                "Check the connection with the DALI Interface."
            MsgBox(Msg, MsgBoxStyle.Critical, APP_TITLE)
            Return 0
        End If

        If daliReply(1) = 255 Then
            Return 255
        Else
            Return 0
        End If
    End Function

    '**************************************************************************************************
    ' Function:     QueryControlGear
    ' Purpose:      Query whether there is control gear at the address.
    ' Arguments:    bytAddress - the short address of the ECG to test
    ' Returns:      True if data returned was yes, false otherwise.
    '**************************************************************************************************
    Public Function QueryControlGear(ByVal bytAddress As Byte) As Boolean
        Dim daliReply As Byte()

        daliReply = Nothing

        DaliSend(2, bytAddress, False, 145, daliReply)
        'Check to see if there was a DALI ECG at the address
        If IsNothing(daliReply) Then Return False
        'Check to see if the result returned was correct. One byte was returned for the response
        If daliReply.Length <> 3 Then Return False

        'Check to see if there is a device present.
        Return (daliReply(1) = 255)
    End Function

    Public Function QueryControlGearEnhanced(ByVal bytAddress As Byte) As Boolean
        Dim daliReply As Byte()

        daliReply = Nothing

        ' Any result from QueryDataEnhanced other than 2 counts as gear present.
        If QueryDataEnhanced(bytAddress, False) <> 2 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Test the comm port to see if it uses the DALI interface.
    ''' </summary>
    ''' <param name="bytAddress">the short address of the ECG to test</param>
    ''' <returns>Returns 2 if response is not as expected, else returns 3 for YES or 1 for NO</returns>
    ''' <remarks></remarks>
    Public Function QueryControlGearX(ByVal bytAddress As Byte) As Byte
        Dim daliReply As Byte()

        daliReply = Nothing
        DaliSend(2, bytAddress, False, 145, daliReply)
        'Check to see if there was a DALI ECG at the address
        If IsNothing(daliReply) Then Return 0
        'Check to see if the result returned was correct. One byte was returned for the response
        If daliReply.Length <> 3 Then Return 0

        ' A yes reply of 255 gives 255 And 3 = 3.
        Return daliReply(1) And 3
    End Function

    ''' <summary>
    ''' Removes the short address from the ECG. If a short address cannot be obtained from the
    ''' ECG, disconnect and restart the lamp to get it done.
    ''' </summary>
    ''' <param name="bytAddress">The short address to be erased; no longer used when using BROADCAST</param>
    ''' <remarks></remarks>
    Private Sub RemoveShortAddress(ByVal bytAddress As Byte)
        Dim daliReply As Byte()

        daliReply = Nothing

        ' &HA5, &HA3 and &HA1 are 165, 163 and 161, the same commands that MoveAddress wraps
        ' around its store. Here the value loaded with 163 is 255 instead of an encoded address.
        DaliSend(3, &HA5, False, 255, daliReply)
        DaliSend(3, &HA3, False, 255, daliReply)
        If m_Enhanced Then  ' use group call when possible
            ' Passing 255 clears all gear with a broadcast (address type 0). This is plain DALI
            ' even in enhanced mode.
            If bytAddress = 255 Then
                DaliSend(0, 0, False, 128, daliReply)
            Else
                m_Cyvetia.ClearShortAddressEnhanced(bytAddress)
            End If
        Else
            If bytAddress = 255 Then
                DaliSend(0, 0, False, 128, daliReply)
            Else
                DaliSend(2, bytAddress, False, 128, daliReply)
            End If
        End If

        DaliSend(3, &HA1, False, 255, daliReply)
    End Sub
    ''' <summary>
    ''' Removes the short address from the ECG. If a short address cannot be obtained from the
    ''' ECG, disconnect and restart the lamp to get it done.
    ''' </summary>
    ''' <param name="bytAddress">The short address to be erased.</param>
    ''' <remarks></remarks>
    Private Sub RemoveShortAddressEnhanced(ByVal bytAddress As Byte)
        Dim daliReply As Byte()

        daliReply = Nothing

        DaliSend(3, &HA5, False, 255, daliReply)
        DaliSend(3, &HA3, False, 255, daliReply)
        ' When m_Enhanced is False, only the three surrounding commands are sent.
        If m_Enhanced Then
            If bytAddress = 255 Then
                m_Cyvetia.ClearShortAddressEnhanced(bytAddress)
            Else
                m_Cyvetia.ClearShortAddressEnhanced(bytAddress)
            End If
        End If

        DaliSend(3, &HA1, False, 255, daliReply)
    End Sub

    '**************************************************************************************************
    ' Function:     SwapAddress
    ' Purpose:      Swap the address of the selected lamp with the next number chosen in the list
    '               preventing general failures. Only works for DALI addresses.
    ' Arguments:    FromAddress - current address of the unit to move.
    '               ToAddress - Address to be moved to.
    ' Returns:      The short address the light's address is changed to.
    '**************************************************************************************************
    Private Function SwapAddress(ByVal FromAddress As Byte, ByVal ToAddress As Byte) As Boolean
        ' Swaps by rotating through a spare address. For example, with From 3, To 7 and a swap
        ' point of 60, the gear at 7 moves to 60, the gear at 3 moves to 7, and the gear at 60
        ' moves to 3. An early False return leaves the earlier moves in place. A failure on the
        ' second move leaves the former ToAddress gear at the swap point.
        Dim SwapPoint As Byte
        Dim bytBuffer As Byte

        ' A result of 255 from NextShortAddress is treated as no spare address found at or after
        ' 59, so the search is retried from 0.
        SwapPoint = NextShortAddress(59)
        If SwapPoint = 255 Then SwapPoint = NextShortAddress(0)

        'If the address doesn't change, then we can't swap addresses with it.
        If FromAddress = ToAddress Then Return True

        'Make sure there is nothing else at the SwapPoint address
        If QueryCommand(SwapPoint, 145, bytBuffer) = RenleLio.Comms.DaliReturn.daliReply Then Return False

        'Move the intended address to the SwapPoint address
        If Not MoveAddress(ToAddress, SwapPoint) Then Return False
        'Move the original driver to its new address
        If Not MoveAddress(FromAddress, ToAddress) Then Return False
        'Move the original SwapPoint driver to the original ToAddress address
        If Not MoveAddress(SwapPoint, FromAddress) Then Return False

        Return True
    End Function

    '**************************************************************************************************
    ' Function:     SwapAddress
    ' Purpose:      Swap the address of the selected lamp with the next number chosen in the list
    '               preventing general failures. Only works for DALI addresses.
    ' Arguments:    FromAddress - current address of the unit to move.
    '               ToAddress - Address to be moved to.
    ' Returns:      The short address the light's address is changed to.
    ' NOTE: I don't think this is needed with Enhanced. But - might be used to avoid collision?
    '**************************************************************************************************
    Private Function SwapAddressEnhanced(ByVal FromAddress As Byte, ByVal ToAddress As Byte) As Boolean

        Dim SwapPoint As Byte

        ' Uses the same fallback as SwapAddress: if no spare is found from 59, the search starts
        ' again at 0.
        SwapPoint = NextShortAddressEnhanced(59)
        If SwapPoint = 255 Then SwapPoint = NextShortAddressEnhanced(0)

        'If the address doesn't change, then we can't swap addresses with it.
        If FromAddress = ToAddress Then Return True

        'Make sure there is nothing else at the SwapPoint address
        If m_Cyvetia.QueryAddressEnhanced(SwapPoint) Then Return False

        'Move the intended address to the SwapPoint address
        If Not MoveAddressEnhanced(ToAddress, SwapPoint) Then Return False
        'Move the original driver to its new address
        If Not MoveAddressEnhanced(FromAddress, ToAddress) Then Return False
        'Move the original SwapPoint driver to the original ToAddress address
        If Not MoveAddressEnhanced(SwapPoint, FromAddress) Then Return False

        Return True
    End Function

    '**************************************************************************************************
    ' Function:     ReadMemory
    ' Purpose:      Read the DALI memory pages and display them as bytes
    '**************************************************************************************************
    Private Function ReadMemory(ByVal bytAddress As Byte) As Byte
        Dim frmMem As New frmMemory
        Dim BankCount As Integer, Banks As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Reading bank 0 returns the number of further banks. For example, 2 means banks 1 and 2
        ' are then read into the same form.
        Banks = ReadMemoryBank(bytAddress, 0, frmMem)
        If Banks = 0 Then
            MessageBox.Show("DALI Memory not available for address " & bytAddress.ToString & ".", "Properties", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else
            For BankCount = 1 To Banks
                ReadMemoryBank(bytAddress, BankCount, frmMem)
            Next
            frmMem.ShowDialog(Me)
        End If
        ' The form is disposed on both paths.
        frmMem.Dispose()
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Function

End Class
