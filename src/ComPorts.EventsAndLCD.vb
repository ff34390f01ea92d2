' Parses the device's replies to the DE, DM, DL, SL and L commands and copies their values into
' the current device record and onto whichever settings panel is still open. Most replies have the
' form prefix, colon, data. Each function first captures whether its panel's panelInstance is
' Nothing, then checks the colon, the prefix and each data field in turn, counting accepted fields
' in StatesFound. A reply counts as complete only when StatesFound equals NumOfStates, which the
' arguments in myCommandInfo select, so myCommandInfo must describe the command that this reply
' answers before any of these functions is called. Hex fields are turned into bit masks, and each
' bit drives one label or check box.
Imports System.Math

Partial Public Class ComPorts

    ''' <summary>
    ''' Returns True when a DE reply carries its one hex field. The same parsing runs when the
    ''' command had no arguments or had "r" as Arguments(0). Any other first argument matches
    ''' neither branch, so StatesFound stays 0 and the function returns False without reading the
    ''' reply. Bits 0 to 13 each drive one AER_Panel.Ulabels entry, so that panel must hold at least
    ''' 14 labels.
    ''' </summary>
    Friend Function Process_DE_Message(ByVal Reply As String) As Boolean
        Dim State, MaskInt As Integer
        Dim StatesFound As Integer
        Dim Temp As String
        Dim endIndex As Integer
        Dim AllStatesFound As Boolean = False

        Dim delimiter As String

        'default data field delimiter field
        delimiter = ":"
        Dim TempStr As String

        'flag will be raised if response received after Auto Event Response panel is closed
        Dim bAER_Panel_Closed As Boolean = False

        ' Captured once, before any control is touched, and every later GetInstance access is
        ' guarded by it. A reply that arrives after the panel has closed is still parsed and
        ' counted, but no control is changed.
        bAER_Panel_Closed = AER_Panel.panelInstance Is Nothing

        Dim EventMaskInt As Integer

        Dim maskByte As Byte

        ' A DE reply carries exactly one data field, so accepting that one field makes the reply
        ' complete.
        Dim NumOfStates As Integer = 1

        'Check if there is reply string has description about Errord
        If myCommandInfo.NumOfArg = 0 Then
            ' No arguments
            endIndex = InStr(Reply, delimiter)
            ' InStr is 1-based and returns 0 when the colon is absent. For "DE:1F", endIndex is 3,
            ' Left takes "DE" and Mid takes "1F"; a reply starting with ":" gives an empty prefix
            ' and is rejected as the wrong command.
            If endIndex > 0 Then
                Temp = Left(Reply, endIndex - 1)

                If Temp = "DE" Then
                    ' OK, get data
                    TempStr = Mid(Reply, endIndex + 1)

                    If Len(TempStr) > 0 Then
                        ' TempStr is the door switch state
                        ' The rightmost digit is the number of first switch
                        Temp = "&H" + TempStr
                        ' Prefixing "&H" makes CInt read the field as hexadecimal, so "2005"
                        ' becomes 8197. Text that is not valid hex makes CInt throw rather than
                        ' return False.
                        State = CInt(Temp)

                        ' Error LED - OFF state is Green; ON State is Red
                        If Not bAER_Panel_Closed Then
                            ' Bit n of the state drives label n. A state of 5 shows a red X on
                            ' labels 0 and 2 and a green O on labels 1 and 3 to 13; bits above 13
                            ' are ignored.
                            For maskByte = 0 To 13
                                MaskInt = 1 << maskByte
                                EventMaskInt = MaskInt And State
                                If EventMaskInt > 0 Then
                                    AER_Panel.GetInstance.Ulabels(maskByte).Text = "X"
                                    AER_Panel.GetInstance.Ulabels(maskByte).ForeColor = System.Drawing.Color.Red
                                Else
                                    AER_Panel.GetInstance.Ulabels(maskByte).Text = "O"
                                    AER_Panel.GetInstance.Ulabels(maskByte).ForeColor = System.Drawing.Color.Green
                                End If

                            Next
                        End If 'not AER closed so do below
                        ' Counted whether or not the panel was open, so the return value reports
                        ' only whether the reply parsed.
                        StatesFound += 1
                    Else
                        Console.WriteLine("Data Field #1 is missing")
                        ' Every malformed reply leaves through one of these returns with AllStatesFound
                        ' still False.
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Command is not: DE")
                    Return AllStatesFound
                End If
            Else
                Console.WriteLine("Delimiter ':' is missing")
                Return AllStatesFound
            End If
        ElseIf myCommandInfo.Arguments(0) = "r" Then
            endIndex = InStr(Reply, delimiter)
            If endIndex > 0 Then
                Temp = Left(Reply, endIndex - 1)

                If Temp = "DE" Then
                    ' OK, get data
                    TempStr = Mid(Reply, endIndex + 1)

                    If Len(TempStr) > 0 Then
                        ' TempStr is the door switch state
                        ' The rightmost digit is the number of first switch
                        Temp = "&H" + TempStr
                        State = CInt(Temp)

                        ' Error LED - OFF state is Green; ON State is Red
                        If Not bAER_Panel_Closed Then
                            For maskByte = 0 To 13
                                MaskInt = 1 << maskByte
                                EventMaskInt = MaskInt And State
                                If EventMaskInt > 0 Then
                                    AER_Panel.GetInstance.Ulabels(maskByte).Text = "X"
                                    AER_Panel.GetInstance.Ulabels(maskByte).ForeColor = System.Drawing.Color.Red
                                Else
                                    AER_Panel.GetInstance.Ulabels(maskByte).Text = "O"
                                    AER_Panel.GetInstance.Ulabels(maskByte).ForeColor = System.Drawing.Color.Green
                                End If

                            Next
                        End If 'not AER closed so do below
                        StatesFound += 1
                    Else
                        Console.WriteLine("Data Field #1 is missing")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Command is not: DE")
                    Return AllStatesFound
                End If
            Else
                Console.WriteLine("Delimiter ':' is missing")
                Return AllStatesFound
            End If
        End If
        ' Process DE message

        If StatesFound = NumOfStates Then
            AllStatesFound = True
        End If
        Return AllStatesFound
    End Function

    ''' <summary>
    ''' Reads the one hex field of a DM reply. Only a command sent without arguments copies bits 0
    ''' to 13 onto AER_Panel.chkMask. With arguments, the field is still checked, converted and
    ''' counted, but no check box changes.
    ''' </summary>
    Friend Function Process_DM_Message(ByVal Reply As String) As Boolean
        Dim State, MaskInt As Integer
        Dim StatesFound As Integer
        Dim Temp As String
        Dim endIndex As Integer
        Dim AllStatesFound As Boolean = False

        Dim delimiter As String

        'default data field delimiter field
        delimiter = ":"
        Dim TempStr As String

        'flag will be raised if response received after Auto Event Response panel is closed
        Dim bAER_Panel_Closed As Boolean = False

        ' Read once. If the AER panel closes while the reply is in flight, the check boxes are
        ' left alone and the reply is still judged on its format alone.
        bAER_Panel_Closed = AER_Panel.panelInstance Is Nothing

        Dim EventMaskInt As Integer

        Dim maskByte As Byte

        Dim NumOfStates As Integer = 1

        'Check if there is reply string has description about Errord
        endIndex = InStr(Reply, delimiter)
        If endIndex > 0 Then
            Temp = Left(Reply, endIndex - 1)

            If Temp = "DM" Then
                ' OK, get data
                TempStr = Mid(Reply, endIndex + 1)

                If Len(TempStr) > 0 Then
                    ' TempStr is the door switch state
                    ' The rightmost digit is the number of first switch
                    Temp = "&H" + TempStr
                    ' The conversion runs for every well-formed reply, even when no check box will
                    ' be touched, so a non-hex field throws whatever the argument count.
                    State = CInt(Temp)

                    ' No arguments means the reply reports the current mask, so it is copied onto
                    ' the boxes. For "DM:3", boxes 0 and 1 are checked and boxes 2 to 13 are
                    ' cleared.
                    If myCommandInfo.NumOfArg = 0 Then
                        If Not bAER_Panel_Closed Then
                            For maskByte = 0 To 13
                                MaskInt = 1 << maskByte
                                EventMaskInt = MaskInt And State
                                If EventMaskInt > 0 Then
                                    AER_Panel.GetInstance.chkMask(maskByte).Checked = True
                                Else
                                    AER_Panel.GetInstance.chkMask(maskByte).Checked = False
                                End If
                            Next
                        End If 'AER not closed
                    End If 'NumOfArg = 0
                    ' Counted in every argument case, so a reply to a command that sets the mask
                    ' still returns True when it is well formed.
                    StatesFound += 1
                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return AllStatesFound
                End If
            Else
                Console.WriteLine("Command is not: DM")
                Return AllStatesFound
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return AllStatesFound
        End If

        'ACK only or r

        If StatesFound = NumOfStates Then
            AllStatesFound = True
        End If
        Return AllStatesFound
    End Function

    ''' <summary>
    ''' Follows the same flow as Process_DM_Message, but expects the prefix DL and writes to
    ''' SEM_Panel.chkMask, again only when the command had no arguments. SEM_Panel must therefore
    ''' hold at least 14 check boxes.
    ''' </summary>
    Friend Function Process_DL_Message(ByVal Reply As String) As Boolean
        Dim State, MaskInt As Integer
        Dim StatesFound As Integer
        Dim Temp As String
        Dim endIndex As Integer
        Dim AllStatesFound As Boolean = False

        Dim delimiter As String

        'default data field delimiter field
        delimiter = ":"
        Dim TempStr As String

        'flag will be raised if response received after Sensor Event Mask Panel is closed
        Dim bSEM_Panel_Closed As Boolean = False

        ' Captured once; every later SEM_Panel.GetInstance access below is guarded by this flag.
        bSEM_Panel_Closed = SEM_Panel.panelInstance Is Nothing

        Dim EventMaskInt As Integer

        Dim maskByte As Byte

        Dim NumOfStates As Integer = 1

        'Check if there is reply string has description about Errord
        endIndex = InStr(Reply, delimiter)
        If endIndex > 0 Then
            Temp = Left(Reply, endIndex - 1)

            If Temp = "DL" Then
                ' OK, get data
                TempStr = Mid(Reply, endIndex + 1)

                If Len(TempStr) > 0 Then
                    ' TempStr is the door switch state
                    ' The rightmost digit is the number of first switch
                    Temp = "&H" + TempStr
                    ' Hex conversion, as in the other handlers: "DL:2000" gives 8192, which checks
                    ' only box 13.
                    State = CInt(Temp)

                    ' With arguments, the reply is only validated and counted, and the boxes keep
                    ' whatever the user set.
                    If myCommandInfo.NumOfArg = 0 Then
                        If Not bSEM_Panel_Closed Then
                            For maskByte = 0 To 13
                                MaskInt = 1 << maskByte
                                EventMaskInt = MaskInt And State
                                If EventMaskInt > 0 Then
                                    SEM_Panel.GetInstance.chkMask(maskByte).Checked = True
                                Else
                                    SEM_Panel.GetInstance.chkMask(maskByte).Checked = False
                                End If
                            Next
                        End If 'SEM_Panel not closed already
                    End If 'NumOfArg = 0
                    ' Reaching this line is the only way to make StatesFound equal NumOfStates,
                    ' which is 1.
                    StatesFound += 1
                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return AllStatesFound
                End If
            Else
                Console.WriteLine("Command is not: DL")
                Return AllStatesFound
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return AllStatesFound
        End If

        'ACK only or r

        If StatesFound = NumOfStates Then
            AllStatesFound = True
        End If
        Return AllStatesFound
    End Function
    ''' <summary>
    ''' Parse SL message and execute appropriate action on SEL and SEM panel
    ''' </summary>
    Friend Function Process_SL_Message(ByVal Reply As String) As Boolean
        ' The s, r and l cases write parsed values into allGiDevices(MainForm.CurDevInd) whether
        ' or not a panel is open, so MainForm.CurDevInd must index a valid device before the call.
        ' The s, r and l cases write to SEL_Panel, while the m case with one argument writes to
        ' SEM_Panel.
        Dim State, MaskInt As Integer
        Dim StatesFound As Integer
        Dim Temp As String
        Dim endIndex As Integer
        Dim AllStatesFound As Boolean = False

        Dim delimiter As String

        'default data field delimiter field
        delimiter = ":"
        Dim TempStr As String

        'flag will be raised if response received after Sensor Event Mask Panel is closed
        Dim bSEL_Panel_Closed As Boolean = False, bSEM_Panel_Closed As Boolean = False

        ' Both flags are captured once because one SL reply can touch either panel, depending on
        ' the case.
        bSEL_Panel_Closed = SEL_Panel.panelInstance Is Nothing
        bSEM_Panel_Closed = SEM_Panel.panelInstance Is Nothing

        Dim EL_ArrayLength As Integer

        Dim EventMaskInt As Integer

        Dim maskByte As Byte

        Dim NumOfStates As Integer = -1     'no layout matched yet, so no count can match
        Dim TempInt As Integer
        Dim EL_String As String
        Dim Temp_Index As Integer

        ' Arguments(0) picks the reply layout and NumOfStates, the number of fields a complete
        ' reply must yield: s expects 2, r expects 3 (none for an empty record), m and l expect 1.
        ' An argument not listed here parses nothing.
        Select Case myCommandInfo.Arguments(0)
            ' Expects "SLS:" followed by two comma-separated fields. "SLS:3,1" stores SEL_CI "3"
            ' and SEL_RC "1", and with the panel open it shows 2 in NumericUpDown1; two fields
            ' make StatesFound 2 and the result True.
            Case "s"
                NumOfStates = 2
                'Check if there is reply string has description about Errord
                endIndex = InStr(Reply, delimiter)
                If endIndex > 0 Then
                    Temp = Left(Reply, endIndex - 1)

                    If Temp = "SLS" Then
                        ' OK, get data
                        TempStr = Mid(Reply, endIndex + 1)
                        ' After the prefix, the fields are split on a comma rather than a colon.
                        delimiter = ","
                        endIndex = InStr(TempStr, delimiter)
                        If endIndex > 0 Then
                            Temp = Left(TempStr, endIndex - 1)
                            ' Stored before the panel check, so the device record is current even
                            ' with the panel closed.
                            allGiDevices(MainForm.CurDevInd).SEL_CI = Temp
                            If Not bSEL_Panel_Closed Then
                                SEL_Panel.GetInstance.lblSEL_CI.Text = Temp
                                ' Val reads only the leading digits, so "3x" gives 3 and "x" gives
                                ' 0. The control shows the value minus one when it is positive,
                                ' and 0 stays 0. Setting a Value outside the control's Minimum to
                                ' Maximum range throws ArgumentOutOfRangeException.
                                TempInt = CInt(Val(Temp))
                                If TempInt > 0 Then
                                    SEL_Panel.GetInstance.NumericUpDown1.Value = CInt(Val(Temp)) - 1
                                Else
                                    SEL_Panel.GetInstance.NumericUpDown1.Value = CInt(Val(Temp))
                                End If
                            End If 'SEL_Panel already closed

                            StatesFound += 1
                            ' OK, look for reset condition state
                            Temp = Mid(TempStr, endIndex + 1)
                            If Len(Temp) > 0 Then
                                ' Temp is the Reset Condition state
                                allGiDevices(MainForm.CurDevInd).SEL_RC = Temp

                                If Not bSEL_Panel_Closed Then
                                    SEL_Panel.GetInstance.lblSEL_RC.Text = Temp
                                End If 'SEL_Panel already closed)

                                StatesFound += 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                ' StatesFound is already 1 here, but the early return skips the
                                ' final comparison and reports False.
                                Return AllStatesFound
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: SL,S")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
                ''''''''''''''''''''''''''''''''''''End of sl,s-message
            Case "m"
                NumOfStates = 1
                ' One argument selects the path that writes to SEM_Panel's check boxes. Any other
                ' argument count parses the same reply format and counts the field, but sets no
                ' control.
                If myCommandInfo.NumOfArg = 1 Then
                    '' it means has index field
                    ''so it is real time event
                    'Check if there is reply string has description about Errord
                    endIndex = InStr(Reply, delimiter)
                    If endIndex > 0 Then
                        Temp = Left(Reply, endIndex - 1)

                        If Temp = "SLM" Then
                            ' OK, get data
                            TempStr = Mid(Reply, endIndex + 1)

                            If Len(TempStr) > 0 Then
                                ' TempStr is the mask state
                                ' The rightmost digit is the number of first switch
                                Temp = "&H" + TempStr
                                ' Converted in both sub-paths, so a non-hex field throws in
                                ' either.
                                State = CInt(Temp)

                                If Not bSEM_Panel_Closed Then
                                    ' Sixteen bits are copied here, unlike the fourteen in DM and
                                    ' DL, so SEM_Panel.chkMask needs at least 16 boxes. "SLM:8001"
                                    ' checks boxes 0 and 15 and clears the rest.
                                    For maskByte = 0 To 15
                                        MaskInt = 1 << maskByte
                                        EventMaskInt = MaskInt And State
                                        If EventMaskInt > 0 Then
                                            SEM_Panel.GetInstance.chkMask(maskByte).Checked = True
                                        Else
                                            SEM_Panel.GetInstance.chkMask(maskByte).Checked = False
                                        End If
                                    Next
                                End If 'SEM_Panel already closed
                                StatesFound += 1
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                Return AllStatesFound
                            End If
                        Else
                            Console.WriteLine("Command is not: SL,M")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return AllStatesFound
                    End If
                Else
                    ''it means there is no index field
                    '' so it is EL dump results
                    'Check if there is reply string has description about Errord
                    endIndex = InStr(Reply, delimiter)
                    If endIndex > 0 Then
                        Temp = Left(Reply, endIndex - 1)

                        If Temp = "SLM" Then
                            ' OK, get data
                            TempStr = Mid(Reply, endIndex + 1)

                            If Len(TempStr) > 0 Then
                                ' TempStr is the mask state
                                ' The rightmost digit is the number of first switch
                                Temp = "&H" + TempStr
                                State = CInt(Temp)

                                If Not bSEL_Panel_Closed Then
                                    ' Do nothing now
                                    For maskByte = 0 To 15

                                        MaskInt = 1 << maskByte
                                        EventMaskInt = MaskInt And State

                                    Next
                                End If 'SEM_Panel already closed
                                ' The field is counted even though no control changes on this
                                ' path, so a well-formed reply returns True.
                                StatesFound += 1
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                Return AllStatesFound
                            End If
                        Else
                            Console.WriteLine("Command is not: SL,M")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return AllStatesFound
                    End If

                End If


            Case "r"
                ' Requires two arguments, where the second is the record slot. With any other
                ' count nothing is parsed, NumOfStates stays -1 and the function returns False.
                If myCommandInfo.NumOfArg = 2 Then
                    NumOfStates = 3
                    ' Val of Arguments(1) selects the slot of EL_FromEE.allELRecords to fill. "4"
                    ' fills allELRecords(4), so the array must reach that index.
                    EL_ArrayLength = CInt(Val(myCommandInfo.Arguments(1)))
                    delimiter = "EMPTY"
                    'Check if there is reply string has description about Errord
                    endIndex = InStr(Reply, delimiter)
                    If endIndex > 0 Then
                        ' StatesFound is still 0, so with NumOfStates 0 an empty record returns
                        ' True.
                        NumOfStates = 0     'an empty record has no fields
                        ' The device's last-event fields are cleared; the allELRecords slot itself
                        ' is not written on this path.
                        allGiDevices(MainForm.CurDevInd).SEL_Date = ""
                        allGiDevices(MainForm.CurDevInd).SEL_Time = ""
                        allGiDevices(MainForm.CurDevInd).SEL_Code = ""


                        If Not bSEL_Panel_Closed Then
                            SEL_Panel.GetInstance.lblDate.Text = ""
                            SEL_Panel.GetInstance.lblTime.Text = ""
                            SEL_Panel.GetInstance.lblEventCode.Text = ""
                            SEL_Panel.GetInstance.lblEventDesc.Text = "EMPTY"
                        End If
                        If EL_FromEE.EL_Active Then

                        End If
                    Else
                        'no "empty"
                        ' SL,R, date, time, EV, EVC
                        EL_FromEE.allELRecords(EL_ArrayLength).EventIndex = EL_ArrayLength.ToString
                        ' No prefix is checked on this path. The first space-separated token is
                        ' the date, the second is the time, and the rest holds the event code
                        ' after its second colon. "d1 t1 a:b:7" stores date "d1", time "t1" and
                        ' code "7".
                        delimiter = " "
                        endIndex = InStr(Reply, delimiter)
                        If endIndex > 0 Then
                            Temp = Left(Reply, endIndex - 1)
                            allGiDevices(MainForm.CurDevInd).SEL_Date = Temp

                            EL_FromEE.allELRecords(EL_ArrayLength).EL_Date = Temp

                            If Not bSEL_Panel_Closed Then
                                SEL_Panel.GetInstance.lblDate.Text = Temp
                            End If

                            StatesFound += 1
                            TempStr = Mid(Reply, endIndex + 1)
                            ' The second space is searched for only in the text after the date, so
                            ' endIndex now counts from the start of the time.
                            endIndex = InStr(TempStr, delimiter)
                            If endIndex > 0 Then
                                Temp = Left(TempStr, endIndex - 1)
                                allGiDevices(MainForm.CurDevInd).SEL_Time = Temp

                                EL_FromEE.allELRecords(EL_ArrayLength).EL_Time = Temp

                                If Not bSEL_Panel_Closed Then
                                    SEL_Panel.GetInstance.lblTime.Text = Temp
                                End If
                                StatesFound += 1
                                ' Everything after the second space, spaces included, is treated
                                ' as the code section.
                                Temp = Mid(TempStr, endIndex + 1)
                                If Len(Temp) > 0 Then

                                    delimiter = ":"

                                    ' The code is the text after the second colon of this section.
                                    ' "a:b:7" gives "7", and "a:b:c:7" gives "c:7".
                                    endIndex = InStr(Temp, delimiter)
                                    If endIndex > 0 Then
                                        TempStr = Mid(Temp, endIndex + 1)
                                        Temp_Index = InStr(TempStr, delimiter)
                                        If Temp_Index > 0 Then

                                            Temp = Mid(TempStr, Temp_Index + 1)

                                            ' If nothing follows the second colon, or if the
                                            ' section has no colon at all, nothing more is stored
                                            ' and no message is printed. StatesFound stops at 2,
                                            ' so the function returns False.
                                            If Len(Temp) > 0 Then

                                                allGiDevices(MainForm.CurDevInd).SEL_Code = Temp
                                                EL_FromEE.allELRecords(EL_ArrayLength).EventCode = Temp
                                                ' The description is looked up by Val of the code,
                                                ' so "7" reads EventCodeDesc(7) and a non-numeric
                                                ' code reads index 0. EventCodeDesc must cover every
                                                ' code the device can send.
                                                EL_FromEE.allELRecords(EL_ArrayLength).EventDescription = EventCodeDesc(CInt(Val(Temp)))
                                                If Not bSEL_Panel_Closed Then
                                                    SEL_Panel.GetInstance.lblEventCode.Text = Temp
                                                    SEL_Panel.GetInstance.lblEventDesc.Text = EventCodeDesc(CInt(Val(Temp)))
                                                End If 'SEL_Panel already closed
                                                If EL_FromEE.EL_Active Then

                                                    EL_String = EL_FromEE.allELRecords(EL_ArrayLength).EventIndex + vbTab _
                                                                        + EL_FromEE.allELRecords(EL_ArrayLength).EL_Date + vbTab _
                                                                        + EL_FromEE.allELRecords(EL_ArrayLength).EL_Time + vbTab _
                                                                        + EL_FromEE.allELRecords(EL_ArrayLength).EventCode + vbTab _
                                                                        + EL_FromEE.allELRecords(EL_ArrayLength).EventDescription + vbCrLf
                                                End If 'EL_Active

                                                ' The third field completes the record: 3 matches
                                                ' NumOfStates, so the reply returns True.
                                                StatesFound += 1
                                            End If 'len(temp) > 0
                                        Else
                                            Console.WriteLine("Data Field #3 is missing")
                                            Return AllStatesFound
                                        End If 'Temp_Index > 0
                                    End If 'endIndex > 0
                                Else
                                    Console.WriteLine("Data Field #2 is missing")
                                    Return AllStatesFound
                                End If
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                Return AllStatesFound
                            End If
                        Else
                            Console.WriteLine("Delimiter ':' is missing")
                            Return AllStatesFound
                        End If
                    End If
                    '' done with SL,R case
                End If
            Case "l"

                ' Expects "SLL:" followed by the loop mode letter.
                NumOfStates = 1

                'Check if there is reply string has description about Error
                endIndex = InStr(Reply, delimiter)

                If endIndex > 0 Then

                    Temp = Left(Reply, endIndex - 1)

                    If Temp = "SLL" Then
                        ' OK, get data
                        TempStr = Mid(Reply, endIndex + 1)

                        If Len(TempStr) > 0 Then
                            ' TempStr is the LM (D or E) state
                            If TempStr = "E" Or TempStr = "D" Then

                                ' Stored for any argument count; only the panel update below
                                ' depends on the command having one argument.
                                allGiDevices(MainForm.CurDevInd).SEL_LM = TempStr

                                ' One argument selects the case where the radio pair is updated.
                                ' Both buttons are set explicitly, so exactly one is checked: E
                                ' checks RadioButton1 and D checks RadioButton2.
                                If myCommandInfo.NumOfArg = 1 Then

                                    If Not bSEL_Panel_Closed Then
                                        If TempStr = "E" Then
                                            SEL_Panel.GetInstance.RadioButton1.Checked = True
                                            SEL_Panel.GetInstance.RadioButton2.Checked = False
                                        Else
                                            SEL_Panel.GetInstance.RadioButton1.Checked = False
                                            SEL_Panel.GetInstance.RadioButton2.Checked = True
                                        End If
                                    End If 'SEL_Panel already closed
                                End If
                                StatesFound += 1

                            Else
                                Console.WriteLine("Value of Loop Mode is out of range.")
                                Return AllStatesFound
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: SL,L")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
        End Select

        If StatesFound = NumOfStates Then
            AllStatesFound = True
        End If
        Return AllStatesFound
    End Function
    ''' <summary>
    ''' Handles one-field LCD replies, choosing by Arguments(0) among m, t, c, b and s, and expects
    ''' the prefix "L" followed by that letter in upper case, such as "LC:" for c. In each case a
    ''' panel control is set only when the command had exactly one argument and LCD_Panel is open.
    ''' Any other first argument leaves NumOfStates at -1 and returns False.
    ''' </summary>
    Friend Function Process_L_Message(ByVal Reply As String) As Boolean
        Dim State, MaskInt As Integer
        Dim StatesFound As Integer
        Dim Temp As String
        Dim endIndex As Integer
        Dim AllStatesFound As Boolean = False

        Dim delimiter As String

        'default data field delimiter field
        delimiter = ":"
        Dim TempStr As String

        'flag will be raised if response received after LCD Panel is closed
        Dim bLCD_Panel_Closed As Boolean = False

        ' Captured once; every later LCD_Panel.GetInstance access below is guarded by this flag.
        bLCD_Panel_Closed = LCD_Panel.panelInstance Is Nothing

        Dim EventMaskInt As Integer

        Dim maskByte As Integer

        Dim NumOfStates As Integer = -1     'no layout matched yet, so no count can match

        Select Case myCommandInfo.Arguments(0)
            Case "m"
                NumOfStates = 1
                'Check if there is reply string has description about Errord
                endIndex = InStr(Reply, delimiter)
                If endIndex > 0 Then
                    Temp = Left(Reply, endIndex - 1)
                    If Temp = "LM" Then

                        TempStr = Mid(Reply, endIndex + 1)
                        If Len(TempStr) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                '' check if it is set case
                                If Not bLCD_Panel_Closed Then
                                    ' "S" selects entry 0. Any other non-empty value selects entry
                                    ' 1, so ComboBox1 must hold at least two entries.
                                    If TempStr = "S" Then
                                        LCD_Panel.GetInstance.ComboBox1.SelectedIndex = 0
                                    Else
                                        LCD_Panel.GetInstance.ComboBox1.SelectedIndex = 1
                                    End If
                                End If
                            End If
                            ' Counted for every well-formed reply; only the combo box update
                            ' depends on the argument count.
                            StatesFound += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: L,M")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
            Case "t"
                NumOfStates = 1
                'Check if there is reply string has description about Errord
                endIndex = InStr(Reply, delimiter)

                If endIndex > 0 Then
                    Temp = Left(Reply, endIndex - 1)
                    If Temp = "LT" Then

                        TempStr = Mid(Reply, endIndex + 1)
                        If Len(TempStr) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                '' check if it is set case
                                If Not bLCD_Panel_Closed Then
                                    ' Val reads the leading digits, so "12s" gives 12. A value
                                    ' outside the control's range throws
                                    ' ArgumentOutOfRangeException.
                                    LCD_Panel.GetInstance.NumericUpDown1.Value = CInt(Val(TempStr))
                                End If
                            End If
                            StatesFound += 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: L,T")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
            Case "c"
                NumOfStates = 1
                'Check if there is reply string has description about Errord
                endIndex = InStr(Reply, delimiter)

                If endIndex > 0 Then
                    Temp = Left(Reply, endIndex - 1)
                    If Temp = "LC" Then
                        TempStr = Mid(Reply, endIndex + 1)
                        If Len(TempStr) > 0 Then

                            ' Stored as the raw reply text before the panel check, so the device
                            ' record is updated even when the panel is closed.
                            allGiDevices(MainForm.CurDevInd).LCD_Contrast = TempStr

                            If myCommandInfo.NumOfArg = 1 Then
                                '' check if it is set case
                                If Not bLCD_Panel_Closed Then
                                    ' Same Val conversion and range rule as the t case, applied to
                                    ' the contrast control.
                                    LCD_Panel.GetInstance.NumLCDContrast.Value = CInt(Val(TempStr))
                                End If
                            End If
                            StatesFound += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: L,C")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
            Case "b"
                NumOfStates = 1
                'Check if there is reply string has description about Errord
                endIndex = InStr(Reply, delimiter)

                If endIndex > 0 Then
                    Temp = Left(Reply, endIndex - 1)
                    If Temp = "LB" Then
                        TempStr = Mid(Reply, endIndex + 1)
                        If Len(TempStr) > 0 Then
                            ' Stored raw, like the contrast, before any panel check.
                            allGiDevices(MainForm.CurDevInd).LCD_BackLight = TempStr
                            If myCommandInfo.NumOfArg = 1 Then
                                '' check if it is set case
                                If Not bLCD_Panel_Closed Then
                                    ' Val conversion as above; a value outside NumLCD_BL's range
                                    ' throws.
                                    LCD_Panel.GetInstance.NumLCD_BL.Value = CInt(Val(TempStr))
                                End If
                            End If
                            StatesFound += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: L,B")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
            Case "s"
                NumOfStates = 1
                'Check if there is reply string has description about Errord
                endIndex = InStr(Reply, delimiter)

                If endIndex > 0 Then
                    Temp = Left(Reply, endIndex - 1)
                    If Temp = "LS" Then
                        TempStr = Mid(Reply, endIndex + 1)
                        If Len(TempStr) > 0 Then
                            ' Stored raw. The hex conversion happens only inside the guards below,
                            ' so a non-hex field throws only when the panel is open and the
                            ' command had one argument.
                            allGiDevices(MainForm.CurDevInd).LCD_Mask = TempStr
                            ' no need for set here ''
                            If Not bLCD_Panel_Closed Then
                                Temp = "&H" + TempStr
                                If myCommandInfo.NumOfArg = 1 Then
                                    State = CInt(Temp)
                                    ' Only the low four bits are used. "LS:A" gives 10, which
                                    ' checks boxes 1 and 3 and clears 0 and 2; higher bits are
                                    ' ignored.
                                    For maskByte = 0 To 3
                                        MaskInt = 1 << maskByte
                                        EventMaskInt = MaskInt And State
                                        If EventMaskInt > 0 Then
                                            LCD_Panel.GetInstance.chkMask(maskByte).Checked = True
                                        Else
                                            LCD_Panel.GetInstance.chkMask(maskByte).Checked = False
                                        End If
                                    Next
                                End If
                            End If
                            ' Counted whether or not the boxes were updated.
                            StatesFound += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return AllStatesFound
                        End If
                    Else
                        Console.WriteLine("Command is not: L,S")
                        Return AllStatesFound
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return AllStatesFound
                End If
        End Select

        ' Each matched case sets NumOfStates to 1, so any accepted field gives True, while an
        ' unmatched case keeps -1 and gives False.
        If StatesFound = NumOfStates Then
            AllStatesFound = True
        End If
        Return AllStatesFound
    End Function

End Class
