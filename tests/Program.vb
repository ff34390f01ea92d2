Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as its user does: MainForm and its ComPorts on one UI thread (default
''' instances are per thread), commands queued with SendComandToTxQueue and sent by the Tx-queue
''' timer, replies handed to MainForm's receive path. Only the port write is replaced, by one that
''' keeps the frame.
''' </summary>
Friend Module Program

    Friend ReadOnly Frames As New List(Of String)
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly UiThread As Threading.Thread = StartUiThread()

    Private Function StartUiThread() As Threading.Thread
        Dim thread As New Threading.Thread(Sub()
                                               For Each job As Action In Work.GetConsumingEnumerable()
                                                   job()
                                               Next
                                           End Sub) With {.IsBackground = True}
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        Return thread
    End Function

    ''' <summary>
    ''' Runs a test on the UI thread and rethrows what it threw.
    ''' </summary>
    Friend Sub OnUiThread(ByVal test As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Using done As New Threading.ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             test()
                         Catch ex As Exception
                             failure = ExceptionDispatchInfo.Capture(ex)
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Friend ReadOnly Property Form As MainForm
        Get
            Return Global.CommunicationUtility.My.MyProject.Forms.MainForm
        End Get
    End Property

    ''' <summary>
    ''' Opens a new MainForm, with no device known yet, the queue empty and no panel open, and
    ''' chooses a port and the device at address 05 as the user does.
    ''' </summary>
    Friend Function OpenMainForm() As MainForm
        If Form.Visible Then Form.Close()
        Global.CommunicationUtility.My.MyProject.Forms.MainForm = Nothing
        ComPorts.TxQueueTailIndex = 0
        ComPorts.allGiDevices = New DeviceGeneralInfo(64) {}
        ComPorts.allPiDevices = New DeviceProcessInfo(64) {}
        ComPorts.myCommandInfo = New CommandInfo()
        For Each panel As Type In GetType(TaskPanelBase).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(TaskPanelBase)))
            panel.GetField("panelInstance").SetValue(Nothing, Nothing)
        Next
        Frames.Clear()

        Form.Show()
        Form.tmrTxQueue.Stop()
        Form.txtAddress.Text = "05"
        Dim port As ComPorts = Form.myComPort
        port.ReadyToTransmit = True
        port.WriteToComPortDelegate1 = New WriteToComPortDelegate(Function(frame) Write(port, frame))
        Return Form
    End Function

    ''' <summary>
    ''' Stands for the port's write: keeps the frame and, as WriteToComPort does, notes it as the
    ''' text written.
    ''' </summary>
    Private Function Write(ByVal port As ComPorts, ByVal frame As String) As Boolean
        SyncLock Frames
            Frames.Add(frame)
        End SyncLock
        GetType(ComPorts).GetField("WritenText", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(port, frame)
        Return True
    End Function

    Friend Sub Pump(ByVal done As Func(Of Boolean))
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(5)
        Do Until done() OrElse DateTime.Now > giveUp
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>
    ''' One tick of the Tx-queue timer, waiting until the frame it sent has been written.
    ''' </summary>
    Friend Sub Tick()
        Form.LastFrameSent = Nothing
        Form.tmrTxQueue_Tick(Form.tmrTxQueue, EventArgs.Empty)
        Pump(Function() Form.LastFrameSent.HasValue)
    End Sub

    ''' <summary>
    ''' Hands text to MainForm's receive path, as the port does.
    ''' </summary>
    Friend Sub Receive(ByVal text As String)
        Form.ComPorts_UserInterfaceData("AppendToReceiveCommandBufer", text, Color.Black)
    End Sub

    ''' <summary>
    ''' Queues a command, sends it and hands in the device's reply to it.
    ''' </summary>
    Friend Sub Exchange(ByVal command As String, ByVal reply As String)
        SendComandToTxQueue(command)
        Tick()
        Receive("!" & Form.strCurrentAddress & "," & reply & vbCr)
    End Sub

    ''' <summary>
    ''' What the program shows or keeps at a place: "Field" is the field of the shown device's
    ''' record (general, then process); "Class.member" or "Class.member(i)" is a member of a form's
    ''' default instance, of an open panel or of ComPorts. A control gives its Text, a check or
    ''' radio box whether it is checked, an up-down its value.
    ''' </summary>
    Friend Function Read(ByVal place As String) As String
        Dim value As Object
        If Not place.Contains(".") Then
            Dim field As FieldInfo = GetType(DeviceGeneralInfo).GetField(place)
            If field IsNot Nothing Then
                value = field.GetValue(ComPorts.allGiDevices(Form.CurDevInd))
            Else
                value = GetType(DeviceProcessInfo).GetField(place).GetValue(ComPorts.allPiDevices(Form.CurDevInd))
            End If
        Else
            Dim owner As String = place.Substring(0, place.IndexOf("."c))
            Dim member As String = place.Substring(owner.Length + 1)
            Dim index As Integer = -1
            If member.EndsWith(")") Then
                index = CInt(member.Substring(member.IndexOf("("c) + 1).TrimEnd(")"c))
                member = member.Substring(0, member.IndexOf("("c))
            End If
            Dim ownerType As Type = GetType(MainForm).Assembly.GetType("CommunicationUtility." & owner)
            Dim instance As Object = Nothing
            If ownerType.IsSubclassOf(GetType(System.Windows.Forms.Form)) Then
                Dim forms As Object = Global.CommunicationUtility.My.MyProject.Forms
                instance = forms.GetType().GetProperty(owner).GetValue(forms)
            ElseIf ownerType.IsSubclassOf(GetType(TaskPanelBase)) Then
                instance = ownerType.GetMethod("GetInstance").Invoke(Nothing, Nothing)
            End If
            Dim memberInfo As FieldInfo = ownerType.GetField(member, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
            If memberInfo IsNot Nothing Then
                value = memberInfo.GetValue(instance)
            Else
                value = ownerType.GetProperty(member, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(instance)
            End If
            If index >= 0 Then value = DirectCast(value, Array).GetValue(index)
        End If
        If TypeOf value Is CheckBox Then Return CStr(DirectCast(value, CheckBox).Checked)
        If TypeOf value Is RadioButton Then Return CStr(DirectCast(value, RadioButton).Checked)
        If TypeOf value Is NumericUpDown Then Return CStr(DirectCast(value, NumericUpDown).Value)
        If TypeOf value Is Control Then Return DirectCast(value, Control).Text
        If TypeOf value Is ToolStripItem Then Return DirectCast(value, ToolStripItem).Text
        Return If(value Is Nothing, "", CStr(value))
    End Function

    ''' <summary>
    ''' The commands waiting in the Tx queue.
    ''' </summary>
    Friend Function Queued() As String()
        Return ComPorts.TxQueue.Take(ComPorts.TxQueueTailIndex).ToArray()
    End Function

End Module
