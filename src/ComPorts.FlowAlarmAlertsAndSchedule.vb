Partial Public Class ComPorts

    ''' <summary>
    ''' Parses a device reply to a flow-alarm command, the sibling of Process_TA_Message and
    ''' Process_PA_Message. The header before ':' must echo the sub-command sent: "AS:mode,low
    ''' limit,high limit,delay,latch" for a,s, and one value after "AB", "AA", "A", "AH", "AL" or
    ''' "AR" for a,b (latch), a,a (delay), a,E / a,D (mode), a,h, a,l (limits) and a,r (alarm
    ''' state). Returns True only when every field was read.
    ''' </summary>
    Friend Function Process_A_Message(ByVal Reply As String) As Boolean
        Dim idx As Integer
        Dim header As String
        Dim fields() As String
        Dim dev As Integer = MainForm.CurDevInd

        idx = InStr(Reply, ":")
        If idx = 0 Then
            Console.WriteLine("Delimiter ':' is missing")
            Return False
        End If
        header = Microsoft.VisualBasic.Left(Reply, idx - 1)
        fields = Split(Mid(Reply, idx + 1), ",")

        Select Case myCommandInfo.Arguments(0)
            Case "s"
                If header <> "AS" Then
                    Console.WriteLine("Command is not: A,S")
                    Return False
                End If
                If fields.Length < 5 OrElse fields.Take(5).Contains("") Then
                    Console.WriteLine("Argument is missing")
                    Return False
                End If
                allGiDevices(dev).FlowAlarmMode = fields(0)
                allGiDevices(dev).LowFlowAlarmLimit = Val(fields(1))
                allGiDevices(dev).HighFlowAlarmLimit = Val(fields(2))
                allGiDevices(dev).FlowAlarmDelay = fields(3)
                allGiDevices(dev).FlowAlarmLatch = (Val(fields(4)) = 1)
                Return True
            Case "b", "a", "E", "D", "h", "l", "r"
                If header <> "A" & If(myCommandInfo.Arguments(0) = "E" Or myCommandInfo.Arguments(0) = "D", "", UCase(myCommandInfo.Arguments(0))) Then
                    Console.WriteLine("Command is not: A," & myCommandInfo.Arguments(0))
                    Return False
                End If
                If Len(fields(0)) = 0 Then
                    Console.WriteLine("Argument#1 is missing")
                    Return False
                End If
                Select Case header
                    Case "AB"
                        allGiDevices(dev).FlowAlarmLatch = (Val(fields(0)) = 1)
                    Case "AA"
                        allGiDevices(dev).FlowAlarmDelay = fields(0)
                    Case "A"
                        allGiDevices(dev).FlowAlarmMode = fields(0)
                    Case "AH"
                        allGiDevices(dev).HighFlowAlarmLimit = Val(fields(0))
                    Case "AL"
                        allGiDevices(dev).LowFlowAlarmLimit = Val(fields(0))
                    Case "AR"
                        allPiDevices(dev).FlowAlarmReading = fields(0)
                End Select
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Parses "E:code", the alert status of the device, and shows the alert's description from
    ''' EventCodeDesc in the status bar. A code outside EventCodeDesc is rejected.
    ''' </summary>
    Friend Function Process_E_Message(ByVal Reply As String) As Boolean
        Dim idx As Integer = InStr(Reply, ":")
        Dim code As String

        If idx = 0 OrElse Microsoft.VisualBasic.Left(Reply, idx - 1) <> "E" Then
            Console.WriteLine("Command is not: E")
            Return False
        End If
        code = Mid(Reply, idx + 1)
        If Not IsNumeric(code) OrElse Val(code) < 0 OrElse Val(code) > UBound(EventCodeDesc) OrElse Val(code) <> Int(Val(code)) Then
            Console.WriteLine("Alert code is missing or unknown")
            Return False
        End If
        RaiseEvent UserInterfaceData("DisplayStatus", "Alert " & code & ": " & EventCodeDesc(CInt(code)), Color.Red)
        Return True
    End Function

    ''' <summary>
    ''' Parses "PS:step,set point,time,mask", one point of the purged pressure schedule, into
    ''' PSPsetPoint, PSPtime and PSPmask at that step (0 to MaxSteps). A mask of 1 sets the step.
    ''' </summary>
    Friend Function Process_PS_Message(ByVal Reply As String) As Boolean
        Dim idx As Integer = InStr(Reply, ":")
        Dim fields() As String
        Dim stepIndex As Integer

        If idx = 0 OrElse Microsoft.VisualBasic.Left(Reply, idx - 1) <> "PS" Then
            Console.WriteLine("Command is not: PS")
            Return False
        End If
        fields = Split(Mid(Reply, idx + 1), ",")
        If fields.Length < 4 OrElse fields.Take(4).Contains("") Then
            Console.WriteLine("Argument is missing")
            Return False
        End If
        stepIndex = CInt(Val(fields(0)))
        If stepIndex < 0 Or stepIndex > MaxSteps Then
            Console.WriteLine("Step is out of range")
            Return False
        End If
        PSPsetPoint(stepIndex) = fields(1)
        PSPtime(stepIndex) = fields(2)
        PSPmask(stepIndex) = (Val(fields(3)) = 1)
        Return True
    End Function

    ''' <summary>
    ''' Shows the reply to a "read" command in the status bar. An empty reply is rejected.
    ''' </summary>
    Friend Function Process_READ_Message(ByVal Reply As String) As Boolean
        If Len(Reply) = 0 Then
            Console.WriteLine("No Reply for READ command")
            Return False
        End If
        RaiseEvent UserInterfaceData("DisplayStatus", Reply, Color.Black)
        Return True
    End Function

End Class
