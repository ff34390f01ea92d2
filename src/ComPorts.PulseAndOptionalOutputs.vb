' Parses device replies to pulse-output (P) and optional digital-output (R) commands and copies
' their fields into the record of the current device, allGiDevices(MainForm.CurDevInd), and into
' the PulseOutput or OptOutPanel controls when those panels exist. The arguments of the command
' last sent, held in myCommandInfo, decide which reply shape each handler expects, so a handler
' must run on the reply to the command that set those arguments. Each handler splits the reply
' into a head and its fields, counts the fields it accepts, and returns True only when that count
' equals the number the chosen case expects. A malformed reply writes a console message and
' returns False. PFStoENG turns a fraction-of-full-scale value into percent or engineering units
' from the device's unit index and full-scale flow.
Partial Public Class ComPorts

#Region "Process Q,P,L,U,K,Z,V,R,G,N,I messages"
  '=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*
  ' PROCEDURE NAME : PFStoENG
  ' PURPOSE        : Convert the PFS value to engineering flow value.
  ' PARAMETERS     : 1. PFS_Value
  ' RETURNS        : Engneering flow value
  ' NOTES          :
  '=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*
  Private Function PFStoENG(ByVal PFS_Value As String) As Double

    Dim ValflwValue As Double

    ' Val reads the leading number of a string and gives 0 for text it cannot parse, so a
    ' non-numeric unit index also takes the percent branch.
    If Val(allGiDevices(MainForm.CurDevInd).VolFlowEUindex) = 0 Then
      ' With unit index 0 the PFS fraction is scaled to percent, so a PFS of "0.25" gives 25.
      ValflwValue = Val(PFS_Value) * 100  'Convert from % full scale to one decimal
    Else
      ' For engineering units, a PFS of "0.5" with full scale "200" and a factor of 1 gives 100.
      ' The index must lie within VolFlowEUFactors.
      ValflwValue = Val(PFS_Value) * _
      Val(allGiDevices(MainForm.CurDevInd).FullScaleFlow) * _
      VolFlowEUFactors(Val(allGiDevices(MainForm.CurDevInd).VolFlowEUindex))
    End If


    PFStoENG = ValflwValue

  End Function


  '=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*
  ' PROCEDURE NAME : Process_P_Message
  ' PURPOSE        : P message handler.
  ' PARAMETERS     : 1. Reply
  ' RETURNS        : TRUE - Acknowledge has been recieved.
  '                  FALSE - Acknowledge is not recieved and range not recived either.
  ' NOTES          :
  '=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*
  Friend Function Process_P_Message(ByVal Reply As String) As Boolean

#Region "Declarations"

    Dim F_Index As Integer
    Dim HeadStr As String
    Dim ParseString As String
    Dim TempString As String
    Dim NumOfCmdArgs As Integer
    Dim ItemsInMsg As Integer
    Dim NoUpdateGUI As Boolean
  
