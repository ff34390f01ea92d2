''' <summary>
''' Lets the user read and change device settings by queuing text commands through
''' SendComandToTxQueue. It keeps one shared panel instance, created on first call to GetInstance.
''' On load it clears the method label and queues read commands, resetting the main form's progress
''' bar. Execute compares each chosen option with the cached values in allGiDevices at
''' MainForm.CurDevInd and queues a write only for options that differ. It then sizes the progress
''' bar to the number of writes. Other buttons read the maintenance timer or, after confirmation,
''' reset it.
''' </summary>
Public Class FUC_Panel

    Inherits TaskPanelBase

    ''' <summary>
    ''' Public and shared, so code outside GetInstance can also read or replace the instance.
    ''' </summary>
    Public Shared panelInstance As FUC_Panel

    'Create static instance method:
    Public Shared Function GetInstance() As FUC_Panel
        If panelInstance Is Nothing Then
            panelInstance = New FUC_Panel()
        End If

        Return panelInstance
    End Function


    ''' <summary>
    ''' Set to True only at the end of the Load handler, after the read commands have been queued.
    ''' </summary>
    Friend SetUpCompleted As Boolean = False


    Private Sub FUC_Panel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Layout is suspended while controls are initialized so the form is laid out once at
        ' ResumeLayout.
        Me.SuspendLayout()
        GroupBox2.Name = "General Settings"
        'Initialize user controls
        InitializeUserControls()
        Me.ResumeLayout()
        'Update form view
        Me.Update()
        'Read all User parameters
        UpdateParameters()
        SetUpCompleted = True
    End Sub

    Private Sub InitializeUserControls()
        'Initialize method name labels to nothing
        MethodNameLabel.Text = ""
        MethodNameLabel.Visible = False
    End Sub


    Private Sub ResetValuesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetValuesButton.Click

        'Allow command queue to be set up
        UpdateParameters()

    End Sub

    Private Sub UpdateParameters()

        'set up progress bar properties
        With MainForm.ProgressBar1
            ' The bar starts at 1 and advances by 1 per step up to 5.
            .Visible = True
            .Minimum = 1
            .Maximum = 5
            .Value = 1
            .Step = 1
        End With

        'Read All Parameters
        SendComandToTxQueue("d")
        SendComandToTxQueue("b")
        SendComandToTxQueue("mr,46") 'DecimalPointPrecision
        SendComandToTxQueue("mr,48") 'FlowReadingAveraging
        SendComandToTxQueue("mr,5") 'TotalizerDP

        ' The same maintenance-timer read that btnRead queues.
        SendComandToTxQueue("c,r")

    End Sub

    Private Sub ExececuteMethodButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExececuteMethodButton.Click

        Dim NumberOfCommands As Integer = 0

        Dim ValAsString As String
        'Data Averaging
        If RadioButton1.Checked Then
            ValAsString = "0"
        ElseIf RadioButton2.Checked Then
            ValAsString = "1"
        Else
            ValAsString = "2"
        End If

        ' The cache is updated as soon as the write is queued, so pressing Execute again with the
        ' same choice queues nothing.
        If allGiDevices(MainForm.CurDevInd).FlowReadingAveraging <> ValAsString Then
            SendComandToTxQueue("mw,48," & ValAsString) 'FlowReadingAveraging
            NumberOfCommands += 1
            allGiDevices(MainForm.CurDevInd).FlowReadingAveraging = ValAsString
        End If

        'Flow DP Precision
        ValAsString = "3"
        ' Precision choices map to register values 3, 4 and 5; when neither rbDPP1 nor rbDPP2 is
        ' checked, 5 is sent.
        If rbDPP1.Checked Then
            ValAsString = "3"
        ElseIf rbDPP2.Checked Then
            ValAsString = "4"
        Else
            ValAsString = "5"
        End If
        If allGiDevices(MainForm.CurDevInd).DecimalPointPrecision <> ValAsString Then
            SendComandToTxQueue("mw,46," & ValAsString) 'DecimalPointPrecision
            NumberOfCommands += 1
            allGiDevices(MainForm.CurDevInd).DecimalPointPrecision = ValAsString
        End If

        ' This default is always overwritten by the chain below; when no rbTDP0 to rbTDP4 button
        ' is checked, the value becomes 5.
        ValAsString = "2"
        If rbTDP0.Checked Then
            ValAsString = "0"
        ElseIf rbTDP1.Checked Then
            ValAsString = "1"
        ElseIf rbTDP2.Checked Then
            ValAsString = "2"
        ElseIf rbTDP3.Checked Then
            ValAsString = "3"
        ElseIf rbTDP4.Checked Then
            ValAsString = "4"
        Else
            ValAsString = "5"
        End If
        If allGiDevices(MainForm.CurDevInd).TotalizerDP <> ValAsString Then
            SendComandToTxQueue("mw,5," & ValAsString) 'TotalizerDP
            NumberOfCommands += 1
            allGiDevices(MainForm.CurDevInd).TotalizerDP = ValAsString
        End If

        'LCD Diagnostic message
        If CheckBox1.Checked Then
            ValAsString = "E"
        Else
            ValAsString = "D"
        End If
        ' Unlike the register writes above, the cached LCD_Diagnostic is not updated here, so the
        ' command is queued on every Execute until that cache changes.
        If allGiDevices(MainForm.CurDevInd).LCD_Diagnostic <> ValAsString Then
            SendComandToTxQueue("d," & ValAsString) 'LCD_Diagnostic
            NumberOfCommands += 1
        End If

        'LCD Backlight Level Setting
        If CInt(allGiDevices(MainForm.CurDevInd).LCD_BackLight) <> Convert.ToInt32(NumericUpDown1.Value) Then
            Dim NewBackLight As Double
            ' The control value scales to a raw level and then to a percent. For example, 50 gives
            ' 50*20+2095=3095, and 3095/4095*100≈75.58, which formats as "75.6". A value of 0
            ' gives "51.2".
            NewBackLight = Convert.ToDouble(NumericUpDown1.Value) * 20 + 2095
            Dim NewBackLightPercent As Double = NewBackLight / 4095 * 100
            ValAsString = Format(NewBackLightPercent, "#0.#")
            'Send the new Back Light value to the device
            SendComandToTxQueue("b," & ValAsString)
            NumberOfCommands += 1
        End If


        ' When nothing changed, the progress bar keeps its previous settings.
        If NumberOfCommands > 0 Then
            'set up progress bar properties for write
            With MainForm.ProgressBar1
                .Visible = True
                .Minimum = 1
                ' One step per queued write, for example 2 when only averaging and backlight
                ' changed.
                .Maximum = NumberOfCommands
                .Value = 1
                .Step = 1
            End With
        End If

    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click

        'Read the maintenance timer
        SendComandToTxQueue("c,r")
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dim msgID As String
        Dim title As String
        Dim style As MsgBoxStyle
        Dim response As MsgBoxResult

        'Generate the popup to the user
        msgID = "WARNING: Proceeding with this will reset XFM Maintenance Pilot Timer!" & Chr(13) & Chr(10) & "Do You Want Reset XFM Maintenance Pilot Timer?"
        ' DefaultButton2 makes Cancel the default, so pressing Enter does not reset the timer.
        style = MsgBoxStyle.Information + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2
        title = "Click [OK] to Proceed, [Cancel] to Quit"
        response = MsgBox(msgID, style, title)

        'Check to see if the user wants to proceed; if yes then reset the maintenance timer, otherwise do nothing
        If response = MsgBoxResult.Ok Then
            ' Reset is queued only on OK; Cancel or closing the box sends nothing.
            SendComandToTxQueue("c,c")
        End If
    End Sub


End Class
