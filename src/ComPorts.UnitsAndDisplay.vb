' Decodes device replies of the form "<letter>:<fields>" for the N, D, B and U commands. The
' parsed values are stored on the current device record in allGiDevices or allPiDevices at
' MainForm.CurDevInd, and mirrored onto whichever panels are open. Each Process_*_Message splits
' the reply at the first colon and checks the command letter. For D, B and U it then picks a parse
' path from myCommandInfo.NumOfArg, so myCommandInfo must describe the command that produced this
' reply before the call. The FindDirectories, AER, FUC and Total1 panels are touched only when
' their panelInstance is not Nothing, and parse failures are written to the console.
Imports System.IO.Ports
Imports Microsoft.VisualBasic

Partial Public Class ComPorts

#Region "Members and Variables"

#End Region

#Region "Command Processing"

    ''' <summary>
    ''' Handles an "N:&lt;value&gt;" reply. While HW_RS485Find.SearchAddress_Active is set, a value
    ''' of "D" or "E" marks the searched address as found and shows the raw reply; otherwise the
    ''' value is stored as N2_RollBack on the current device. Any non-empty value returns True, even
    ''' one that is neither D nor E.
    ''' </summary>
    Friend Function Process_N_Message(ByVal Reply As String) As Boolean
        Dim Residue As String, Fld As Integer, RemainStr As String, NumOfFields As Integer, NotFromFindDirectories As Boolean, delimiter As String
        Dim Ind As Integer
        ' The result stays False on every early exit below; only the final field-count check can
        ' set it.
        Process_N_Message = False
        delimiter = ":"
        NotFromFindDirectories = False
        NumOfFields = 1
        ' True when the FindDirectories panel is closed, so the later "= False" test means the
        ' panel is open.
        NotFromFindDirectories = (FindDirectoriesPanel.panelInstance Is Nothing)   ' If FindDirectories panel is not open
        ' InStr is 1-based and returns 0 when the text is absent, so Ind - 1 is the length of the
        ' command letter; for "N:E", Ind is 2, Residue is "N" and RemainStr is "E".
        Ind = InStr(Reply, delimiter)   ' Find first delimiter
        If Ind > 0 Then
            Residue = Left(Reply, Ind - 1)
            If Residue = "N" Then ' If the first parameter is "N"
                RemainStr = Mid(Reply, Ind + 1)
                If Len(RemainStr) > 0 Then
                    If HW_RS485Find.SearchAddress_Active Then ' Generated from HW_RS485Find Form
                        ' Other values during an address search are ignored but still count as a
                        ' field, so the function still returns True.
                        If RemainStr = "D" Or RemainStr = "E" Then
                            HW_RS485Find.AddressFound = True
                            HW_RS485Find.lblReply.Text = Reply
                        End If
                    Else ' Generated from MainForm.
                        ' The value is stored as received, with no check that it is D or E.
                        allGiDevices(MainForm.CurDevInd).N2_RollBack = RemainStr
                        ' Only "E" ticks the checkbox; any other stored value, such as "D", clears
                        ' it.
                        If NotFromFindDirectories = False Then
                            If (allGiDevices(MainForm.CurDevInd).N2_RollBack = "E") Then
                                FindDirectoriesPanel.GetInstance.CheckBox1.Checked = True
                            Else
                                FindDirectoriesPanel.GetInstance.CheckBox1.Checked = False
                            End If
                        End If
                        ' A pending new-address check is completed by any N reply that arrives
                        ' outside an address search, and the request flag is cleared so the
                        ' success message is set only once per request.
                        If HW_RS485Find.NewAddressCheck_Request Then
                            HW_RS485Find.AddressChanged_Success = True
                            HW_RS485Find.lblNotify1.ForeColor = Color.Green
                            HW_RS485Find.lblNotify1.Text = "Success: new address is " & HW_RS485Find.txtNewAddress.Text
                            HW_RS485Find.lblNotify1.Visible = True
                            HW_RS485Find.NewAddressCheck_Request = False
                        End If
                    End If
                    ' Fld starts at zero by default, so reaching this line is the only way to meet
                    ' NumOfFields and return True.
                    Fld = Fld + 1
                Else
                    Console.WriteLine("Argument#1 is missing for 'N' command")
                    Exit Function
                End If
            Else
                Console.WriteLine("Command is not: N")
                Exit Function
            End If
        Else    ' Delimiter is missing
            Console.WriteLine("Delimiter for 'N' command ':' is missing")
            Exit Function
        End If

        ' Successful return (identical fields count)
        If Fld = NumOfFields Then Process_N_Message = True
    End Function

    ''' <summary>
    ''' Handles a "D:" reply in one of two forms chosen by myCommandInfo.NumOfArg. With no
    ''' arguments, the reply carries three comma-separated fields: a hex event register, a LED field
    ''' that itself holds a colon, and an LCD diagnostic flag. With arguments, the text after the
    ''' colon only has to be non-empty; the LCD state is taken from the first argument that was
    ''' sent.
    ''' </summary>
    Friend Function Process_D_Message(ByVal Reply As String) As Boolean
        Dim Residue As String, Fld As Integer, RemainStr As String, NumOfFields As Integer, NotFromAER As Boolean, NotFromFUC As Boolean
        Dim delimiter As String
        Dim bitmask, result, bitind As Integer
        Dim bit As Byte
        Process_D_Message = False
        delimiter = ":"
        NotFromFUC = False
        NotFromAER = False
        NumOfFields = 1
        ' Each flag is True when its panel is closed; the AER labels and the FUC checkbox are
        ' changed only when the matching panel is open.
        NotFromAER = AER_Panel.panelInstance Is Nothing
        NotFromFUC = FUC_Panel.panelInstance Is Nothing

        Dim Ind As Integer
        Ind = InStr(Reply, delimiter)
        If Ind > 0 Then 'Find delimeter
            Residue = Left(Reply, Ind - 1)  ' Get 1st field
            If Residue = "D" Then   'If the first filed is D
                ' Get the other fields
                RemainStr = Mid(Reply, Ind + 1)
                If Len(RemainStr) > 0 Then   ' There is Arg#1
                    If myCommandInfo.NumOfArg = 0 Then
                        delimiter = ","
                        Ind = InStr(RemainStr, delimiter)    ' Find first comma
                        If Ind > 0 Then
                            Dim tempstr As String
                            Dim bitmaski As Integer
                            Residue = Left(RemainStr, Ind - 1)
                            ' The raw hex text is stored on allPiDevices, whereas the LED and LCD
                            ' fields below go to allGiDevices, both at the same index.
                            allPiDevices(MainForm.CurDevInd).DiagnosticEventReg = Residue
                            tempstr = Residue
                            Residue = "&H" & tempstr
                            Try
                                ' Prefixing "&H" makes CInt read the field as hexadecimal; text
                                ' that is not valid hex falls back to zero, which shows every
                                ' label as clear.
                                bitmaski = CInt(Residue)
                            Catch ex As Exception
                                bitmaski = 0
                            End Try
                            If NotFromAER Then
                            Else ' Generated from AER
                                ' Only bits 0 to 9 are shown, one label each. For "0205", bitmaski
                                ' is 517 = bits 0, 2 and 9, so Ulabels 0, 2 and 9 become red "X"
                                ' and the other seven green "O".
                                For bit = 0 To 9
                                    bitmask = &H1 << bit
                                    bitind = bitmask And bitmaski
                                    If bitind > 0 Then
                                        AER_Panel.GetInstance.Ulabels(bit).Text = "X"
                                        AER_Panel.GetInstance.Ulabels(bit).ForeColor = Color.Red
                                    Else
                                        AER_Panel.GetInstance.Ulabels(bit).Text = "O"
                                        AER_Panel.GetInstance.Ulabels(bit).ForeColor = Color.Green
                                    End If
                                Next
                            End If
                            ' Moves past the first comma so the next InStr finds the comma that
                            ' ends the LED field.
                            RemainStr = Mid(RemainStr, Ind + 1)
                            Ind = InStr(RemainStr, delimiter)    ' Find 2nd comma
                            If Ind > 0 Then
                                Dim tempstr2 As String
                                Residue = Left(RemainStr, Ind - 1)
                                tempstr2 = Residue  ' This Arg#2 is LED diag and shows in two parts
                                ' The second field contains its own colon, and only the text after
                                ' it is kept; for a field "A:B", LED_Diagnostic becomes "B". A
                                ' missing colon is logged, but parsing goes on to the third field.
                                result = InStr(tempstr2, ":")
                                If result > 0 Then
                                    tempstr2 = Mid(tempstr2, result + 1) 'WARNING: THE TWO ARGUMENTS ARE COMBINED INTO Arg#2
                                    allGiDevices(MainForm.CurDevInd).LED_Diagnostic = tempstr2
                                Else
                                    Console.WriteLine("Second Delimiter for 'D' command ':' is missing")
                                End If
                                RemainStr = Mid(RemainStr, Ind + 1)
                                ' The text after the second comma is the last field, e.g. "E" in
                                ' "0205,A:B,E". Only this case raises Fld, so this form returns
                                ' True only when all three fields are present.
                                If Len(RemainStr) > 0 Then   ' There is Arg#3
                                    allGiDevices(MainForm.CurDevInd).LCD_Diagnostic = RemainStr
                                    If NotFromFUC = False Then   ' Generated from FUC
                                        If allGiDevices(MainForm.CurDevInd).LCD_Diagnostic = "E" Then
                                            FUC_Panel.GetInstance.CheckBox1.Checked = True
                                        Else
                                            FUC_Panel.GetInstance.CheckBox1.Checked = False
                                        End If
                                    End If
                                    Fld = Fld + 1
                                Else
                                    Console.WriteLine("Argument#4 is missing for 'D' command")
                                End If
                            Else
                                Console.WriteLine("Argument#3 is missing for 'D' command")
                            End If
                        Else
                            Console.WriteLine("Argument#2 is missing for 'D' command")
                        End If
                    Else
                        Dim LCDdiagMess As String
                        ' In this form the reply content is not parsed; the LCD state comes from
                        ' the argument sent with the command. Values other than E or D in either
                        ' case leave the stored state and the checkbox unchanged, yet Fld is still
                        ' raised and the function returns True.
                        LCDdiagMess = myCommandInfo.Arguments(0)
                        Select Case LCDdiagMess
                            Case "E", "e"
                                allGiDevices(MainForm.CurDevInd).LCD_Diagnostic = "E"
                                If NotFromFUC = False Then FUC_Panel.GetInstance.CheckBox1.Checked = True
                            Case "D", "d"
                                allGiDevices(MainForm.CurDevInd).LCD_Diagnostic = "D"
                                If NotFromFUC = False Then FUC_Panel.GetInstance.CheckBox1.Checked = False
                        End Select
                        Fld = Fld + 1
                    End If
                Else
                    Console.WriteLine("Argument#1 is missing for 'D' command")
                    Exit Function
                End If
            Else
                Console.WriteLine("Command is not: D")
                Exit Function
            End If
        Else    ' Delimiter is missing
            Console.WriteLine("Delimiter for 'D' command ':' is missing")
            Exit Function
        End If

        ' Successful return (identical fields count)
        If Fld = NumOfFields Then Process_D_Message = True
    End Function

    ''' <summary>
    ''' Handles a "B:&lt;value&gt;" backlight reply and stores LCD_BackLight as text with at most
    ''' one decimal, clamped at zero. Both paths apply (value - 2095) / 20. With no command
    ''' arguments, the reply is first scaled by 4095 / 100; otherwise it is used as given.
    ''' </summary>
    Friend Function Process_B_Message(ByVal Reply As String) As Boolean
        Dim Residue As String, Fld As Integer, RemainStr As String, NumOfFields As Integer, NotFromFUC As Boolean
        Dim value As Double, temp As Double
        Dim delimiter As String
        Process_B_Message = False
        delimiter = ":"
        NotFromFUC = False
        NumOfFields = 1

        NotFromFUC = (FUC_Panel.panelInstance Is Nothing)

        Dim Ind As Integer
        Ind = InStr(Reply, delimiter)
        If Ind > 0 Then 'Find delimeter
            Residue = Left(Reply, Ind - 1)  ' Get 1st field
            If Residue = "B" Then   'If the first filed is B
                ' Get the other fields
                RemainStr = Mid(Reply, Ind + 1)
                If Len(RemainStr) > 0 Then   ' There is Arg#1
                    If myCommandInfo.NumOfArg = 0 Then
                        ' Example: "B:100" gives 4095, then (4095 - 2095) / 20 = 100, stored as
                        ' "100". "B:50" gives 2047.5, which yields a negative result and is
                        ' clamped to "0". Val reads only the leading number and yields 0 for
                        ' non-numeric text, which also ends at "0".
                        value = (4095 * Val(RemainStr) / 100)
                        temp = (value - 2095) / 20
                        If temp < 0 Then temp = 0
                        allGiDevices(MainForm.CurDevInd).LCD_BackLight = Format(temp, "#0.#")
                        If NotFromFUC = False Then
                            ' CInt rounds the one-decimal text to even, so a stored "12.5" shows
                            ' as 12; NumericUpDown.Value must also lie within the control's
                            ' Minimum and Maximum.
                            FUC_Panel.GetInstance.NumericUpDown1.Value = CInt(allGiDevices(MainForm.CurDevInd).LCD_BackLight)
                        End If
                    Else
                        ' Example: a raw value of 3095 gives (3095 - 2095) / 20 = 50, stored as
                        ' "50"; any value at or below 2095 stores "0".
                        value = Val(RemainStr)
                        temp = (value - 2095) / 20
                        If temp < 0 Then temp = 0
                        allGiDevices(MainForm.CurDevInd).LCD_BackLight = Format(temp, "#0.#")
                        If NotFromFUC = False Then
                            FUC_Panel.GetInstance.NumericUpDown1.Value = CInt(allGiDevices(MainForm.CurDevInd).LCD_BackLight)
                        End If
                    End If
                    Fld = Fld + 1
                Else
                    Console.WriteLine("Argument#1 is missing for 'B' command")
                    Exit Function
                End If
            Else
                Console.WriteLine("Command is not: B")
                Exit Function
            End If
        Else    ' Delimiter is missing
            Console.WriteLine("Delimiter for 'B' command ':' is missing")
            Exit Function
        End If

        ' Successful return (identical fields count)
        If Fld = NumOfFields Then Process_B_Message = True
    End Function

    ''' <summary>
    ''' Parses "U:&lt;units&gt;" when the command had at most one argument, or
    ''' "U:&lt;EU&gt;,&lt;K&gt;,&lt;units&gt;,&lt;density&gt;" otherwise. Only the single-field form
    ''' raises Fld to NumOfFields, so only that form returns True.
    ''' </summary>
    Friend Function Process_U_Message(ByVal Reply As String) As Boolean
        Dim Residue As String, Fld As Integer, RemainStr As String, NumOfFields As Integer
        Dim u2, u3, u4 As String
        Dim NotFromFindDirectories As Boolean, NotFromTotal1 As Boolean
        Dim k As Integer
        Dim delimiter As String
        Process_U_Message = False
        delimiter = ":"
        NotFromFindDirectories = False
        NotFromTotal1 = False
        NumOfFields = 1

        Dim Ind As Integer
        Ind = InStr(Reply, delimiter)
        ' Both flags are True when the matching panel is closed.
        NotFromFindDirectories = (FindDirectoriesPanel.panelInstance Is Nothing)
        NotFromTotal1 = (Total1Panel.panelInstance Is Nothing)
        If Ind > 0 Then 'Find delimeter
            Residue = Left(Reply, Ind - 1)  ' Get 1st field
            If Residue = "U" Then   'If the first filed is U
                ' Get the other fields
                RemainStr = Mid(Reply, Ind + 1)
                If Len(RemainStr) > 0 Then   ' There is Arg#1
                    ' Single-field form: the whole text after "U:" is the units string. Fld is
                    ' raised at once, so this form returns True whatever the device-update
                    ' branches below do.
                    If myCommandInfo.NumOfArg <= 1 Then  ' Env. units
                        Fld = Fld + 1       ' Env. units
                        ' Outside any bulk run, the units go straight to the current device and
                        ' the status bar. With SyncAllActive alone, they are applied only when
                        ' CurDevIndexTmp matches CurDevInd, so a reply for another device leaves
                        ' both untouched.
                        If (MainForm.SyncAllActive = False And MainForm.RunAllPIupdateActive = False) Then
                            allGiDevices(MainForm.CurDevInd).VolFlowUnits = RemainStr
                            MainForm.ToolStripStatusLabel13.Text = "EU:" & RemainStr
                        ElseIf MainForm.RunAllPIupdateActive = False Then
                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                allGiDevices(MainForm.CurDevInd).VolFlowUnits = RemainStr
                                MainForm.ToolStripStatusLabel13.Text = "EU:" & RemainStr
                            End If
                        End If
                        ' During RunAllPIupdateActive, the current device is updated only while
                        ' AllDevSynchronized is False, and the status bar only when the two
                        ' indexes match.
                        If MainForm.RunAllPIupdateActive Then
                            If MainForm.AllDevSynchronized = False Then
                                allGiDevices(MainForm.CurDevInd).VolFlowUnits = RemainStr
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    allGiDevices(MainForm.CurDevInd).VolFlowUnits = RemainStr
                                    MainForm.ToolStripStatusLabel13.Text = "EU:" & RemainStr
                                End If
                            End If
                        End If
                        If MainForm.RunAllPIupdateActive Then
                            ' A pending TM2 request writes the units to AllPI_TM2_Index rather
                            ' than CurDevInd. It then clears EU_All_PI_Command and the request
                            ' flag, so only the first U reply after the request is routed there.
                            If MainForm.AllPI_TM2_Request Then
                                If MainForm.CurDevIndexTmp = MainForm.AllPI_TM2_Index Then
                                    allGiDevices(MainForm.AllPI_TM2_Index).VolFlowUnits = RemainStr
                                    MainForm.ToolStripStatusLabel13.Text = "EU:" & RemainStr
                                Else
                                    allGiDevices(MainForm.AllPI_TM2_Index).VolFlowUnits = RemainStr
                                End If
                                MainForm.EU_All_PI_Command = ""
                                MainForm.AllPI_TM2_Request = False
                            End If
                        End If
                        myCommandInfo.ValidationField = "U"   ' used for distinction from T#1 command nrenclature (01xxxx)
                        If NotFromFindDirectories = False Then
                            Dim u5 As String

                            u5 = allGiDevices(MainForm.CurDevInd).VolFlowUnits

                            ' Removes every space before the text is selected in cmbVolUnits, so
                            ' "ft3 /min" becomes "ft3/min". InStr's result is used as a Boolean,
                            ' so any non-zero position counts as found.
                            Do
                                Ind = InStr(u5, " ")
                                If Ind Then
                                    u5 = Left(u5, Ind - 1) & Mid(u5, Ind + 1)
                                End If
                            Loop Until Ind = 0

                            ' Uses panelInstance directly; the check above has already shown it is
                            ' not Nothing.
                            FindDirectoriesPanel.panelInstance.cmbVolUnits.SelectedItem = u5
                        End If
                        ' The Total1 labels take the text before the first slash, e.g. "gal" from
                        ' "gal/min". Units without a slash show "UD" only for exactly "USER"
                        ' followed by two spaces, and otherwise show the literal text "%*s".
                        If NotFromTotal1 = False Then
                            delimiter = "/"
                            RemainStr = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                            k = InStr(RemainStr, delimiter)
                            If k > 0 Then
                                Residue = Left(RemainStr, k - 1)  'LFU = flow rate units, TVEU = total volume units
                                Total1Panel.GetInstance.lblTVEU.Text = Residue
                                Total1Panel.GetInstance.lblLFU.Text = Residue
                            Else
                                If RemainStr = "USER  " Then
                                    Total1Panel.GetInstance.lblTVEU.Text = "UD"
                                    Total1Panel.GetInstance.lblLFU.Text = "UD"
                                Else
                                    Total1Panel.GetInstance.lblTVEU.Text = "%*s"
                                    Total1Panel.GetInstance.lblLFU.Text = "%*s"
                                End If
                            End If
                        End If
                    Else                ' Processing four strings
                        ' Four-field form "a,b,c,d": the first field becomes VolFlowUnits, the
                        ' second UDUnitKfactor, the third UDUnitTimeBase, and everything after the
                        ' third comma UDUnitUseDensity.
                        delimiter = ","
                        Ind = InStr(RemainStr, delimiter)
                        ' A missing comma or an empty last field is only logged; no device field
                        ' or label is changed in that case.
                        If Ind > 0 Then
                            Residue = Left(RemainStr, Ind - 1)  ' EU(K)
                            u4 = Residue
                            RemainStr = Mid(RemainStr, Ind + 1)
                            Ind = InStr(RemainStr, delimiter)
                            If Ind > 0 Then
                                Residue = Left(RemainStr, Ind - 1)    ' UD (K) Only
                                u3 = Residue
                                RemainStr = Mid(RemainStr, Ind + 1)
                                Ind = InStr(RemainStr, delimiter)
                                If Ind > 0 Then
                                    Residue = Left(RemainStr, Ind - 1)     ' UD(units) e.g. ft3 or the EU in case of not UD
                                    u2 = Residue
                                    RemainStr = Mid(RemainStr, Ind + 1)   ' the last is the EU
                                    If Len(RemainStr) > 0 Then
                                        ' The gating matches the single-field form, except that
                                        ' the three UD fields are written only in these first two
                                        ' cases; the bulk-run and TM2 paths below update
                                        ' VolFlowUnits alone.
                                        If (MainForm.SyncAllActive = False And MainForm.RunAllPIupdateActive = False) Then
                                            allGiDevices(MainForm.CurDevInd).VolFlowUnits = u4
                                            MainForm.ToolStripStatusLabel13.Text = "EU:" & u4
                                            allGiDevices(MainForm.CurDevInd).UDUnitUseDensity = RemainStr
                                            allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = u2
                                            allGiDevices(MainForm.CurDevInd).UDUnitKfactor = u3
                                        ElseIf MainForm.RunAllPIupdateActive = False Then
                                            If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                                allGiDevices(MainForm.CurDevInd).VolFlowUnits = u4
                                                MainForm.ToolStripStatusLabel13.Text = "EU:" & u4
                                                allGiDevices(MainForm.CurDevInd).UDUnitUseDensity = RemainStr
                                                allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = u2
                                                allGiDevices(MainForm.CurDevInd).UDUnitKfactor = u3
                                            End If
                                        End If
                                        ' Unlike the single-field form, an unsynchronised bulk run
                                        ' updates the device only when CurDevIndexTmp matches
                                        ' CurDevInd.
                                        If MainForm.RunAllPIupdateActive Then
                                            If MainForm.AllDevSynchronized = False Then
                                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                                    allGiDevices(MainForm.CurDevInd).VolFlowUnits = u4
                                                    MainForm.ToolStripStatusLabel13.Text = "EU:" & u4
                                                End If
                                            End If
                                        End If
                                        If MainForm.RunAllPIupdateActive Then
                                            If MainForm.AllPI_TM2_Request Then
                                                ' The TM2 device gets the units only when its index
                                                ' matches CurDevIndexTmp, yet the request is cleared
                                                ' either way.
                                                If MainForm.CurDevIndexTmp = MainForm.AllPI_TM2_Index Then
                                                    allGiDevices(MainForm.AllPI_TM2_Index).VolFlowUnits = u4
                                                    MainForm.ToolStripStatusLabel13.Text = "EU:" & u4
                                                End If
                                                MainForm.EU_All_PI_Command = ""
                                                MainForm.AllPI_TM2_Request = False
                                            End If
                                        End If
                                    Else
                                        Console.WriteLine("Last Argument#4 is missing for UD EU command")
                                    End If
                                Else
                                    Console.WriteLine("Third Delimiter ',' is missing for UD units command")
                                End If
                            Else
                                Console.WriteLine("Second Delimiter ',' is missing for UD units command")
                            End If
                        Else
                            Console.WriteLine("First Delimiter ',' is missing for UD units command")
                        End If
                    End If
                Else
                    Console.WriteLine("Argument#3 is missing")
                    Exit Function
                End If
            Else
                Console.WriteLine("Command is not: U")
                Exit Function
            End If
        Else    ' Delimiter is missing
            Console.WriteLine("Delimiter ':' is missing")
            Exit Function
        End If

        ' Successful return (identical fields count)
        If Fld = NumOfFields Then Process_U_Message = True
    End Function

#End Region

End Class
