''' <summary>
''' The rules, branches and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub CommandIsSplitIntoCommandAndArguments()
        ' t,,D is split at each comma. This gives command t and two arguments, the first one
        ' empty.
        OnUiThread(Sub()
                       Dim port As ComPorts = OpenMainForm().myComPort
                       Assert.True(port.GetTxCommandInfo("t,,D"))
                       Assert.Equal("t", ComPorts.myCommandInfo.Command)
                       Assert.Equal(2, ComPorts.myCommandInfo.NumOfArg)
                       Assert.Equal({"", "D"}, ComPorts.myCommandInfo.Arguments.Take(2))

                       ' A trailing comma adds no argument, so u, counts zero.
                       Assert.True(port.GetTxCommandInfo("u,"))
                       Assert.Equal(0, ComPorts.myCommandInfo.NumOfArg)

                       Assert.True(port.GetTxCommandInfo("read"))
                       Assert.Equal("read", ComPorts.myCommandInfo.Command)

                       ' An empty command is refused and leaves the last parsed command in
                       ' myCommandInfo.
                       Assert.False(port.GetTxCommandInfo(""))
                       Assert.Equal("read", ComPorts.myCommandInfo.Command)
                   End Sub)
    End Sub

    ''' <summary>
    ''' The queue takes 20 commands. SendComandToTxQueue returns False for the 21st and does not add
    ''' it.
    ''' </summary>
    <Fact>
    Public Sub QueueHoldsTwentyCommands()
        OnUiThread(Sub()
                       OpenMainForm()
                       For i As Integer = 1 To 20
                           Assert.True(SendComandToTxQueue("mr," & i))
                       Next
                       Assert.False(SendComandToTxQueue("u"))
                       Assert.Equal(20, Queued().Length)
                       Assert.DoesNotContain("u", Queued())
                   End Sub)
    End Sub

    <Fact>
    Public Sub BroadcastToAddress00KeepsTheQueueGoingAndAnyOtherAddressWaitsForTheReply()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       ' With the broadcast address 00, the port stays ready after the tick and
                       ' c,c is still in the queue.
                       form.txtAddress.Text = "00"
                       SendComandToTxQueue("c,c")
                       Tick()
                       Assert.True(form.myComPort.ReadyToTransmit)
                       Assert.Equal({"c,c"}, Queued())

                       ' Typing 07 moves CurDevInd to 7 at once. The next tick sends !07,c,c,
                       ' empties the queue and holds the port for the reply.
                       form.txtAddress.Text = "07"
                       Assert.Equal(7, form.CurDevInd)
                       Tick()
                       Assert.Equal("!07,c,c" & vbCr, Frames.Last())
                       Assert.False(form.myComPort.ReadyToTransmit)
                       Assert.Empty(Queued())
                   End Sub)
    End Sub

    <Fact>
    Public Sub AddressedReplyWithoutMarkOrCommaIsDropped()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       ' Records g as the command sent so that the GD replies below reach its
                       ' parser.
                       form.myComPort.GetTxCommandInfo("g")
                       Assert.True(form.myComPort.ProcessRxMessage("!05,GD:28.01,-232.4,492.9,1"))
                       ' A frame without the leading ! is refused, and so is one without the comma
                       ' after the address.
                       Assert.False(form.myComPort.ProcessRxMessage("05,GD:28.01,-232.4,492.9,1"))
                       Assert.False(form.myComPort.ProcessRxMessage("!05GD:28.01,-232.4,492.9,1"))
                   End Sub)
    End Sub

    ''' <summary>
    ''' A reply with a wrong header or a missing field changes nothing, parser by parser.
    ''' </summary>
    <Theory>
    <InlineData("u", "X:L/MIN", "VolFlowUnits")>
    <InlineData("di", "DI:10", "DeviceFunction")>
    <InlineData("pa,s", "PA:E,68947.57,689475.7,30,1", "PresAlarmMode")>
    <InlineData("pa,s", "PAS:E,68947.57,689475.7", "PresAlarmDelay")>
    <InlineData("ta,h,50", "TAX:50", "HighTempAlarmLimit")>
    <InlineData("mw,101,12.5", "MW,102,12.5", "FullScaleFlow")>
    <InlineData("z,v", "ZX,512", "ZeroValue")>
    <InlineData("a,s", "AS:E,1.5,9,5", "FlowAlarmMode")>
    <InlineData("a,h", "AL:9", "HighFlowAlarmLimit")>
    <InlineData("a,r", "AR:", "FlowAlarmReading")>
    <InlineData("e", "E:9", "MainForm.ToolStripStatusLabel1")>
    <InlineData("e", "X:3", "MainForm.ToolStripStatusLabel1")>
    <InlineData("ps,3", "PS:17,12.5,60,1", "ComPorts.PSPsetPoint(16)")>
    <InlineData("ps,3", "PS:3,12.5,60", "ComPorts.PSPsetPoint(3)")>
    Public Sub MalformedReplyChangesNothing(ByVal command As String, ByVal reply As String, ByVal place As String)
        ' Each case compares the value at the place before and after the exchange, so it holds
        ' whatever the place starts with. The rows cover a wrong header such as X:L/MIN, an
        ' out-of-range code such as E:9, and replies short of fields, such as PAS with three
        ' values instead of five.
        OnUiThread(Sub()
                       OpenMainForm()
                       Dim before As String = Read(place)
                       Exchange(command, reply)
                       Assert.Equal(before, Read(place))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AlertAndOpenReplyReturnWhetherTheyWereRead()
        OnUiThread(Sub()
                       Dim port As ComPorts = OpenMainForm().myComPort
                       port.GetTxCommandInfo("e")
                       ' E:8 is reported as read, while a non-numeric code is not. Two of the four
                       ' GD fields also return False.
                       Assert.True(port.ProcessRxMessage("!05,E:8"))
                       Assert.False(port.ProcessRxMessage("!05,E:x"))
                       port.GetTxCommandInfo("g")
                       Assert.False(port.ProcessRxMessage("!05,GD:28.01,-232.4"))
                   End Sub)
    End Sub

    ''' <summary>
    ''' Each parser reports a complete reply as read, layout by layout.
    ''' </summary>
    <Theory>
    <InlineData("de", "DE:2A", "DE")>
    <InlineData("dm", "DM:0004", "DM")>
    <InlineData("dl", "DL:0004", "DL")>
    <InlineData("sl,s", "SLS:5,1", "SL")>
    <InlineData("sl,m", "SLM:0004", "SL")>
    <InlineData("l,c", "LC:7", "L")>
    <InlineData("l,s", "LS:5", "L")>
    <InlineData("ta,s", "TAS:E,10,50,30,1", "TA")>
    <InlineData("pa,s", "PAS:E,68947.57,689475.7,30,1", "PA")>
    <InlineData("t,s", "TS:E,75.0,100,E", "T")>
    <InlineData("t,w,E", "TW:E", "T")>
    <InlineData("ft,s,3", "FTS:3", "FT")>
    <InlineData("p,s", "PS:E,10,0.5,100", "P")>
    Public Sub CompleteReplyIsReportedAsRead(ByVal command As String, ByVal reply As String, ByVal parser As String)
        ' GetTxCommandInfo records the command as a send would. The private parser
        ' Process_<name>_Message is then called by reflection on the reply text without its
        ' address, and it must return True.
        OnUiThread(Sub()
                       Dim port As ComPorts = OpenMainForm().myComPort
                       port.GetTxCommandInfo(command)
                       Dim parse As Reflection.MethodInfo = GetType(ComPorts).GetMethod("Process_" & parser & "_Message", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                       Assert.True(CBool(parse.Invoke(port, {reply})))
                   End Sub)
    End Sub

    <Fact>
    Public Sub QueueKeepsItsOrderWhileTheWriteCallbackTakesTheHead()
        OnUiThread(Sub()
                       ' One thread adds commands while another takes the head and calls
                       ' RecupTxQueue. All 20000 must come out once each and in order, within five
                       ' seconds.
                       Dim port As ComPorts = OpenMainForm().myComPort
                       Dim clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
                       Dim taken As New List(Of String)
                       Dim taker As New Threading.Thread(Sub()
                                                             ' Reads the tail with Volatile.Read so this thread
                                                             ' sees the sender's additions. It takes the head
                                                             ' before RecupTxQueue shifts the queue.
                                                             Do While taken.Count < 20000 AndAlso clock.ElapsedMilliseconds < 5000
                                                                 If Threading.Volatile.Read(ComPorts.TxQueueTailIndex) > 0 Then
                                                                     taken.Add(ComPorts.TxQueue(0))
                                                                     port.RecupTxQueue()
                                                                 End If
                                                             Loop
                                                         End Sub)
                       taker.Start()
                       Dim sent As Integer = 0
                       Do While sent < 20000 AndAlso clock.ElapsedMilliseconds < 5000
                           ' Adds only while fewer than 20 are queued. It counts a command only
                           ' when SendComandToTxQueue accepts it, so no number is skipped.
                           If Threading.Volatile.Read(ComPorts.TxQueueTailIndex) < 20 AndAlso SendComandToTxQueue(CStr(sent + 1)) Then sent += 1
                       Loop
                       taker.Join()
                       Assert.Equal(Enumerable.Range(1, 20000).Select(Function(i) CStr(i)), taken)
                   End Sub)
    End Sub

    <Fact>
    Public Sub PressureLimitsThatBreakARuleAreRefusedWithTheMessage()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       form.PressureAlarmMenuItem.PerformClick()
                       ' Drops the pa,s read queued on opening, so Queued shows only what Execute
                       ' adds.
                       ComPorts.TxQueueTailIndex = 0
                       Dim panel As PresAlarmPanel = PresAlarmPanel.panelInstance

                       ' A high limit of 5 under a low limit of 10 breaks one rule, and a high
                       ' limit of 1200 above 1000 PSI breaks another. Each case is checked against
                       ' its own message text.
                       For Each limits As String() In {({"5", "10", "has to be more than"}), ({"1200", "10", "more than 1000 PSI"})}
                           panel.txtAlarmHPL.Text = limits(0)
                           panel.txtAlarmLPL.Text = limits(1)
                           Dim shown As String = Nothing
                           ' The message box blocks PerformClick. A timer on this same UI thread
                           ' finds the open form that is not MainForm, joins its string fields as
                           ' the text shown, and closes it.
                           Dim closer As New Timer With {.Interval = 50}
                           AddHandler closer.Tick, Sub()
                                                       Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form)
                                                       If box Is Nothing Then Return
                                                       shown = String.Join(" ", box.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box))))
                                                       closer.Stop()
                                                       box.Close()
                                                   End Sub
                           closer.Start()
                           panel.ExececuteMethodButton.PerformClick()
                           closer.Dispose()

                           Assert.Contains(limits(2), shown)
                           ' A refused limit queues no command.
                           Assert.Empty(Queued())
                       Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub FlowAtStandardConditionsLeavesTheHighFrequencyCutoff()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       form.CalibrationMenuItem.PerformClick()
                       ' Clears the reads that opening the panel queued, so each Exchange below
                       ' sends its own command.
                       ComPorts.TxQueueTailIndex = 0
                       Exchange("cs,o", "CSO:10,900")
                       Exchange("f", "D:1.25")
                       ' The D:1.25 reply to f fills txtFDatSTD and leaves the 900 that cs,o put
                       ' in txtHFcutOff.
                       Assert.Equal("900", Read("CalibrationPanel.txtHFcutOff"))
                       Assert.Equal("1.25", Read("CalibrationPanel.txtFDatSTD"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ResetValuesReadsThePanelAgainWithTheRecordChosen()
        OnUiThread(Sub()
                       Dim form As MainForm = OpenMainForm()
                       form.SystemEventLogMenuItem.PerformClick()
                       Tick()
                       ' SLS:5,1 sets the record up-down to 4, as the job test expects.
                       Receive("!05,SLS:5,1" & vbCr)

                       SEL_Panel.panelInstance.ResetValuesButton.PerformClick()
                       ' The first two reads are still queued from opening the panel. Reset then
                       ' queues the panel's three reads again, with sl,r,4 for the record chosen.
                       Assert.Equal({"sl,l", "sl,r,0", "sl,s", "sl,l", "sl,r,4"}, Queued())
                   End Sub)
    End Sub

End Class