#End Region

    ' Starts as False so that every early Exit Function reports a failed parse; only the count
    ' check at the end can set True.
    Process_P_Message = False

    ParseString = ":"
    NoUpdateGUI = False

    ' When the pulse-output panel has not been created, fields are still stored on the device
    ' record, but GetInstance is only reached when panelInstance already exists.
    NoUpdateGUI = (PulseOutput.panelInstance Is Nothing)

    ' The first argument of the command that was sent, not the reply, chooses the expected reply
    ' format; the match is case sensitive, so lowercase letters and "E"/"D" are distinct cases.
    Select Case myCommandInfo.Arguments(0)

      Case "s" 'PS
        If myCommandInfo.NumOfArg = 1 Then

          ' A PS reply must yield four fields, and the counter below has to reach this number for
          ' the function to return True.
          NumOfCmdArgs = 4
          'Check the first command delimiter in the reply
          F_Index = InStr(Reply, ParseString)
          If F_Index > 0 Then

            ' HeadStr is everything before the first colon, for example "PS" for the reply
            ' "PS:E,10,2.5,100".
            HeadStr = Left(Reply, F_Index - 1)
            If HeadStr = "PS" Then

            Else
              System.Console.WriteLine("Command is not: P,S")
              Exit Function
            End If

            ' TempString holds the comma list after the colon; each step below takes the text
            ' before the next comma, then drops that text together with the comma.
            TempString = Mid(Reply, F_Index + 1)
            'St,Sf,ER,HFL,HFU,LFL&<CR>
            ParseString = ","
            F_Index = InStr(TempString, ParseString)   't
            If F_Index > 0 Then

              'POMode
              HeadStr = Left(TempString, F_Index - 1)
              ' Fields are written to the device record as soon as they are parsed, so a reply
              ' that breaks off later leaves the earlier fields updated even though the function
              ' returns False.
              allGiDevices(MainForm.CurDevInd).POMode = HeadStr
              If NoUpdateGUI = False Then
                ' Only the mode text "E" ticks RadioButton1; any other mode text clears it.
                If HeadStr = "E" Then
                  PulseOutput.GetInstance.RadioButton1.Checked = True
                Else
                  PulseOutput.GetInstance.RadioButton1.Checked = False
                End If
              End If 'If NoUpdateGUI = False Then

              TempString = Mid(TempString, F_Index + 1)
              ItemsInMsg = ItemsInMsg + 1

              'Check the second ',' command delimiters in the reply
              F_Index = InStr(TempString, ParseString)
              If F_Index > 0 Then

                'DisplayFullScale
                HeadStr = Left(TempString, F_Index - 1)

                ' The second field, "10" in the example, becomes POStartFlow and is shown in
                ' txtStartFlow.
                allGiDevices(MainForm.CurDevInd).POStartFlow = HeadStr
                If NoUpdateGUI = False Then
                  PulseOutput.GetInstance.txtStartFlow.Text = HeadStr
                End If

                TempString = Mid(TempString, F_Index + 1)
                ItemsInMsg = ItemsInMsg + 1

                'Check the second ',' command delimiters in the reply
                F_Index = InStr(TempString, ParseString)
                If F_Index > 0 Then

                  'Digital data - High Flow Alarm. Value is 100% F.S. times volume flow units.
                  HeadStr = Left(TempString, F_Index - 1)
                  ' The third field, "2.5" in the example, is stored as POUnitPerPulse and shown
                  ' in txtAlarmHFL.
                  allGiDevices(MainForm.CurDevInd).POUnitPerPulse = HeadStr
                  If NoUpdateGUI = False Then

                    PulseOutput.GetInstance.txtAlarmHFL.Text = _
                    allGiDevices(MainForm.CurDevInd).POUnitPerPulse

                    'lblHFU:
                    Dim tmpStr2 As String
                    Dim Index As Integer
                    ' The unit label reuses the part of the volume-flow units before the slash, so
                    ' units "L/min" give "L/pulse"; units without a slash fall back to the
                    ' percent-of-full-scale label.
                    tmpStr2 = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                    Index = InStr(tmpStr2, "/")
                    If Index > 0 Then
                      HeadStr = Left(tmpStr2, Index - 1)
                      PulseOutput.GetInstance.lblHFU.Text = HeadStr & "/pulse"
                    Else
                      PulseOutput.GetInstance.lblHFU.Text = "%F.S.*s/pulse"
                    End If
                  End If 'If NoUpdateGUI = False Then

                  ' Everything after the third comma is taken whole as the fourth field, so any
                  ' further commas stay inside it; in the example POActiveTime becomes "100", and
                  ' an empty remainder fails the parse.
                  TempString = Mid(TempString, F_Index + 1)
                  ItemsInMsg = ItemsInMsg + 1

                  'POActiveTime
                  If Len(TempString) > 0 Then
                    HeadStr = TempString
                  Else
                    System.Console.WriteLine("Fourth argument is missing")
                    Exit Function
                  End If

                  allGiDevices(MainForm.CurDevInd).POActiveTime = HeadStr
                  If NoUpdateGUI = False Then
                    PulseOutput.GetInstance.txtAlarmLFL.Text = _
                    allGiDevices(MainForm.CurDevInd).POActiveTime
                  End If 'If NoUpdateGUI = False Then
                  ' After the fourth field the counter is 4, matching NumOfCmdArgs.
                  ItemsInMsg = ItemsInMsg + 1

                Else
                  System.Console.WriteLine("Third ',' delimiter is missing")
                  Exit Function
                End If

              Else
                System.Console.WriteLine("Second ',' delimiter is missing")
                Exit Function
              End If

            Else
              System.Console.WriteLine("First ',' delimiter is missing")
              Exit Function
            End If

          Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
          End If

        Else
          System.Console.WriteLine("Wrong value of arguments #0")
          Exit Function
        End If

      Case "q" 'PQ
        If myCommandInfo.NumOfArg = 1 Then

          ' PQ carries one data field that is shown in lblPoutQueue but not stored on the device
          ' record, so with the panel closed it is parsed, counted and then discarded.
          NumOfCmdArgs = 1

          'Check the first ':' command delimiter in the reply
          F_Index = InStr(Reply, ParseString)
          If F_Index > 0 Then

            HeadStr = Left(Reply, F_Index - 1)
            If HeadStr = "PQ" Then

              TempString = Mid(Reply, F_Index + 1)
              If Len(TempString) > 0 Then
                If NoUpdateGUI = False Then
                  PulseOutput.GetInstance.lblPoutQueue.Text = TempString
                End If
                ' Counted even when the panel is closed, so the reply still succeeds.
                ItemsInMsg = ItemsInMsg + 1
              Else
                System.Console.WriteLine("Data Field is missing")
                Exit Function
              End If

            Else
              System.Console.WriteLine("Command is not: P,Q")
              Exit Function
            End If

          Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
          End If

        Else
          System.Console.WriteLine("Wrong number of arguments")
          Exit Function
        End If

      Case "u" 'PU
        ' PU is expected after a command with two arguments; its single field replaces
        ' POUnitPerPulse with no panel update.
        If myCommandInfo.NumOfArg = 2 Then

          NumOfCmdArgs = 1

          'Check 1st command character ':' content in the reply
          F_Index = InStr(Reply, ParseString)
          If F_Index > 0 Then

            HeadStr = Left(Reply, F_Index - 1)
            If HeadStr = "PU" Then

              'Parse local data field
              TempString = Mid(Reply, F_Index + 1)
              If Len(TempString) > 0 Then
                allGiDevices(MainForm.CurDevInd).POUnitPerPulse = TempString
                ItemsInMsg = ItemsInMsg + 1
              Else
                System.Console.WriteLine("Data Field is missing" & HeadStr)
                Exit Function
              End If

            Else
              System.Console.WriteLine("Wrong argument #2:" & HeadStr)
              Exit Function
            End If

          Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
          End If

        Else
          System.Console.WriteLine("Wrong number of arguments")
          Exit Function
        End If

      ' Enable and disable share one reply form whose head is just "P", as in "P:E", and whose
      ' field becomes POMode.
      Case "E", "D" 'PE, PD
        If myCommandInfo.NumOfArg = 1 Then

          NumOfCmdArgs = 1
          'Check the first command delimiter in the reply
          F_Index = InStr(Reply, ParseString)
          If F_Index > 0 Then

            HeadStr = Left(Reply, F_Index - 1)
            If HeadStr = "P" Then

              TempString = Mid(Reply, F_Index + 1)
              If Len(TempString) > 0 Then
                allGiDevices(MainForm.CurDevInd).POMode = TempString
                ItemsInMsg = ItemsInMsg + 1
              Else
                System.Console.WriteLine("Data Field is missing: " & TempString)
                Exit Function
              End If


            Else
              System.Console.WriteLine("Command is not: P,E or P,D")
              Exit Function
            End If

          Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
          End If

        Else
          System.Console.WriteLine("Wrong number of arguments")
          Exit Function
        End If

      ' PT replaces POActiveTime with the text after the colon, so "PT:100" stores "100".
      Case "t" 'PT
        If myCommandInfo.NumOfArg = 2 Then

          NumOfCmdArgs = 1

          'Check the first command delimiter in the reply
          F_Index = InStr(Reply, ParseString)
          If F_Index > 0 Then

            HeadStr = Left(Reply, F_Index - 1)
            If HeadStr = "PT" Then

              TempString = Mid(Reply, F_Index + 1)
              If Len(TempString) > 0 Then
                allGiDevices(MainForm.CurDevInd).POActiveTime = TempString
                ItemsInMsg = ItemsInMsg + 1
              Else
                System.Console.WriteLine("Data Field is missing: " & TempString)
                Exit Function
              End If

            Else
              System.Console.WriteLine("Command is not: P,T")
              Exit Function
            End If
          Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
          End If
        Else
          System.Console.WriteLine("Wrong number of arguments")
          Exit Function
        End If

      ' PF stores the text after the colon as POStartFlow, so "PF:10" stores "10".
      Case "f" 'PF
        If myCommandInfo.NumOfArg = 2 Then

          NumOfCmdArgs = 1

          'Check the first command delimiter in the reply
          F_Index = InStr(Reply, ParseString)
          If F_Index > 0 Then

            HeadStr = Left(Reply, F_Index - 1)
            If HeadStr = "PF" Then

              TempString = Mid(Reply, F_Index + 1)
              If Len(TempString) > 0 Then
                allGiDevices(MainForm.CurDevInd).POStartFlow = TempString
                ItemsInMsg = ItemsInMsg + 1
              Else
                System.Console.WriteLine("Data Field is missing: " & TempString)
                Exit Function
              End If

            Else
              System.Console.WriteLine("Command is not: P,T")
              Exit Function
            End If
          Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
          End If
        Else
          System.Console.WriteLine("Wrong number of arguments")
          Exit Function
        End If
    End Select

    ' Success needs the parsed count to equal the count set by the chosen case; an argument that
    ' matches no case leaves both at zero and so returns True.
    If ItemsInMsg = NumOfCmdArgs Then
      Process_P_Message = True
    End If

  End Function


