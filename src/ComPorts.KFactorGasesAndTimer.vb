' Parses device replies to K-factor, other-gas (OG), NG and timer (C) commands, and copies their
' fields into the current device record and into any matching panel that is open. Each
' Process_*_Message function switches on myCommandInfo.Arguments(0), the argument of the command
' that was sent. It checks a fixed header at the start of the reply, then takes fields off from
' left to right with InStr, Left$ and Mid$. Device fields are written at MainForm.CurDevInd, so
' that index must already point at the device that sent the reply. Panel controls are written only
' when the panel's panelInstance is not Nothing and, for most fields, only when
' myCommandInfo.NumOfArg is 1.
Imports System.IO.Ports
Imports CommunicationUtility.ComPorts

Partial Public Class ComPorts

#Region "Send Message Processing Functions"
    ''' <summary>
    ''' Parses a K reply whose format is chosen by myCommandInfo.Arguments(0). Returns True only
    ''' when every field of that format was read.
    ''' </summary>
    Friend Function Process_K_Message(Reply As String) As Boolean
        ' MsgFields starts at 0, the Integer default, and gains one for each field that is parsed
        ' and stored. At the end it is compared with NumReadings to decide whether the whole
        ' format was read.
        Dim MsgFields As Integer ' Fields in the message
        Dim Ind As Integer
        ' ExitOnError holds the value to return. Each early exit copies GoodMsg into it, and
        ' GoodMsg is still False at every one of those points, so any failure path returns False.
        Dim ExitOnError As Boolean = False
        Dim NumReadings As Integer = -1     'no format matched yet, so no count can match
        Dim de As String
        Dim iReply As String
        Dim GoodMsg As Boolean = False
        Dim Delimeter As String
        Delimeter = ","
        Dim NoFindDirPanel As Boolean
        NoFindDirPanel = False
        ' The panel check is made once, before parsing. When the panel is Nothing, the device
        ' record is still updated and only the writes to panel controls are skipped.
        NoFindDirPanel = (FindDirectoriesPanel.panelInstance Is Nothing)

        ' The match is case sensitive. Only "s", "D", "I" and "U" are handled, and any other
        ' argument leaves NumReadings at -1.
        Select Case myCommandInfo.Arguments(0)

            ' The "s" reply is a header and three comma-separated fields, for example
            ' "SK,D,3,1.25", which gives mode "D", internal index "3" and user-defined value
            ' "1.25", so three fields are counted.
            Case "s"
                NumReadings = 3
                ' InStr is 1-based and returns 0 when the comma is absent. Left$ with Ind - 1
                ' therefore takes the text before the first comma: for "SK,D,3,1.25", Ind is 3 and
                ' de is "SK".
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "SK" Then
                        ' Mid$ from Ind + 1 drops the header and its comma. For "SK,D,3,1.25" this
                        ' leaves "D,3,1.25", which the next InStr searches for the end of the mode
                        ' field.
                        iReply = Mid$(Reply, Ind + 1)
                        Ind = InStr(iReply, Delimeter)
                        If Ind > 0 Then
                            de = Left$(iReply, Ind - 1)
                            ' The mode is stored before the later fields are checked. A reply that
                            ' fails at field two or three still leaves this new mode in the device
                            ' record.
                            allGiDevices(MainForm.CurDevInd).KfactorMode = de
                            ' The panel is refreshed only when the command had one argument, the
                            ' plain "s" query. The device record is updated whatever the argument
                            ' count.
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoFindDirPanel = False Then
                                    Dim wKFMode As String = "Disabled"
                                    ' Only "D", "I" and "U" map to combo-box text. Any other mode
                                    ' letter keeps the starting value "Disabled", so the combo box
                                    ' shows Disabled while the record holds the raw letter.
                                    Select Case de
                                        Case "D"
                                            wKFMode = "Disabled"
                                        Case "I"
                                            wKFMode = "Internal"
                                        Case "U"
                                            wKFMode = "User Defined"
                                    End Select
                                    FindDirectoriesPanel.GetInstance. _
                                                 cmbKFMode.SelectedItem = wKFMode
                                End If
                            End If


                            MsgFields = MsgFields + 1
                            iReply = Mid$(iReply, Ind + 1)

                            'Get second data field - KFInternalIndex
                            Ind = InStr(iReply, Delimeter)
                            ' The index field needs a comma after it. In "SK,D,3" the remainder
                            ' "3" has no comma, so this branch fails even though the index text is
                            ' present.
                            If Ind > 0 Then
                                de = Left$(iReply, Ind - 1)
                                ' The index is stored as the raw text between the second and third
                                ' commas, with no numeric check. Val is applied only when the
                                ' value goes to the panel.
                                allGiDevices(MainForm.CurDevInd).KFInternalIndex = de
                                If myCommandInfo.NumOfArg = 1 Then
                                    If NoFindDirPanel = False Then
                                        FindDirectoriesPanel.GetInstance. _
                                            numInternalIndex.Value = Val(de)
                                        ' Val returns 0 for text that does not start with a
                                        ' number, so a non-numeric index or an index of 0 leaves
                                        ' lblKFIIName unchanged. An index of "3" looks up
                                        ' KF_II_Name(3).
                                        If CDec(Val(de)) > 0 Then FindDirectoriesPanel.GetInstance. _
                                            lblKFIIName.Text = _
                                            FindDirectoriesPanel.KF_II_Name(Val(de))
                                    End If

                                End If


                                MsgFields = MsgFields + 1
                                ' After this Mid$, iReply holds everything after the second comma.
                                ' That whole remainder becomes the third field.
                                iReply = Mid$(iReply, Ind + 1)

                                'Get third data field - Get user defined value
                                If Len(iReply) > 0 Then
                                    ' The user-defined value is the entire rest of the reply,
                                    ' commas included. "SK,D,3,1,5" stores "1,5" here.
                                    allGiDevices(MainForm.CurDevInd).KFUserDefindVal = iReply
                                    If myCommandInfo.NumOfArg = 1 Then
                                        If NoFindDirPanel = False Then
                                            FindDirectoriesPanel.GetInstance. _
                                            txtUDKfactor.Text = iReply
                                        End If
                                    End If


                                    ' With this third increment MsgFields reaches 3, which equals
                                    ' NumReadings for "s". The check after End Select then sets
                                    ' GoodMsg to True.
                                    MsgFields = MsgFields + 1
                                Else
                                    ' An empty remainder, as in "SK,D,3,", means no value followed
                                    ' the second data comma. The method stops here and returns
                                    ' False, keeping the mode and index already stored.
                                    Console.WriteLine("Data Field #3 is missing")
                                    ExitOnError = GoodMsg
                                    GoTo EndOfProc
                                End If
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                ExitOnError = GoodMsg
                                GoTo EndOfProc
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: AP")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If


            ' "D" sets the mode to disabled. The reply must be exactly "KD", with no comma or
            ' fields. With any NumOfArg other than 1, nothing is examined, NumReadings stays -1,
            ' and the final count 0 does not match, so the result is False.
            Case "D"
                If myCommandInfo.NumOfArg = 1 Then
                    NumReadings = 1
                    ' The comparison is exact and case sensitive. Trailing spaces or line-end
                    ' characters left in Reply make it fail.
                    If Reply = "KD" Then
                        allGiDevices(MainForm.CurDevInd).KfactorMode = "D"
                        MsgFields = MsgFields + 1
                    Else
                        Console.WriteLine("Command is not: K,D")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                End If

            ' "I" expects "KI,index,name", for example "KI,5,Steam". This gives KFInternalIndex
            ' "5" and KFInternalIndexName "Steam", so two fields are counted. One or two command
            ' arguments are accepted; any other count returns False.
            Case "I"
                If myCommandInfo.NumOfArg = 1 Or myCommandInfo.NumOfArg = 2 Then
                    NumReadings = 2
                    Ind = InStr(Reply, Delimeter)
                    If Ind > 0 Then
                        de = Left$(Reply, Ind - 1)
                        If de = "KI" Then
                            iReply = Mid$(Reply, Ind + 1)
                            Delimeter = ","
                            Ind = InStr(iReply, Delimeter)
                            If Ind > 0 Then
                                de = Left$(iReply, Ind - 1)
                                ' The mode is set to "I" only once the index field is found. A
                                ' reply with a header alone leaves the record's mode unchanged.
                                allGiDevices(MainForm.CurDevInd).KfactorMode = "I"
                                allGiDevices(MainForm.CurDevInd).KFInternalIndex = de


                                MsgFields = MsgFields + 1
                                iReply = Mid$(iReply, Ind + 1)

                                If Len(iReply) > 0 Then
                                    ' The name is the whole rest of the reply after the index
                                    ' comma, so a name containing commas is kept intact.
                                    allGiDevices(MainForm.CurDevInd).KFInternalIndexName = iReply
                                    ' Unlike the "s" branch, this label update does not depend on
                                    ' NumOfArg. It runs for both one- and two-argument commands
                                    ' whenever the panel exists.
                                    If NoFindDirPanel = False Then
                                        FindDirectoriesPanel.GetInstance. _
                                        lblKFIIName.Text = iReply
                                    End If

                                    MsgFields = MsgFields + 1
                                Else
                                    Console.WriteLine("Data Field #2 is missing")
                                    ExitOnError = GoodMsg
                                    GoTo EndOfProc
                                End If
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                ExitOnError = GoodMsg
                                GoTo EndOfProc
                            End If
                        Else
                            Console.WriteLine("Command is not: K,I")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                End If

            ' "U" expects "KU,value", for example "KU,1.25". The mode becomes "U" and the value
            ' "1.25" is stored, which is one field. The value is everything after the first comma.
            Case "U"
                If myCommandInfo.NumOfArg = 1 Or myCommandInfo.NumOfArg = 2 Then
                    NumReadings = 1
                    Ind = InStr(Reply, Delimeter)
                    If Ind > 0 Then
                        de = Left$(Reply, Ind - 1)
                        If de = "KU" Then
                            iReply = Mid$(Reply, Ind + 1)
                            If Len(iReply) > 0 Then
                                ' No panel control is written in this branch. Only the device
                                ' record changes.
                                allGiDevices(MainForm.CurDevInd).KfactorMode = "U"
                                allGiDevices(MainForm.CurDevInd).KFUserDefindVal = iReply
                                MsgFields = MsgFields + 1
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                ExitOnError = GoodMsg
                                GoTo EndOfProc
                            End If
                        Else
                            Console.WriteLine("Command is not: K,U")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                End If
        End Select

        ' This is reached only when no GoTo fired. For "s" three fields must have been counted,
        ' for "I" two, and for "D" and "U" one. An unmatched argument leaves NumReadings at -1,
        ' which a count of 0 never equals.
        If MsgFields = NumReadings Then GoodMsg = True
        ExitOnError = GoodMsg

