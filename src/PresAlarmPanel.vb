' A single shared panel lets the user view and change a device's pressure alarm settings by
' queuing text commands through SendComandToTxQueue. Loading the panel hides the method label and
' queues "pa,s", and the reset button queues the same command. The execute button first validates
' both limits in PSI. It then queues a command only for each setting that differs from the value
' stored for the current device in allGiDevices: the high and low limits, the mode, the delay and
' the latch. The key-press handlers limit the two limit boxes to digits, backspace and period.
Imports System.ComponentModel
Imports System.IO

Public Class PresAlarmPanel
    Inherits TaskPanelBase

    Public Shared panelInstance As PresAlarmPanel
    Friend SetUpCompleted As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Creates the panel on the first call and returns that same instance on every later call while
    ''' panelInstance stays set.
    ''' </summary>
    Public Overloads Shared Function GetInstance() As PresAlarmPanel
        If (panelInstance Is Nothing) Then
            panelInstance = New PresAlarmPanel
        End If
        Return panelInstance
    End Function

    Private Sub PresAlarmPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SuspendLayout()

        GroupBox2.Text = "Pressure Alarm"
        ExececuteMethodButton.Visible = True
        InitializeUserControls()

        Me.ResumeLayout()
        Me.Update()
        UpdateParameters()
        ' The flag is set only after layout and the queued command have run, so it stays False for
        ' the whole load sequence.
        SetUpCompleted = True
    End Sub

    Private Sub InitializeUserControls()
        MethodNameLabel.Text = ""
        MethodNameLabel.Visible = False
    End Sub

    Private Sub UpdateParameters()
        SendComandToTxQueue("pa,s")
    End Sub

    Private Sub txtAlarmHPL_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAlarmHPL.KeyPress
        Dim keyAscii As Integer = Asc(e.KeyChar)
        ' Codes 8 and 46 are backspace and period, and any other non-digit key is swallowed by
        ' marking the event handled.
        If (IsNumeric(Chr(keyAscii)) = False) And (keyAscii <> 8) And (keyAscii <> 46) Then
            keyAscii = 0
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub txtAlarmLPL_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAlarmLPL.KeyPress
        Dim keyAscii As Integer = Asc(e.KeyChar)
        If (IsNumeric(Chr(keyAscii)) = False) And (keyAscii <> 8) And (keyAscii <> 46) Then
            keyAscii = 0
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub ExececuteMethodButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExececuteMethodButton.Click

        Dim alarmMode As String
        Dim strToSend As String
        Dim preAlarmHPLToSend As String
        Dim preAlarmLPLToSend As String
        Dim limitsAreValid As Boolean

        limitsAreValid = CheckLimits(txtAlarmHPL.Text, txtAlarmLPL.Text)
        If limitsAreValid Then

            ' Both sides go through Val, so "50" and "50.0" count as equal and no command is
            ' queued, and a box Val cannot parse counts as 0.
            If Val(txtAlarmHPL.Text) <> Val(allGiDevices(MainForm.CurDevInd).HighPresAlarmLimit) Then
                Dim limitInPascals As Double
                ' The device takes pascals, at 6894.757 Pa per PSI, so 100 PSI becomes 689475.7
                ' and queues "pa,h,689475.7".
                limitInPascals = Val(txtAlarmHPL.Text) * 6894.757
                preAlarmHPLToSend = Format(limitInPascals, "#######.#")

                SendComandToTxQueue("pa,h," & preAlarmHPLToSend)
            End If

            If Val(txtAlarmLPL.Text) <> Val(allGiDevices(MainForm.CurDevInd).LowPresAlarmLimit) Then
                Dim limitInPascals As Double
                limitInPascals = Val(txtAlarmLPL.Text) * 6894.757
                ' The low limit may be 0, so the format keeps one digit before the point.
                preAlarmLPLToSend = Format(limitInPascals, "######0.#")

                SendComandToTxQueue("pa,l," & preAlarmLPLToSend)
            End If

            If RadioButton1.Checked Then
                alarmMode = "E"
            Else
                alarmMode = "D"
            End If
            ' E is chosen when RadioButton1 is checked and D otherwise, and it is queued only if
            ' it differs from the stored mode.
            If allGiDevices(MainForm.CurDevInd).PresAlarmMode <> alarmMode Then
                SendComandToTxQueue("pa," & alarmMode)
            End If

            ' The Decimal from NumericUpDown1 is turned into a Double so it can be compared with
            ' the Val of the stored delay.
            If CType(NumericUpDown1.Value, Double) <> Val(allGiDevices(MainForm.CurDevInd).PresAlarmDelay) Then
                SendComandToTxQueue("pa,a," & CStr(NumericUpDown1.Value))
            End If

            ' The latch goes to the device as 1 for checked and 0 for unchecked.
            If CheckBox3.Checked <> allGiDevices(MainForm.CurDevInd).PresAlarmLatch Then
                If CheckBox3.Checked Then
                    strToSend = "1"
                Else
                    strToSend = "0"
                End If
                SendComandToTxQueue("pa,b," & strToSend)
            End If

        End If

    End Sub

    Private Sub ResetValuesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetValuesButton.Click
        UpdateParameters()
    End Sub

    ''' <summary>
    ''' The checks run in order (above 1000, below 0, then low not strictly below high), and the
    ''' first failure shows a message and returns False. For example, high 50 and low 50 pass the
    ''' first two checks and fail the third.
    ''' </summary>
    Private Function CheckLimits(ByVal HiLimit As String, ByVal LowLimit As String) As Boolean
        Dim resultBool As Boolean = True
        Dim AlarmHPL As Double = Val(HiLimit)
        Dim AlarmLPL As Double = Val(LowLimit)

        If AlarmHPL > 1000 Or AlarmLPL > 1000 Then
            MessageBox.Show("Pressure Alarm Limits Values more than 1000 PSI: " + HiLimit + "   " + LowLimit + vbNewLine + "Please correct settings and try again!")
            resultBool = False
            Return resultBool
        End If

        If AlarmHPL < 0 Or AlarmLPL < 0 Then
            MessageBox.Show("Pressure Alarm Limits Values less than 0 PSI: " + HiLimit + "   " + LowLimit + vbNewLine + "Please correct settings and try again!")
            resultBool = False
            Return resultBool
        End If

        If AlarmLPL >= AlarmHPL Then
            MessageBox.Show("Value of the High Alarm Limit has to be more than Values of the Low Alarm Limit: " + HiLimit + "   " + LowLimit + vbNewLine + "Please correct settings and try again!")
            resultBool = False
            Return resultBool
        End If

        Return resultBool

    End Function

End Class
