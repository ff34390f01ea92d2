' Parses a device's text replies to the SC and FT sub-commands, checks each field, and copies the
' values into the record of the currently selected device and, when the matching DSP panel is
' open, into that panel's controls. Each function reads the sub-command letter from the shared
' myCommandInfo and splits the reply at ":" for the header and then at "," for the fields. A field
' is counted only once it is accepted. The function returns True only when the count equals the
' number of fields expected for that sub-command. Any malformed or out-of-range part writes a
' console message and returns False at once, so fields already stored before that point stay in
' the device record.
Imports System.Runtime.InteropServices
Imports System.Timers
Imports System.IO.File
Imports CommunicationUtility.UtilityClass
Imports custUtilities
Imports CommunicationUtility.SAMCinterface
Imports CommunicationUtility.USBdeviceInterface

Partial Public Class ComPorts

#Region " ** Declarations & Definitions */ "
    '*******************************************************
    '*** Common Global Vareables used for All devices **___
    '*******************************************************
#End Region  'Declarations***

#Region "Process Reply to Individual Commands"

    ''' ********************************************************************************************
    ''' <devNickName>PWM_NRF</devNickName>
    ''' <summary>
    ''' Processes reply to SC command and populates control fields with Success/Error indication 
    ''' </summary>
    ''' <param name="Reply"></param> 
    ''' <returns>
    ''' Success/Error indication 
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function Process_SC_Message(ByVal Reply As String) As Boolean
        ' The result starts False, and each early Return hands back this unchanged value; only the
        ' count comparison at the end can set it to True.
        Dim SCisSet As Boolean = False

        Dim sTmp, Reply2 As String, StopPosition As String
        ' Counts accepted fields; as a VB Integer it starts at 0, and each case adds one per field
        ' it accepts.
        Dim IndexOfArgument As Integer                        'Index into command array
        Dim End_Pos As Integer

        Dim SCpanelIsClosed As Boolean
        ' Holds the number of fields the chosen case expects; if Arguments(0) matches no case,
        ' both counters stay 0 and the function returns True without reading the reply.
        Dim NumOfCommands As Integer
        Dim dataVal As Integer

        ' The first delimiter ends the three-letter header; in the F case it switches to "," for
        ' the fields that follow.
        StopPosition = ":"
        SCpanelIsClosed = False
        ' This flag is True when no DSP panel instance exists, so each "SCpanelIsClosed = False"
        ' test below means the panel is present and its controls may be written.
        SCpanelIsClosed = PWM_DSP_Panel.panelInstance Is Nothing
        ' The sub-command letter is compared against lower-case letters, and each case checks the
        ' reply header that belongs to it.
        Select Case myCommandInfo.Arguments(0)          'Check which command it is

            '................................................
            ' Process SC,F
            '................................................
            Case "f"
                ' F is the only SC reply that carries three comma-separated fields.
                NumOfCommands = 3
                ' Reply: SCF:50:1000:120

                End_Pos = InStr(Reply, StopPosition)
                ' InStr is 1-based and returns 0 when nothing is found; for "SCF:16,100,5" End_Pos
                ' is 4, Left gives "SCF" and Mid from 5 gives "16,100,5".
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "SCF" Then     ' command header is OK
                        Reply2 = Mid(Reply, End_Pos + 1)   'F command is OK
                        ' From here on the fields are split at commas.
                        StopPosition = ","

                        End_Pos = InStr(Reply2, StopPosition)
                        If End_Pos > 0 Then
                            sTmp = Left(Reply2, End_Pos - 1)            'Is 1st argument
                            ' The raw text goes into the device record before any range test; that
                            ' test only decides the panel write and the early return, so the
                            ' record keeps the reply's value either way.
                            allGiDevices(MainForm.CurDevInd).PWM_NRF_NumSampl = sTmp
                            ' Panel controls are written, and the range is tested, only when
                            ' NumOfArg is 1 and the panel exists; otherwise the field is counted
                            ' without a range check.
                            If (myCommandInfo.NumOfArg = 1) Then
                                If SCpanelIsClosed = False Then
                                    ' Val reads the leading numeric part of the text, so "16"
                                    ' gives 16, and non-numeric text gives 0, which fails this 1
                                    ' to 32 test.
                                    If Val(sTmp) <= 32 And Val(sTmp) >= 1 Then  'Check if value is within the range
                                        PWM_DSP_Panel.GetInstance().numNRF_SN.Value = Val(sTmp)
                                    Else
                                        Console.WriteLine("Value of NRF_NumSamples out of range.")
                                        Return SCisSet
                                    End If
                                End If
                            End If
                            ' Removes the first field and its comma, so "16,100,5" becomes "100,5"
                            ' for the next search.
                            Reply2 = Mid(Reply2, End_Pos + 1)
                            IndexOfArgument += 1

                            ' A comma must follow the second field; a reply such as "SCF:16,100"
                            ' leaves "100" here with no comma and ends with "Argument#2 is
                            ' missing".
                            End_Pos = InStr(Reply2, StopPosition)
                            If End_Pos > 0 Then
                                sTmp = Left(Reply2, End_Pos - 1)            'Is 2nd argument
                                allGiDevices(MainForm.CurDevInd).PWM_NRF_TimeLimit = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If SCpanelIsClosed = False Then
                                        If Val(sTmp) <= 199 And Val(sTmp) >= 0 Then  'Check if value is within the range
                                            PWM_DSP_Panel.GetInstance().numNRF_TL.Value = Val(sTmp)
                                        Else
                                            Console.WriteLine("Value of NRF_TimeLimit out of range.")
                                            Return SCisSet
                                        End If
                                    End If
                                End If

                                ' The third field is everything after the second comma, so "100,5"
                                ' yields "5"; it can itself contain further commas.
                                sTmp = Mid(Reply2, End_Pos + 1)
                                IndexOfArgument += 1
                                End_Pos = InStr(Reply2, StopPosition)
                                If Len(sTmp) > 0 Then
                                    allGiDevices(MainForm.CurDevInd).PWM_NRF_ErrorLimit = sTmp
                                    If (myCommandInfo.NumOfArg = 1) Then
                                        If SCpanelIsClosed = False Then
                                            ' The upper bound is exclusive, so 9.9 passes and 10
                                            ' fails; the text is put into the text box unchanged
                                            ' rather than as a number.
                                            If Val(sTmp) < 10 And Val(sTmp) >= 0 Then  'Check if value is within the range
                                                PWM_DSP_Panel.GetInstance().txtNRF_EL.Text = sTmp
                                            Else
                                                Console.WriteLine("Value of NRF_ErrorLimit out of range.")
                                                Return SCisSet 'We are not done: stop processing and return
                                            End If
                                        End If
                                    End If
                                    ' With all three fields accepted the count reaches 3, which
                                    ' matches NumOfCommands, so the function returns True.
                                    IndexOfArgument += 1

                                Else
                                    Console.WriteLine("Argument#3 is missing")
                                    Return SCisSet
                                End If
                            Else
                                Console.WriteLine("Argument#2 is missing")
                                Return SCisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return SCisSet
                        End If
                    Else
                        Console.WriteLine("Command is not:SC,F")
                        Return SCisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SCisSet
                End If
                '................................................
                ' Process SC,M
                '................................................
            Case "m"
                ' M, D and L replies each carry one field after the header, such as "SCD:100".
                NumOfCommands = 1
                ' Reply: SCM:N or F or A

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "SCM" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)
                        If Len(sTmp) > 0 Then
                            ' Only the exact one-letter codes are accepted, so text such as "NA"
                            ' or a trailing space fails this test.
                            If sTmp = "N" Or sTmp = "F" Or sTmp = "A" Then
                                allGiDevices(MainForm.CurDevInd).PWM_VortexFreqSource = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If SCpanelIsClosed = False Then
                                        ' The code is turned into a list index: N gives 0, F gives
                                        ' 1, A gives 2.
                                        If sTmp = "N" Then
                                            dataVal = 0
                                        ElseIf sTmp = "F" Then
                                            dataVal = 1
                                        Else
                                            dataVal = 2
                                        End If
                                        PWM_DSP_Panel.GetInstance().ComboBox1.SelectedIndex = dataVal
                                    End If
                                End If
                                IndexOfArgument += 1

                            Else
                                Console.WriteLine("Value of SC Mode is out of range.")
                                Return SCisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return SCisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: SC,M")
                        Return SCisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SCisSet
                End If
                '................................................
                ' Process SC,D
                '................................................
            Case "d"
                NumOfCommands = 1
                ' Reply: SCD:100

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "SCD" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)
                        If Len(sTmp) > 0 Then
                            ' Here the range is checked before anything is stored, so a rejected
                            ' value never reaches the device record; because Val returns 0 for
                            ' non-numeric text, such text passes as 0.
                            If Val(sTmp) >= 0 And Val(sTmp) <= 500 Then
                                allGiDevices(MainForm.CurDevInd).PWM_FlowDamping = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If SCpanelIsClosed = False Then

                                        ' CInt rounds the Val result to even at .5, so "12.5" sets
                                        ' 12 and "13.5" sets 14.
                                        PWM_DSP_Panel.GetInstance().numFlowDamp.Value = CInt(Val(sTmp))

                                    End If
                                End If
                                IndexOfArgument += 1

                            Else
                                Console.WriteLine("Value of Flow Damping is out of range.")
                                Return SCisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return SCisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: SC,D")
                        Return SCisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SCisSet
                End If
                '......................................................
                ' Process SC,L
                '.....................................................
            Case "l"
                NumOfCommands = 1
                ' Reply: SCL:E or D

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "SCL" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)
                        If Len(sTmp) > 0 Then
                            ' E and D are the only values accepted; both are stored as given.
                            If sTmp = "E" Or sTmp = "D" Then
                                allGiDevices(MainForm.CurDevInd).PWM_FlowLinearizer = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If SCpanelIsClosed = False Then
                                        ' E checks the one radio button and D clears it; no second
                                        ' control is set.
                                        If sTmp = "E" Then
                                            PWM_DSP_Panel.GetInstance().RadioButton1.Checked = True
                                        Else
                                            PWM_DSP_Panel.GetInstance().RadioButton1.Checked = False
                                        End If
                                    End If
                                End If
                                IndexOfArgument += 1

                            Else
                                Console.WriteLine("Value of Flow Linearizer is out of range.")
                                Return SCisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return SCisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: SC,L")
                        Return SCisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SCisSet
                End If
        End Select

        ' The only success path is reached when every expected field was counted; each early
        ' Return above skips this line.
        If IndexOfArgument = NumOfCommands Then SCisSet = True
        Return SCisSet
    End Function

    ''' *****************************************************************************************
    ''' <devNickName>FFT</devNickName>
    ''' <summary>
    ''' Processes reply to FT command and populates control fields with Success/Error indication 
    ''' 
    ''' </summary>
    ''' <param name="Reply"></param> 
    ''' <returns>
    ''' Success/Error indication 
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function Process_FT_Message(ByVal Reply As String) As Boolean
        ' Follows the same pattern as Process_SC_Message: False by default, one count per accepted
        ' field, and True only when the count matches the expected number.
        Dim FTisSet As Boolean = False
        Dim sTmp, Reply2 As String, StopPosition As String
        Dim IndexOfArgument As Integer                        'Index into command array
        Dim End_Pos As Integer                        'position of 2nd colun
        Dim FTpanelIsClosed As Boolean
        Dim NumOfCommands As Integer

        StopPosition = ":"            'Yes the first stop is ":"
        FTpanelIsClosed = False
        ' This flag is True when no FFT panel instance exists, so each "FTpanelIsClosed = False"
        ' test below means the panel is present and its controls may be written.
        FTpanelIsClosed = FFT_DSP_Panel.panelInstance Is Nothing
        ' The sub-command letter in myCommandInfo picks the case; an unmatched letter leaves both
        ' counters at 0, so the function returns True.
        Select Case myCommandInfo.Arguments(0)           'Check which command it is

            '................................................
            ' Process FT,A
            '................................................
            Case "a"
                ' A carries two fields, the mode and the target level, for example "FTA:A,100".
                NumOfCommands = 2
                ' Reply: FTA:0,100

                End_Pos = InStr(Reply, StopPosition)
                ' For "FTA:A,100" the header is "FTA" and Reply2 becomes "A,100", which is then
                ' split at the comma.
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "FTA" Then     ' command header is OK
                        Reply2 = Mid(Reply, End_Pos + 1)   'which is the rest of reply
                        StopPosition = ","

                        End_Pos = InStr(Reply2, StopPosition)
                        If End_Pos > 0 Then
                            sTmp = Left(Reply2, End_Pos - 1)            'Is 1st argument
                            ' The mode is stored without a check; in the panel, "A" selects
                            ' "Automatic" and any other value selects "Manual".
                            allGiDevices(MainForm.CurDevInd).FFT_AttMode = sTmp
                            If (myCommandInfo.NumOfArg = 1) Then
                                If FTpanelIsClosed = False Then
                                    If sTmp = "A" Then
                                        FFT_DSP_Panel.GetInstance().ComboBox2.SelectedItem = "Automatic"
                                    Else
                                        FFT_DSP_Panel.GetInstance().ComboBox2.SelectedItem = "Manual"
                                    End If
                                End If
                            End If
                            ' The second field is all the text after the first comma, "100" in the
                            ' example.
                            sTmp = Mid(Reply2, End_Pos + 1)
                            IndexOfArgument += 1
                            If Len(sTmp) > 0 Then
                                allGiDevices(MainForm.CurDevInd).FFT_TargetLevel = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If FTpanelIsClosed = False Then
                                        ' As in SC F, the level is already stored before this
                                        ' test, which is made only on the panel-update path.
                                        If Val(sTmp) <= 4095 And Val(sTmp) >= 0 Then  'Check if value is within the range
                                            FFT_DSP_Panel.GetInstance().numFFT_TL.Value = Val(sTmp)
                                        Else
                                            Console.WriteLine("Value of FFT Target Level out of range.")
                                            Return FTisSet
                                        End If
                                    End If
                                End If
                                IndexOfArgument += 1

                            Else
                                Console.WriteLine("Argument#2 is missing")
                                Return FTisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return FTisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: FT,A")
                        Return FTisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return FTisSet
                End If
                '................................................
                ' Process FT,S
                '................................................
            Case "s"
                ' NumOfCommands is 2 for the query, and 1 for the set form, whose reply is the rate
                ' alone.
                NumOfCommands = 2
                ' Reply: FTS:0 or 5 or 1,0.6

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "FTS" Then     ' command header is OK
                        Reply2 = Mid(Reply, End_Pos + 1)   'which is the rest of reply
                        ' With NumOfArg = 1 the reply must hold the rate and a second field, for
                        ' example "FTS:1,0.6", which gives rate "1", label text "0.6" and a count
                        ' of 2.
                        If myCommandInfo.NumOfArg = 1 Then   'So this is with arguments ( if arguments were passed
                            StopPosition = ","
                            End_Pos = InStr(Reply2, StopPosition)
                            If End_Pos > 0 Then
                                sTmp = Left(Reply2, End_Pos - 1)            'Is 1st argument
                                ' The rate must be 0 to 5, and the panel uses it directly as the
                                ' list's selected index.
                                If Val(sTmp) >= 0 And Val(sTmp) <= 5 Then  'Check if value is within the range
                                    allGiDevices(MainForm.CurDevInd).FFT_SampleRate = sTmp
                                    If (myCommandInfo.NumOfArg = 1) Then
                                        If FTpanelIsClosed = False Then
                                            FFT_DSP_Panel.GetInstance().ComboBox1.SelectedIndex = Val(sTmp)
                                        End If
                                    End If
                                    IndexOfArgument += 1
                                    sTmp = Mid(Reply2, End_Pos + 1)
                                    If Len(sTmp) > 0 Then
                                        ' The second field is shown only in the label and is not
                                        ' stored in the device record; if the panel is closed the
                                        ' field is still counted.
                                        If FTpanelIsClosed = False Then
                                            FFT_DSP_Panel.GetInstance().lblSR.Text = sTmp 'I'll use this label if there is no sample rate input box
                                        End If
                                        IndexOfArgument += 1
                                    Else
                                        Console.WriteLine("Data Field #2 is missing")
                                        Return FTisSet
                                    End If
                                Else
                                    Console.WriteLine("Value of FFT Sample Rate is out of range.")
                                    Return FTisSet
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return FTisSet
                            End If
                        Else
                            ' Any other NumOfArg expects the rate alone, so the expected count
                            ' drops to 1; "FTS:3" stores "3" and returns True.
                            NumOfCommands = 1
                            ' Val stops at the first comma, so a two-field reply such as "1,0.6"
                            ' reaching this branch passes as rate 1 and is stored as the whole
                            ' text "1,0.6".
                            If Val(Reply2) >= 0 And Val(Reply2) <= 5 Then  'Check if value is within the range
                                allGiDevices(MainForm.CurDevInd).FFT_SampleRate = Reply2
                                IndexOfArgument += 1
                            Else
                                Console.WriteLine("Value of FFT Sample Rate is out of range.")
                                Return FTisSet
                            End If

                        End If
                    Else
                        Console.WriteLine("Command is not: FT,S")
                        Return FTisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return FTisSet
                End If

                '................................................
                ' Process FT,T
                '................................................
            Case "t"
                ' T carries one field, the trigger level, with the same 0 to 4095 range as the
                ' target level.
                NumOfCommands = 1
                ' Reply: FTT:0 to 4095

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "FTT" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)   'which is the rest of reply
                        If Len(sTmp) > 0 Then
                            ' The check comes before storing, so an out-of-range trigger level is
                            ' neither recorded nor shown.
                            If Val(sTmp) >= 0 And Val(sTmp) <= 4095 Then  'Check if value is within the range
                                allGiDevices(MainForm.CurDevInd).FFT_TriggerLevel = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If FTpanelIsClosed = False Then

                                        ' CInt rounds any fractional text to the nearest integer,
                                        ' with .5 going to even, before it goes into the control.
                                        FFT_DSP_Panel.GetInstance().numFFTtrigLevel.Value = CInt(Val(sTmp))

                                    End If
                                End If
                                IndexOfArgument += 1

                            Else
                                Console.WriteLine("Value of FFT Trigger Level is out of range.")
                                Return FTisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return FTisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: FT,T")
                        Return FTisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return FTisSet
                End If

                '................................................
                ' Process FT,N
                '................................................
            Case "n"
                NumOfCommands = 1
                ' Reply:FTN:0 to 4095

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "FTN" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)   'which is the rest of reply
                        If Len(sTmp) > 0 Then
                            If Val(sTmp) >= 0 And Val(sTmp) <= 4095 Then  'Check if value is within the range
                                ' The noise threshold follows the same check-then-store order and
                                ' the same 0 to 4095 range as the trigger level.
                                allGiDevices(MainForm.CurDevInd).FFT_NoizeThresh = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If FTpanelIsClosed = False Then
                                        FFT_DSP_Panel.GetInstance().numFFT_MNT.Value = CInt(Val(sTmp))
                                    End If
                                End If
                                IndexOfArgument += 1
                            Else
                                Console.WriteLine("Value of FFT Minimum Noize Threshold is out of range.")
                                Return FTisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return FTisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: FT,N")
                        Return FTisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return FTisSet
                End If

                '................................................
                ' Process FT,m
                '................................................
            Case "m"
                ' M carries one E or D flag.
                NumOfCommands = 1
                ' Reply: FTM:E <CR>

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "FTM" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)   'which is the rest of reply
                        If Len(sTmp) > 0 Then
                            ' Unlike the other FT cases, an accepted M value is not written to the
                            ' device record; only the panel shows it.
                            If sTmp = "E" Or sTmp = "D" Then  'Check if value is within the range
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If FTpanelIsClosed = False Then
                                        If sTmp = "E" Then
                                            FFT_DSP_Panel.GetInstance().RadioButton1.Checked = True
                                        Else
                                            FFT_DSP_Panel.GetInstance().RadioButton1.Checked = False
                                        End If
                                    End If
                                End If
                                IndexOfArgument += 1
                            Else
                                Console.WriteLine("Value of FFT Mode is out of range.")
                                Return FTisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return FTisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: FT,M")
                        Return FTisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return FTisSet
                End If

                '................................................
                ' Process FT,D
                '.................................................
            Case "d"
                NumOfCommands = 1
                ' Reply: FTD:E <CR>

                End_Pos = InStr(Reply, StopPosition)
                If End_Pos > 0 Then
                    sTmp = Left(Reply, End_Pos - 1)
                    If sTmp = "FTD" Then     ' command header is OK
                        sTmp = Mid(Reply, End_Pos + 1)   'which is the rest of reply
                        If Len(sTmp) > 0 Then
                            If sTmp = "E" Or sTmp = "D" Then  'Check if value is within the range
                                ' The damping flag is stored as "E" or "D"; in the panel it sets
                                ' RadioButton4, not the RadioButton1 that M uses.
                                allGiDevices(MainForm.CurDevInd).FFT_DampingMode = sTmp
                                If (myCommandInfo.NumOfArg = 1) Then
                                    If FTpanelIsClosed = False Then
                                        If sTmp = "E" Then
                                            FFT_DSP_Panel.GetInstance().RadioButton4.Checked = True
                                        Else
                                            FFT_DSP_Panel.GetInstance().RadioButton4.Checked = False
                                        End If
                                    End If
                                End If
                                IndexOfArgument += 1
                            Else
                                Console.WriteLine("Value of FFT Damping Mode is out of range.")
                                Return FTisSet
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return FTisSet
                        End If
                    Else
                        Console.WriteLine("Command is not: FT,D")
                        Return FTisSet
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return FTisSet
                End If

        End Select

        ' True only when every expected field was counted; for S the expected count has already
        ' been changed to match the reply form.
        If IndexOfArgument = NumOfCommands Then FTisSet = True
        Return FTisSet
    End Function


#End Region  'Process Individual Commands'

End Class
