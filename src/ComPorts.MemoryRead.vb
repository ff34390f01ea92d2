' Routes each reply to an MR read to whatever is waiting for it, using the first argument of the
' command that was sent (myCommandInfo.Arguments(0)) to tell which stored parameter the reply
' answers. There are four modes, checked in a fixed order: a CF_Export export run, an
' LTCalibration load, an EditConfig read, and otherwise a normal read. In the normal read the
' argument selects a property of the current device in allGiDevices (or allPiDevices) at
' MainForm.CurDevInd. Open panels are refreshed from the stored value. Only the handlers for
' arguments 1, 2, 104 and 105 report success to the caller.
Option Explicit On
Imports System.Windows.Forms

Partial Public Class ComPorts

    ''' <summary>
    ''' Processes reply from MR device
    ''' </summary>
    ''' <param name="Reply">String</param>
    ''' <returns>True/False</returns>
    Friend Function Process_MR_Message(ByVal Reply As String) As Boolean   ' MR reply message Handling routine
        ' Rvalue holds the numeric argument in the three mode branches, while the normal-read
        ' branch compares the argument as text. The returned result is True only when argument 1,
        ' 2, 104 or 105 gives an accepted reply.
        Dim Rvalue As Integer
        Dim DevIndex As Integer
        Dim InxS As Integer
        Dim result As Boolean = False
        Dim tmpStr As String
        Dim errPresent As Boolean
        Dim bCopyFilePanel_Closed As Boolean
        Dim mask As Integer
        Dim bit As Integer
        Dim bGasTablePanel_Closed As Boolean = False
        Dim bLCD_Panel_Closed As Boolean = False
        Dim bFindDirectoriesPanel_Closed As Boolean = False
        Dim bFUC_Panel_Closed As Boolean = False
        ' The mode flags are tested in priority order and only the first one that is set handles
        ' the reply. So while an export is active, a calibration load or config read gets nothing,
        ' and the panel updates below are skipped as well.
        If CF_Export.EE_Export_Active Then
            Rvalue = myCommandInfo.Arguments(0)
            ' Arguments below 51 keep their own slot in the export arrays. Higher ones are moved
            ' down by 49, so argument 100 goes to slot 51 and argument 134 goes to slot 85.
            ' myIndex keeps the original argument so each slot can be traced back.
            If Rvalue < 51 Then
                CF_Export.myIndex(Rvalue) = myCommandInfo.Arguments(0)
                CF_Export.myValue(Rvalue) = Reply             ' store results
            Else
                CF_Export.myIndex(Rvalue - 49) = myCommandInfo.Arguments(0)
                CF_Export.myValue(Rvalue - 49) = Reply             ' store results
            End If
            ' The reply for 134 is stored above before Timer2 is enabled, so it is already in the
            ' arrays when the timer's handler runs.
            If Rvalue = 134 Then        ' selected as flag to signal completion of EE read of defined local parameters
                CF_Export.Timer2.Enabled = True
                CF_Export.Timer2.Start()
            End If
        ElseIf LTCalibration.EELoadActive Then
            Rvalue = myCommandInfo.Arguments(0)
            ' The 22 arguments from 113 to 134 are split into two sets. Odd ones are frequency
            ' values and even ones are PFS values, and each pair belongs to one index from 0 to
            ' 10. Any other argument is ignored but still leaves the load active.
            If Rvalue >= 113 And Rvalue <= 134 Then
                Select Case Rvalue
                    Case 113, 115, 117, 119, 121, 123, 125, 127, 129, 131, 133
                        ' Because 133 and Rvalue are both odd, their difference is even and the
                        ' division is exact. For example, 133 gives index 0, 123 gives 5 and 113
                        ' gives 10.
                        DevIndex = CInt((133 - Rvalue) / 2)
                        If DevIndex >= 0 Then
                            ' A missing text box skips storing the value, but the progress bar
                            ' below still steps, so the bar's count stays in line with the replies
                            ' received.
                            errPresent = LTCalibration.txtFreqVal(DevIndex) Is Nothing
                            If Not errPresent Then
                                LTCalibration.FValue(DevIndex) = Reply
                                LTCalibration.txtFreqVal(DevIndex).Text = Reply
                            End If
                        End If
                        LTCalibration.ProgressBar1.PerformStep()
                        ' The load ends on the reply for 113, the lowest frequency argument. Any
                        ' reply that arrives after this falls through to the EditConfig or
                        ' normal-read branches.
                        If Rvalue = 113 Then
                            LTCalibration.EELoadActive = False
                            LTCalibration.ProgressBar1.Visible = False
                        End If
                    Case 114, 116, 118, 120, 122, 124, 126, 128, 130, 132, 134
                        ' This matches the frequency mapping, shifted by one. For example, 134
                        ' gives index 0, 124 gives 5 and 114 gives 10.
                        DevIndex = CInt((134 - Rvalue) / 2)
                        If DevIndex >= 0 Then
                            errPresent = LTCalibration.txtPFS(DevIndex) Is Nothing
                            If Not errPresent Then
                                LTCalibration.PFS(DevIndex) = Reply
                                ' PFS is stored as the raw reply but shown as a percentage. For
                                ' example, "0.125" is displayed as "12.5". Text that is not a
                                ' number goes through Val as 0 and is displayed as "0.0".
                                LTCalibration.txtPFS(DevIndex).Text = Format(Val(Reply) * 100, "##0.0#")
                            End If
                        End If
                        LTCalibration.ProgressBar1.PerformStep()
                End Select
            End If
        ElseIf EditConfig.ReadyToReadEE Then
            Rvalue = myCommandInfo.Arguments(0)
            ' Arguments 100 to 110 fill txtBoxes 0 to 10 in order. For example, argument 104 fills
            ' box 4. Other arguments are ignored in this mode.
            If Rvalue >= 100 And Rvalue <= 110 Then     ' read EE Config entries
                EditConfig.txtBoxes(Rvalue - 100).Text = Reply
            End If
        Else
            ' The EE_Access label is only a mirror of the raw reply. Processing carries on below
            ' whether or not that screen is active.
            If EE_Access.EE_Access_Active Then EE_Access.lblMR_Reply.Text = Reply
            ' Whether each panel is open is checked once, up front. Each panel's GetInstance is
            ' called below only when its panelInstance was already set at this point.
            bCopyFilePanel_Closed = CopyFilePanel.panelInstance Is Nothing
            bLCD_Panel_Closed = LCD_Panel.panelInstance Is Nothing
            bFindDirectoriesPanel_Closed = FindDirectoriesPanel.panelInstance Is Nothing
            bFUC_Panel_Closed = FUC_Panel.panelInstance Is Nothing
            bGasTablePanel_Closed = GasTablePanel.panelInstance Is Nothing
            ' The argument is compared as text, so a value such as "01" would not match "1".
            ' Arguments with no case, and argument 26, are accepted and do nothing.
            Select Case myCommandInfo.Arguments(0)     ' cmd selection on processing of MR inputs - local only
                Case "1"
                    ' A serial number must be longer than five characters. Shorter replies leave
                    ' the stored serial unchanged and are only logged.
                    If Len(Reply) > 5 Then
                        allGiDevices(MainForm.CurDevInd).SerialNumber = Reply
                        ' The status label is updated when neither batch flag is set. While
                        ' SyncAllActive is set, it is updated only if CurDevIndexTmp equals
                        ' CurDevInd. When RunAllPIupdateActive is set without SyncAllActive, the
                        ' label is left alone.
                        If Not MainForm.RunAllPIupdateActive Then   ' not active
                            If Not MainForm.SyncAllActive Then
                                MainForm.ToolStripStatusLabel6.Text = "S/N: " & Reply ' store as Serial Number if populated
                            Else
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    MainForm.ToolStripStatusLabel6.Text = "S/N: " & Reply
                                End If
                            End If
                        Else ' device identification process is running
                            If MainForm.SyncAllActive Then
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    MainForm.ToolStripStatusLabel6.Text = "S/N: " & Reply
                                End If
                            End If
                        End If
                        If Not bCopyFilePanel_Closed Then CopyFilePanel.GetInstance.lblSerialNumber.Text = allGiDevices(MainForm.CurDevInd).SerialNumber
                        If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(0).Text = Reply
                        result = True
                    Else
                        Console.WriteLine("Data not valid: " & Reply) ' handle invalid reply
                    End If
                Case "2"
                    If Len(Reply) > 5 Then
                        allGiDevices(MainForm.CurDevInd).ModelNumber = Reply
                        If Not bCopyFilePanel_Closed Then CopyFilePanel.GetInstance.lblModelNumber.Text = allGiDevices(MainForm.CurDevInd).ModelNumber
                        If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(1).Text = allGiDevices(MainForm.CurDevInd).ModelNumber
                        result = True
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "8"
                    ' Any reply to argument 8, even an empty one, shortens the transmit queue
                    ' timer from 200 to 100. Other interval values are left as they are.
                    If MainForm.tmrTxQueue.Interval = 200 Then MainForm.tmrTxQueue.Interval = 100
                    If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(2).Text = Reply
                Case "22"
                    If Len(Reply) > 0 Then
                        ' The K-factor is stored as the raw text and is not checked to be numeric.
                        allGiDevices(MainForm.CurDevInd).UDUnitKfactor = Reply
                        If Not bFindDirectoriesPanel_Closed Then FindDirectoriesPanel.GetInstance.txtUDUfactor.Text = allGiDevices(MainForm.CurDevInd).UDUnitKfactor
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "23"
                    If Len(Reply) > 0 Then
                        ' "M" is stored first, and the reply is decoded whether or not the
                        ' panel is open; only the combo waits for the panel.
                        allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = "M"
                        tmpStr = "Minute"
                        ' Val reads the leading number. Only 1, 60 and 3600 are recognised. Any
                        ' other value, such as "30", keeps the Minute and "M" defaults set above.
                        Select Case Val(Reply)
                            Case 1
                                tmpStr = "Second"
                                allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = "S"
                            Case 60
                                tmpStr = "Minute"
                                allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = "M"
                            Case 3600
                                tmpStr = "Hour"
                                allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = "H"
                        End Select
                        If Not bFindDirectoriesPanel_Closed Then
                            FindDirectoriesPanel.GetInstance.cmbTimeBase.SelectedItem = tmpStr
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "24"
                    If Len(Reply) > 0 Then
                        allGiDevices(MainForm.CurDevInd).UDUnitUseDensity = Reply
                        If Not bFindDirectoriesPanel_Closed Then
                            ' Only an exact "Y" ticks the box. "N", and any other text such as
                            ' "y", clears it, even though the raw reply is still stored.
                            If allGiDevices(MainForm.CurDevInd).UDUnitUseDensity = "N" Then
                                FindDirectoriesPanel.GetInstance.chbUseDensity.Checked = False
                            ElseIf allGiDevices(MainForm.CurDevInd).UDUnitUseDensity = "Y" Then
                                FindDirectoriesPanel.GetInstance.chbUseDensity.Checked = True
                            Else
                                FindDirectoriesPanel.GetInstance.chbUseDensity.Checked = False
                            End If
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "49"
                    If Len(Reply) > 0 Then
                        allGiDevices(MainForm.CurDevInd).N2_RollBack = Reply
                        If Not bFindDirectoriesPanel_Closed Then
                            ' Only an exact "E" ticks the box. Every other non-empty reply clears
                            ' it.
                            If Reply = "E" Then
                                FindDirectoriesPanel.GetInstance.CheckBox1.Checked = True
                            Else
                                FindDirectoriesPanel.GetInstance.CheckBox1.Checked = False
                            End If
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "5"
                    If Len(Reply) > 0 Then
                        allGiDevices(MainForm.CurDevInd).TotalizerDP = Reply
                        ' Values outside 0 to 5, and text that is not a number, are stored but
                        ' leave the radio buttons unchanged.
                        If Not bFUC_Panel_Closed And IsNumeric(Reply) Then
                            ' CInt rounds halves to the even number, so "2.5" selects rbTDP2 and
                            ' "3.5" selects rbTDP4.
                            Select Case CInt(Reply)
                                Case 0
                                    FUC_Panel.GetInstance.rbTDP0.Checked = True
                                Case 1
                                    FUC_Panel.GetInstance.rbTDP1.Checked = True
                                Case 2
                                    FUC_Panel.GetInstance.rbTDP2.Checked = True
                                Case 3
                                    FUC_Panel.GetInstance.rbTDP3.Checked = True
                                Case 4
                                    FUC_Panel.GetInstance.rbTDP4.Checked = True
                                Case 5
                                    FUC_Panel.GetInstance.rbTDP5.Checked = True
                                Case Else
                            End Select
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If

                Case "104"
                    If Len(Reply) > 0 Then
                        ' This one stored value is shown twice: as the device function on the copy
                        ' panel and as the standard density on the gas table panel.
                        allGiDevices(MainForm.CurDevInd).FD_at_STD = Reply      ' device function
                        If Not bCopyFilePanel_Closed Then CopyFilePanel.GetInstance.lblDeviceFunction.Text = allGiDevices(MainForm.CurDevInd).FD_at_STD
                        If Not bGasTablePanel_Closed Then
                            GasTablePanel.GetInstance.lbGasStdDensity.Text = allGiDevices(MainForm.CurDevInd).FD_at_STD
                        End If
                        result = True
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "1000"
                    If Len(Reply) > 0 Then
                        ' InStr is 1-based and returns 0 when there is no colon. Only the text
                        ' after the first colon is used. For example, "X:Y" gives "Y", and "X:y"
                        ' is stored as "N". This case writes to allPiDevices, not allGiDevices.
                        InxS = InStr(Reply, ":")
                        If InxS > 0 Then
                            tmpStr = Mid(Reply, InxS + 1)
                            If tmpStr = "N" Or tmpStr = "Y" Then
                                allPiDevices(MainForm.CurDevInd).BackDoorEnabled = tmpStr
                            Else
                                allPiDevices(MainForm.CurDevInd).BackDoorEnabled = "N"
                            End If
                        Else
                            Console.WriteLine("Delimiter missing for BackDoorEnabled reply:  " & Reply)
                        End If
                    Else
                        Console.WriteLine("BackDoorEnabled Data not valid: " & Reply)
                    End If
                Case "105"
                    If Len(Reply) > 0 Then
                        ' The calibration fluid name is stored even when the gas table panel is
                        ' closed. The panel label is refreshed only if that panel is open.
                        allGiDevices(MainForm.CurDevInd).CalibrationFluidName = Reply
                        If Not bGasTablePanel_Closed Then
                            GasTablePanel.GetInstance.lbCalibrationGas.Text = allGiDevices(MainForm.CurDevInd).CalibrationFluidName
                        End If
                        result = True
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "46"
                    If Len(Reply) > 0 Then
                        ' Numbers from 0 to 5 pass and anything else, text included, is rejected.
                        ' A fractional reply such as "2.7" passes this check and is rounded by
                        ' CInt to 3.
                        If IsNumeric(Reply) And Val(Reply) >= 0 And Val(Reply) < 6 Then
                            allGiDevices(MainForm.CurDevInd).DecimalPointPrecision = Reply
                            If Not bFUC_Panel_Closed Then
                                ' Values 0 to 3 select rbDPP1, 4 selects rbDPP2 and 5 selects
                                ' rbDPP3. A reply from 5.5 up to just below 6 passes the check,
                                ' rounds to 6 and lands in the Else branch, which selects rbDPP1.
                                If CInt(allGiDevices(MainForm.CurDevInd).DecimalPointPrecision) <= 3 Then
                                    FUC_Panel.GetInstance.rbDPP1.Checked = True
                                    FUC_Panel.GetInstance.rbDPP2.Checked = False
                                    FUC_Panel.GetInstance.rbDPP3.Checked = False
                                ElseIf CInt(allGiDevices(MainForm.CurDevInd).DecimalPointPrecision) = 4 Then
                                    FUC_Panel.GetInstance.rbDPP1.Checked = False
                                    FUC_Panel.GetInstance.rbDPP2.Checked = True
                                    FUC_Panel.GetInstance.rbDPP3.Checked = False
                                ElseIf CInt(allGiDevices(MainForm.CurDevInd).DecimalPointPrecision) = 5 Then
                                    FUC_Panel.GetInstance.rbDPP1.Checked = False
                                    FUC_Panel.GetInstance.rbDPP2.Checked = False
                                    FUC_Panel.GetInstance.rbDPP3.Checked = True
                                Else
                                    FUC_Panel.GetInstance.rbDPP1.Checked = True
                                    FUC_Panel.GetInstance.rbDPP2.Checked = False
                                    FUC_Panel.GetInstance.rbDPP3.Checked = False
                                End If
                            End If
                        Else
                            Console.WriteLine("Data not valid: " & Reply)
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "48"
                    If Len(Reply) > 0 Then
                        ' Only numbers from 0 to 2 pass. There is no Else branch, so other replies
                        ' change nothing and are not logged.
                        If IsNumeric(Reply) And Val(Reply) >= 0 And Val(Reply) < 3 Then
                            ' The raw reply is stored before rounding. So "2.7" is stored, but
                            ' CInt turns it into 3, which matches no branch and leaves all three
                            ' buttons as they were. "2.5" rounds to 2 and selects RadioButton3.
                            allGiDevices(MainForm.CurDevInd).FlowReadingAveraging = Reply
                            If Not bFUC_Panel_Closed Then
                                If CInt(allGiDevices(MainForm.CurDevInd).FlowReadingAveraging) = 0 Then
                                    FUC_Panel.GetInstance.RadioButton1.Checked = True
                                    FUC_Panel.GetInstance.RadioButton2.Checked = False
                                    FUC_Panel.GetInstance.RadioButton3.Checked = False
                                ElseIf CInt(allGiDevices(MainForm.CurDevInd).FlowReadingAveraging) = 1 Then
                                    FUC_Panel.GetInstance.RadioButton1.Checked = False
                                    FUC_Panel.GetInstance.RadioButton2.Checked = True
                                    FUC_Panel.GetInstance.RadioButton3.Checked = False
                                ElseIf CInt(allGiDevices(MainForm.CurDevInd).FlowReadingAveraging) = 2 Then
                                    FUC_Panel.GetInstance.RadioButton1.Checked = False
                                    FUC_Panel.GetInstance.RadioButton2.Checked = False
                                    FUC_Panel.GetInstance.RadioButton3.Checked = True
                                End If
                            End If
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If

                Case "125"
                    If Len(Reply) > 0 Then
                        ' Arguments 125, 127, 128 and 109 fill txtBoxes 7, 10, 11 and 12. An empty
                        ' reply is only logged.
                        If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(7).Text = Reply
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "108"
                    If Len(Reply) > 0 Then
                        ' The calibration date is shown on the copy panel in lblTPOption and on
                        ' the gas table panel as the date calibrated.
                        allGiDevices(MainForm.CurDevInd).GT_CalibrationDate = Reply
                        If Not bCopyFilePanel_Closed Then CopyFilePanel.GetInstance.lblTPOption.Text = allGiDevices(MainForm.CurDevInd).GT_CalibrationDate
                        If Not bGasTablePanel_Closed Then
                            GasTablePanel.GetInstance.lblDateCalibrated.Text = allGiDevices(MainForm.CurDevInd).GT_CalibrationDate
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "110"
                    If Len(Reply) > 0 Then
                        ' The relative K-factor is stored as raw text. It reaches the gas table
                        ' panel only when that panel is open.
                        allGiDevices(MainForm.CurDevInd).OperGasKF_RelN2 = Reply
                        If Not bGasTablePanel_Closed Then
                            GasTablePanel.GetInstance.lblOpGasKFRelN2.Text = allGiDevices(MainForm.CurDevInd).OperGasKF_RelN2
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "127"
                    If Len(Reply) > 0 Then
                        If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(10).Text = Reply
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "128"
                    If Len(Reply) > 0 Then
                        If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(11).Text = Reply
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case "109"
                    If Len(Reply) > 0 Then
                        ' The due date is stored on the device whether or not any panel is open.
                        allGiDevices(MainForm.CurDevInd).GT_CalDateDue = Reply
                        If EditConfig.ReadyToReadEE Then EditConfig.txtBoxes(12).Text = Reply
                        If Not bGasTablePanel_Closed Then
                            GasTablePanel.GetInstance.lbDateCalibrationDue.Text = allGiDevices(MainForm.CurDevInd).GT_CalDateDue
                        End If
                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                ' Visual Basic cases do not fall through, so argument 26 is consumed here and
                ' never reaches the mask handling for 28.
                Case "26"
                Case "28"
                    If Len(Reply) > 0 Then
                        ' The mask is stored as raw text before any conversion. The integer form
                        ' is used only to set the check boxes.
                        allGiDevices(MainForm.CurDevInd).LCD_Mask = Reply

                        If Not bLCD_Panel_Closed Then      ' populate mask on form for selected device
                            mask = CInt(Reply)    ' format to integer
                            ' Only the low 13 bits, 0 to 12, are shown, and any higher bits are
                            ' ignored. For example, a mask of 5 (binary 101) ticks boxes 0 and 2
                            ' and clears the other eleven.
                            For bit = 0 To 12    ' populate 13 bits
                                If ((1 << bit) And mask) > 0 Then
                                    LCD_Panel.GetInstance.chkMask(bit).Checked = True
                                Else
                                    LCD_Panel.GetInstance.chkMask(bit).Checked = False
                                End If
                            Next
                        End If

                    Else
                        Console.WriteLine("Data not valid: " & Reply)
                    End If
                Case Else
            End Select
        End If

        ' Every mode branch, and every normal-read case other than 1, 2, 104 and 105, returns
        ' False, even when the reply was stored.
        Return result
    End Function

End Class