#End Region

#Region "Process R message"
  '=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*
  ' PROCEDURE NAME : Process_R_Message
  ' PURPOSE        : Process response for command R
  ' PARAMETERS     : 1. Reply
  ' RETURNS        : TRUE - Acknowledge has been recieved.
  '                  FALSE - Acknowledge is not recieved and range not recived either.
  ' NOTES          :
  '=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*=*
  Friend Function Process_R_Message(ByVal Reply As String) As Boolean

#Region "Declarations"
    Dim OptionOutput As String
    Dim DigitalCommand As String
    Dim F_Index As Integer
    Dim HeadStr As String
    Dim ParseString As String
    Dim TempString As String
    Dim NumOfCmdArgs As Integer
    Dim ItemsInMsg As Integer
    Dim NoUpdateGUI As Boolean
    Dim ArgNum As Integer
  
#End Region

    ' Stays False unless the final count check passes, so each early exit reports failure.
    Process_R_Message = False

    ParseString = ":"
    NoUpdateGUI = False

    ' Combo boxes on the optional-output panel are updated only when that panel already exists.
    NoUpdateGUI = (OptOutPanel.panelInstance Is Nothing)

    ' Val turns the first argument into the output number; text that does not start with a digit
    ' gives 0 and lands in Case Else.
    ArgNum = CInt(Val(myCommandInfo.Arguments(0)))
    Select Case ArgNum
      Case 1, 2
        ' An "s" second argument takes the path that decodes the output code into a combo
        ' selection and respects sync-all mode; any other second argument only stores the raw
        ' code.
        If myCommandInfo.Arguments(1) = "s" Then
          If myCommandInfo.NumOfArg = 2 Then

            NumOfCmdArgs = 1
            'Check the first command delimiter in the reply
            F_Index = InStr(Reply, "R")
            ' The reply has no colon: it is "R", the output digit, then the code, as in "R1H".
            If F_Index > 0 Then

              ' Left(Reply, F_Index + 1) takes the text up to one character past the R, so the
              ' head matches only when the reply starts with "R1" or "R2"; any text before the R
              ' makes it longer and fails the check.
              HeadStr = Left(Reply, F_Index + 1)
              ' The digit in the reply is not compared with ArgNum; ArgNum alone decides which
              ' output slot is written.
              If HeadStr = "R1" Or HeadStr = "R2" Then

                ' The code is everything after the two-character head, so "R1H" gives "H".
                TempString = Mid(Reply, F_Index + 2)

                OptionOutput = "Disabled"
                DigitalCommand = TempString
                ' Each one-letter code maps to its combo text, and unknown or empty codes read as
                ' "Disabled"; for "R1H" the combo shows "High Flow Alarm".
                Select Case DigitalCommand
                  Case "N"
                    OptionOutput = "Disabled"
                  Case "H"
                    OptionOutput = "High Flow Alarm"
                  Case "L"
                    OptionOutput = "Low Flow Alarm"
                  Case "R"
                    OptionOutput = "Range Between H & L Flow"
                  Case "T"
                    OptionOutput = "Totalizer reading > limit"
                  Case "M"
                    OptionOutput = "Manual On"
                  Case Else
                    OptionOutput = "Disabled"
                End Select

                If ArgNum = 1 Then
                  ' Outside sync-all mode the current device takes the code directly; during
                  ' sync-all it is stored only when CurDevIndexTmp equals CurDevInd.
                  If Not MainForm.SyncAllActive Then

                    allGiDevices(MainForm.CurDevInd).DigOptOut1 = _
                    TempString

                    ' The status label shows both outputs from the record, for example "R:H,N"
                    ' after output 1 is set to H while output 2 holds N.
                    MainForm.ToolStripStatusLabel11.Text = "R:" & allGiDevices(MainForm.CurDevInd).DigOptOut1 _
                    & "," & allGiDevices(MainForm.CurDevInd).DigOptOut2

                  Else
                    If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then

                      allGiDevices(MainForm.CurDevInd).DigOptOut1 = _
                      TempString

                      MainForm.ToolStripStatusLabel11.Text = "R:" & allGiDevices(MainForm.CurDevInd).DigOptOut1 _
                      & "," & allGiDevices(MainForm.CurDevInd).DigOptOut2

                    End If
                  End If 'If Not MainForm.SyncAllActive Then

                  ' The combo is set even when sync-all mode skipped storing the code.
                  If NoUpdateGUI = False Then
                    OptOutPanel.GetInstance.cmbOptOut1.SelectedItem = OptionOutput
                  End If
                Else 'If ArgNum = 1 Then
                  ' Output 2 follows the same sync-all rule, writing DigOptOut2 and refreshing the
                  ' same combined label.
                  If Not MainForm.SyncAllActive Then
                    allGiDevices(MainForm.CurDevInd).DigOptOut2 = _
                    TempString


                    MainForm.ToolStripStatusLabel11.Text = "R:" & allGiDevices(MainForm.CurDevInd).DigOptOut1 _
                    & "," & allGiDevices(MainForm.CurDevInd).DigOptOut2

                  Else


                    If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then

                      allGiDevices(MainForm.CurDevInd).DigOptOut2 = _
                      TempString

                      MainForm.ToolStripStatusLabel11.Text = "R:" & allGiDevices(MainForm.CurDevInd).DigOptOut1 _
                      & "," & allGiDevices(MainForm.CurDevInd).DigOptOut2

                    End If
                  End If 'If Not MainForm.SyncAllActive Then

                  If NoUpdateGUI = False Then
                    OptOutPanel.GetInstance.cmbOptOut2.SelectedItem = OptionOutput
                  End If

                End If 'If ArgNum = 1 Then

                ' This path does not reject an empty code; it stores the empty text and still
                ' counts the field.
                ItemsInMsg = ItemsInMsg + 1
              Else
                System.Console.WriteLine("Command is not R,1 or R,2")
                Exit Function
              End If

            Else
              System.Console.WriteLine("Delimiter ':' is missing")
              Exit Function
            End If

          Else
            System.Console.WriteLine("Wrong number of arguments")
            Exit Function
          End If

        Else

          ' Without "s", the raw code must be non-empty and is stored for the chosen output
          ' regardless of sync-all mode, with only the status label refreshed.
          If myCommandInfo.NumOfArg = 2 Then

            NumOfCmdArgs = 1
            'Check the first command delimiter in the reply
            F_Index = InStr(Reply, "R")
            If F_Index > 0 Then

              HeadStr = Left(Reply, F_Index + 1)
              If HeadStr = "R1" Or HeadStr = "R2" Then

                TempString = Mid(Reply, F_Index + 2)
                If Len(TempString) > 0 Then

                  If ArgNum = 1 Then
                    allGiDevices(MainForm.CurDevInd).DigOptOut1 = _
                    TempString
                  Else
                    allGiDevices(MainForm.CurDevInd).DigOptOut2 = _
                    TempString
                  End If
                  MainForm.ToolStripStatusLabel11.Text = "R:" & allGiDevices(MainForm.CurDevInd).DigOptOut1 _
                  & "," & allGiDevices(MainForm.CurDevInd).DigOptOut2
                  ItemsInMsg = ItemsInMsg + 1
                Else
                  System.Console.WriteLine("Data Field is missing")
                  Exit Function
                End If 'If Len(TempString) > 0 Then

              Else
                System.Console.WriteLine("Command is not R,1 or R,2")
                Exit Function
              End If

            Else
              System.Console.WriteLine("Delimiter ':' is missing")
              Exit Function
            End If

          Else
            System.Console.WriteLine("Wrong number of arguments")
            Exit Function
          End If
        End If

      ' Output numbers other than 1 and 2 fail at once.
      Case Else
        System.Console.WriteLine("Wrong value of argument #0: " & CStr(ArgNum))
        Exit Function
    End Select

    ' Each accepted R reply adds one to the counter, so True means the one expected field was
    ' parsed.
    If ItemsInMsg = NumOfCmdArgs Then
      Process_R_Message = True
    End If

  End Function
#End Region

End Class