EndOfProc:
        Return ExitOnError
    End Function

    ''' <summary>
    ''' Parses the reply to an OG command with the same header-then-fields pattern, keyed on
    ''' Arguments(0) ("m", "g", "r", "c", "z" or "w"). The header is separated from the data by a
    ''' colon, for example "OGG:1.2". Only the "m" field is stored in the device record; the others
    ''' go only to OtherGasPanel text boxes.
    ''' </summary>
    Friend Function Process_OG_Message(Reply As String) As Boolean
        Dim MsgFields As Integer ' Fields in the message
        Dim Ind As Integer
        Dim ExitOnError As Boolean = False
        Dim NumReadings As Integer
        Dim de As String
        Dim iReply As String
        Dim GoodMsg As Boolean = False
        Dim Delimeter As String
        ' The colon separates the header from the data. Only the two-field "c" reply switches to a
        ' comma, and only after the header has been cut off.
        Delimeter = ":"
        Dim NoPanel As Boolean
        NoPanel = False
        ' The panel check is taken once, before parsing. When OtherGasPanel has no instance, every
        ' panel write below is skipped.
        NoPanel = (OtherGasPanel.panelInstance Is Nothing)

        Select Case myCommandInfo.Arguments(0)

            ' "m" expects "OGM:value". For "OGM:1" the value "1" is stored as OG_DensityMode, and
            ' the panel selects RadioButton2.
            Case "m"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "OGM" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            ' The density mode is stored as the raw text after the colon, whatever
                            ' the argument count and whether or not the panel is open.
                            allGiDevices(MainForm.CurDevInd).OG_DensityMode = de
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    ' Val gives 0 for "0" and for text that does not start with a
                                    ' number, so such replies select RadioButton1. Any nonzero
                                    ' number selects RadioButton2.
                                    If Val(de) = 0 Then
                                        OtherGasPanel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        OtherGasPanel.GetInstance().RadioButton2.Checked = True
                                    End If
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: OG,M")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "g" expects "OGG:value", and the value goes only to TextBox1. The text is everything
            ' after the first colon, so a value that itself contains a colon is kept whole.
            Case "g"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "OGG" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    OtherGasPanel.GetInstance().TextBox1.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: OG,G")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "r" follows the same single-field shape as "g", with header "OGR", and the value
            ' goes to TextBox2.
            Case "r"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "OGR" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    OtherGasPanel.GetInstance().TextBox2.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: OG,R")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "c" expects two comma-separated values after the header. For "OGC:0.5,1.5", TextBox3
            ' gets "0.5", TextBox4 gets "1.5", and two fields are counted.
            Case "c"
                NumReadings = 2
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "OGC" Then
                        iReply = Mid$(Reply, Ind + 1)
                        ' The search now runs on iReply, the text after "OGC:", so only commas in
                        ' the data part count. A colon inside the data is not treated as a
                        ' separator.
                        Delimeter = ","
                        Ind = InStr(iReply, Delimeter)
                        If Ind > 0 Then
                            de = Left$(iReply, Ind - 1)
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    OtherGasPanel.GetInstance().TextBox3.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                            ' The second value is the whole remainder after the first data comma.
                            ' "OGC:1,2,3" puts "2,3" in TextBox4.
                            de = Mid$(iReply, Ind + 1)
                            If Len(de) > 0 Then
                                If myCommandInfo.NumOfArg = 1 Then
                                    If NoPanel = False Then
                                        OtherGasPanel.GetInstance().TextBox4.Text = de
                                    End If
                                End If
                                MsgFields = MsgFields + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                ExitOnError = GoodMsg
                                GoTo EndOfProc
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: OG,C")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "z" has one field with header "OGZ", and the value goes to TextBox5.
            Case "z"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "OGZ" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    OtherGasPanel.GetInstance().TextBox5.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: OG,Z")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "w" has one field with header "OGW", and the value goes to TextBox6.
            Case "w"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "OGW" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    OtherGasPanel.GetInstance().TextBox6.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: OG,W")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If
        End Select

        If MsgFields = NumReadings Then GoodMsg = True

