' Parses the text replies a device sends back for calibration and gas-data commands and copies the
' values into the current device's record in allGiDevices, then mirrors them to the main form's
' status bar, to calibration, gas-data and function panels, and to the config editor. Every parser
' follows the same shape. It splits the reply at the first ':' into a prefix and a data part, and
' requires the prefix to match the expected reply code exactly. It then cuts the data part at
' commas, counts each field it accepts, and returns True only when that count equals the number
' expected. The caller must set myCommandInfo first, because Arguments(0) chooses the sub-command
' and NumOfArg decides whether the UI is refreshed. MainForm.CurDevInd also selects which device
' record receives the values.
Partial Public Class ComPorts

#Region "Public Members"
#End Region

    ''' <summary>
    ''' Handles replies to the CS and C sub-commands chosen by myCommandInfo.Arguments(0): "o", "s",
    ''' "f", "p", "l" and "t". Each case sets i to the number of fields it expects and increments
    ''' ArgCount for each field it accepts. On any malformed reply it writes a console message and
    ''' returns False at once. Device fields that were assigned before the failure stay assigned.
    ''' </summary>
    Friend Function Process_CS_Message(ByVal Reply As String) As Boolean
        Dim ArgCount As Integer
        Dim MsgPart As String
        Dim DelimPos As Integer
        Dim result As Boolean = False
        Dim WordDelimeter As String
        ' Set once at the start, so the rest of the method calls CalibrationPanel.GetInstance()
        ' only when a panel instance already existed on entry.
        Dim empty_panel As Boolean
        Dim i As Integer

        WordDelimeter = ":"
        empty_panel = False
        If CalibrationPanel.panelInstance Is Nothing Then
            empty_panel = True
        End If

        ' If Arguments(0) matches no case, i and ArgCount both stay at zero and the final
        ' comparison returns True without reading Reply.
        Select Case myCommandInfo.Arguments(0)
            Case "o"    ' CS,O - Get low and high frequency cut-off
                Dim str As String
                ' Two fields are expected here, the low and the high cut-off, separated by a
                ' comma.
                i = 2
                ' InStr is 1-based and returns 0 when ':' is absent. For "CSO:10,500" it returns
                ' 4, so Left(Reply, 3) gives "CSO" and Mid(Reply, 5) gives "10,500".
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "CSO" Then
                        str = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        ' The data part is split at the first comma. For "10,500" the comma is at
                        ' position 3, giving "10" as the low cut-off.
                        WordDelimeter = ","
                        DelimPos = InStr(str, WordDelimeter)
                        If DelimPos > 0 Then
                            MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                            ' Stored before the high field is checked. A reply such as "CSO:10,"
                            ' therefore still updates LowFreqCutOff even though the method returns
                            ' False. An empty first field ("CSO:,500") is accepted and stores an
                            ' empty string.
                            allGiDevices(MainForm.CurDevInd).LowFreqCutOff = MsgPart
                            ' The UI is refreshed only when NumOfArg is exactly 1. The device
                            ' record is updated whatever the count. The low cut-off goes only to
                            ' the config editor, not to the calibration panel.
                            If myCommandInfo.NumOfArg = 1 Then
                                'UPDATE CONFIG EDITOR
                                If EditConfig.ReadyToReadEE Then
                                    EditConfig.txtBoxes(9).Text = MsgPart ' LF
                                End If
                            End If
                            ' Everything after the first comma becomes the high cut-off, including
                            ' any further commas: "CSO:10,500,7" stores "500,7".
                            MsgPart = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                            ArgCount = ArgCount + 1
                            If Microsoft.VisualBasic.Len(MsgPart) > 0 Then
                                allGiDevices(MainForm.CurDevInd).HighFreqCutOff = MsgPart
                                If myCommandInfo.NumOfArg = 1 Then
                                    If Not empty_panel Then
                                        CalibrationPanel.GetInstance().txtHFcutOff.Text = MsgPart
                                    End If
                                    'UPDATE CONFIG EDITOR
                                    If EditConfig.ReadyToReadEE Then
                                        EditConfig.txtBoxes(10).Text = MsgPart ' HF
                                    End If
                                End If
                                ArgCount = ArgCount + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return result
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: CS,O")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            Case "s"    ' CS, S - Get device function
                Dim str As String
                ' A single field: the whole text after ':' is taken as one value, commas included.
                i = 1
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "CSS" Then
                        str = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        If Microsoft.VisualBasic.Len(str) > 0 Then
                            ' The same DeviceFunction field is also written by Process_DF_Message,
                            ' so whichever reply arrives last wins. This case pushes nothing to
                            ' the UI.
                            allGiDevices(MainForm.CurDevInd).DeviceFunction = str
                            If myCommandInfo.NumOfArg = 1 Then
                            End If
                            ArgCount = ArgCount + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: CS,S")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            Case "f"    ' C, F - Get full scale flow
                Dim str As String
                ' Reply prefix is "CF", with no "S", and the whole remainder is one value.
                i = 1
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "CF" Then
                        str = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        If Microsoft.VisualBasic.Len(str) > 0 Then
                            allGiDevices(MainForm.CurDevInd).FullScaleFlow = str
                            ' The status bar label changes only when CurDevIndexTmp equals
                            ' CurDevInd. Otherwise the value reaches only the device record and,
                            ' when allowed, the panel.
                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                ' For the data part "20" the label reads "FS: 20 L/min".
                                MainForm.ToolStripStatusLabel12.Text = "FS: " & str & " L/min"
                            End If
                            If myCommandInfo.NumOfArg = 1 Then
                                If Not empty_panel Then
                                    CalibrationPanel.GetInstance().txtFSrange.Text = str
                                End If
                            End If
                            ArgCount = ArgCount + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: C,F")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            Case "p"    ' C, P - Get power-on delay
                Dim str As String
                i = 1
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "CP" Then
                        str = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        If Microsoft.VisualBasic.Len(str) > 0 Then
                            ' The raw text is stored first. The numeric conversion further down
                            ' applies only to the panel control.
                            allGiDevices(MainForm.CurDevInd).PowerOnDelay = str
                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                ' For the reply "CP:5" the label reads "POD: 5".
                                MainForm.ToolStripStatusLabel11.Text = "POD: " & str
                            End If
                            If myCommandInfo.NumOfArg = 1 Then
                                If Not empty_panel Then
                                    ' CInt raises an exception on text that is not numeric and
                                    ' rounds fractional text to the nearest integer with ties
                                    ' going to even ("2.5" becomes 2). The NumericUpDown also
                                    ' rejects values outside its Minimum and Maximum. Either
                                    ' failure happens after PowerOnDelay has already been stored.
                                    CalibrationPanel.GetInstance().numPUDelay.Value = New Decimal(CInt(str))
                                End If
                                'UPDATE CONFIG EDITOR
                                If EditConfig.ReadyToReadEE Then
                                End If
                            End If
                            ArgCount = ArgCount + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: C,P")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            Case "l"    ' C, L - Get low flow cutoff
                Dim str As String
                i = 1
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "CL" Then
                        str = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        If Microsoft.VisualBasic.Len(str) > 0 Then
                            ' The value is kept as text, and the status label appends "%FS":
                            ' "CL:3" shows "LF CutOff: 3%FS".
                            allGiDevices(MainForm.CurDevInd).LowFlowCutOff = str
                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & str & "%FS"
                            End If
                            If myCommandInfo.NumOfArg = 1 Then
                                If Not empty_panel Then
                                    CalibrationPanel.GetInstance().txtLowFlowCO.Text = str
                                End If
                            End If
                            ArgCount = ArgCount + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: C,L")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            ' Unlike the other cases, this one stores nothing in the device record. It only drives
            ' the calibration timer label.
            Case "t"    ' C, T - CalTimer
                Dim str As String
                i = 1
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "CT" Then
                        str = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        If Microsoft.VisualBasic.Len(str) > 0 Then
                            ' With NumOfArg = 1 the reply text is shown as the timer value, and
                            ' only if the panel exists. With any other count the data must be
                            ' exactly "Z", which resets the label to "0.0"; any other data fails
                            ' the parse.
                            If myCommandInfo.NumOfArg = 1 Then
                                If Not empty_panel Then
                                    CalibrationPanel.GetInstance().lblCalTimer.Text = str
                                End If
                            ElseIf str = "Z" Then
                                ' This branch calls GetInstance() without consulting empty_panel.
                                CalibrationPanel.GetInstance().lblCalTimer.Text = "0.0"
                            Else
                                Console.WriteLine("Argument is not 'Z'")
                                Return result
                            End If
                            ArgCount = ArgCount + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: C,T")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
        End Select

        ' Every case either returns early or increments ArgCount to exactly i, so reaching this
        ' line from a matched case yields True.
        If ArgCount = i Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Parses a "GD:" reply carrying four comma-separated gas-data fields. The first three are
    ''' stored on the current device, and all four are shown on the GD panel. Fields are consumed
    ''' left to right, and str is cut down after each one.
    ''' </summary>
    Friend Function Process_GD_Message(ByVal Reply As String) As Boolean
        Dim ArgCount As Integer
        Dim DelimPos As Integer
        Dim MsgPart As String
        Dim WordDelimeter As String
        Dim empty_panel As Boolean
        Dim result As Boolean = False
        ' A fixed count of four, compared with ArgCount at the end. Any early return skips that
        ' comparison and yields False.
        Dim TotalNumArg As Integer = 4

        empty_panel = False
        WordDelimeter = ":"
        ' Checks GD_Panel, not CalibrationPanel, because the text boxes below belong to the
        ' gas-data panel.
        If GD_Panel.panelInstance Is Nothing Then
            empty_panel = True
        End If

        DelimPos = InStr(Reply, WordDelimeter)
        If DelimPos > 0 Then
            MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
            If MsgPart = "GD" Then
                Dim str As String = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                WordDelimeter = ","
                DelimPos = InStr(str, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                    allGiDevices(MainForm.CurDevInd).GD_MolWaight = MsgPart
                    ' Here the UI is refreshed when NumOfArg is 0, unlike Process_CS_Message,
                    ' which uses 1.
                    If myCommandInfo.NumOfArg = 0 Then
                        If Not empty_panel Then
                            GD_Panel.GetInstance().TextBox1.Text = MsgPart
                        End If
                    End If

                    ' Drops the consumed field and its comma. For "28,1,2,3" str becomes "1,2,3".
                    str = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                    ArgCount = ArgCount + 1
                    DelimPos = InStr(str, WordDelimeter)
                    If DelimPos > 0 Then
                        MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                        allGiDevices(MainForm.CurDevInd).GD_CritTempF = MsgPart
                        If myCommandInfo.NumOfArg = 0 Then
                            If Not empty_panel Then
                                GD_Panel.GetInstance().TextBox2.Text = MsgPart
                            End If
                        End If
                        ArgCount = ArgCount + 1

                        str = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                        DelimPos = InStr(str, WordDelimeter)
                        If DelimPos > 0 Then
                            MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                            ' Each of the first three fields must be followed by a comma. Missing
                            ' the third comma fails with "Data Field #3" after the first two
                            ' fields are already stored.
                            allGiDevices(MainForm.CurDevInd).GD_CritPresPSIA = MsgPart
                            If myCommandInfo.NumOfArg = 0 Then
                                If Not empty_panel Then
                                    GD_Panel.GetInstance().TextBox3.Text = MsgPart
                                End If
                            End If
                            ArgCount = ArgCount + 1

                            ' The fourth field is all text after the third comma. For
                            ' "GD:28,1,2,3,4" the fields are "28", "1", "2" and "3,4". This value
                            ' is shown in TextBox4 but is not written to the device record.
                            MsgPart = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                            If Microsoft.VisualBasic.Len(MsgPart) > 0 Then
                                If myCommandInfo.NumOfArg = 0 Then
                                    If Not empty_panel Then
                                        GD_Panel.GetInstance().TextBox4.Text = MsgPart
                                    End If
                                End If
                                ArgCount = ArgCount + 1
                            Else
                                Console.WriteLine("Data Field #4 is missing")
                                Return result
                            End If
                        Else
                            Console.WriteLine("Data Field #3 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Data Field #2 is missing")
                        Return result
                    End If
                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return result
                End If
            Else
                Console.WriteLine("Command is not: GD")
                Return result
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return result
        End If

        If ArgCount = TotalNumArg Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Parses a reply whose prefix is exactly "D" into FD_at_STD on the current device. Commas are
    ''' not split, so the whole remainder is one value. One field is expected.
    ''' </summary>
    Friend Function Process_FD_Message(ByVal Reply As String) As Boolean    ' F - Get flow at STD
        Dim ArgCount As Integer
        Dim DelimPos As Integer
        Dim MsgPart As String
        Dim WordDelimeter As String
        Dim empty_panel As Boolean
        Dim result As Boolean = False
        Dim TotalNumArg As Integer = 1

        empty_panel = False
        WordDelimeter = ":"
        ' Uses the calibration panel, so the txtFDatSTD update below happens only when that panel
        ' already existed.
        If CalibrationPanel.panelInstance Is Nothing Then
            empty_panel = True
        End If

        DelimPos = InStr(Reply, WordDelimeter)
        If DelimPos > 0 Then
            MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
            If MsgPart = "D" Then
                Dim str As String = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                If Microsoft.VisualBasic.Len(str) > 0 Then
                    allGiDevices(MainForm.CurDevInd).FD_at_STD = str
                    ' UI refresh is gated on NumOfArg = 0, as in Process_GD_Message.
                    If myCommandInfo.NumOfArg = 0 Then
                        If Not empty_panel Then
                            CalibrationPanel.GetInstance().txtFDatSTD.Text = str
                        End If
                        'UPDATE CONFIG EDITOR
                        If EditConfig.ReadyToReadEE Then
                            ' Copies from the device record, which was just assigned, so it
                            ' matches str.
                            EditConfig.txtBoxes(6).Text = allGiDevices(MainForm.CurDevInd).FD_at_STD
                        End If
                    End If
                    ArgCount = ArgCount + 1
                Else
                    Console.WriteLine("Data Field #3 is missing")
                    Return result
                End If
            Else
                Console.WriteLine("Command is not: F")
                Return result
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return result
        End If

        If ArgCount = TotalNumArg Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Parses a "DF:" reply into DeviceFunction, shows it on the status bar, and selects one of two
    ''' radio buttons on the function panel. One field is expected.
    ''' </summary>
    Friend Function Process_DF_Message(ByVal Reply As String) As Boolean
        Dim ArgCount As Integer
        Dim DelimPos As Integer
        Dim MsgPart As String
        Dim WordDelimeter As String
        Dim empty_panel As Boolean
        Dim result As Boolean = False
        Dim TotalNumArg As Integer = 1

        empty_panel = False
        WordDelimeter = ":"
        If FUC_Panel.panelInstance Is Nothing Then
            empty_panel = True
        End If

        DelimPos = InStr(Reply, WordDelimeter)
        If DelimPos > 0 Then
            MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
            If MsgPart = "DF" Then
                Dim str As String = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                If Microsoft.VisualBasic.Len(str) > 0 Then
                    allGiDevices(MainForm.CurDevInd).DeviceFunction = str
                    ' The same status-bar gate as in Process_CS_Message: the label updates only
                    ' when CurDevIndexTmp equals CurDevInd.
                    If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                        MainForm.ToolStripStatusLabel10.Text = "Function: " & str
                    End If
                    If myCommandInfo.NumOfArg = 0 Then
                        If Not empty_panel Then
                            ' Only the exact text "M" checks RadioButton1. Every other non-empty
                            ' value, including "m", checks RadioButton2.
                            If str = "M" Then
                                FUC_Panel.GetInstance().RadioButton1.Checked = True
                            Else
                                FUC_Panel.GetInstance().RadioButton2.Checked = True
                            End If
                        End If
                        'UPDATE CONFIG EDITOR
                        If EditConfig.ReadyToReadEE Then
                        End If
                    End If
                    ArgCount = ArgCount + 1
                Else
                    Console.WriteLine("Data Field #3 is missing")
                    Return result
                End If
            Else
                Console.WriteLine("Command is not: F")
                Return result
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return result
        End If

        If ArgCount = TotalNumArg Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Parses the two-field temperature/pressure replies to FP sub-commands "s", "n" and "c"
    ''' (prefixes "FPS", "FPN", "FPC"). The first comma separates the _T field from the _P field,
    ''' and the pair is stored in the matching STD_, Normal_ or Actual_ members of the current
    ''' device.
    ''' </summary>
    Friend Function Process_FP_Message(ByVal Reply As String) As Boolean
        Dim ArgCount As Integer
        Dim DelimPos As Integer
        Dim MsgPart As String
        Dim WordDelimeter As String
        Dim empty_panel As Boolean
        Dim result As Boolean = False
        ' This is left at its default of 0 until a case sets it. If Arguments(0) matches none of
        ' the cases, ArgCount is also 0 and the method returns True.
        Dim TotalNumArg As Integer

        empty_panel = False
        WordDelimeter = ":"
        If FUC_Panel.panelInstance Is Nothing Then
            empty_panel = True
        End If

        Select Case myCommandInfo.Arguments(0)
            Case "s"   ' FP - Get status condition
                TotalNumArg = 2
                ' Each case first requires the three-letter prefix before ':' to match its
                ' sub-command. For "FPS:20,14.7" str becomes "20,14.7".
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "FPS" Then
                        Dim str As String = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        WordDelimeter = ","
                        DelimPos = InStr(str, WordDelimeter)
                        If DelimPos > 0 Then
                            MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                            ' For "20,14.7" STD_T receives "20". The temperature is stored even if
                            ' the pressure field later turns out to be empty.
                            allGiDevices(MainForm.CurDevInd).STD_T = MsgPart
                            If myCommandInfo.NumOfArg = 1 Then
                            End If
                            ArgCount = ArgCount + 1

                            ' Takes all text after the first comma, so "20,14.7" gives "14.7", and
                            ' any later commas stay in the pressure value.
                            MsgPart = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                            If Microsoft.VisualBasic.Len(MsgPart) > 0 Then
                                allGiDevices(MainForm.CurDevInd).STD_P = MsgPart
                                If myCommandInfo.NumOfArg = 1 Then
                                End If
                                ArgCount = ArgCount + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return result
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: FP,S")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            Case "n"   ' FP - Get status condition
                TotalNumArg = 2
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "FPN" Then
                        Dim str As String = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        WordDelimeter = ","
                        DelimPos = InStr(str, WordDelimeter)
                        If DelimPos > 0 Then
                            MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                            ' The same split as the "s" case, but the values go into the Normal_
                            ' pair.
                            allGiDevices(MainForm.CurDevInd).Normal_T = MsgPart
                            If myCommandInfo.NumOfArg = 1 Then
                            End If
                            ArgCount = ArgCount + 1

                            MsgPart = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                            If Microsoft.VisualBasic.Len(MsgPart) > 0 Then
                                allGiDevices(MainForm.CurDevInd).Normal_P = MsgPart
                                If myCommandInfo.NumOfArg = 1 Then
                                End If
                                ArgCount = ArgCount + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return result
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: FP,N")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
            Case "c"   ' FP - Get status condition
                TotalNumArg = 2
                DelimPos = InStr(Reply, WordDelimeter)
                If DelimPos > 0 Then
                    MsgPart = Microsoft.VisualBasic.Left(Reply, DelimPos - 1)
                    If MsgPart = "FPC" Then
                        Dim str As String = Microsoft.VisualBasic.Mid(Reply, DelimPos + 1)
                        WordDelimeter = ","
                        DelimPos = InStr(str, WordDelimeter)
                        If DelimPos > 0 Then
                            MsgPart = Microsoft.VisualBasic.Left(str, DelimPos - 1)
                            ' Of the three sub-commands, only this one feeds the config editor,
                            ' and only when NumOfArg is 1.
                            allGiDevices(MainForm.CurDevInd).Actual_T = MsgPart
                            If myCommandInfo.NumOfArg = 1 Then
                                'UPDATE EditConfig
                                If EditConfig.ReadyToReadEE Then
                                    ' Copied from the device record just assigned, so the text box
                                    ' shows MsgPart.
                                    EditConfig.txtBoxes(11).Text = allGiDevices(MainForm.CurDevInd).Actual_T
                                End If
                            End If
                            ArgCount = ArgCount + 1

                            MsgPart = Microsoft.VisualBasic.Mid(str, DelimPos + 1)
                            If Microsoft.VisualBasic.Len(MsgPart) > 0 Then
                                allGiDevices(MainForm.CurDevInd).Actual_P = MsgPart
                                If myCommandInfo.NumOfArg = 1 Then
                                    'UPDATE EditConfig
                                    If EditConfig.ReadyToReadEE Then
                                        ' Second editor box for the pressure, filled only after
                                        ' the pressure field is known to be non-empty.
                                        EditConfig.txtBoxes(12).Text = allGiDevices(MainForm.CurDevInd).Actual_P
                                    End If
                                End If
                                ArgCount = ArgCount + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return result
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return result
                        End If
                    Else
                        Console.WriteLine("Command is not: FP,C")
                        Return result
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return result
                End If
        End Select

        ' A matched case reaches here only with ArgCount equal to 2, because every shorter path
        ' has already returned False.
        If ArgCount = TotalNumArg Then
            result = True
        End If

        Return result
    End Function

End Class
