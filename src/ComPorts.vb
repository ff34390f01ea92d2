' Drives a serial link to addressed devices: command strings are queued, framed, written on a
' worker thread, and each reply is routed to a parser chosen by the command most recently taken
' from the queue. Callers append to the shared TxQueue through SendComandToTxQueue. ProcessTxQueue
' parses the head into myCommandInfo, prefixes "!address," unless MainForm.RS232 is set, and runs
' WriteToComPort through BeginInvoke. WriteCompleted then drops the head and clears
' ReadyToTransmit, except when the echoed address is 00. Received text goes out through the
' UserInterfaceData event, and ProcessRxMessage strips the address and dispatches on
' myCommandInfo.Command; port failures set ParameterChanged and PortChanged so that the next write
' reopens the port.
Option Strict On

Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Threading
Imports System.io

Partial Public Class ComPorts

    Private Const ModuleName As String = "ComPorts"
    ''' <summary>
    ''' SendComandToTxQueue accepts indices 0 to 19 only, so at most 20 commands wait at once,
    ''' although TxQueue declared with this bound has 21 slots.
    ''' </summary>
    Private Const MaxTxQueueLen As Integer = 20
    Private Const MaxSteps As Integer = 16

    ''' <summary>
    ''' Every display update from this class goes through this shared event as an action name, a
    ''' text and a color. DataReceived raises it on the serial port's event thread, not on the
    ''' form's thread.
    ''' </summary>
    Friend Shared Event UserInterfaceData As UserInterfaceDataEventHandler
    Friend Shared comPortExists As Boolean
    Friend Shared myPortNames() As String
    ''' <summary>
    ''' Nine descriptions, indices 0 to 8.
    ''' </summary>
    Friend Shared EventCodeDesc() As String = New String(8) {"High Flow Alarm", "Low Flow Alarm", "Totalizer#1 > Limit", "Sensor Temperature too High", "Sensor Temperature too Low", "Sensor in the Warm up Stage", "CPU Temp. High", "FATAL ERROR", "Auto Zero is Running"}

    ''' <summary>
    ''' Bound 64 gives 65 entries, indices 0 to 64.
    ''' </summary>
    Friend Shared allPiDevices(64) As DeviceProcessInfo
    Friend Shared allGiDevices(64) As DeviceGeneralInfo
    ''' <summary>
    ''' Filled by GetTxCommandInfo and read by ProcessTxQueue and ProcessRxMessage, so a reply is
    ''' interpreted against whichever command was parsed last.
    ''' </summary>
    Friend Shared myCommandInfo As CommandInfo

    ''' <summary>
    ''' Bound MaxSteps gives 17 entries per array, indices 0 to 16.
    ''' </summary>
    Friend Shared PSPsetPoint(MaxSteps) As String
    Friend Shared PSPtime(MaxSteps) As String
    Friend Shared PSPmask(MaxSteps) As Boolean
    Friend VolFlowEUFactors() As Double


    Public Sub New()
        ' This is an instance field with 30 entries, where index 0 holds zero; each ComPorts
        ' object builds its own copy here.
        VolFlowEUFactors = {0D, 0.0166666, 1, 60, 1440, 0.0000166, 0.001, 0.06, 1.44, 0.0005886, 0.035315, 2.1189, 50.8536, 0.0044029, 0.264172, 15.8505, 380.412, 0.0036661, 0.2199691, 13.198301, 316.759232, 0.0000000166, 0.000001, 0.00006, 0.00144, 0.00010483, 0.0062898, 0.3773928, 9.0574286, 1}
    End Sub

    ''' <summary>
    ''' ProcessTxQueue runs WriteToComPort asynchronously through this delegate instance, and
    ''' WriteCompleted recovers it from the IAsyncResult to call EndInvoke.
    ''' </summary>
    Friend WriteToComPortDelegate1 As New WriteToComPortDelegate(AddressOf WriteToComPort)
    ''' <summary>
    ''' The handlers are kept as fields so that OpenComPort attaches these same delegate instances
    ''' to SelectedPort.
    ''' </summary>
    Dim SerialDataReceivedEventHandler1 As New System.IO.Ports.SerialDataReceivedEventHandler(AddressOf DataReceived)
    Dim SerialErrorReceivedEventHandler1 As New System.IO.Ports.SerialErrorReceivedEventHandler(AddressOf ErrorReceived)