EndOfProc:
        Return ExitOnError
    End Function

    ''' <summary>
    ''' Parses the reply to an NG command, keyed on Arguments(0) ("m", "d", "g", "f" or "r"), with a
    ''' colon between header and data. None of its branches writes to a device record; parsed values
    ''' reach only NG_Panel controls, and only for one-argument commands when the panel exists.
    ''' </summary>
    Friend Function Process_NG_Message(Reply As String) As Boolean
        Dim MsgFields As Integer ' Fields in the message
        Dim Ind As Integer
        Dim ExitOnError As Boolean = False
        Dim NumReadings As Integer
        Dim de As String
        Dim iReply As String
        Dim GoodMsg As Boolean = False
        Dim Delimeter As String
        Delimeter = ":"
        Dim NoPanel As Boolean
        NoPanel = False
        ' When NG_Panel has no instance, the reply is still checked field by field, but nothing is
        ' displayed.
        NoPanel = (NG_Panel.panelInstance Is Nothing)

        Select Case myCommandInfo.Arguments(0)

            ' "m" expects "NGM:value". As in the OG version, Val of the value picks RadioButton1
            ' when it is 0 or not numeric, and RadioButton2 otherwise.
            Case "m"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "NGM" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    If Val(de) = 0 Then
                                        NG_Panel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        NG_Panel.GetInstance().RadioButton2.Checked = True
                                    End If
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: NG,M")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "d" has one field with header "NGD", and the value goes to TextBox1.
            Case "d"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "NGD" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    NG_Panel.GetInstance().TextBox1.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: NG,D")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "g" has one field with header "NGG", and the value goes to TextBox2.
            Case "g"
                NumReadings = 1
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "NGG" Then
                        de = Mid$(Reply, Ind + 1)
                        If Len(de) > 0 Then
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    NG_Panel.GetInstance().TextBox2.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: NG,G")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "f" expects two comma-separated values after "NGF:". "NGF:3,4" puts "3" in TextBox3
            ' and "4" in TextBox4, and two fields are counted.
            Case "f"
                NumReadings = 2
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "NGF" Then
                        iReply = Mid$(Reply, Ind + 1)
                        ' The comma is searched only in the text after the header. The header
                        ' itself is still split on the colon.
                        Delimeter = ","
                        Ind = InStr(iReply, Delimeter)
                        If Ind > 0 Then
                            de = Left$(iReply, Ind - 1)
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    NG_Panel.GetInstance().TextBox3.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                            de = Mid$(iReply, Ind + 1)
                            If Len(de) > 0 Then
                                If myCommandInfo.NumOfArg = 1 Then
                                    If NoPanel = False Then
                                        NG_Panel.GetInstance().TextBox4.Text = de
                                    End If
                                End If
                                MsgFields = MsgFields + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                ExitOnError = GoodMsg
                                GoTo EndOfProc
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: NG,F")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If

            ' "r" has the same two-value shape as "f", with header "NGR". The first value goes to
            ' TextBox5 and the second, the whole remainder, goes to TextBox6.
            Case "r"
                NumReadings = 2
                Ind = InStr(Reply, Delimeter)
                If Ind > 0 Then
                    de = Left$(Reply, Ind - 1)
                    If de = "NGR" Then
                        iReply = Mid$(Reply, Ind + 1)
                        Delimeter = ","
                        Ind = InStr(iReply, Delimeter)
                        If Ind > 0 Then
                            de = Left$(iReply, Ind - 1)
                            If myCommandInfo.NumOfArg = 1 Then
                                If NoPanel = False Then
                                    NG_Panel.GetInstance().TextBox5.Text = de
                                End If
                            End If
                            MsgFields = MsgFields + 1
                            de = Mid$(iReply, Ind + 1)
                            If Len(de) > 0 Then
                                If myCommandInfo.NumOfArg = 1 Then
                                    If NoPanel = False Then
                                        NG_Panel.GetInstance().TextBox6.Text = de
                                    End If
                                End If
                                MsgFields = MsgFields + 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                ExitOnError = GoodMsg
                                GoTo EndOfProc
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            ExitOnError = GoodMsg
                            GoTo EndOfProc
                        End If
                    Else
                        Console.WriteLine("Command is not: NG,R")
                        ExitOnError = GoodMsg
                        GoTo EndOfProc
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    ExitOnError = GoodMsg
                    GoTo EndOfProc
                End If


        End Select

        If MsgFields = NumReadings Then GoodMsg = True

EndOfProc:
        Return ExitOnError
    End Function

    ''' <summary>
    ''' Handles the reply to a C command, the maintenance-timer read or clear. Unlike the other
    ''' parsers it has no header or field splitting: an "r" reply is taken whole as the reading, and
    ''' a "c" reply must be exactly "CC". Values are stored in allPiDevices, not allGiDevices.
    ''' </summary>
    Friend Function Process_C_Message(Reply As String) As Boolean
        Dim NoPanel As Boolean
        Dim ExitOnError As Boolean = False
        Dim Delimeter As String
        Dim GoodMsg As Boolean = False
        Delimeter = ","
        NoPanel = False
        ' The panel check is made once. Without an FUC_Panel instance, only the device record is
        ' updated.
        NoPanel = (FUC_Panel.panelInstance Is Nothing)
        Dim NumReadings As Integer
        Select Case myCommandInfo.Arguments(0)

            ' Both letter cases are accepted here, whereas the other parsers match their arguments
            ' case sensitively. Only a command with exactly one argument is processed.
            Case "r", "R"
                If myCommandInfo.NumOfArg = 1 Then
                    NumReadings = 1
                    If Len(Reply) > 0 Then
                        ' The reading is the entire reply text, with no prefix removed. A reply of
                        ' "123.4" is stored as "123.4" and shown as is on lblMaintTimer.
                        allPiDevices(MainForm.CurDevInd) _
                        .CalTimerReading = Reply
                        If NoPanel = False Then FUC_Panel.GetInstance _
                        () _
                        .lblMaintTimer.Text = Reply
                    Else
                        Console.WriteLine("Response missing on C,R command")
                        ExitOnError = GoodMsg
                    End If
                Else
                    Console.WriteLine(
                        "Wrong Number of Arguments for C,R command")
                    ExitOnError = GoodMsg
                End If

            Case "c", "C"
                If myCommandInfo.NumOfArg = 1 Then
                    NumReadings = 1
                    ' Only the exact reply "CC" confirms the clear. The timer is then recorded as
                    ' the text "0.0" in both the device record and the label, without another read
                    ' from the device.
                    If Reply = "CC" Then
                        allPiDevices(MainForm.CurDevInd) _
                        .CalTimerReading = "0.0"
                        If NoPanel = False Then
                        FUC_Panel.GetInstance _
                        () _
                        .lblMaintTimer.Text = "0.0"
                        End If
                    Else
                        Console.WriteLine("Not a C,C command")
                        ExitOnError = GoodMsg
                    End If
                Else
                    Console.WriteLine(
                       "Wrong Number of Arguments for C,C command")
                    ExitOnError = GoodMsg
                End If
            ' Any other argument leaves the device record and the panel untouched.
            Case Else
        End Select
        Return ExitOnError
    End Function

#End Region

End Class
