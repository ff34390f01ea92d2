' Parses device replies to the auto-zero (Z) commands and the EE memory-write (MW) command, then
' copies the parsed values into per-device records and open forms. Both handlers read the
' sub-command or EE index from myCommandInfo.Arguments(0), so that field must describe the command
' whose reply is being handled before either handler is called. Replies are split at commas with
' InStr, Left and Mid. Each field is checked in order (prefix, echoed index, non-empty value)
' before anything is stored. Results go to the allPiDevices or allGiDevices entry at
' MainForm.CurDevInd and to controls on EL_FromEE, Diagnostic, EE_Access and MainForm's status
' strip.
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Reflection
Imports System.Drawing

Partial Public Class ComPorts

    ''' <summary>
    ''' Describes the command awaiting a reply: Arguments(0) is the sub-command letter for Z and the
    ''' EE index text for MW, and every Z sub-command handled below requires NumOfArg to be 1.
    ''' </summary>
    Friend Structure CommandInfo
        Friend Command As String
        Friend NumOfArg As Integer
        Friend Arguments() As String
        Friend ValidationField As String
    End Structure

    ''' <summary>
    ''' Per-device process readings, held mostly as reply text; the Z handler writes same-named
    ''' fields AutoZeroStatus ("N" or "D"), AutoZeroNowStatus and ZeroValue on the allPiDevices
    ''' entry at MainForm.CurDevInd.
    ''' </summary>
    Public Structure DeviceProcessInfo
        Public SetPoint As String
        Public VolFlow As String
        Public MassFlow As String
        Public Total1HitLimit As Boolean
        Public Total2HitLimit As Boolean
        Public FlowAlarmStatusHold As String
        Public Total1Reading As String
        Public BackDoorEnabled As String
        Public FlowAlarmReading As String
        Public AllPIErrorCounter As Integer
        Public ActuallyOnBus As Boolean
        Public DiagnosticEventReg As String
        Public CalTimerReading As String
        Public AutoZeroStatus As String
        Public AutoZeroNowStatus As String
        Public ZeroValue As String
    End Structure

    ''' <summary>
    ''' Per-device configuration, mostly as text; the MW handler fills FlowingFluid, FullScaleFlow
    ''' and FD_at_STD on the allGiDevices entry and reads GasTableNumber for the status strip.
    ''' </summary>
    Public Structure DeviceGeneralInfo
        Public FullScaleFlow As String
        Public DeviceFunction As String
        Public TPoption As String
        Public AInputType As String
        Public AOutputType As String
        Public VolFlowUnits As String
        Public MassFlowUnits As String
        Public SavedSetPoint As String
        Public PresentOnBus As Boolean
        Public PowerOnDelay As String
        Public FlowUnitsConditions As String
        Public SerialNumber As String
        Public ModelNumber As String
        Public FlowingFluid As String
        Public UserTagNumber As String
        Public FlowAlarmMode As String
        Public FlowAlarmPV As String
        Public HighFlowAlarmLimit As Double
        Public LowFlowAlarmLimit As Double
        Public FlowAlarmDelay As String
        Public FlowAlarmLatch As Boolean
        Public RS485Address As String
        Public HighTempAlarmLimit As String
        Public LowTempAlarmLimit As String
        Public TempAlarmDelay As String
        Public TempAlarmLatch As Boolean
        Public PresAlarmMode As String
        Public HighPresAlarmLimit As String
        Public LowPresAlarmLimit As String
        Public PresAlarmDelay As String
        Public PresAlarmLatch As Boolean
        Public Total1Mode As String
        Public Total1PV As String
        Public StartTotal1atFlow As Double
        Public Total1VolLimit As Double
        Public Total1PODelay As String
        Public Total1AutoResetMode As Boolean
        Public Total1ARDelay As String
        Public N2_RollBack As String
        Public Total2Mode As String
        Public Total2PV As String
        Public StartTotal2atFlow As Double
        Public Total2VolLimit As Double
        Public Total2PODelay As String
        Public Total2AutoResetMode As Boolean
        Public Total2ARDelay As String
        Public Total2Locked As Boolean
        Public Total2CountDirection As String
        Public POMode As String
        Public POStartFlow As String
        Public POUnitPerPulse As String
        Public POActiveTime As String
        Public AO1PV As String
        Public AO1Value4mA As String
        Public AO1Value20mA As String
        Public AO2PV As String
        Public AO2Value4mA As String
        Public AO2Value20mA As String
        Public VolFlowEUindex As String 'EU_Index_vf
        Public DigOptOut1 As String
        Public DigOptOut2 As String
        Public PWM_NRF_NumSampl As String
        Public PWM_NRF_TimeLimit As String
        Public PWM_NRF_ErrorLimit As String
        Public PWM_VortexFreqSource As String
        Public PWM_PulseMeasureInt As String
        Public PWM_FlowDamping As String
        Public PWM_TurbWindow As String
        Public PWM_FlowLinearizer As String
        Public FFT_AttMode As String
        Public FFT_TargetLevel As String
        Public FFT_SampleRate As String
        Public FFT_TriggerLevel As String
        Public FFT_NoizeThresh As String
        Public TotalizerDP As String
        Public FFT_DampingMode As String
        Public LowFreqCutOff As String
        Public HighFreqCutOff As String
        Public CalibrationFactor As String
        Public LowFlowCutOff As String
        Public FF_Type As String
        Public FF_Index As String
        Public FD_at_STD As String
        Public GD_MolWaight As String
        Public GD_CritTempF As String
        Public GD_CritPresPSIA As String
        Public FlowReadingAveraging As String
        Public CalibrationFluidName As String
        Public STD_T As String
        Public STD_P As String
        Public Normal_T As String
        Public Normal_P As String
        Public Actual_T As String
        Public Actual_P As String
        Public API_Dens As String
        Public MatedDeviceSerNumber As String
        Public API_K1 As String
        Public OG_DensityMode As String
        Public GasTableNumber As String
        Public FlowAlarmLatchHigh As Boolean
        Public GT_CalibrationDate As String
        Public GT_CalDateDue As String
        Public OperGasKF_RelN2 As String
        Public DecimalPointPrecision As String
        Public KFInternalIndexName As String
        Public UDUnitKfactor As String
        Public UDUnitTimeBase As String
        Public UDUnitUseDensity As String
        Public KfactorMode As String
        Public KFInternalIndex As String
        Public KFUserDefindVal As String
        Public SEL_CI As String
        Public SEL_RC As String
        Public SEL_Date As String
        Public SEL_Time As String
        Public SEL_Code As String
        Public SEL_LM As String
        Public LCD_Diagnostic As String
        Public LCD_Mask As String
        Public LED_Diagnostic As String
        Public PSP_Loop As String
        Public PSP_RunFlag As Boolean
        Public PSP_Mask As String
        Public LCD_Contrast As String
        Public LCD_BackLight As String
        Public DL_StopCond As String
        Public DL_CI As String
        Public UserTagName As String
    End Structure

    ''' <summary>
    ''' Signatures for a UI update callback taking an action, text and colour, and for a port write
    ''' that reports its outcome as a Boolean.
    ''' </summary>
    Friend Delegate Sub UserInterfaceDataEventHandler(ByVal action As String, ByVal formText As String, ByVal textColor As Color)
    Friend Delegate Function WriteToComPortDelegate(ByVal textToWrite As String) As Boolean

    ''' <summary>
    ''' Dispatches on the letter in Arguments(0), matched in either case; a wrong argument count,
    ''' mismatched prefix or missing value is logged to the console and the method returns at once
    ''' without changing device state.
    ''' </summary>
    Friend Function Process_Z_Message(ByVal Reply As String) As Boolean
        Dim HoldReply As String
        Dim Str2 As String
        Dim VV1 As Integer
        Dim myCommaIs As String = ","
        Dim ReturnStatus As Boolean = False
        ' Zero position as a percentage, computed only while EL_FromEE has a zero-now run active.
        Dim myZPercent As Double


        ' A letter other than N, W, S or V falls to Case Else and nothing is done.
        Select Case myCommandInfo.Arguments(0)
            Case "n", "N"   ' { Z,N } - Auto Zero Enable/Disable
                If (myCommandInfo.NumOfArg = 1) Then
                    ' The reply must be exactly "ZN"; marking the device "N" is what lets a later
                    ' Error#6 status reply be taken as the end of the zero run.
                    If (Reply = "ZN") Then
                        allPiDevices(MainForm.CurDevInd).AutoZeroStatus = "N"
                    Else
                        Console.WriteLine("Not a Z,N command")
                        Return ReturnStatus
                    End If
                Else
                    Console.WriteLine("Wrong Number of Arguments for Z,N command")
                    Return ReturnStatus
                End If
            Case "w", "W"   ' { Z,W } - Auto Zero now
                If (myCommandInfo.NumOfArg = 1) Then
                    ' An exact "ZW" echo is accepted with no state change; any other reply is
                    ' logged and rejected.
                    If (Reply = "ZW") Then
                        ' Do Nothing
                    Else
                        Console.WriteLine("Not a Z,W command")
                        Return ReturnStatus
                    End If
                Else
                    Console.WriteLine("Wrong Number of Arguments for Z,W command")
                    Return ReturnStatus
                End If
            Case "s", "S"   ' { Z,S } - Auto Zero Status message
                If (myCommandInfo.NumOfArg = 1) Then
                    ' Error#6 ends the zero run only when EL_FromEE has a run active and the
                    ' device is still marked "N"; the device is then set to "D" and the form
                    ' returns to idle (timer stopped, buttons and group box enabled, progress
                    ' widgets hidden).
                    If (Reply = "Error#6") Then
                        If EL_FromEE.DoZeroNow_Active = True Then

                            If allPiDevices(MainForm.CurDevInd).AutoZeroStatus = "N" Then
                                allPiDevices(MainForm.CurDevInd).AutoZeroStatus = "D"
                                EL_FromEE.Button5.Enabled = True
                                EL_FromEE.Timer1.Stop()
                                EL_FromEE.Timer1.Enabled = False
                                EL_FromEE.DoZeroNow_Active = False
                                EL_FromEE.Label5.Visible = False
                                EL_FromEE.GroupBox1.Enabled = True
                                EL_FromEE.Button2.Enabled = True
                                EL_FromEE.ProgressBar1.Visible = False
                                EL_FromEE.Label3.Visible = False

                            End If

                        End If
                    Else
                        ' Otherwise the reply is expected as prefix,value, e.g. "ZNI,600"; VV1 is
                        ' the 1-based comma position, so Left takes the prefix and Mid from VV1 +
                        ' 1 takes the value.
                        VV1 = InStr(Reply, myCommaIs)  ' Comma found =>(ZS,#)

                        If (VV1 > 0) Then
                            HoldReply = Left(Reply, VV1 - 1)
                            If Diagnostic.FormCompLoaded = True Then
                                ' The raw reply is mirrored to the Diagnostic form only when its
                                ' controls are loaded.
                                Diagnostic.lblDescr(3).Text = Reply
                            End If
                            If HoldReply = "ZNI" Then    '=> Only Auto Zero Now
                                allPiDevices(MainForm.CurDevInd).AutoZeroStatus = "N"
                                ' Label5 is shown as soon as a ZNI status arrives during an active
                                ' run, even if the value then turns out to be missing.
                                If EL_FromEE.DoZeroNow_Active = True Then : EL_FromEE.Label5.Visible = True : End If
                                Str2 = Mid(Reply, VV1 + 1)
                                If Len(Str2) > 0 Then   ' The Zero value should not be empty
                                    ' AutoZeroNowStatus always receives the latest counts, but the
                                    ' form is refreshed only while DoZeroNow_Active is set.
                                    allPiDevices(MainForm.CurDevInd).AutoZeroNowStatus = Str2
                                    If EL_FromEE.DoZeroNow_Active = True Then
                                        EL_FromEE.lblDacZeroCounts.Text = Str2
                                        EL_FromEE.lblDacZeroCounts.BackColor = System.Drawing.Color.Beige
                                        ' CInt throws on non-numeric text, and the same number
                                        ' drives the progress bar, so Str2 must be a whole count
                                        ' within the bar's range.
                                        EL_FromEE.ProgressBar1.Value = CInt(Str2)

                                        ' The percentage is the distance from the nearer end of
                                        ' the 0 to 1024 count span, scaled so that 1024 counts is
                                        ' 100: 768 gives (1024 - 768) / 10.24 = 25.0 %, 256 gives
                                        ' 256 / 10.24 = 25.0 %, and exactly 512 is taken as the 50
                                        ' % peak.
                                        If CInt(Str2) > 512 Then
                                            myZPercent = (1024 - CInt(Str2)) / (10.24)
                                        Else
                                            If CInt(Str2) < 512 Then
                                                myZPercent = (CInt(Str2)) / (10.24)
                                            Else
                                                myZPercent = 50
                                            End If
                                        End If
                                        ' "##0.0#" keeps one or two decimals, so 12.5 shows as
                                        ' "12.5 %" and 12.3456 as "12.35 %".
                                        EL_FromEE.Label3.Text = Format(myZPercent, "##0.0#") + " %"
                                    End If

                                Else
                                    Console.WriteLine("Zero value Argument is missing for Z,S command")
                                    Return ReturnStatus
                                End If
                            Else
                                ' Any other prefix ends an active run the same way Error#6 does,
                                ' but without first checking for the "N" status; with no run
                                ' active it is only logged, and both branches return.
                                If EL_FromEE.DoZeroNow_Active = True Then
                                    allPiDevices(MainForm.CurDevInd).AutoZeroStatus = "D"
                                    EL_FromEE.Button5.Enabled = True
                                    EL_FromEE.Timer1.Stop()
                                    EL_FromEE.Timer1.Enabled = False
                                    EL_FromEE.DoZeroNow_Active = False
                                    EL_FromEE.Label5.Visible = False
                                    EL_FromEE.GroupBox1.Enabled = True
                                    EL_FromEE.Button2.Enabled = True
                                    EL_FromEE.ProgressBar1.Visible = False
                                    EL_FromEE.Label3.Visible = False
                                Else
                                    Console.WriteLine("Command is not: Z,S")
                                End If

                                Return ReturnStatus
                            End If
                        Else
                            ' A reply with no comma is only logged and falls through to the final
                            ' return with device state unchanged.
                            Console.WriteLine("Delimiter ',' missing during Z,S command, while AutoZero active")
                        End If
                    End If
                Else
                    Console.WriteLine("Wrong Number of Arguments for Z,S command")
                    Return ReturnStatus
                End If
            Case "v", "V"   ' { Z,V } - Zero Value
                If (myCommandInfo.NumOfArg = 1) Then
                    ' The reply must be "ZV,value"; for example, "ZV,300" stores "300" as
                    ' ZeroValue and sets NumericUpDown1 to 300.
                    VV1 = InStr(Reply, myCommaIs)  ' Comma found =>(ZV,#)

                    If (VV1 > 0) Then
                        HoldReply = Left(Reply, VV1 - 1)
                        If HoldReply = "ZV" Then
                            Str2 = Mid(Reply, VV1 + 1)
                            If Len(Str2) > 0 Then   ' The Zero value should not be empty
                                ' The text is stored before the range check, so ZeroValue keeps
                                ' out-of-range values too; only 0 to 1023 reaches the numeric
                                ' control, and non-numeric text makes CInt throw after it has been
                                ' stored.
                                allPiDevices(MainForm.CurDevInd).ZeroValue = Str2
                                If (CInt(Str2) >= 0 And CInt(Str2) < 1024) Then
                                    EL_FromEE.NumericUpDown1.Value = CInt(Str2)
                                End If

                            Else
                                Console.WriteLine("Second argument is missing for Z,V command")
                                Return ReturnStatus
                            End If
                        Else
                            Console.WriteLine("Not a Z,V command")
                            Return ReturnStatus
                        End If
                    Else
                        Console.WriteLine("Delimiter is missing for Z,V command")
                        Return ReturnStatus
                    End If
                Else
                    Console.WriteLine("Wrong Number of Arguments for Z,V command")
                    Return ReturnStatus
                End If

            Case Else

        End Select

        Return ReturnStatus

    End Function

    'EE_Access QUERY: MW,aa,xxxxxxxxx<cr>
    Friend Function Process_MW_Message(ByVal Reply As String) As Boolean
        ' Each Exit Function below leaves the function's default value, False, as the result.
        Dim HoldReply As String
        Dim Str2 As String
        Dim VV1 As Integer
        Dim CurEEindex As Integer
        Dim myEElocationIs, myCommaIs As String
        Dim ReturnStatus As Boolean : ReturnStatus = False
        myCommaIs = ","

        ' CInt throws if the sent index is not numeric; the raw reply goes to EE_Access before any
        ' parsing, so it is shown even when the checks below reject it.
        CurEEindex = CInt(myCommandInfo.Arguments(0))
        If EE_Access.EE_Access_Active Then
            EE_Access.Label5.Text = Reply
        End If

        ' Only indexes 100 to 109 are parsed; a reply for any other index is ignored apart from
        ' the EE_Access display.
        If (CurEEindex >= 100 And CurEEindex <= 109) Then
            If (Len(Reply) > 0) Then

                VV1 = InStr(Reply, myCommaIs)  ' Comma found =>(MW,aa,xxxxxxxx) 
                If (VV1 > 0) Then
                    HoldReply = Left(Reply, VV1 - 1)  ' Actual reply is coming in "HoldReply" variable

                    If HoldReply = "MW" Then
                        ' For the reply "MW,101,50.25", Str2 becomes "101,50.25", and the second
                        ' split yields the echoed index "101" and the value "50.25".
                        Str2 = Mid(Reply, VV1 + 1)     ' Here Str2 => aa,xxxxxxxxx (total length is always 12)

                        VV1 = InStr(Str2, myCommaIs)  ' Comma found into Str2 ........
                        If (VV1 > 0) Then
                            HoldReply = Left(Str2, VV1 - 1)  ' Received EEindex (aa format) should be match with original EEindex (aa format)
                            ' The echo is compared numerically, so "101" matches 101; a
                            ' non-numeric echo makes CInt throw.
                            If (CInt(HoldReply) = CurEEindex) Then
                                myEElocationIs = Mid(Str2, VV1 + 1)   ' This myEElocationIS should not be empty ....
                                If Len(myEElocationIs) > 0 Then

                                    ' Only 100, 101 and 104 are stored; the other indexes in range
                                    ' pass all the checks but their values are discarded.
                                    Select Case CurEEindex
                                        Case 100 'FLOWING_FLUID :          EEPage#0
                                            allGiDevices(MainForm.CurDevInd).FlowingFluid = myEElocationIs
                                            ' The label shows the gas table number plus one, then
                                            ' the fluid text; Val reads the leading number of
                                            ' GasTableNumber, so "3" gives "GT:4 " followed by the
                                            ' value.
                                            MainForm.ToolStripStatusLabel10.Text = "GT:" + Format(CInt(Val(allGiDevices(MainForm.CurDevInd).GasTableNumber)) + 1, "##") + " " + myEElocationIs
                                        Case 101 'FULL_SCALE_FLOW :        EEPage#1
                                            allGiDevices(MainForm.CurDevInd).FullScaleFlow = myEElocationIs
                                            ' Val parses the leading number of the value and the
                                            ' format drops trailing zeros, so "50.25" shows as
                                            ' "FS: 50.25 L/min".
                                            MainForm.ToolStripStatusLabel12.Text = "FS: " + Format(Val(myEElocationIs), "#0.####") + " L/min"
                                        Case 104 'FD_AT_STD_COND :         EEPage#4
                                            allGiDevices(MainForm.CurDevInd).FD_at_STD = myEElocationIs
                                        Case Else

                                    End Select
                                Else
                                    Console.WriteLine("The length of second argument in MW command is zero")
                                    Exit Function
                                End If

                            Else
                                Console.WriteLine("Received EE Index does not match with EE index in MW command")
                                Exit Function
                            End If
                        Else
                            Console.WriteLine("Second delimiter missing for MW command")
                            Exit Function
                        End If
                    Else
                        Console.WriteLine("Not a MW command")
                        Exit Function
                    End If
                Else
                    Console.WriteLine("First delimiter missing for MW command")
                    ReturnStatus = False
                    Exit Function
                End If
            Else

                Console.WriteLine("No Reply for MW command")
                ReturnStatus = False
                Exit Function
            End If
        Else   ' Different Address Reply has been received

        End If

        ' Reached only after a successful parse or for an index outside 100 to 109.
        Process_MW_Message = ReturnStatus

    End Function

End Class