#Region "Com port control"

    ''' <summary>
    ''' WriteToComPort sets this after a successful Write on the worker thread. WriteCompleted reads
    ''' it only after EndInvoke returns, so it holds the frame that was just sent.
    ''' </summary>
    Private WritenText As String
    ''' <summary>
    ''' WriteCompleted appends WritenText here and empties it after handling the first CR-terminated
    ''' frame.
    ''' </summary>
    Private TxCommand As String = ""
    Dim m_RxString As String
    Dim m_ReadyToTransmit As Boolean
    Dim m_ParameterChanged As Boolean
    Dim m_PortChanged As Boolean
    Dim m_PortOpen As Boolean
    Dim m_PreviousPort As System.IO.Ports.SerialPort = New System.IO.Ports.SerialPort
    Dim m_ReceivedDataLength As Integer
    Dim m_SavedBitRate As Integer = 9600
    Dim m_SavedHandshake As Handshake = System.IO.Ports.Handshake.None
    Dim m_SavedPortName As String = ""
    Dim m_SelectedPort As System.IO.Ports.SerialPort = New System.IO.Ports.SerialPort
    Dim m_SavedInterface As Boolean = False
    Dim m_SavedTxRxMonitor As Boolean = False
    Friend Shared TxQueue(MaxTxQueueLen) As String   'Array of queued commands
    Friend Shared TxQueueHeadIndex As Integer = 0       'where to start reading commands from TxQueue
    Friend Shared TxQueueTailIndex As Integer = 0       'Where to append incoming cmnds in TxQueue
    Private Shared ReadOnly TxQueueLock As New Object   'The UI thread appends while the write callback removes the head
    Friend Shared noComPortsMessage As String = "No COM ports found. Please attach a COM-port device."
    Friend Shared Rx_TimeOutComPortsMessage As String = "No response from Slave device. Please check address or connection cable."

    ''' <summary>
    ''' This flag is the gate for ProcessTxQueue, which sends nothing while it is False.
    ''' WriteCompleted clears it after a frame to any address other than 00.
    ''' </summary>
    Friend Property ReadyToTransmit() As Boolean
        Get
            Return m_ReadyToTransmit
        End Get
        Set(Value As Boolean)
            m_ReadyToTransmit = Value
        End Set
    End Property

    Friend Property SavedTxRxMonitor() As Boolean
        Get
            Return m_SavedTxRxMonitor
        End Get
        Set(Value As Boolean)
            m_SavedTxRxMonitor = Value
        End Set
    End Property

    Friend Property SavedInterface() As Boolean
        Get
            Return m_SavedInterface
        End Get
        Set(Value As Boolean)
            m_SavedInterface = Value
        End Set
    End Property

    ''' <summary>
    ''' The catch blocks of CloseComPort, OpenComPort and WriteToComPort set this flag.
    ''' </summary>
    Friend Property ParameterChanged() As Boolean
        Get
            Return m_ParameterChanged
        End Get
        Set(Value As Boolean)
            m_ParameterChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, OpenComPort calls Open even if SelectedPort already reports open, and
    ''' WriteToComPort calls OpenComPort before writing. Only a successful open in OpenComPort
    ''' clears it.
    ''' </summary>
    Friend Property PortChanged() As Boolean
        Get
            Return m_PortChanged
        End Get
        Set(Value As Boolean)
            m_PortChanged = Value
        End Set
    End Property

    Friend Property PortOpen() As Boolean
        Get
            Return m_PortOpen
        End Get
        Set(Value As Boolean)
            m_PortOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' OpenComPort closes this port, if it is open, before it opens SelectedPort.
    ''' </summary>
    Friend Property PreviousPort() As System.IO.Ports.SerialPort
        Get
            Return m_PreviousPort
        End Get
        Set(Value As System.IO.Ports.SerialPort)
            m_PreviousPort = Value
        End Set
    End Property

    ''' <summary>
    ''' DataReceived adds the length of each chunk it reads, so this is a running total until a
    ''' caller resets it.
    ''' </summary>
    Friend Property ReceivedDataLength() As Integer
        Get
            Return m_ReceivedDataLength
        End Get
        Set(Value As Integer)
            m_ReceivedDataLength = Value
        End Set
    End Property

    Friend Property SavedBitRate() As Integer
        Get
            Return m_SavedBitRate
        End Get
        Set(Value As Integer)
            m_SavedBitRate = Value
        End Set
    End Property

    Friend Property SavedHandshake() As Handshake
        Get
            Return m_SavedHandshake
        End Get
        Set(Value As Handshake)
            m_SavedHandshake = Value
        End Set
    End Property

    Friend Property SavedPortName() As String
        Get
            Return m_SavedPortName
        End Get
        Set(Value As String)
            m_SavedPortName = Value
        End Set
    End Property

    Friend Property SelectedPort() As System.IO.Ports.SerialPort
        Get
            Return m_SelectedPort
        End Get
        Set(Value As System.IO.Ports.SerialPort)
            m_SelectedPort = Value
        End Set
    End Property

    Friend Property RxString() As String
        Get
            Return m_RxString
        End Get
        Set(Value As String)
            m_RxString = Value
        End Set
    End Property

    ''' <summary>
    ''' The status text is blanked first. The port is closed only when it is non-null and open, and
    ''' the settings display is refreshed only after an actual close. On the three caught exception
    ''' types, both change flags are set so the next write reopens the port; other exception types
    ''' propagate to the caller.
    ''' </summary>
    Friend Sub CloseComPort(portToClose As System.IO.Ports.SerialPort)
        Try
            RaiseEvent UserInterfaceData("DisplayStatus", "", Color.Black)
            If Not IsNothing(portToClose) Then
                If portToClose.IsOpen Then
                    portToClose.Close()
                    RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
                End If
            End If
        Catch ex As System.InvalidOperationException
            ParameterChanged = True
            PortChanged = True
            DisplayException(ModuleName, ex)
        Catch ex As System.UnauthorizedAccessException
            ParameterChanged = True
            PortChanged = True
            DisplayException(ModuleName, ex)
        Catch ex As System.IO.IOException
            ParameterChanged = True
            PortChanged = True
            DisplayException(ModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the SerialPort's event thread. ReadExisting takes whatever characters are buffered,
    ''' which may be part of a reply or several replies, and the same chunk goes both to the command
    ''' receive buffer and to the monitor text. Every exception is reported through DisplayStatus
    ''' rather than thrown.
    ''' </summary>
    Friend Sub DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        Dim receivedText As String
        Try
            receivedText = SelectedPort.ReadExisting()

            ReceivedDataLength += receivedText.Length
            RaiseEvent UserInterfaceData("AppendToReceiveCommandBufer", receivedText, Color.Black)

            RaiseEvent UserInterfaceData("AppendToMonitorTextBox", receivedText, Color.Black)

        Catch ex As Exception
            DisplayException(ModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Produces red status text such as "Exception: &lt;message&gt; Module: ComPorts. Method:
    ''' Open", where the method name is taken from the exception's TargetSite.
    ''' </summary>
    Private Sub DisplayException(ByVal moduleName As String, ByVal ex As Exception)
        Dim ErrorMessage As String = "Exception: " & ex.Message & " Module: " & moduleName & ". Method: " & ex.TargetSite.Name
        RaiseEvent UserInterfaceData("DisplayStatus", ErrorMessage, Color.Red)
    End Sub

    ''' <summary>
    ''' Only writes a console line for the five listed error kinds. It changes no state, so the
    ''' queue and port flags are unaffected by line errors.
    ''' </summary>
    Private Sub ErrorReceived(ByVal sender As Object, ByVal e As SerialErrorReceivedEventArgs)
        Dim eventType As SerialError = e.EventType

        Select Case eventType
            Case SerialError.Frame
                Console.WriteLine("Framing error.")
            Case SerialError.Overrun
                Console.WriteLine("Character buffer overrun.")
            Case SerialError.RXOver
                Console.WriteLine("Input buffer overflow.")
            Case SerialError.RXParity
                Console.WriteLine("Parity error.")
            Case SerialError.TXFull
                Console.WriteLine("Output buffer full.")
        End Select
    End Sub

    ''' <summary>
    ''' Array.Sort orders names as strings, so "COM10" comes before "COM2". OpenComPort does nothing
    ''' while comPortExists is False, so this must run before the first open.
    ''' </summary>
    Friend Shared Sub FindComPorts()
        myPortNames = SerialPort.GetPortNames()
        If myPortNames.Length > 0 Then
            comPortExists = True
            Array.Sort(myPortNames)
        Else
            comPortExists = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when this call actually opened SelectedPort. It returns False without
    ''' touching any port when no ports were found, and also returns False when the port is already
    ''' open and PortChanged is False.
    ''' </summary>
    Friend Function OpenComPort() As Boolean
        OpenComPort = False
        Try
            If comPortExists Then
                ' The previously used port is released first, so that only one port stays open and
                ' its handlers stop feeding received data.
                If PreviousPort.IsOpen Then
                    CloseComPort(PreviousPort)
                End If
                ' Or evaluates both operands, so SelectedPort.IsOpen is read even when PortChanged
                ' is True.
                If Not SelectedPort.IsOpen Or PortChanged Then
                    SelectedPort.Open()
                    If SelectedPort.IsOpen Then
                        ' With these timeouts, a blocked Write in WriteToComPort gives up after 5
                        ' s with a TimeoutException.
                        SelectedPort.ReadTimeout = 5000
                        SelectedPort.WriteTimeout = 5000
                        AddHandler SelectedPort.DataReceived, SerialDataReceivedEventHandler1
                        AddHandler SelectedPort.ErrorReceived, SerialErrorReceivedEventHandler1
                        RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
                        RaiseEvent UserInterfaceData("DisplayStatus", "", Color.Black)
                        OpenComPort = True
                        PortChanged = False
                    End If
                End If
            End If
        Catch ex As System.InvalidOperationException
            ParameterChanged = True
            PortChanged = True
            DisplayException(ModuleName, ex)
        Catch ex As System.UnauthorizedAccessException
            ParameterChanged = True
            PortChanged = True
            DisplayException(ModuleName, ex)
        Catch ex As System.IO.IOException
            ParameterChanged = True
            PortChanged = True
            DisplayException(ModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Callback passed to BeginInvoke in ProcessTxQueue, running on a thread-pool thread after
    ''' WriteToComPort returns. A frame that begins with "!" and an address other than 00, or one
    ''' without "!", clears ReadyToTransmit and removes the queue head. Address 00 keeps the head in
    ''' place and leaves transmission enabled.
    ''' </summary>
    Friend Sub WriteCompleted(ar As IAsyncResult)
        ' The AsyncDelegate is needed to call EndInvoke, which returns WriteToComPort's result and
        ' completes the asynchronous call.
        Dim del As WriteToComPortDelegate = DirectCast(DirectCast(ar, System.Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, WriteToComPortDelegate)
        Dim ReturnValue As Boolean = del.EndInvoke(ar)

        Dim deletedCommand As String
        Dim cr As Integer
        Dim se As Integer
        Dim NN As String
        ' When the write failed, nothing changes: the head stays queued, ReadyToTransmit keeps its
        ' value and the status label is not updated.
        If ReturnValue = True Then
            TxCommand = TxCommand & WritenText
            Do
                cr = InStr(TxCommand, Chr(13))
                If cr <> 0 Then
                    se = InStr(TxCommand, ("!"))
                    ' For example, "!05,u,1" + CR gives se = 1, NN = "05" and CR at position 8, so
                    ' the head is dequeued and "!05,u,1" is shown as transmitted.
                    If se = 1 Then
                        NN = Mid$(TxCommand, se + 1, 2)
                        If NN <> "00" Then
                            ReadyToTransmit = False
                            If TxQueueTailIndex > 0 Then
                                RecupTxQueue()
                            End If
                        Else
                            ReadyToTransmit = True
                        End If
                    Else
                        ReadyToTransmit = False
                        If TxQueueTailIndex > 0 Then
                            RecupTxQueue()
                        End If
                    End If

                    deletedCommand = Left$(TxCommand, cr - 1)
                    TxCommand = Mid$(TxCommand, cr + 1)

                    RaiseEvent UserInterfaceData("DisplayTransmitedDataInTr", deletedCommand, Color.Red)

                    ' Emptying the buffer makes InStr return 0 on the next pass, so only one frame
                    ' is handled per completed write.
                    TxCommand = ""
                End If
            Loop Until cr = 0

            RaiseEvent UserInterfaceData("UpdateStatusLabel", "", Color.Black)

        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread through WriteToComPortDelegate1. It reopens the port if it is
    ''' closed or PortChanged is set, then writes the whole frame. It returns True only when Write
    ''' completed, and on the caught exceptions it reports the error and returns False.
    ''' </summary>
    Friend Function WriteToComPort(textToWrite As String) As Boolean
        WriteToComPort = False

        Try
            If Not SelectedPort Is Nothing Then
                If Not SelectedPort.IsOpen Or PortChanged Then
                    PortOpen = OpenComPort()
                End If
            End If

            If SelectedPort.IsOpen Then
                SelectedPort.Write(textToWrite)
                WritenText = textToWrite
                WriteToComPort = True

            End If

        Catch ex As System.TimeoutException
            DisplayException(ModuleName, ex)
        Catch ex As System.InvalidOperationException
            DisplayException(ModuleName, ex)
            ParameterChanged = True
            RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
        Catch ex As System.UnauthorizedAccessException
            DisplayException(ModuleName, ex)
            ' Access to the port was lost, so it is closed here, and ParameterChanged marks the
            ' settings for re-entry.
            CloseComPort(SelectedPort)
            ParameterChanged = True
            RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
        End Try
    End Function

    ''' <summary>
    ''' Safe to call from any thread, because appends and RecupTxQueue's removals share TxQueueLock.
    ''' For example, with the tail at 19 the command goes to slot 19 and the tail becomes 20, and
    ''' the next call logs the overload and returns False.
    ''' </summary>
    Friend Shared Function SendComandToTxQueue(ByVal textToWrite As String) As Boolean

        SyncLock TxQueueLock
            If TxQueueTailIndex < MaxTxQueueLen Then            'check if the queue is already full
                TxQueue(TxQueueTailIndex) = textToWrite         'add this comand ot the next available TX Queue segment
                TxQueueTailIndex += 1                           'move the Queue Tail to the next element
                SendComandToTxQueue = True
            Else
                Console.WriteLine("TxQueue is overloaded: " + CStr(TxQueueTailIndex))
                SendComandToTxQueue = False
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Splits a comma-separated command into the shared myCommandInfo. "t,D" gives Command "t",
    ''' Arguments(0) "D" and NumOfArg 1; "e" gives Command "e" and NumOfArg 0; "t," gives NumOfArg
    ''' 0. An empty string returns False and leaves Command and NumOfArg as they were.
    ''' </summary>
    Friend Function GetTxCommandInfo(ByVal Command As String) As Boolean

        Const myCommandFields As String = ","     '->Command, argument list
        Dim strClip, Field As String
        Dim ValidCommand As Boolean
        Dim fldNumber, chId As Integer
        fldNumber = 0
        ' Each call starts with five empty argument slots, so a command may carry at most five
        ' arguments.
        ReDim myCommandInfo.Arguments(4)


        strClip = Command
        Do
            chId = InStr(strClip, myCommandFields)
            If chId > 0 Then
                Field = Left$(strClip, chId - 1)
                strClip = Mid$(strClip, chId + 1)

                If fldNumber = 0 Then               'the first field should be the command
                    myCommandInfo.Command = Field
                Else
                    myCommandInfo.Arguments(fldNumber - 1) = Field
                End If
                fldNumber += 1

            Else
                ' The text after the last comma is an argument. A lone field without any comma is
                ' handled after the loop instead.
                If Len(strClip) > 0 And fldNumber > 0 Then  'the last field is an argument and not command
                    myCommandInfo.Arguments(fldNumber - 1) = strClip
                    fldNumber += 1

                End If
            End If
        Loop Until chId = 0

        If fldNumber > 0 Then myCommandInfo.NumOfArg = fldNumber - 1

        If fldNumber > 0 Then
            ValidCommand = True
        ElseIf Len(strClip) > 0 Then
            ValidCommand = True
            myCommandInfo.Command = strClip
            fldNumber = 0
            myCommandInfo.NumOfArg = 0
        Else
            ValidCommand = False
        End If

        myCommandInfo.ValidationField = ""
        Return ValidCommand
    End Function

    ''' <summary>
    ''' Sends nothing unless the queue holds a command and ReadyToTransmit is True. Each call sends
    ''' only TxQueue(0) and leaves it queued; WriteCompleted decides later whether to remove it.
    ''' </summary>
    Friend Function ProcessTxQueue() As Boolean
        Dim textToWrite As String = ""
        Dim iaResult As IAsyncResult
        Dim callBackState As String

        ProcessTxQueue = False
        If TxQueueTailIndex > 0 Then                                    'Check if there is any command queued in TxQueue
            If ReadyToTransmit Then                                     'verify if the com port is ready for new transmitions
                ' Parsing the head here sets the command that ProcessRxMessage will use to
                ' interpret the next reply.
                GetTxCommandInfo(TxQueue(0))

                ' In addressed mode, an all-PI update that is in progress sends its own matching
                ' requests ("t" with a single D or E, "u" with arguments, "a" with a single D or
                ' E) to that update's device. All other commands go to the currently displayed
                ' device.
                If MainForm.RS232 = False Then
                    If MainForm.RunAllPIupdateActive = True And MainForm.AllPI_TM1_Request = True Then  'if all PI timer 1 (TM1) are Active and one Request is performed on an other display
                        If myCommandInfo.Command = "t" And myCommandInfo.NumOfArg = 1 And (myCommandInfo.Arguments(0) = "D" Or myCommandInfo.Arguments(0) = "E") Then  'check if the Process Infomration group command is "t" and the parameter is "D" or "E"
                            textToWrite = "!" & MainForm.strAllPI_TM1_Address & ","      'change the senddevice address
                        Else                                                                                                                'for others commands
                            textToWrite = "!" & MainForm.strCurrentAddress & ","         'use the address of the currently displayed PI
                        End If

                    ElseIf MainForm.RunAllPIupdateActive = True And MainForm.AllPI_TM2_Request = True Then 'if all PI timer 2 (TM2) are Active and one Request is performed on an other display
                        If myCommandInfo.Command = "u" And myCommandInfo.NumOfArg > 0 Then 'check if the command is "u" with at least one parameter

                            textToWrite = "!" & MainForm.strAllPI_TM2_Address & ","      'change the senddevice address

                        Else                                                                                                                'for others commands
                            textToWrite = "!" & MainForm.strCurrentAddress & ","         'use the address of the currently displayed PI
                        End If

                    ElseIf MainForm.RunAllPIupdateActive = True And MainForm.AllPI_Alm_Request = True Then 'if all PI alarm updates are Active and one Request is performed on an other display
                        If myCommandInfo.Command = "a" And myCommandInfo.NumOfArg = 1 And (myCommandInfo.Arguments(0) = "D" Or myCommandInfo.Arguments(0) = "E") Then 'check if the command is "a" and the parameter is "D" or "E"

                            textToWrite = "!" & MainForm.strAllPI_Alm_Address & ","      'change the senddevice address

                        Else                                                                                                                'for others commands
                            textToWrite = "!" & MainForm.strCurrentAddress & ","         'use the address of the currently displayed PI
                        End If
                    Else
                        textToWrite = "!" & MainForm.strCurrentAddress & ","
                    End If
                End If

                ' For example, with current address 05 and head "u,1", the frame is "!05,u,1" +
                ' CR; in RS232 mode it is just "u,1" + CR.
                textToWrite = textToWrite & TxQueue(0) & Chr(13)                        'add the protocol info to the command
                Dim d As DateTime
                d = DateTime.Now
                callBackState = d.ToString()
                ' The write runs asynchronously, and WriteCompleted is called when it finishes.
                ' The state object is the send time as a string.
                iaResult = Me.WriteToComPortDelegate1.BeginInvoke(textToWrite, New AsyncCallback(AddressOf Me.WriteCompleted) _
                , callBackState)

                ' The progress bar advances once per send, and the menus are re-enabled once it
                ' reaches its maximum.
                MainForm.ToolStripStatus_TQ.BackColor = System.Drawing.Color.Yellow
                MainForm.ProgressBar1.PerformStep()

                If MainForm.ProgressBar1.Value = MainForm.ProgressBar1.Maximum Then
                    MainForm.ProgressBar1.Visible = False
                    MainForm.MenuStrip1.Enabled = True
                    MainForm.ToolStrip1.Enabled = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes the head by shifting slots 1 to 19 down one place. For example, A, B, C with the
    ''' tail at 3 become B, C in slots 0 and 1, with the tail at 2. WriteCompleted calls it only
    ''' when the tail is above 0.
    ''' </summary>
    Friend Sub RecupTxQueue()
        Dim iTx As Integer
        SyncLock TxQueueLock
            For iTx = 0 To 18
                TxQueue(iTx) = TxQueue(iTx + 1)
            Next
            TxQueueTailIndex -= 1
        End SyncLock
    End Sub

    ''' <summary>
    ''' Interprets a reply against the last parsed command. The result is False unless the "g" or
    ''' "e" handler returns True, or when an addressed reply lacks its "!" or comma.
    ''' </summary>
    Friend Function ProcessRxMessage(ByVal ReplyString As String) As Boolean

        Dim chCrRxString As Char
        Dim SemiClipRxString As String
        Dim RxSecondFieldPos As Integer
        Dim myFieldSeparator As String
        ProcessRxMessage = False

        myFieldSeparator = ","

        If MainForm.RS232 = False Then                              'is there is no 1-Wire connection the process on the address, else, no address is in the frame
            ' The reply must be non-empty, because its first character is read directly.
            chCrRxString = ReplyString.Chars(0)

            If chCrRxString = "!"c Then
                ' For example, "!05,12.3,4" puts the comma at 4, so the handlers receive "12.3,4".
                RxSecondFieldPos = InStr(ReplyString, myFieldSeparator)
                If RxSecondFieldPos > 0 Then
                    SemiClipRxString = Mid$(ReplyString, RxSecondFieldPos + 1)

                Else
                    Exit Function
                End If
            Else
                Exit Function

            End If

        Else
            SemiClipRxString = ReplyString

        End If

        ' When the command is empty or not listed, the reply is ignored.
        If Len(myCommandInfo.Command) > 0 Then
            Select Case myCommandInfo.Command
                Case "f"  'F:interrogate devise <addrs >, af OR at r format only
                    Process_FD_Message(SemiClipRxString)

                Case "g" 'G: open device <addrs > OR at r format only
                    ProcessRxMessage = Process_GD_Message(SemiClipRxString)

                Case "mr"

                    Process_MR_Message(SemiClipRxString)

                Case "e"  'E: Get alert Status  
                    ProcessRxMessage = Process_E_Message(SemiClipRxString)

                Case "u"  'Process Information
                    Process_U_Message(SemiClipRxString)

                Case "a"  'Get Extr Information
                    Process_A_Message(SemiClipRxString)

                Case "t"  'Historical information
                    Process_T_Message(SemiClipRxString)

                Case "b"  'Buffering
                    Process_B_Message(SemiClipRxString)

                Case "r"  'Racording
                    Process_R_Message(SemiClipRxString)

                    '1-Wire command acknoledge
                Case "mw"
                    Process_MW_Message(SemiClipRxString)

                    'Diag
                Case "df"  'Fact diagnostic
                    Process_DF_Message(SemiClipRxString)

                Case "ps"  'Purged Pressure schedule point
                    Process_PS_Message(SemiClipRxString)

                Case "fp"  'Fix FTP server IP and Port 
                    Process_FP_Message(SemiClipRxString)

                Case "k"  'Claibrate 4-20
                    Process_K_Message(SemiClipRxString)

                Case "n"
                    Process_N_Message(SemiClipRxString)

                Case "d"  'Device name
                    Process_D_Message(SemiClipRxString)

                Case "c"  'communication setting; f, p, l and t are read as CS replies
                    ' For a "c" command without arguments, Arguments(0) is Nothing, which compares
                    ' as an empty string, so the reply goes to Process_C_Message.
                    If myCommandInfo.Arguments(0) = "f" Or myCommandInfo.Arguments(0) = "p" Or myCommandInfo.Arguments(0) = "l" Or myCommandInfo.Arguments(0) = "t" Then
                        Process_CS_Message(SemiClipRxString)
                    Else
                        Process_C_Message(SemiClipRxString)
                    End If

                Case "cs"
                    Process_CS_Message(SemiClipRxString)

                Case "di"
                    Process_DI_Message(SemiClipRxString)

                Case "s"
                    Process_S_Message(SemiClipRxString)

                Case "ta"  'Temperature alarm
                    Process_TA_Message(SemiClipRxString)

                Case "pa"  'Pressure alarm
                    Process_PA_Message(SemiClipRxString)

                Case "p"
                    Process_P_Message(SemiClipRxString)

                Case "sc"
                    Process_SC_Message(SemiClipRxString)

                Case "ft"
                    Process_FT_Message(SemiClipRxString)

                Case "og"  'Other gas
                    Process_OG_Message(SemiClipRxString)

                Case "ng"  'Natural gas
                    Process_NG_Message(SemiClipRxString)

                Case "de"
                    Process_DE_Message(SemiClipRxString)

                Case "l"  'LCD
                    Process_L_Message(SemiClipRxString)

                Case "z"  'Diag
                    Process_Z_Message(SemiClipRxString)

                Case "dm"  'Diag
                    Process_DM_Message(SemiClipRxString)

                Case "sl"  'Diag
                    Process_SL_Message(SemiClipRxString)

                Case "dl"  'Diag
                    Process_DL_Message(SemiClipRxString)

                Case "read"
                    Process_READ_Message(SemiClipRxString)

                Case Else

            End Select
        End If
        Return ProcessRxMessage
    End Function

#End Region

End Class
