''' <summary>
''' One test a job of the program: sending, receiving, each reply parser, the two settings panels.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub QueuedCommandGoesOutFramedForTheAddress()
        ' The body runs on the single UI thread because MainForm's default instance is per thread.
        ' Every handler the test drives must see the same form.
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       ' OpenMainForm has set address 05, so this tick writes the frame !05,u
                       ' followed by CR.
                       SendComandToTxQueue("u")
                       Tick()
                       ' The reply to u frees the port again, which lets the next tick send.
                       Receive("!05,U:L/MIN" & vbCr)
                       ' After RS-232 is chosen, the same command goes out without the address
                       ' prefix, as u plus CR.
                       form.btnRS232.PerformClick()
                       SendComandToTxQueue("u")
                       Tick()

                       Assert.Equal({"!05,u" & vbCr, "u" & vbCr}, Frames)
                       ' The monitor box also shows the addressed text that was written.
                       Assert.Contains("!05,u", form.txtMonitor.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ReplyCutAtCarriageReturnReachesTheParserOfTheLastCommand()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       SendComandToTxQueue("u")
                       Tick()
                       ' A command sent to an ordinary address holds the port until its reply
                       ' comes in.
                       Assert.False(form.myComPort.ReadyToTransmit)

                       ' A fragment with no CR is only buffered. Nothing is parsed yet, so the
                       ' units label stays empty.
                       Receive("!05,U:L/")
                       Assert.Equal("", form.ToolStripStatusLabel13.Text)
                       ' The CR completes U:L/MIN. The frame then goes to the parser for u, the
                       ' last command sent, and that parser frees the port.
                       Receive("MIN" & vbCr)

                       Assert.Equal("EU:L/MIN", form.ToolStripStatusLabel13.Text)
                       Assert.True(form.myComPort.ReadyToTransmit)
                   End Sub)
    End Sub

    <Fact>
    Public Sub UnansweredCommandTimesOutAndTheQueueMovesOn()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       ' No reply is given to zz, so the port stays held after it is sent.
                       SendComandToTxQueue("zz")
                       Tick()
                       SendComandToTxQueue("u")
                       ' One second after the last frame is not yet a timeout. This tick sends
                       ' nothing, so u stays queued and only the zz frame has been written.
                       form.LastFrameSent = DateTime.Now.AddSeconds(-1)
                       form.tmrTxQueue_Tick(form.tmrTxQueue, EventArgs.Empty)
                       Assert.Single(Frames)

                       ' Ten seconds is past the timeout. After this tick the timeout message
                       ' shows and u goes out as the second frame, which Pump waits for.
                       form.LastFrameSent = DateTime.Now.AddSeconds(-10)
                       form.tmrTxQueue_Tick(form.tmrTxQueue, EventArgs.Empty)
                       Pump(Function() Frames.Count = 2)

                       Assert.Equal(ComPorts.Rx_TimeOutComPortsMessage, form.ToolStripStatusLabel1.Text)
                       Assert.Equal("!05,u" & vbCr, Frames.Last())
                   End Sub)
    End Sub

    ''' <summary>
    ''' Each reply parser, reached through ProcessRxMessage by the command sent, puts the reply
    ''' where the program keeps or shows it.
    ''' </summary>
    <Theory>
    <InlineData("mr,1", "123456", "MainForm.ToolStripStatusLabel6", "S/N: 123456")>
    <InlineData("mr,23", "3600", "UDUnitTimeBase", "H")>
    <InlineData("mw,101,12.5", "MW,101,12.5", "MainForm.ToolStripStatusLabel12", "FS: 12.5 L/min")>
    <InlineData("di", "DI:10,Flow,4-20,0-5,2,5", "MainForm.ToolStripStatusLabel11", "POD: 5")>
    <InlineData("s", "S:12.5", "SavedSetPoint", "12.5")>
    <InlineData("u", "U:L/MIN", "MainForm.ToolStripStatusLabel13", "EU:L/MIN")>
    <InlineData("t,r", "123.4", "Total1Reading", "123.4")>
    <InlineData("b", "B:80.5", "LCD_BackLight", "60.1")>
    <InlineData("d", "D:0205,L:1,E", "LCD_Diagnostic", "E")>
    <InlineData("n", "N:E", "N2_RollBack", "E")>
    <InlineData("c,r", "12.5", "CalTimerReading", "12.5")>
    <InlineData("c,l", "CL:2", "LowFlowCutOff", "2")>
    <InlineData("cs,s", "CSS:Flow", "DeviceFunction", "Flow")>
    <InlineData("g", "GD:28.01,-232.4,492.9,1", "GD_CritPresPSIA", "492.9")>
    <InlineData("f", "D:1.25", "FD_at_STD", "1.25")>
    <InlineData("df", "DF:M", "DeviceFunction", "M")>
    <InlineData("fp,s", "FPS:70,14.7", "STD_P", "14.7")>
    <InlineData("k,s", "SK,U,3,1.25", "KFUserDefindVal", "1.25")>
    <InlineData("og,m", "OGM:1", "OG_DensityMode", "1")>
    <InlineData("ng,d", "NGD:0.6", "NG_Panel.TextBox1", "0.6")>
    <InlineData("z,v", "ZV,512", "EL_FromEE.NumericUpDown1", "512")>
    <InlineData("dm", "DM:0004", "AER_Panel.chkMask(2)", "True")>
    <InlineData("dl", "DL:0004", "SEM_Panel.chkMask(2)", "True")>
    <InlineData("sl,r,3", "d1 t1 a:b:3", "SEL_Code", "3")>
    <InlineData("de", "DE:0001", "AER_Panel.Ulabels(0)", "X")>
    <InlineData("l,c", "LC:7", "LCD_Contrast", "7")>
    <InlineData("ta,s", "TAS:E,10,50,30,1", "HighTempAlarmLimit", "50")>
    <InlineData("pa,s", "PAS:E,68947.57,689475.7,30,1", "HighPresAlarmLimit", "100")>
    <InlineData("p,t,100", "PT:100", "POActiveTime", "100")>
    <InlineData("r,1,s", "R1H", "DigOptOut1", "H")>
    <InlineData("sc,d", "SCD:100", "PWM_FlowDamping", "100")>
    <InlineData("ft,t", "FTT:7", "FFT_TriggerLevel", "7")>
    <InlineData("a,s", "AS:E,1.5,9,5,1", "HighFlowAlarmLimit", "9")>
    <InlineData("a,r", "AR:H", "FlowAlarmReading", "H")>
    <InlineData("e", "E:3", "MainForm.ToolStripStatusLabel1", "Alert 3: Sensor Temperature too High")>
    <InlineData("ps,3", "PS:3,12.5,60,1", "ComPorts.PSPsetPoint(3)", "12.5")>
    <InlineData("read", "V1.2", "MainForm.ToolStripStatusLabel1", "V1.2")>
    Public Sub ReplyIsParsedWhereTheProgramKeepsIt(ByVal command As String, ByVal reply As String, ByVal place As String, ByVal expected As String)
        ' All cases run the same three steps. Each data row pairs a command and its reply with the
        ' place the parser writes and the text expected there. For example, TAS:E,10,50,30,1 gives
        ' HighTempAlarmLimit 50, and PAS with 689475.7 gives HighPresAlarmLimit 100.
        OnUiThread(Sub()
                       OpenMainForm()
                       ' Reading first matters for panel places: Read calls GetInstance, so the
                       ' panel exists and panelInstance is set before the reply arrives.
                       Read(place)
                       ' Exchange queues the command, sends it on one tick and hands back the
                       ' reply under the current address. The reply is therefore parsed as the
                       ' answer to that command.
                       Exchange(command, reply)
                       Assert.Equal(expected, Read(place))
                   End Sub)
    End Sub

    ''' <summary>
    ''' Each panel that the Settings menu opens queues its reads, and the reply to the first fills
    ''' its control.
    ''' </summary>
    <Theory>
    <InlineData("AutoEventResponseMenuItem", "dm d de", "DM:0008", "AER_Panel.chkMask(3)", "True")>
    <InlineData("CalibrationMenuItem", "c,f c,p c,l c,t f cs,o", "CF:10", "CalibrationPanel.txtFSrange", "10")>
    <InlineData("DeviceInformationMenuItem", "di mr,1 mr,2 mr,104 mr,108", "DI:10,Flow,4-20,0-5,2,5", "CopyFilePanel.lblMeterFullScale", "10")>
    <InlineData("FFTSignalProcessingMenuItem", "ft,s ft,a ft,t ft,n ft,m ft,d", "FTS:3,0.6", "FFT_DSP_Panel.ComboBox1", "3")>
    <InlineData("GasDataMenuItem", "g", "GD:28.01,-232.4,492.9,1", "GD_Panel.TextBox1", "28.01")>
    <InlineData("GasTableMenuItem", "mr,104 mr,105 mr,108 mr,109 mr,110", "1.25", "GasTablePanel.lbGasStdDensity", "1.25")>
    <InlineData("LCDMenuItem", "l,m l,t l,c l,b l,s mr,28", "LM:S", "LCD_Panel.ComboBox1", "S")>
    <InlineData("NaturalGasMenuItem", "ng,m ng,d ng,g ng,f ng,r", "NGM:1", "NG_Panel.RadioButton2", "True")>
    <InlineData("OptionalOutputsMenuItem", "r,1,s r,2,s", "R1H", "OptOutPanel.cmbOptOut1", "High Flow Alarm")>
    <InlineData("OtherGasMenuItem", "og,m og,g og,r og,c og,z og,w", "OGM:0", "OtherGasPanel.RadioButton1", "True")>
    <InlineData("PulseOutputMenuItem", "p,s p,q", "PS:E,10,0.5,100", "PulseOutput.txtStartFlow", "10")>
    <InlineData("PWMSignalProcessingMenuItem", "sc,m sc,f sc,d sc,l", "SCM:A", "PWM_DSP_Panel.ComboBox1", "A")>
    <InlineData("SystemEventLogMenuItem", "sl,s sl,l sl,r,0", "SLS:5,1", "SEL_Panel.NumericUpDown1", "4")>
    <InlineData("SystemEventMaskMenuItem", "dl sl,m", "DL:0004", "SEM_Panel.chkMask(2)", "True")>
    <InlineData("TemperatureAlarmMenuItem", "ta,s", "TAS:D,5,40,20,0", "TempAlarmPanel.txtAlarmHTL", "40")>
    <InlineData("Totalizer1MenuItem", "u t,s t,r", "U:GAL/MIN", "Total1Panel.lblLFU", "GAL")>
    <InlineData("UnitsMenuItem", "mr,23 mr,22 mr,24 mr,49 n k,s", "3600", "FindDirectoriesPanel.cmbTimeBase", "Hour")>
    Public Sub SettingsMenuOpensThePanelThatReadsTheDevice(ByVal menuItem As String, ByVal reads As String, ByVal reply As String, ByVal place As String, ByVal expected As String)
        ' Each row gives a menu item name, the reads its panel queues, a reply to the first read,
        ' and where that reply lands. For example, CalibrationMenuItem queues c,f first, and CF:10
        ' puts 10 in txtFSrange.
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       ' Items are found by name in the drop-down list of the Settings menu.
                       form.SettingsMenu.DropDownItems(menuItem).PerformClick()
                       ' Opening a panel only queues its reads, in the listed order, and nothing
                       ' is written before a tick.
                       Assert.Equal(reads.Split(" "c), Queued())
                       ' The panel is the first control of TaskPanel, and none of these panels
                       ' shows its execute button.
                       Assert.False(DirectCast(form.TaskPanel.Controls(0), TaskPanelBase).ExececuteMethodButton.Visible)

                       ' One tick sends only the first queued read, so the reply given here is
                       ' parsed as the answer to that read.
                       Tick()
                       Receive("!05," & reply & vbCr)
                       Assert.Equal(expected, Read(place))
                   End Sub)
    End Sub

    <Fact>
    Public Sub GeneralSettingsPanelReadsTheDeviceAndSendsOnlyWhatChanged()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       ' The general settings panel queues six reads. The tick-and-reply loop
                       ' below answers them one by one, in queued order.
                       form.GeneralSettingsMenuItem.PerformClick()
                       Assert.Equal({"d", "b", "mr,46", "mr,48", "mr,5", "c,r"}, Queued())

                       ' Each reply must follow its own tick because replies are parsed by the
                       ' command last sent. Here 4 answers mr,46, 1 answers mr,48, 2 answers mr,5,
                       ' and 12.5 answers c,r.
                       For Each reply As String In {"D:0205,L:1,E", "B:80.5", "4", "1", "2", "12.5"}
                           Tick()
                           Receive("!05," & reply & vbCr)
                       Next
                       Dim panel As FUC_Panel = FUC_Panel.panelInstance
                       Assert.True(panel.CheckBox1.Checked)
                       Assert.Equal(60D, panel.NumericUpDown1.Value)
                       Assert.True(panel.rbDPP2.Checked)
                       Assert.True(panel.RadioButton2.Checked)
                       Assert.True(panel.rbTDP2.Checked)
                       Assert.Equal("12.5", panel.lblMaintTimer.Text)
                       ' Once all six reads are answered, the progress bar is hidden.
                       Assert.False(form.ProgressBar1.Visible)

                       ' The reply x to each mr read does not parse, so the three radio choices
                       ' keep their values.
                       For Each read As String In {"mr,46", "mr,48", "mr,5"}
                           Exchange(read, "x")
                       Next
                       Assert.True(panel.rbDPP2.Checked)
                       Assert.True(panel.RadioButton2.Checked)
                       Assert.True(panel.rbTDP2.Checked)

                       ' Only the rbTDP choice changes, so Execute queues just mw,5,4 and writes
                       ' back none of the unchanged settings.
                       panel.rbTDP4.Checked = True
                       panel.ExececuteMethodButton.PerformClick()
                       Assert.Equal({"mw,5,4"}, Queued())
                   End Sub)
    End Sub

    <Fact>
    Public Sub PressureAlarmPanelShowsTheAlarmAndSendsChangedLimitsInPascals()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       form.PressureAlarmMenuItem.PerformClick()
                       Assert.Equal({"pa,s"}, Queued())
                       Tick()
                       ' Limits arrive in Pascals and are shown in PSI, a factor of 6894.757. So
                       ' 689475.7 shows as 100 and 68947.57 as 10.
                       Receive("!05,PAS:E,68947.57,689475.7,30,1" & vbCr)

                       Dim panel As PresAlarmPanel = PresAlarmPanel.panelInstance
                       Assert.True(panel.RadioButton1.Checked)
                       Assert.Equal("100", panel.txtAlarmHPL.Text)
                       Assert.Equal("10", panel.txtAlarmLPL.Text)
                       Assert.Equal(30D, panel.NumericUpDown1.Value)
                       Assert.True(panel.CheckBox3.Checked)

                       ' New limits go back in Pascals: 200 × 6894.757 = 1378951.4, and 0 stays 0.
                       ' Each limit is its own command, high before low.
                       panel.txtAlarmHPL.Text = "200"
                       panel.txtAlarmLPL.Text = "0"
                       panel.ExececuteMethodButton.PerformClick()
                       Assert.Equal({"pa,h,1378951.4", "pa,l,0"}, Queued())
                   End Sub)
    End Sub

End Class
