' Parses a device's reply to a Total-1 totalizer command and applies it to the stored device
' records, the main form's status bar, buttons and timers, and the Total-1 panel when that panel
' is open. The command letter in myCommandInfo.Arguments(0) selects the reply format. Each branch
' sets IndexBase to the number of fields it expects, and Argnum counts the fields it actually
' stored; the function returns True only when the two match. Replies also drive the polling flow:
' sync replies re-enable the menus and start the read or sync timers, and reading replies in the
' all-devices view move on to the next device and restart its timer. The state lives on MainForm
' and in allGiDevices/allPiDevices, indexed mostly by MainForm.CurDevInd, so that index must point
' at the replying device before the call.
Partial Public Class ComPorts

    ''' <summary>
    ''' Returns True when the reply matched the pending command's format and every expected field
    ''' was stored. Stores and screen updates made before a later field fails are kept, even though
    ''' the result is then False.
    ''' </summary>
    Friend Function Process_T_Message(ByVal Reply As String) As Boolean
        ' The default result is False, so any branch that exits or rejects the reply reports
        ' failure unless the count check at the end passes.
        Process_T_Message = False
        '       T Command received: Total1 Mode, Total 1 Start at %FS, Total 1 VUnit/Time unit or HUnit/Min, Total1 PO Delay
        Dim StartPos, Argnum, IndexBase As Integer
        Dim RemainStr, TempStr, SaveStr As String
        Dim TempInt As Integer
        Dim Del1, Del2 As String
        Dim TotalisNotActive1, TotalisNotActive2 As Boolean

        IndexBase = -1      'stays -1, so no count can match, when no branch takes the reply
        Del1 = ":"
        TotalisNotActive1 = False
        TotalisNotActive2 = False
        ' The panel state is read once here. Later panel updates call GetInstance only when an
        ' instance already existed on entry, so a closed panel is left closed.
        If Total1Panel.panelInstance Is Nothing Then
            TotalisNotActive1 = True
        End If
        If Total2Panel.panelInstance Is Nothing Then
            TotalisNotActive2 = True
        End If

        ' An unmatched command letter leaves IndexBase at -1, which the final check can never
        ' equal.
        Select Case myCommandInfo.Arguments(0)
            Case "s"    'one argument S(synchronization)
                'Possible CMD Reply from TS command: 
                ' 1. Total-1 Mode(D,E, E:Totalize),2. Total-1 Rate Start at %FS(FS=FLOW SCALE), 3._Total-1 VUnit/Time unit or HUnit/Min, 4. PO Delay.
                'Sample command read:  TS  Command Reply: E,75.0,10,000,10,000/SEC,Eor D ,     or TSD Command Reply:  D,75.0,10,000,10,000/SEC,Eor D ,  
                If myCommandInfo.NumOfArg = 1 Then
                    ' A complete reply raises Argnum four times: after the mode, the start flow,
                    ' the volume limit and the PO delay. For example, "TS:E,75.0,100,E" gives 4 =
                    ' IndexBase, so the result is True.
                    IndexBase = 4
                    ' The prefix before the first ':' must be exactly "TS"; the fields follow the
                    ' colon.
                    StartPos = InStr(Reply, Del1)

                    If StartPos > 0 Then    'Argument 1
                        TempStr = Microsoft.VisualBasic.Left(Reply, StartPos - 1)
                        If TempStr = "TS" Then 'Argument 1 is OK, put everything in data base
                            RemainStr = Microsoft.VisualBasic.Mid(Reply, StartPos + 1)
                            Del2 = ","
                            StartPos = InStr(RemainStr, Del2)
                            If StartPos > 0 Then    'Start processing argument 2
                                ' Total 1 Mode
                                TempStr = Microsoft.VisualBasic.Left(RemainStr, StartPos - 1)
                                'for all Selected I,O ports update status
                                If Not MainForm.SyncAllActive Then
                                    ' The mode is stored in both paths. During a sync of all
                                    ' devices, only the status label is limited to the port
                                    ' currently selected in the UI.
                                    allGiDevices(MainForm.CurDevInd).Total1Mode = TempStr
                                    MainForm.ToolStripStatusLabel15.Text = "T:" + TempStr
                                Else
                                    allGiDevices(MainForm.CurDevInd).Total1Mode = TempStr
                                    If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then  'process for only one selected port status
                                        MainForm.ToolStripStatusLabel15.Text = "T:" + TempStr
                                    End If
                                End If
                                ' In the panel, only the exact text "E" counts as enabled; any
                                ' other mode unchecks RadioButton1.
                                If Not TotalisNotActive1 Then
                                    If TempStr = "E" Then
                                        'Total-1 control panel
                                        Total1Panel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        Total1Panel.GetInstance().RadioButton1.Checked = False
                                    End If
                                End If
                                ' A single-device sync ends when the mode field arrives. The menu
                                ' and toolstrip are enabled again here, and when the PI screen is
                                ' running, its layout is rebuilt for one device before tmrPIRead
                                ' restarts.
                                If MainForm.SyncCurrentActive Then
                                    MainForm.SyncCurrentActive = False   ' specific device is synchronized
                                    MainForm.MenuStrip1.Enabled = True   ' Enable menu
                                    MainForm.ToolStrip1.Enabled = True   ' and toolstrib to avoid reentrancy bug
                                    If MainForm.RunPIupdateActive Then
                                        MainForm.TotalPIDev = 1     ' to flip the correct  screen
                                        MainForm.InitializeTableLayoutCurrent()    ' start screen update, change screen layout
                                        MainForm.tmrPIRead.Enabled = True    ' start screen update
                                        MainForm.tmrPIRead.Start()
                                        MainForm.FAlarmStatusHold = allPiDevices(MainForm.CurDevInd).FlowAlarmReading  'Flow Alarm bit set
                                    End If
                                End If
                                ' During a sync of all devices, the reply marks the device as
                                ' present and resets its alarm hold and hit-limit flags. It then
                                ' starts tmrSincAll, which happens even if the later fields turn
                                ' out to be missing.
                                If MainForm.SyncAllActive Then
                                    allPiDevices(MainForm.CurDevInd).ActuallyOnBus = True   'device responded so device is on BUS   
                                    allPiDevices(MainForm.CurDevInd).FlowAlarmStatusHold = allPiDevices(MainForm.CurDevInd).FlowAlarmReading  'Flow Alarm bit set
                                    allPiDevices(MainForm.CurDevInd).Total1HitLimit = False
                                    allPiDevices(MainForm.CurDevInd).Total2HitLimit = False
                                    MainForm.tmrSincAll.Start()
                                End If
                                ' End of Total 1 Mode argument 2
                                RemainStr = Microsoft.VisualBasic.Mid(RemainStr, StartPos + 1)
                                ' This counts the mode field; RemainStr now starts at the
                                ' start-flow field.
                                Argnum = Argnum + 1
                                StartPos = InStr(RemainStr, Del2)
                                If StartPos > 0 Then    'Start processing argument 3
                                    '  Total 1 Rate Start at. %FS(Total-1 Start at % Flow Scale) ( Value only, no character)
                                    ' Reply example for 1.5 ft3 flowmeter = [ .015 ft3/s ]
                                    TempStr = Microsoft.VisualBasic.Left(RemainStr, StartPos - 1)
                                    'place argument 3 in UI and in processing Data base
                                    If Not MainForm.SyncAllActive Then
                                        ' Val reads the leading number and yields 0 for
                                        ' non-numeric text, so a malformed field stores 0 rather
                                        ' than failing.
                                        allGiDevices(MainForm.CurDevInd).StartTotal1atFlow = Val(TempStr)
                                        MainForm.ToolStripStatusLabel15.Text = "T:" + allGiDevices(MainForm.CurDevInd).Total1Mode + "," + CStr(allGiDevices(MainForm.CurDevInd).StartTotal1atFlow) + "%FS"
                                    Else
                                        allGiDevices(MainForm.CurDevInd).StartTotal1atFlow = Val(TempStr)
                                        If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then  'process UI for only one selected port status
                                            MainForm.ToolStripStatusLabel15.Text = "T:" + allGiDevices(MainForm.CurDevInd).Total1Mode + "," + CStr(allGiDevices(MainForm.CurDevInd).StartTotal1atFlow) + "%FS"
                                        End If
                                    End If
                                    If Not TotalisNotActive1 Then
                                        ' The panel's txtAlarmHFL box shows the start-at-%FS
                                        ' value.
                                        Total1Panel.GetInstance().txtAlarmHFL.Text = allGiDevices(MainForm.CurDevInd).StartTotal1atFlow
                                    End If
                                    RemainStr = Microsoft.VisualBasic.Mid(RemainStr, StartPos + 1)
                                    Argnum = Argnum + 1
                                    StartPos = InStr(RemainStr, Del2)
                                    ' The text after this third comma is the final field, the PO
                                    ' delay, so no fourth comma is looked for.
                                    If StartPos > 0 Then    'Start processing argument 4
                                        '  Total 1 VUnit or HUnit      
                                        TempStr = Microsoft.VisualBasic.Left(RemainStr, StartPos - 1)   'get leftmost string
                                        Argnum = Argnum + 1
                                        ' RemainStr is reused to hold the unit string, so the
                                        ' field text is saved here and restored before the PO
                                        ' delay is read.
                                        SaveStr = RemainStr
                                        Del2 = "/"
                                        ' The volume limit is stored whether or not the panel is
                                        ' open; only the panel labels depend on it.
                                        allGiDevices(MainForm.CurDevInd).Total1VolLimit = Val(TempStr)
                                        If Not TotalisNotActive1 Then
                                            Total1Panel.GetInstance().txtAlarmLFL.Text = TempStr
                                            ' The unit labels come from the device's stored
                                            ' VolFlowUnits, not from this reply.
                                            RemainStr = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                                            TempInt = InStr(RemainStr, Del2)
                                            ' The volume unit is the text before '/'. For example,
                                            ' "ft3/s" gives "ft3" for both labels.
                                            If TempInt > 0 Then     ' char '/'  present
                                                TempStr = Microsoft.VisualBasic.Left(RemainStr, TempInt - 1)
                                                Total1Panel.GetInstance().lblTVEU.Text = TempStr
                                                Total1Panel.GetInstance().lblLFU.Text = TempStr

                                            ElseIf RemainStr = "USER  " Then
                                                ' This is reached only when VolFlowUnits is exactly
                                                ' "USER  ", including its two trailing spaces.
                                                Total1Panel.GetInstance().lblTVEU.Text = "UD"
                                                Total1Panel.GetInstance().lblLFU.Text = "UD"
                                            Else
                                                ' Any other unit string without a '/' falls back to
                                                ' the "%*s" label.
                                                Total1Panel.GetInstance().lblTVEU.Text = "%*s"
                                                Total1Panel.GetInstance().lblLFU.Text = "%*s"
                                            End If
                                        End If
                                        RemainStr = SaveStr
                                        ' StartPos still holds the third comma's position in the
                                        ' restored string. For "E,75.0,100,E" after the colon, the
                                        ' remainder past the second comma is "100,E"; StartPos is
                                        ' 4, so Mid gives "E".
                                        TempStr = Microsoft.VisualBasic.Mid(RemainStr, StartPos + 1)
                                        Argnum = Argnum + 1
                                        allGiDevices(MainForm.CurDevInd).Total1PODelay = TempStr 'argument 5
                                        If Not TotalisNotActive1 Then
                                            ' Only an exact "E" checks CheckBox1, so trailing
                                            ' characters in the reply uncheck it.
                                            If allGiDevices(MainForm.CurDevInd).Total1PODelay = "E" Then
                                                Total1Panel.GetInstance().CheckBox1.Checked = True
                                            Else
                                                Total1Panel.GetInstance().CheckBox1.Checked = False
                                            End If
                                        End If
                                    Else
                                        ' If this delimiter is missing, Argnum stays at 2, so the
                                        ' result is False, though the mode and start flow were
                                        ' already stored.
                                        Console.WriteLine("Third delimiter is missing")
                                    End If
                                Else
                                    Console.WriteLine("Second ',' delimiter is missing")
                                End If
                            Else
                                Console.WriteLine("First ',' delimiter is missing")
                            End If
                        Else
                            Console.WriteLine("Wrong argument #1")
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                End If
            Case "E", "D"
                If myCommandInfo.NumOfArg = 1 Then
                    IndexBase = 1
                    ' The whole reply must be exactly "TD" or "TE", so Mid from position 2 yields
                    ' the single mode letter.
                    If Reply = "TD" Or Reply = "TE" Then
                        TempStr = Microsoft.VisualBasic.Mid(Reply, 2)   'should be 'E' or 'D'
                        If Len(TempStr) > 0 Then
                            ' In the all-devices cycle, the reply belongs to the device recorded
                            ' in AllPI_TM1_Index, and its on/off button is found by
                            ' AllPI_TM1_RawIndex. Without a pending AllPI_TM1_Request, nothing is
                            ' stored for that device.
                            If MainForm.RunAllPIupdateActive Then         'running all relay and totalize update cycle
                                If MainForm.AllPI_TM1_Request Then
                                    allGiDevices(MainForm.AllPI_TM1_Index).Total1Mode = TempStr
                                    If (TempStr = "D") Then
                                        ' Red with "D" marks a disabled totalizer; GreenYellow
                                        ' with "E" marks any other mode.
                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RawIndex).BackColor = Color.Red
                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RawIndex).Text = "D"
                                    Else
                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RawIndex).BackColor = Color.GreenYellow
                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RawIndex).Text = "E"
                                    End If
                                    If MainForm.CurDevIndexTmp = MainForm.AllPI_TM1_Index Then  'process for only one selected port status
                                        MainForm.ToolStripStatusLabel15.Text = "T:" + allGiDevices(MainForm.AllPI_TM1_Index).Total1Mode + "," + CStr(allGiDevices(MainForm.AllPI_TM1_Index).StartTotal1atFlow) + "%FS"
                                    End If
                                    ' The request flag is cleared so that a later T,E/T,D reply is
                                    ' not applied to the same all-devices row again.
                                    MainForm.AllPI_TM1_Request = False    'reset mode/command request
                                End If
                            Else
                                allGiDevices(MainForm.CurDevInd).Total1Mode = TempStr
                                MainForm.ToolStripStatusLabel15.Text = "T:" + allGiDevices(MainForm.CurDevInd).Total1Mode + "," + CStr(allGiDevices(MainForm.CurDevInd).StartTotal1atFlow) + "%FS"
                            End If
                            ' The panel shows the mode stored for MainForm.CurDevInd, which is the
                            ' device just updated only outside the all-devices cycle.
                            If Not TotalisNotActive1 Then
                                If allGiDevices(MainForm.CurDevInd).Total1Mode = "E" Then
                                    'Total-1 control panel
                                    Total1Panel.GetInstance().RadioButton1.Checked = True
                                Else
                                    Total1Panel.GetInstance().RadioButton1.Checked = False
                                End If
                            End If
                            If MainForm.RunPIupdateActive Then
                                ' In the single-device PI view, button 0 is recoloured, except
                                ' while a sync of the current device is still running.
                                If Not MainForm.SyncCurrentActive Then    'do not change because of Syn
                                    If (TempStr = "D") Then           'mode update
                                        MainForm.Tot1OnOff(0).BackColor = Color.Red
                                        MainForm.Tot1OnOff(0).Text = "D"
                                    Else
                                        MainForm.Tot1OnOff(0).BackColor = Color.GreenYellow
                                        MainForm.Tot1OnOff(0).Text = "E"
                                    End If
                                End If
                            End If
                            ' This single count matches IndexBase 1, so a valid "TD" or "TE"
                            ' returns True.
                            Argnum = Argnum + 1
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            ' Explicit returns here end the function before the count check.
                            Return False
                        End If
                    Else
                        Console.WriteLine("Command is not: T,E or T,D")
                        Return False
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                End If
            Case "r"
                If myCommandInfo.NumOfArg = 1 Then
                    IndexBase = 1
                    If Len(Reply) > 0 Then 'data in argument 1
                        ' The entire reply text is stored as the reading; no prefix is stripped
                        ' and no number is parsed.
                        allPiDevices(MainForm.CurDevInd).Total1Reading = Reply
                        If Not TotalisNotActive1 Then
                            Total1Panel.GetInstance().lblToalReading.Text = Reply
                        End If
                        ' In the single-device PI view, the read timer resumes polling.
                        If MainForm.RunPIupdateActive Then
                            MainForm.tmrPIRead.Start()  ' go back to operate PI screen
                        ElseIf Not MainForm.RunAllPIupdateActive Then  'operate All PI screen
                            ' With neither PI view running, the PI controls are hidden, the read
                            ' timer is stopped and the form is narrowed to 680.
                            MainForm.txtEvRegister.Visible = False      'Undisplay read registers       
                            MainForm.tmrPIRead.Enabled = False   'turn it off
                            MainForm.Width = 680
                            MainForm.lblPIData.Visible = False
                            MainForm.lblDEventsList.Visible = False
                            MainForm.cmdResetDER.Visible = False
                            MainForm.EventCodeHold = 0
                            MainForm.btnPILogControl.Enabled = False

                        End If
                        If MainForm.RunAllPIupdateActive Then
                            ' Row handling and advancing to the next device happen only after
                            ' every device has been synchronized.
                            If MainForm.AllDevSynchronized Then
                                ' Layout is suspended while GetAllPITable rebuilds the table, so
                                ' the rows are laid out once.
                                MainForm.TableLayoutPanel1.SuspendLayout()
                                MainForm.PITable = MainForm.GetAllPITable()                        'update the PI screen                       
                                MainForm.TableLayoutPanel1.ResumeLayout()
                                Dim Im As Integer 'ImageName
                                Dim Cr1 As Integer
                                Dim MColor As Color
                                ' Every row number is first reset to the background colour of the
                                ' first tag label; then the row for the device that just replied
                                ' is highlighted blue on white.
                                MColor = MainForm.TagName(0).BackColor 'Tagname light green color
                                For Im = 0 To MainForm.TableLayoutPanel1.RowCount - 1
                                    MainForm.DeviceNum(Im).BackColor = MColor
                                    MainForm.DeviceNum(Im).ForeColor = Color.Black
                                Next
                                ' for All PI tabpage
                                MainForm.DeviceNum(MainForm.AllDev).BackColor = Color.Blue
                                MainForm.DeviceNum(MainForm.AllDev).ForeColor = Color.White
                                ' The log button sits 14 pixels below the table. For example, a
                                ' table at Y 100 with height 200 puts it at Y 314.
                                Cr1 = MainForm.TableLayoutPanel1.Location.Y + MainForm.TableLayoutPanel1.Height + 14
                                MainForm.btnPILogControl.Location = New Point(14, Cr1)    ' Control button positioning
                                ' A good reading clears this device's error counter. This must
                                ' happen before CurDevInd moves to the next device.
                                If allPiDevices(MainForm.CurDevInd).AllPIErrorCounter > 0 Then
                                    allPiDevices(MainForm.CurDevInd).AllPIErrorCounter = 0    ' clear the error counter
                                End If
                                ' AllDev cycles through 0 to TotalPIDev-1. With TotalPIDev 3 it
                                ' goes 0, 1, 2, then wraps to 0, and AllPIallRead is set on the
                                ' wrap.
                                If MainForm.AllDev < MainForm.TotalPIDev - 1 Then
                                    MainForm.AllDev = MainForm.AllDev + 1
                                Else
                                    MainForm.AllDev = 0
                                    MainForm.AllPIallRead = True  'ALl PI Table was read once
                                End If
                                ' The next device's index and RS-485 address are selected before
                                ' tmrAllPIRead starts, so the next poll goes to that device.
                                MainForm.CurDevInd = MainForm.AllPIDevIndexes(MainForm.AllDev)
                                MainForm.strCurrentAddress = allGiDevices(MainForm.CurDevInd).RS485Address
                                MainForm.tmrAllPIRead.Start()
                            End If
                        End If
                        ' This counts the reading, which matches IndexBase 1.
                        Argnum = Argnum + 1
                    Else
                        Console.WriteLine("T,R reply is empty")
                        Return False
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments for T,R command")
                End If
            Case "l"
                If myCommandInfo.NumOfArg = 2 Then
                    IndexBase = 1
                    ' The first 'L' must be the second character, because Left keeps that 'L'. For
                    ' example, "TL150" gives StartPos 2, the prefix "TL" and the data "150", which
                    ' stores 150.
                    StartPos = InStr(Reply, "L") 'Check presence of delimiter L
                    If StartPos > 0 Then    'Argument 1
                        TempStr = Microsoft.VisualBasic.Left(Reply, StartPos)
                        If TempStr = "TL" Then 'Argument 1 is OK
                            RemainStr = Microsoft.VisualBasic.Mid(Reply, StartPos + 1)
                            If Len(RemainStr) > 0 Then  'data in argument 1
                                Argnum = Argnum + 1
                                allGiDevices(MainForm.CurDevInd).Total1VolLimit = Val(RemainStr)
                                If Not TotalisNotActive1 Then
                                    Total1Panel.GetInstance().txtAlarmLFL.Text = allGiDevices(MainForm.CurDevInd).Total1VolLimit
                                End If
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                Return False
                            End If
                        Else
                            ' No explicit return here: Argnum stays 0 against IndexBase 1, so the
                            ' result is still False.
                            Console.WriteLine("Command is not: T,L")
                        End If
                    Else
                        Console.WriteLine("Delimiter 'L' is missing")
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                End If
            Case "f"
                If myCommandInfo.NumOfArg = 2 Then
                    IndexBase = 1
                    ' The same layout as T,L, with 'F'. For example, "TF75.0" stores 75 as the
                    ' start-at-%FS value.
                    StartPos = InStr(Reply, "F") 'Check presence of delimiter F
                    If StartPos > 0 Then    'Argument 1
                        TempStr = Microsoft.VisualBasic.Left(Reply, StartPos)
                        If TempStr = "TF" Then 'Argument 1 is OK
                            RemainStr = Microsoft.VisualBasic.Mid(Reply, StartPos + 1)
                            If Len(RemainStr) > 0 Then  'data in argument 1
                                Argnum = Argnum + 1
                                allGiDevices(MainForm.CurDevInd).StartTotal1atFlow = Val(RemainStr)
                                ' Unlike the sync path, this status label update has no sync-all
                                ' check.
                                MainForm.ToolStripStatusLabel15.Text = "T:" + allGiDevices(MainForm.CurDevInd).Total1Mode + "," + CStr(allGiDevices(MainForm.CurDevInd).StartTotal1atFlow) + "%FS"
                                If Not TotalisNotActive1 Then
                                    Total1Panel.GetInstance().txtAlarmHFL.Text = allGiDevices(MainForm.CurDevInd).StartTotal1atFlow
                                End If
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                Return False
                            End If
                        Else
                            Console.WriteLine("Command is not: T,F")
                        End If
                    Else
                        Console.WriteLine("Delimiter 'F' is missing")
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                End If
            Case "w"    ' Mode W reply 
                If myCommandInfo.NumOfArg = 2 Then
                    IndexBase = 1
                    ' The reply is "TW:" followed by the PO delay. For example, "TW:E" stores "E"
                    ' and checks CheckBox1.
                    StartPos = InStr(Reply, Del1)

                    If StartPos > 0 Then    'Argument 1
                        TempStr = Microsoft.VisualBasic.Left(Reply, StartPos - 1)
                        If TempStr = "TW" Then 'Argument 1 is OK, put everything in data base
                            RemainStr = Microsoft.VisualBasic.Mid(Reply, StartPos + 1)
                            If Len(RemainStr) > 0 Then
                                allGiDevices(MainForm.CurDevInd).Total1PODelay = RemainStr
                                If Not TotalisNotActive1 Then
                                    If allGiDevices(MainForm.CurDevInd).Total1PODelay = "E" Then
                                        Total1Panel.GetInstance().CheckBox1.Checked = True
                                    Else
                                        Total1Panel.GetInstance().CheckBox1.Checked = False
                                    End If
                                End If
                                Argnum = Argnum + 1
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                Return False
                            End If
                        Else
                            Console.WriteLine("Command is not: T,W")
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                End If

            Case "z"    '  T,Z (zero totalization) Reply: "TZ" only
                If myCommandInfo.NumOfArg = 1 Then
                    ' No field is counted for T,Z, so IndexBase is 0 and a valid "TZ" reply
                    ' returns True with Argnum at 0.
                    IndexBase = 0
                    If Reply = "TZ" Then
                        ' The reading is set locally to "0.0" without waiting for a new reading
                        ' from the device.
                        allPiDevices(MainForm.CurDevInd).Total1Reading = "0.0"       ' 3 decimal places available, but handler takes care of it
                        If Not TotalisNotActive1 Then
                            Total1Panel.GetInstance().lblToalReading.Text = "0.0"
                        End If
                        '  no modification of PI update screen is required
                    Else
                        Console.WriteLine("Reply is not TZ")
                        ' This explicit False is needed because Argnum 0 already equals IndexBase
                        ' 0, so the count check alone would accept a wrong reply.
                        Return False
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                End If
        End Select
        ' The result is True only when the count of stored fields equals the count this command
        ' expects.
        If Argnum = IndexBase Then Process_T_Message = True
    End Function


End Class
