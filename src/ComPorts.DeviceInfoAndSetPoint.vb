' Parses two kinds of device reply, a DI device-information reply and an S set-point reply, and
' copies their fields into the shared allGiDevices and allPiDevices records at an index taken from
' MainForm. Each parser reads the command name before the first colon, then walks the rest of the
' text with InStr, Left and Mid, storing one field per step. It returns True only when the
' expected number of fields was read; as soon as one is missing it writes a console message and
' returns False. Besides the device records, the parsers update MainForm status labels and
' set-point box, the CopyFilePanel, EditConfig and Mixture screens. Those updates are gated by
' MainForm flags such as RunAllPIupdateActive, SyncAllActive and MixtureActive, so those flags and
' MainForm.CurDevInd must be set before a reply is passed in.
Partial Public Class ComPorts


#Region "Variable declarations"

    '///////////////////////////////////////

#End Region

#Region " Device Messages Processing Subs "

    ''' <summary>
    ''' Expects "DI:" followed by six fields: five ending in a comma, and a sixth that is the rest
    ''' of the string. For example, "DI:10,2,1,1,5,100" stores full scale 10, function 2, analog
    ''' input 1, analog output 1, low-flow cut-off 5 and power-on delay 100 for device
    ''' MainForm.CurDevInd. Fields are written as soon as each is read, so a reply cut short leaves
    ''' the earlier fields already updated even though the function returns False.
    ''' </summary>
    Friend Function Process_DI_Message(ByVal Reply As String) As Boolean
        Dim Temp As String
        Dim i As Integer
        Dim fullScaleValue As Double
        Dim S_val As String
        Dim position As Integer
        Dim PanelIsNull As Boolean
        ' Stays False until the final count check, so every early Return reports failure.
        Dim Process_DI_Flag As Boolean = False
        Dim delimiter As String
        delimiter = ":"
        PanelIsNull = False
        'global finish flag, number of iterations
        Dim NumOfIterations As Integer = 6
        ' Panel presence is sampled once, so GetInstance below is only called when a CopyFilePanel
        ' instance already exists.
        PanelIsNull = CopyFilePanel.panelInstance Is Nothing
        ' InStr is one-based and finds the first colon; Left with position - 1 takes the text
        ' before it and Mid with position + 1 the text after it. The same pattern is repeated for
        ' every comma below.
        position = InStr(Reply, delimiter)
        If position > 0 Then
            Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
            ' Any command name other than an exact DI is rejected with False before any record
            ' changes.
            If Temp = "DI" Then
                'start with next data field
                Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                delimiter = ","
                position = InStr(Reply, delimiter)
                If position > 0 Then
                    Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
                    ' The raw field text is stored unchanged; only the status label uses the
                    ' numeric form.
                    allGiDevices(MainForm.CurDevInd).FullScaleFlow = Temp
                    ' Val reads the leading number and ignores the rest, so "12.5abc" gives 12.5,
                    ' and an empty or non-numeric field gives 0, shown as "FS: 0.000 L/min".
                    fullScaleValue = Val(Temp)
                    S_val = fullScaleValue.ToString("F3")  'three decimal places
                    ' A status label changes when neither run-all nor sync-all is active, or when
                    ' sync-all is active and CurDevIndexTmp equals CurDevInd. During run-all
                    ' without sync-all the label keeps its old text. The same three-way test
                    ' repeats for every field below.
                    If Not MainForm.RunAllPIupdateActive Then        'will not update on run all
                        If Not MainForm.SyncAllActive Then
                            MainForm.ToolStripStatusLabel12.Text = "FS: " & S_val & " L/min"
                        Else
                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                MainForm.ToolStripStatusLabel12.Text = "FS: " & S_val & " L/min"
                            End If
                        End If
                    Else
                        If MainForm.SyncAllActive Then
                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                MainForm.ToolStripStatusLabel12.Text = "FS: " & S_val & " L/min"
                            End If
                        End If
                    End If
                    ' The panel label shows the stored raw text, not the three-decimal form used
                    ' in the status bar.
                    If Not PanelIsNull Then
                        CopyFilePanel.GetInstance.lblMeterFullScale.Text = allGiDevices(MainForm.CurDevInd).FullScaleFlow
                    End If
                    ' EditConfig text boxes 3, 4 and 5 receive full scale, low-flow cut-off and
                    ' power-on delay, and only while ReadyToReadEE is set.
                    If EditConfig.ReadyToReadEE Then
                        EditConfig.txtBoxes(3).Text = allGiDevices(MainForm.CurDevInd).FullScaleFlow
                    End If
                    ' Drops the field just read and its comma, so the next InStr finds the
                    ' following comma; i counts the fields stored, one per step.
                    Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                    i = i + 1
                    position = InStr(Reply, delimiter)
                    If position > 0 Then
                        Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
                        ' An empty field, as in "DI:10,,1,1,5,100", is still found by InStr at
                        ' position 1 and stored as an empty string rather than treated as missing.
                        allGiDevices(MainForm.CurDevInd).DeviceFunction = Temp
                        If Not MainForm.RunAllPIupdateActive Then         'will not update on run all
                            If Not MainForm.SyncAllActive Then
                                MainForm.ToolStripStatusLabel10.Text = "Function: " & Temp
                            Else
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    MainForm.ToolStripStatusLabel10.Text = "Function: " & Temp
                                End If
                            End If
                        Else
                            If MainForm.SyncAllActive Then
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    MainForm.ToolStripStatusLabel10.Text = "Function: " & Temp
                                End If
                            End If
                        End If
                        If Not PanelIsNull Then
                            CopyFilePanel.GetInstance.lblDeviceFunction.Text = allGiDevices(MainForm.CurDevInd).DeviceFunction
                        End If
                        Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                        i = i + 1
                        position = InStr(Reply, delimiter)
                        If position > 0 Then
                            Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
                            allGiDevices(MainForm.CurDevInd).AInputType = Temp
                            If Not MainForm.RunAllPIupdateActive Then         'will not update on run all
                                If Not MainForm.SyncAllActive Then
                                    MainForm.ToolStripStatusLabel13.Text = "A-Input: " & Temp
                                Else
                                    If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                        MainForm.ToolStripStatusLabel13.Text = "A-Input: " & Temp
                                    End If
                                End If
                            Else
                                If MainForm.SyncAllActive Then
                                    If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                        MainForm.ToolStripStatusLabel13.Text = "A-Input: " & Temp
                                    End If
                                End If
                            End If
                            If Not PanelIsNull Then
                                CopyFilePanel.GetInstance.lblTPOption.Text = allGiDevices(MainForm.CurDevInd).TPoption
                            End If
                            Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                            i = i + 1
                            position = InStr(Reply, delimiter)
                            If position > 0 Then
                                Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
                                allGiDevices(MainForm.CurDevInd).AOutputType = Temp
                                If Not MainForm.RunAllPIupdateActive Then         'will not update on run all
                                    If Not MainForm.SyncAllActive Then
                                        MainForm.ToolStripStatusLabel14.Text = "A-Output: " & Temp
                                    Else
                                        If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                            MainForm.ToolStripStatusLabel14.Text = "A-Output: " & Temp
                                        End If
                                    End If
                                Else
                                    If MainForm.SyncAllActive Then
                                        If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                            MainForm.ToolStripStatusLabel14.Text = "A-Output: " & Temp
                                        End If
                                    End If
                                End If
                                Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                                i = i + 1
                                position = InStr(Reply, delimiter)
                                If position > 0 Then
                                    Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
                                    allGiDevices(MainForm.CurDevInd).LowFlowCutOff = Temp
                                    If Not MainForm.RunAllPIupdateActive Then         'will not update on run all
                                        If Not MainForm.SyncAllActive Then
                                            ' The cut-off is shown as a percentage of full scale,
                                            ' e.g. 5 displays as "LF CutOff: 5%FS".
                                            MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & Temp & "%FS"
                                        Else
                                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                                MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & Temp & "%FS"
                                            End If
                                        End If
                                    Else
                                        If MainForm.SyncAllActive Then
                                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                                MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & Temp & "%FS"
                                            End If
                                        End If
                                    End If
                                    If EditConfig.ReadyToReadEE Then
                                        EditConfig.txtBoxes(4).Text = allGiDevices(MainForm.CurDevInd).LowFlowCutOff
                                    End If
                                    Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                                    i = i + 1
                                    ' The sixth field has no trailing comma and takes the whole
                                    ' remainder, so "100,7" would be stored as one value. An empty
                                    ' remainder after the fifth comma counts as missing.
                                    If Len(Reply) > 0 Then
                                        Temp = Reply
                                        allGiDevices(MainForm.CurDevInd).PowerOnDelay = Temp
                                        If Not MainForm.RunAllPIupdateActive Then         'will not update on run all
                                            If Not MainForm.SyncAllActive Then
                                                MainForm.ToolStripStatusLabel11.Text = "POD: " & Temp
                                            Else
                                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                                    MainForm.ToolStripStatusLabel11.Text = "POD: " & Temp
                                                End If
                                            End If
                                        Else
                                            If MainForm.SyncAllActive Then
                                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                                    MainForm.ToolStripStatusLabel11.Text = "POD: " & Temp
                                                End If
                                            End If
                                        End If
                                        If EditConfig.ReadyToReadEE Then
                                            EditConfig.txtBoxes(5).Text = allGiDevices(MainForm.CurDevInd).PowerOnDelay
                                        End If
                                        i = i + 1
                                    Else
                                        ' Each missing-field branch returns False at once, naming
                                        ' the first field that could not be found.
                                        Console.WriteLine("Argument#6 is missing")
                                        Return Process_DI_Flag
                                    End If
                                Else
                                    Console.WriteLine("Argument#5 is missing")
                                    Return Process_DI_Flag
                                End If
                            Else
                                Console.WriteLine("Argument#4 is missing")
                                Return Process_DI_Flag
                            End If
                        Else
                            Console.WriteLine("Argument#3 is missing")
                            Return Process_DI_Flag
                        End If
                    Else
                        Console.WriteLine("Argument#2 is missing")
                        Return Process_DI_Flag
                    End If
                Else
                    Console.WriteLine("Argument#1 is missing")
                    Return Process_DI_Flag
                End If

            Else
                Console.WriteLine("Command is not: mi")
                Return Process_DI_Flag
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return Process_DI_Flag
        End If

        ' Every early exit returns before this point, so reaching it means all six steps ran and i
        ' is 6.
        If i = NumOfIterations Then
            'all arguments recorded
            'allow next command 
            Process_DI_Flag = True
        End If
        Return Process_DI_Flag
    End Function

    ''' <summary>
    ''' Expects "S:" followed by a set point. How the remainder is read depends on
    ''' myCommandInfo.NumOfArg of the command being answered: with at most one argument the whole
    ''' remainder is the set point; otherwise it must have the form value,S.
    ''' </summary>
    Friend Function Process_S_Message(ByVal Reply As String) As Boolean
        Dim Temp As String
        Dim i As Integer
        Dim position As Integer
        Dim PanelIsNull As Boolean
        Dim Process_S_Flag As Boolean = False
        Dim delimiter As String
        Dim NumOfIterations As Integer
        Dim focusedControl As Control
        delimiter = ":"
        PanelIsNull = False
        PanelIsNull = FF_Panel.panelInstance Is Nothing
        position = InStr(Reply, delimiter)
        If position > 0 Then
            Temp = Microsoft.VisualBasic.Left(Reply, position - 1)
            If Temp = "S" Then
                'start with next data field
                Reply = Microsoft.VisualBasic.Mid(Reply, position + 1)
                ' An empty remainder, as in "S:", is rejected before any record changes.
                If Len(Reply) > 0 Then
                    'check for broadcast command

                    If myCommandInfo.NumOfArg <= 1 Then
                        ' One step is expected, and the whole remainder, commas included, becomes
                        ' the set point. Which device receives it depends on the run-all, mixture
                        ' and request flags below.
                        NumOfIterations = 1
                        If MainForm.RunAllPIupdateActive Then
                            'uPIupdateBroadcast. target address will be MainForm.IDstring
                            If myCommandInfo.NumOfArg = 1 Then
                                ' During run-all with a one-argument command, the reply is stored
                                ' for the device at AllPI_SP_Index only while an AllPISPRequest is
                                ' pending. Clearing the flag means a later reply is not written
                                ' there again until a new request sets it.
                                If MainForm.AllPISPRequest = True Then
                                    allGiDevices(MainForm.AllPI_SP_Index).SavedSetPoint = Reply
                                    allPiDevices(MainForm.AllPI_SP_Index).SetPoint = Reply
                                    MainForm.AllPISPRequest = False
                                End If
                            Else
                                ' A run-all reply to a command with no argument goes to the
                                ' current device instead.
                                allGiDevices(MainForm.CurDevInd).SavedSetPoint = Reply
                                allPiDevices(MainForm.CurDevInd).SetPoint = Reply
                            End If
                        Else
                            ' Outside run-all, the current device is updated unless a mixture is
                            ' active. The mixture block below stores the value only when a mixture
                            ' configuration is loaded.
                            If Not MainForm.MixtureActive Then
                                allGiDevices(MainForm.CurDevInd).SavedSetPoint = Reply
                                allPiDevices(MainForm.CurDevInd).SetPoint = Reply
                            End If
                        End If
                        If MainForm.RunPIupdateActive Then
                            focusedControl = MainForm.FindFocussedControl(MainForm)
                            ' The first set-point box is refreshed from the reply unless the
                            ' focused control has TabIndex 50.
                            If Not focusedControl.TabIndex = 50 Then
                                MainForm.SetPoint(0).Text = Reply
                            End If
                        End If
                        If Mixture.MixtureConfLoaded Then
                            ' numDevNum holds a one-based device number, so subtracting one gives
                            ' the array index. For example, 3 gives index 2, while 0 gives -1 and
                            ' is skipped by the test below.
                            Dim mdn As Integer = Convert.ToInt32(Mixture.numDevNum(Mixture.MixDevInd).Value)
                            mdn -= 1
                            If mdn >= 0 Then
                                allPiDevices(mdn).SetPoint = Reply
                                allGiDevices(mdn).SavedSetPoint = Reply
                            End If
                        End If
                    Else
                        ' Two steps are expected: the value and a trailing S. For example,
                        ' "S:25.0,S" stores 25.0 in allPiDevices.SetPoint only; SavedSetPoint is
                        ' not changed on this path.
                        NumOfIterations = 2

                        'if not put SP for requested device 

                        delimiter = ","
                        ' Splits at the first comma only: Temp1 is the value before it, and Temp
                        ' is everything after it.
                        position = InStr(Reply, delimiter)
                        If position > 0 Then
                            Temp = Microsoft.VisualBasic.Mid(Reply, position + 1)
                            Dim Temp1 As String = Microsoft.VisualBasic.Left(Reply, position - 1)

                            ' The text after the comma must be exactly S, so "25.0,S,1" leaves
                            ' "S,1" and fails with nothing stored.
                            If Temp = "S" Then
                                allPiDevices(MainForm.CurDevInd).SetPoint = Temp1
                                'increment index
                                i = i + 1
                            Else
                                Console.WriteLine("Data Field #3 is missing")
                                Return Process_S_Flag
                            End If
                        Else
                            Console.WriteLine("Data Field #2 is missing")
                            Return Process_S_Flag
                        End If
                    End If
                    ' Counts the value itself. On the two-argument path i reaches 2 and on the
                    ' one-argument path 1, each matching the NumOfIterations chosen above.
                    i = i + 1
                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return Process_S_Flag
                End If

            Else
                Console.WriteLine("Command is not: S")
                Return Process_S_Flag
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return Process_S_Flag
        End If

        ' Every failure has already returned, so i here equals the count chosen for the path
        ' taken.
        If i = NumOfIterations Then
            'all arguments recorded
            'allow next command 
            Process_S_Flag = True
        End If
        Return Process_S_Flag
    End Function

#End Region


End Class
