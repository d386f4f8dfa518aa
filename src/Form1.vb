''' <summary>
''' Runs the controller panel and keeps the ignition chart in step with the map boxes. Load draws
''' the chart, then hooks every count and map box so that each change redraws it. Memory commands go
''' through AtAddress, which sets the address first and skips the command if that fails. All
''' handlers share the flag comErr, which ShowResult reads after the last call to show either Error
''' or the result.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ChartInit()
        DrawIgnChart()

        ' Redraw the chart on every change of a point count or of a box of either map.
        AddHandler NrIgnPointsMap1.ValueChanged, AddressOf Map_ValueChanged
        AddHandler NrIgnPointsMap2.ValueChanged, AddressOf Map_ValueChanged
        ' Each of the four rows holds 10 boxes, so 40 boxes plus the two counts redraw the whole
        ' chart, and setting a map redraws it once for every changed box.
        For Each row As Collection In {Ign1Rpm.Rpm, Ign1Angle.Angle, Ign2Rpm.Rpm, Ign2Angle.Angle}
            For Each box As NumericUpDown In row
                AddHandler box.ValueChanged, AddressOf Map_ValueChanged
            Next
        Next
    End Sub

    Private Sub Map_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        DrawIgnChart()
    End Sub

    ' Shows "Error" when the last command failed, else its result.
    Private Sub ShowResult(ByVal result As String)
        StatusLabel.Text = If(comErr = 1, "Error", result)
    End Sub

    Private Sub ConnectButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConnectButton.Click
        AVR_FT_Connect()
        ' A set comErr or a zero ftConnectStatus counts as a failed connect, and the ident is read
        ' only after both checks pass.
        If comErr = 1 OrElse ftConnectStatus = 0 Then
            StatusLabel.Text = "Error"
            Exit Sub
        End If
        ' AVR_FT_Connect has set RTS.
        RtsCheckBox.Checked = True
        AVR_ReadDeviceIdent()
        ShowResult(AvrDeviceVerTxt & "  boot " & AvrBootVer & "  software " & AvrSoftwareVer & "  data " & AvrDataVer)
    End Sub

    Private Sub TestButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TestButton.Click
        AVR_TestCom()
        ShowResult("OK")
    End Sub

    ' Sets the address, then runs the command unless that failed.
    Private Sub AtAddress(ByVal command As Action)
        AVR_SetAddress(AddressUpDown.Value)
        ' If setting the address fails, comErr stays set, the command is skipped and ShowResult
        ' shows Error.
        If comErr = 0 Then command()
    End Sub

    Private Sub ReadEepromButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadEepromButton.Click
        Dim data As Byte
        AtAddress(Sub() data = AVR_ReadEeprom())
        ' data is copied only when no error occurred, so a failed read leaves ValueUpDown as it
        ' was.
        If comErr = 0 Then ValueUpDown.Value = data
        ShowResult("OK")
    End Sub

    Private Sub WriteEepromButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WriteEepromButton.Click
        AtAddress(Sub() AVR_WriteEeprom(ValueUpDown.Value))
        ShowResult("OK")
    End Sub

    Private Sub ReadDataButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadDataButton.Click
        Dim data As String = ""
        AtAddress(Sub() data = Avr_ReadData())
        ShowResult(data)
    End Sub

    Private Sub WriteDataButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WriteDataButton.Click
        AtAddress(Sub() AVR_WriteData(ValueUpDown.Value))
        ShowResult("OK")
    End Sub

    Private Sub SendCommandButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendCommandButton.Click
        AVR_SendCommand(ValueUpDown.Value)
        ShowResult("OK")
    End Sub

    Private Sub ApplyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ApplyButton.Click
        AVR_ApplyNewSettings()
        ShowResult("OK")
    End Sub

    ' Checked sets RTS (AVR_SetRTS(0)) and unchecked clears it (AVR_SetRTS(1)).
    Private Sub RtsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RtsCheckBox.CheckedChanged
        ' Reset so that only this toggle's own calls decide whether Error is shown.
        comErr = 0
        AVR_SetRTS(If(RtsCheckBox.Checked, 0, 1))
        ShowResult("CTS " & AVR_GetCTS())
    End Sub
End Class
