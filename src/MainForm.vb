Imports System.IO.Ports

''' <summary>
''' The main window: it creates the ComPorts, lets the user choose the port, the device address and
''' the command to queue, drives the transmit queue, hands every reply to ComPorts.ProcessRxMessage
''' and opens the settings panels.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Seconds without a reply after a frame before the device counts as silent.
    ''' </summary>
    Private Const RxTimeOutSeconds As Integer = 3

    ''' <summary>
    ''' Created in MainForm_Load before the timer starts, because every tick uses it; FormClosed
    ''' closes its SelectedPort.
    ''' </summary>
    Friend myComPort As ComPorts
    ''' <summary>
    ''' Holds received text that has not yet reached a vbCr, so a reply split across several events
    ''' is put back together before it is parsed.
    ''' </summary>
    Friend RxBuffer As String = ""
    ''' <summary>
    ''' When the last addressed frame went out; Nothing once its reply came or timed out.
    ''' </summary>
    Friend LastFrameSent As DateTime? = Nothing

    ' The device shown and addressed.
    Friend strCurrentAddress As String = "01"
    ''' <summary>
    ''' The numeric form of strCurrentAddress, kept in step with it by txtAddress_TextChanged, so it
    ''' is always between 0 and 64.
    ''' </summary>
    Friend CurDevInd As Integer = 1
    Friend CurDevIndexTmp As Integer = 1
    Friend RS232 As Boolean
    Friend IDstring As String

    ' State of the PI update, all-PI update and synchronisation screens. Nothing in this program
    ' starts those screens, so the flags stay False.
    Friend RunPIupdateActive As Boolean
    Friend RunAllPIupdateActive As Boolean
    Friend SyncAllActive As Boolean
    Friend SyncCurrentActive As Boolean
    Friend MixtureActive As Boolean
    Friend AllDevSynchronized As Boolean
    Friend AllPIallRead As Boolean
    Friend AllPISPRequest As Boolean
    Friend AllPI_SP_Index As Integer
    Friend AllPI_TM1_Request As Boolean
    Friend AllPI_TM1_Index As Integer
    Friend AllPI_TM1_RawIndex As Integer
    Friend AllPI_TM2_Request As Boolean
    Friend AllPI_TM2_Index As Integer
    Friend AllPI_Alm_Request As Boolean
    Friend strAllPI_TM1_Address As String
    Friend strAllPI_TM2_Address As String
    Friend strAllPI_Alm_Address As String
    Friend EU_All_PI_Command As String
    Friend AllDev As Integer
    Friend TotalPIDev As Integer
    ''' <summary>
    ''' A bound of 64 gives 65 elements, indexes 0 to 64, the same count as the label and text box
    ''' arrays below. Any two-digit address accepted by txtAddress_TextChanged therefore indexes
    ''' them.
    ''' </summary>
    Friend AllPIDevIndexes(64) As Integer
    Friend FAlarmStatusHold As String
    Friend EventCodeHold As Integer
    Friend PITable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As New System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' There are 65 labels, one for each index 0 to 64; the three arrays after it follow the same
    ''' scheme.
    ''' </summary>
    Friend DeviceNum() As System.Windows.Forms.Label = Enumerable.Range(0, 65).Select(Function(i) New System.Windows.Forms.Label()).ToArray()
    Friend TagName() As System.Windows.Forms.Label = Enumerable.Range(0, 65).Select(Function(i) New System.Windows.Forms.Label()).ToArray()
    Friend Tot1OnOff() As System.Windows.Forms.Label = Enumerable.Range(0, 65).Select(Function(i) New System.Windows.Forms.Label()).ToArray()
    Friend SetPoint() As System.Windows.Forms.TextBox = Enumerable.Range(0, 65).Select(Function(i) New System.Windows.Forms.TextBox()).ToArray()
    Friend WithEvents txtEvRegister As New System.Windows.Forms.TextBox
    Friend WithEvents lblPIData As New System.Windows.Forms.Label
    Friend WithEvents lblDEventsList As New System.Windows.Forms.Label
    Friend WithEvents cmdResetDER As New System.Windows.Forms.Button
    Friend WithEvents btnPILogControl As New System.Windows.Forms.Button
    Friend WithEvents tmrPIRead As New System.Windows.Forms.Timer
    Friend WithEvents tmrAllPIRead As New System.Windows.Forms.Timer
    Friend WithEvents tmrSincAll As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Lays out the PI screen for the one device shown.
    ''' </summary>
    Friend Sub InitializeTableLayoutCurrent()
        ' Only one row is kept, for the single device shown.
        TableLayoutPanel1.RowCount = 1
    End Sub

    ''' <summary>
    ''' Gives the table of all PI devices, for the PI screen to update.
    ''' </summary>
    Friend Function GetAllPITable() As System.Windows.Forms.TableLayoutPanel
        ' Returns the same TableLayoutPanel1 object that InitializeTableLayoutCurrent resizes, so
        ' changes the caller makes appear in it.
        Return TableLayoutPanel1
    End Function

    ''' <summary>
    ''' The innermost control that has the focus inside ctr.
    ''' </summary>
    Friend Function FindFocussedControl(ByVal ctr As Control) As Control
        ' If ctr is not a ContainerControl, the loop never runs and ctr comes back unchanged.
        Dim container As ContainerControl = TryCast(ctr, ContainerControl)
        ' Steps down one ActiveControl at a time. It stops at the first control that is not a
        ' container, or at a container with no active control. For example, form to user control
        ' to text box returns the text box.
        Do While container IsNot Nothing AndAlso container.ActiveControl IsNot Nothing
            ctr = container.ActiveControl
            container = TryCast(ctr, ContainerControl)
        Loop
        Return ctr
    End Function

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Must come first: the handler, the port list and the timer below all rely on ComPorts
        ' being set up.
        myComPort = New ComPorts()
        ' UserInterfaceData is reached through the type, so one shared event carries status,
        ' monitor text and replies to this form.
        AddHandler ComPorts.UserInterfaceData, AddressOf ComPorts_UserInterfaceData
        ComPorts.FindComPorts()
        If ComPorts.comPortExists Then
            cmbPorts.Items.AddRange(ComPorts.myPortNames)
        Else
            ' With no ports found the list stays empty, but the timer still starts below.
            ToolStripStatusLabel1.Text = ComPorts.noComPortsMessage
        End If
        tmrTxQueue.Start()
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The timer is stopped before the port is closed, so no tick polls or sends on a port that
        ' is closing.
        tmrTxQueue.Stop()
        ' Unhooks the shared event so it no longer calls into this closed form.
        RemoveHandler ComPorts.UserInterfaceData, AddressOf ComPorts_UserInterfaceData
        myComPort.CloseComPort(myComPort.SelectedPort)
    End Sub

    Private Sub cmbPorts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPorts.SelectedIndexChanged
        With myComPort
            ' The old SerialPort is kept in PreviousPort before it is replaced.
            .PreviousPort = .SelectedPort
            ' The new port takes the saved bit rate and handshake but is not opened here. A newly
            ' created SerialPort is closed, so DisplayCurrentSettings shows it as closed.
            .SelectedPort = New SerialPort(cmbPorts.Text, .SavedBitRate) With {.Handshake = myComPort.SavedHandshake}
            .SavedPortName = cmbPorts.Text
            .PortChanged = True
            ' Frees the transmit queue for the new port; the next tick's ProcessTxQueue may send.
            .ReadyToTransmit = True
        End With
        DisplayCurrentSettings()
    End Sub

    Private Sub txtAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddress.TextChanged
        ' Like "##" matches exactly two digits, and AndAlso keeps CInt from running on anything
        ' else. "07" is accepted and gives address "07" and index 7. Inputs such as "7", "65" or
        ' "ab" are ignored, and the previous address stays.
        If txtAddress.Text Like "##" AndAlso CInt(txtAddress.Text) <= 64 Then
            strCurrentAddress = txtAddress.Text
            CurDevInd = CInt(txtAddress.Text)
            CurDevIndexTmp = CurDevInd
        End If
    End Sub

    Private Sub btnRS232_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRS232.CheckedChanged
        RS232 = btnRS232.Checked
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        ' Empty text queues nothing.
        If Len(txtCommand.Text) > 0 Then SendComandToTxQueue(txtCommand.Text)
    End Sub

    Private Sub GeneralSettingsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneralSettingsMenuItem.Click
        ' Each menu item shows the cached instance from its panel's GetInstance, so reopening a
        ' panel shows the same controls with the values they last held.
        ShowPanel(FUC_Panel.GetInstance())
    End Sub

    Private Sub PressureAlarmMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PressureAlarmMenuItem.Click
        ShowPanel(PresAlarmPanel.GetInstance())
    End Sub

    Private Sub AutoEventResponseMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoEventResponseMenuItem.Click
        ShowPanel(AER_Panel.GetInstance())
    End Sub

    Private Sub CalibrationMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalibrationMenuItem.Click
        ShowPanel(CalibrationPanel.GetInstance())
    End Sub

    Private Sub DeviceInformationMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceInformationMenuItem.Click
        ShowPanel(CopyFilePanel.GetInstance())
    End Sub

    Private Sub FFTSignalProcessingMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FFTSignalProcessingMenuItem.Click
        ShowPanel(FFT_DSP_Panel.GetInstance())
    End Sub

    Private Sub GasDataMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GasDataMenuItem.Click
        ShowPanel(GD_Panel.GetInstance())
    End Sub

    Private Sub GasTableMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GasTableMenuItem.Click
        ShowPanel(GasTablePanel.GetInstance())
    End Sub

    Private Sub LCDMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LCDMenuItem.Click
        ShowPanel(LCD_Panel.GetInstance())
    End Sub

    Private Sub NaturalGasMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NaturalGasMenuItem.Click
        ShowPanel(NG_Panel.GetInstance())
    End Sub

    Private Sub OptionalOutputsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionalOutputsMenuItem.Click
        ShowPanel(OptOutPanel.GetInstance())
    End Sub

    Private Sub OtherGasMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OtherGasMenuItem.Click
        ShowPanel(OtherGasPanel.GetInstance())
    End Sub

    Private Sub PulseOutputMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PulseOutputMenuItem.Click
        ShowPanel(PulseOutput.GetInstance())
    End Sub

    Private Sub PWMSignalProcessingMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PWMSignalProcessingMenuItem.Click
        ShowPanel(PWM_DSP_Panel.GetInstance())
    End Sub

    Private Sub SystemEventLogMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemEventLogMenuItem.Click
        ShowPanel(SEL_Panel.GetInstance())
    End Sub

    Private Sub SystemEventMaskMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemEventMaskMenuItem.Click
        ShowPanel(SEM_Panel.GetInstance())
    End Sub

    Private Sub TemperatureAlarmMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemperatureAlarmMenuItem.Click
        ShowPanel(TempAlarmPanel.GetInstance())
    End Sub

    Private Sub Totalizer1MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Totalizer1MenuItem.Click
        ShowPanel(Total1Panel.GetInstance())
    End Sub

    Private Sub UnitsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnitsMenuItem.Click
        ShowPanel(FindDirectoriesPanel.GetInstance())
    End Sub

    Private Sub ShowPanel(ByVal panel As TaskPanelBase)
        ' Controls.Clear detaches the previous panel without disposing it, so its cached instance
        ' can be added again later.
        TaskPanel.Controls.Clear()
        TaskPanel.Controls.Add(panel)
    End Sub

    ''' <summary>
    ''' Sends the next queued command. A frame that got no reply within RxTimeOutSeconds is given
    ''' up, so that the queue moves on. Mono does not raise SerialPort.DataReceived, so there the
    ''' port is polled here.
    ''' </summary>
    Friend Sub tmrTxQueue_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTxQueue.Tick
        ' Type.GetType("Mono.Runtime") is not Nothing only when running on Mono. IsOpen is tested
        ' before BytesToRead because BytesToRead throws InvalidOperationException on a closed
        ' port.
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso myComPort.SelectedPort.IsOpen AndAlso myComPort.SelectedPort.BytesToRead > 0 Then
            myComPort.DataReceived(myComPort.SelectedPort, Nothing)
        End If
        ' Gives up only when a frame is outstanding and the port is still waiting. For example, a
        ' frame sent at 10:00:00.0 and a tick at 10:00:03.5 gives 3.5 s, which exceeds 3 s, so the
        ' wait ends. At exactly 3 s it keeps waiting.
        If LastFrameSent.HasValue AndAlso Not myComPort.ReadyToTransmit AndAlso DateTime.Now - LastFrameSent.Value > TimeSpan.FromSeconds(RxTimeOutSeconds) Then
            LastFrameSent = Nothing
            DisplayStatus(ComPorts.Rx_TimeOutComPortsMessage, Color.Red)
            ' Clearing the wait lets ProcessTxQueue below send the next command in this same tick.
            myComPort.ReadyToTransmit = True
        End If
        myComPort.ProcessTxQueue()
    End Sub

    ''' <summary>
    ''' Handles ComPorts.UserInterfaceData. The event comes from thread-pool threads too, so it is
    ''' passed on to the UI thread first.
    ''' </summary>
    Friend Sub ComPorts_UserInterfaceData(ByVal action As String, ByVal formText As String, ByVal textColor As Color)
        If InvokeRequired Then
            ' Invoke runs this method again on the UI thread with the same arguments and blocks
            ' until it finishes. The Return stops the body from running a second time on the
            ' calling thread.
            Invoke(New UserInterfaceDataEventHandler(AddressOf ComPorts_UserInterfaceData), action, formText, textColor)
            Return
        End If
        Select Case action
            Case "DisplayStatus"
                DisplayStatus(formText, textColor)
            Case "DisplayCurrentSettings"
                DisplayCurrentSettings()
            Case "AppendToMonitorTextBox"
                AppendToMonitor(formText, textColor)
            Case "DisplayTransmitedDataInTr"
                AppendToMonitor(formText & vbCr, textColor)
                ' Starts the reply timeout clock that tmrTxQueue_Tick checks.
                LastFrameSent = DateTime.Now
            Case "AppendToReceiveCommandBufer"
                RxBuffer &= formText
                ' Each vbCr ends one reply. For example, chunks "OK,1" and then "2" & vbCr & "AB"
                ' make the buffer "OK,12" & vbCr & "AB". Here cr is 6, the reply is "OK,12", and
                ' "AB" waits for its own vbCr.
                Dim cr As Integer = InStr(RxBuffer, vbCr)
                Do While cr > 0
                    Dim reply As String = Microsoft.VisualBasic.Left(RxBuffer, cr - 1)
                    RxBuffer = Mid$(RxBuffer, cr + 1)
                    ' An empty reply, from a bare vbCr, is not parsed, but the two lines below
                    ' still run for it.
                    If Len(reply) > 0 Then myComPort.ProcessRxMessage(reply)
                    LastFrameSent = Nothing
                    ' Any complete reply ends the wait for the last frame, so the queue can send
                    ' again.
                    myComPort.ReadyToTransmit = True
                    cr = InStr(RxBuffer, vbCr)
                Loop
            Case "UpdateStatusLabel"
                ' Returns the queue status label to the system's default colour.
                ToolStripStatus_TQ.BackColor = SystemColors.Control
        End Select
    End Sub

    Private Sub DisplayStatus(ByVal text As String, ByVal textColor As Color)
        ToolStripStatusLabel1.Text = text
        ToolStripStatusLabel1.ForeColor = textColor
    End Sub

    Private Sub DisplayCurrentSettings()
        With myComPort.SelectedPort
            ' For example, a closed port COM3 at 9600 shows "COM3 9600 closed".
            lblPortSettings.Text = .PortName & " " & .BaudRate & If(.IsOpen, " open", " closed")
        End With
    End Sub

    Private Sub AppendToMonitor(ByVal text As String, ByVal textColor As Color)
        ' Putting the caret at the end before setting SelectionColor makes the colour apply only
        ' to the text appended next.
        txtMonitor.SelectionStart = txtMonitor.TextLength
        txtMonitor.SelectionColor = textColor
        ' Each vbCr becomes vbLf, so every frame or reply ending in vbCr ends its own line in the
        ' monitor.
        txtMonitor.AppendText(text.Replace(vbCr, vbLf))
    End Sub

End Class
