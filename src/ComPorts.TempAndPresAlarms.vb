' Parses text replies from a device's temperature-alarm and pressure-alarm commands and copies the
' values into the current device's entry in allGiDevices, also updating the matching alarm panel
' when one exists. Both functions read the shared myCommandInfo, set earlier for the command that
' was sent, to choose which reply format to expect: Arguments(0) picks the branch and NumOfArg
' must match that branch. Each reply has the form PREFIX:payload. The prefix must equal the
' expected echo, for example TAS or PAB, before anything is stored. A function returns True only
' when a full "s" status reply yields all five fields. Every other branch returns False even when
' it has stored data, so callers cannot use the result to tell a good single-value reply from a
' rejected one.
Imports System.IO.Ports
Imports System.IO

Partial Public Class ComPorts

    'Instantiate an array to store general device information.

    'Instantiate an object to store command and argument to process

    Friend Function Process_TA_Message(ByVal Reply As String) As Boolean

        ' Handles a temperature-alarm reply. mydelim starts as ":" to split the echo prefix from
        ' the payload; the "s" branch later switches it to "," to walk the payload fields. NM
        ' holds the field count a branch expects, and argCount counts the fields actually parsed.
        ' argCount starts at zero because it is a fresh local on every call.
        Dim mydelim As String
        Dim mystring As String
        Dim ma As String
        Dim idx As Integer
        Dim NM As Integer
        Dim argCount As Integer
        Dim myresult = False
        Dim disableTAUpdate As Boolean

        mydelim = ":"
        disableTAUpdate = False

        ' The panel is checked once per call. When it has not been created, device data is still
        ' stored but no panel control is touched, so a reply can be processed with the panel
        ' closed.
        If TempAlarmPanel.panelInstance Is Nothing Then disableTAUpdate = True

        ' Arguments(0) is the subcommand letter of the command that was sent, not anything read
        ' from Reply. If the letter matches no case, or NumOfArg does not fit the chosen case, the
        ' reply is ignored and False is returned.
        Select Case myCommandInfo.Arguments(0)
            Case "s" ' This is the case for stream off of TA.
                If myCommandInfo.NumOfArg = 1 Then
                    ' A full status payload has five comma-separated fields: mode, low limit, high
                    ' limit, delay and latch. argCount must reach this value for the call to
                    ' succeed.
                    NM = 5
                    ' InStr is 1-based and returns 0 when the delimiter is absent. For
                    ' "TAS:E,10,30,5,1", idx is 4, so Left takes "TAS" and Mid takes
                    ' "E,10,30,5,1".
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "TAS" Then
                            mystring = Mid(Reply, idx + 1)
                            ' From here on the payload is consumed one field at a time. Each step
                            ' takes the text before the next comma, then cuts mystring to what
                            ' follows that comma.
                            mydelim = ","
                            idx = InStr(mystring, mydelim)
                            If idx > 0 Then
                                ma = Left(mystring, idx - 1)
                                ' Update UI with the current TA mode 
                                If disableTAUpdate = False Then
                                    ' Only the exact string "E" checks RadioButton1; any other
                                    ' mode text clears it. In this branch the mode only reaches
                                    ' the panel and is not written to allGiDevices.
                                    If ma = "E" Then
                                        TempAlarmPanel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        TempAlarmPanel.GetInstance().RadioButton1.Checked = False
                                    End If
                                End If
                                mystring = Mid(mystring, idx + 1)
                                argCount = argCount + 1

                                idx = InStr(mystring, mydelim)
                                If idx > 0 Then
                                    ma = Left(mystring, idx - 1)
                                    ' The limits are stored as the raw text received, with no
                                    ' numeric check, so "abc" would be saved unchanged.
                                    allGiDevices(MainForm.CurDevInd).LowTempAlarmLimit = ma
                                    If disableTAUpdate = False Then TempAlarmPanel.GetInstance().txtAlarmLTL.Text = ma
                                    mystring = Mid(mystring, idx + 1)
                                    argCount = argCount + 1

                                    idx = InStr(mystring, mydelim)
                                    If idx > 0 Then
                                        ma = Left(mystring, idx - 1)
                                        allGiDevices(MainForm.CurDevInd).HighTempAlarmLimit = ma
                                        If disableTAUpdate = False Then TempAlarmPanel.GetInstance().txtAlarmHTL.Text = ma
                                        mystring = Mid(mystring, idx + 1)
                                        argCount = argCount + 1

                                        ' The delay field must be followed by a comma because the
                                        ' latch comes after it. A reply that ends right after the
                                        ' delay, such as "TAS:E,10,30,5", stops here with
                                        ' "Argument#5 is missing".
                                        idx = InStr(mystring, mydelim)
                                        If idx > 0 Then
                                            If Len(mystring) > 0 Then
                                                ma = Left(mystring, idx - 1)
                                                allGiDevices(MainForm.CurDevInd).TempAlarmDelay = ma
                                                ' Val turns the leading numeric part of the text
                                                ' into a Double, so "5s" gives 5 and "x" gives 0.
                                                ' The result must lie inside the control's Minimum
                                                ' and Maximum, because NumericUpDown throws when
                                                ' Value is set outside that range.
                                                If disableTAUpdate = False Then TempAlarmPanel.GetInstance().NumericUpDown1.Value = Val(ma)
                                                argCount = argCount + 1
                                                mystring = Mid(mystring, idx + 1)

                                                ' The latch is whatever remains after the last
                                                ' comma, so "1,extra" would be read by Val as 1 and
                                                ' still latch.
                                                If Len(mystring) > 0 Then
                                                    ma = mystring
                                                    ' Only a value of exactly 1 sets the latch. "0", "2"
                                                    ' and non-numeric text all clear it. With
                                                    ' "TAS:E,10,30,5,1" this is the fifth field, so
                                                    ' argCount reaches 5.
                                                    If Val(ma) = 1.0 Then
                                                        allGiDevices(MainForm.CurDevInd).TempAlarmLatch = True
                                                        If disableTAUpdate = False Then TempAlarmPanel.GetInstance().CheckBox3.Checked = True
                                                    Else
                                                        allGiDevices(MainForm.CurDevInd).TempAlarmLatch = False
                                                        If disableTAUpdate = False Then TempAlarmPanel.GetInstance().CheckBox3.Checked = False
                                                    End If
                                                    argCount = argCount + 1
                                                Else
                                                    Console.WriteLine("Argument#6 is missing")
                                                    Return myresult
                                                End If
                                            Else
                                                Console.WriteLine("Argument#5 is missing")
                                                Return myresult
                                            End If
                                        Else
                                            Console.WriteLine("Argument#5 is missing")
                                            Return myresult
                                        End If
                                    Else
                                        Console.WriteLine("Argument#4 is missing")
                                        Return myresult
                                    End If
                                Else
                                    Console.WriteLine("Argument#3 is missing")
                                    Return myresult
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: ta")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                    ' Each failure inside the nested checks has already returned. Reaching here
                    ' therefore means all five increments ran, so with NM at 5 this comparison
                    ' succeeds for every reply that got this far.
                    If argCount = NM Then
                        myresult = True
                    End If
                End If
            ' Handles the TAB reply, whose payload is the latch flag alone. It requires NumOfArg
            ' of 2, presumably the letter plus the value sent. Val(payload) = 1 latches, so
            ' "TAB:1" sets True and "TAB:0" sets False. The panel is not updated and the result
            ' stays False.
            Case "b" ' This is the case for stream On and Off of TA.
                If myCommandInfo.NumOfArg = 2 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "TAB" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                If Val(mystring) = 1 Then
                                    allGiDevices(MainForm.CurDevInd).TempAlarmLatch = True
                                Else
                                    allGiDevices(MainForm.CurDevInd).TempAlarmLatch = False
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,B")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If
            ' Handles the TAA reply carrying the alarm delay alone. It shares the NumOfArg and
            ' prefix checks of the "b" branch.
            Case "a"
                If myCommandInfo.NumOfArg = 2 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "TAA" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                ' Negative delays are dropped silently. Text that Val cannot read
                                ' counts as 0 and is stored as given, so "TAA:abc" saves "abc".
                                If Val(mystring) >= 0 Then
                                    allGiDevices(MainForm.CurDevInd).TempAlarmDelay = mystring
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,A")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If
            ' For the enable and disable subcommands, the echo prefix is plain "TA" and the
            ' payload must be non-empty. In this function nothing is stored from it, so the branch
            ' only checks the format and returns False.
            Case "E", "D"
                'Syntax: ta                         !Enable Temperature Alarms
                If myCommandInfo.NumOfArg = 1 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "TA" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,E or TA,D")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If
            ' The prefix in the reply, not the subcommand letter, decides which limit is written.
            ' With Arguments(0) = "h", the reply "TAL:5" still sets LowTempAlarmLimit to "5". The
            ' payload is stored as raw text and may be empty.
            Case "h", "l"
                If myCommandInfo.NumOfArg = 2 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        mystring = Mid(Reply, idx + 1)
                        If ma = "TAH" Then
                            allGiDevices(MainForm.CurDevInd).HighTempAlarmLimit = mystring
                        ElseIf ma = "TAL" Then
                            allGiDevices(MainForm.CurDevInd).LowTempAlarmLimit = mystring
                        Else
                            Console.WriteLine("Command is not: TA,H or TA,L")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                Else
                    ' This is the only branch that reports a wrong NumOfArg; the other branches
                    ' skip the reply silently in that case.
                    Console.WriteLine("Wrong number of arguments")
                    Return myresult
                End If

            ' This branch checks the TAR prefix and that a payload is present. The N/L/H/D
            ' comparison has an empty body, so any non-empty payload ends the same way and nothing
            ' is stored.
            Case "r"  'Secondary command for tar. It is equivalent to ta command
                If myCommandInfo.NumOfArg = 1 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "TAR" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                If mystring = "N" Or mystring = "L" Or mystring = "H" Or mystring = "D" Then
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,R")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If


            ' Unrecognised subcommand letters fall through with myresult still False.
            Case Else
        End Select


        Return myresult
    End Function

    ''' <summary>
    ''' Handles a pressure-alarm reply and mirrors Process_TA_Message branch for branch, with PA
    ''' prefixes and the Pres fields of allGiDevices. It differs in three ways: the mode is stored,
    ''' the E/D payload is stored as the mode, and every pressure limit is divided by 6894.757 and
    ''' formatted before being saved.
    ''' </summary>
    Friend Function Process_PA_Message(ByVal Reply As String) As Boolean

        Dim mydelim As String
        Dim mystring As String
        Dim ma As String
        Dim idx As Integer
        Dim NM As Integer
        Dim argCount As Integer
        Dim myresult = False
        Dim disablePAUpdate As Boolean

        mydelim = ":"
        disablePAUpdate = False

        ' As with the temperature panel, a missing panel disables every UI write in this call but
        ' not the device updates.
        If PresAlarmPanel.panelInstance Is Nothing Then disablePAUpdate = True

        ' The branch is chosen by the subcommand letter of the command sent, through the shared
        ' myCommandInfo. NumOfArg must match the branch, or the reply is skipped and False is
        ' returned.
        Select Case myCommandInfo.Arguments(0)
            Case "s" ' This is the case for stream off of PA.
                If myCommandInfo.NumOfArg = 1 Then
                    NM = 5
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "PAS" Then
                            mystring = Mid(Reply, idx + 1)
                            mydelim = ","
                            idx = InStr(mystring, mydelim)
                            If idx > 0 Then
                                ma = Microsoft.VisualBasic.Left(mystring, idx - 1)
                                ' Unlike the temperature branch, the raw mode text is saved to the
                                ' device before the radio button is set. Only "E" checks
                                ' RadioButton1.
                                allGiDevices(MainForm.CurDevInd).PresAlarmMode = ma
                                If disablePAUpdate = False Then
                                    If ma = "E" Then
                                        PresAlarmPanel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        PresAlarmPanel.GetInstance().RadioButton1.Checked = False
                                    End If
                                End If
                                mystring = Mid(mystring, idx + 1)
                                argCount = argCount + 1

                                idx = InStr(mystring, mydelim)
                                If idx > 0 Then
                                    ma = Microsoft.VisualBasic.Left(mystring, idx - 1)
                                    Dim temp1_PA As Double
                                    ' The raw low limit is divided by 6894.757 before storage. For
                                    ' example, "68947.57" gives exactly 10. Val treats unreadable
                                    ' text as 0.
                                    temp1_PA = Val(ma) / 6894.757
                                    ' The "####.###" pattern rounds to three decimals and prints
                                    ' no forced digits. 10 becomes "10", 0.5 becomes ".5", and 0
                                    ' becomes an empty string, so a zero limit shows as a blank
                                    ' field on the panel and in the stored value.
                                    allGiDevices(MainForm.CurDevInd).LowPresAlarmLimit = Format$(temp1_PA, "####.###")   'Value displayed by TA commands on MainForm and Pressure ALarm panel limited to 3 decimal places
                                    If disablePAUpdate = False Then PresAlarmPanel.GetInstance().txtAlarmLPL.Text = Format$(temp1_PA, "####.###")
                                    mystring = Mid(mystring, idx + 1)
                                    argCount = argCount + 1

                                    idx = InStr(mystring, mydelim)
                                    If idx > 0 Then
                                        ma = Microsoft.VisualBasic.Left(mystring, idx - 1)
                                        Dim temp2_PA As Double
                                        ' The high limit goes through the same division and format
                                        ' as the low limit. For example, a raw value of 1234567
                                        ' becomes 179.0588…, stored as "179.059".
                                        temp2_PA = Val(ma) / 6894.757
                                        allGiDevices(MainForm.CurDevInd).HighPresAlarmLimit = Format$(temp2_PA, "####.###")   'Value displayed by TA commands on MainForm and Pressure ALarm panel limited to 3 decimal places
                                        If disablePAUpdate = False Then PresAlarmPanel.GetInstance().txtAlarmHPL.Text = Format$(temp2_PA, "####.###")
                                        mystring = Mid(mystring, idx + 1)
                                        argCount = argCount + 1

                                        idx = InStr(mystring, mydelim)
                                        If idx > 0 Then
                                            If Len(mystring) > 0 Then
                                                ma = Microsoft.VisualBasic.Left(mystring, idx - 1)
                                                allGiDevices(MainForm.CurDevInd).PresAlarmDelay = ma
                                                ' The delay is not converted, unlike the limits. It
                                                ' is stored as received and sent to NumericUpDown1
                                                ' through Val, and it must fall inside that
                                                ' control's range.
                                                If disablePAUpdate = False Then PresAlarmPanel.GetInstance().NumericUpDown1.Value = Val(ma)
                                                argCount = argCount + 1
                                                mystring = Mid(mystring, idx + 1)

                                                If Len(mystring) > 0 Then
                                                    ma = mystring
                                                    ' The latch follows the same rule as the temperature
                                                    ' reply: exactly 1 latches, anything else clears,
                                                    ' and the fifth counted field completes the set.
                                                    If Val(ma) = 1.0 Then
                                                        allGiDevices(MainForm.CurDevInd).PresAlarmLatch = True
                                                        If disablePAUpdate = False Then PresAlarmPanel.GetInstance().CheckBox3.Checked = True
                                                    Else
                                                        allGiDevices(MainForm.CurDevInd).PresAlarmLatch = False
                                                        If disablePAUpdate = False Then PresAlarmPanel.GetInstance().CheckBox3.Checked = False
                                                    End If
                                                    argCount = argCount + 1
                                                Else
                                                    Console.WriteLine("Argument#6 is missing")
                                                    Return myresult
                                                End If
                                            Else
                                                Console.WriteLine("Argument#5 is missing")
                                                Return myresult
                                            End If
                                        Else
                                            Console.WriteLine("Argument#5 is missing")
                                            Return myresult
                                        End If
                                    Else
                                        Console.WriteLine("Argument#4 is missing")
                                        Return myresult
                                    End If
                                Else
                                    Console.WriteLine("Argument#3 is missing")
                                    Return myresult
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: ta")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                    ' As in the temperature parser, only a fully parsed PAS reply gets here.
                    ' argCount is then 5, so this is the one path that returns True.
                    If argCount = NM Then
                        myresult = True
                    End If
                End If
            Case "b" ' This is the case for stream On and Off of PA.
                If myCommandInfo.NumOfArg = 2 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "PAB" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                ' For the PAB reply, a payload of 1 sets PresAlarmLatch and any
                                ' other value clears it. The panel checkbox is left unchanged.
                                If Val(mystring) = 1 Then
                                    allGiDevices(MainForm.CurDevInd).PresAlarmLatch = True
                                Else
                                    allGiDevices(MainForm.CurDevInd).PresAlarmLatch = False
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,B")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If
            Case "a"
                If myCommandInfo.NumOfArg = 2 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "PAA" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                ' A negative delay leaves PresAlarmDelay untouched, and text Val
                                ' cannot read is stored as received, as in the temperature branch.
                                If Val(mystring) >= 0 Then
                                    allGiDevices(MainForm.CurDevInd).PresAlarmDelay = mystring
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,A")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If
            Case "E", "D"
                If myCommandInfo.NumOfArg = 1 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "PA" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                ' Here the whole payload after "PA:" becomes the mode text, so
                                ' "PA:E" stores "E". That is the same value the status branch
                                ' compares against to check RadioButton1.
                                allGiDevices(MainForm.CurDevInd).PresAlarmMode = mystring
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,E or PA,D")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If
            Case "h", "l"
                If myCommandInfo.NumOfArg = 2 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        mystring = Mid(Reply, idx + 1)
                        If ma = "PAH" Then
                            Dim PresHAlarmLimitTemp As Double
                            ' Single-limit replies use the same division and "####.###" formatting
                            ' as the status reply, so both paths store limits in the same form. An
                            ' empty payload gives 0 and is stored as an empty string.
                            PresHAlarmLimitTemp = Val(mystring) / 6894.757
                            allGiDevices(MainForm.CurDevInd).HighPresAlarmLimit = Format$(PresHAlarmLimitTemp, "####.###")
                        ElseIf ma = "PAL" Then
                            Dim PresLAlarmLimitTemp As Double
                            PresLAlarmLimitTemp = Val(mystring) / 6894.757
                            allGiDevices(MainForm.CurDevInd).LowPresAlarmLimit = Format$(PresLAlarmLimitTemp, "####.###")
                        Else
                            Console.WriteLine("Command is not: PA,H or PA,L")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                Else
                    Console.WriteLine("Wrong number of arguments")
                    Return myresult
                End If

            Case "r"  'Secondary command for tar. It is equivalent to ta command
                If myCommandInfo.NumOfArg = 1 Then
                    NM = 1
                    idx = InStr(Reply, mydelim)
                    If idx > 0 Then
                        ma = Microsoft.VisualBasic.Left(Reply, idx - 1)
                        If ma = "PAR" Then
                            mystring = Mid(Reply, idx + 1)
                            If Len(mystring) > 0 Then
                                ' The N/L/H/D test has an empty body, so PAR replies are only
                                ' checked for prefix and a non-empty payload, and nothing is
                                ' stored.
                                If mystring = "N" Or mystring = "L" Or mystring = "H" Or mystring = "D" Then
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return myresult
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,R")
                            Return myresult
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return myresult
                    End If
                End If


            Case Else
        End Select

        ' False unless the "s" branch above parsed all five fields.
        Return myresult
    End Function

End Class
