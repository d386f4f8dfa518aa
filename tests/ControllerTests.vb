' The controller panel against the simulated controller of stubs/FTD2XX.vb.
Public Class ControllerTests
    ''' <summary>
    ''' Shown returns the program's one default form, so every test shares its state and connects
    ''' for itself.
    ''' </summary>
    Private ReadOnly form As Form1 = Shown()

    Private Function Click(ByVal button As Button) As String
        button.PerformClick()
        Return form.StatusLabel.Text
    End Function

    Private Sub Connect()
        ' Only the device name is fixed, because the rest of the label holds versions.
        Assert.StartsWith("ATmega328P", Click(form.ConnectButton))
    End Sub

    <Fact>
    Public Sub ConnectShowsDeviceIdent()
        ' Unchecked first so that Connect checking the box can be observed.
        form.RtsCheckBox.Checked = False
        Assert.Equal("ATmega328P  boot 1  software 1.023  data 05", Click(form.ConnectButton))
        Assert.True(form.RtsCheckBox.Checked)

        ' Low byte first: &H34 and &H12 give the id &H1234, which GetDeviceName does not know.
        FTD2XX.Ident(0) = &H34
        FTD2XX.Ident(1) = &H12
        Try
            Assert.Equal("Unknown device 1234  boot 1  software 1.023  data 05", Click(form.ConnectButton))
        Finally
            ' Ident is shared module state, so later connects would otherwise see the changed id.
            FTD2XX.Ident(0) = &HF
            FTD2XX.Ident(1) = &H95
        End Try
    End Sub

    <Fact>
    Public Sub CommandBeforeConnectShowsError()
        ' With handle 0, every FT_ call fails its handle check.
        AVRcommand_mod.ftHandle = 0
        Assert.Equal("Error", Click(form.TestButton))
        ' A failed read leaves Value as it was.
        form.ValueUpDown.Value = 7
        Assert.Equal("Error", Click(form.ReadEepromButton))
        Assert.Equal(7, form.ValueUpDown.Value)
    End Sub

    <Fact>
    Public Sub EepromReadsBackWhatWasWritten()
        Connect()
        ' 300 is &H12C, so its low byte is 44: a lost high byte would make both one address.
        For Each cell In {({44, 11}), ({300, 22})}
            form.AddressUpDown.Value = cell(0)
            form.ValueUpDown.Value = cell(1)
            Assert.Equal("OK", Click(form.WriteEepromButton))
        Next
        ' Reading only after both writes catches one write overwriting the other.
        For Each cell In {({44, 11}), ({300, 22})}
            form.AddressUpDown.Value = cell(0)
            form.ValueUpDown.Value = 0
            Assert.Equal("OK", Click(form.ReadEepromButton))
            Assert.Equal(cell(1), form.ValueUpDown.Value)
        Next
    End Sub

    <Fact>
    Public Sub DataReadsBackWhatWasWritten()
        Connect()
        form.AddressUpDown.Value = 1000
        form.ValueUpDown.Value = 65
        Assert.Equal("OK", Click(form.WriteDataButton))
        ' 65 comes back as the one-character string for that byte.
        Assert.Equal("A", Click(form.ReadDataButton))
    End Sub

    <Fact>
    Public Sub TestSendCommandAndApplyAreAcknowledged()
        Connect()
        Assert.Equal("OK", Click(form.TestButton))
        Assert.Equal("OK", Click(form.SendCommandButton))
        Assert.Equal("OK", Click(form.ApplyButton))
    End Sub

    <Fact>
    Public Sub RtsLineDrivesCts()
        Connect()
        form.RtsCheckBox.Checked = False
        ' Unchecked clears RTS, so the looped-back CTS reads 0.
        Assert.Equal("CTS 0", form.StatusLabel.Text)
        form.RtsCheckBox.Checked = True
        Assert.Equal("CTS 1", form.StatusLabel.Text)
    End Sub
End Class
