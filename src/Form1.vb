''' <summary>
''' Drives the device from three buttons. Connect opens the FT link if needed, tests communication,
''' reads the identity into DeviceInfo and only then enables Read and Write. Read fetches EEPROM
''' bytes 2 to 8 as hex text, turns them into setting lines and shows them in the controls. Write
''' collects the controls into setting lines, converts them to dataArray and writes it byte by byte.
''' Every device call reports through the shared comErr flag, so each step checks it before the next
''' call, and a handler stops with a message box when it is 1.
''' </summary>
Public Class Form1

    Private Sub ConnectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectButton.Click
        If ftConnectStatus = 0 Then AVR_FT_Connect()
        If ftConnectStatus = 1 Then AVR_TestCom()
        If comErr = 0 Then AVR_ReadDeviceIdent()
        If comErr = 1 Then
            MsgBox("No connection to the device!", MsgBoxStyle.OkOnly, "Error!")
            Exit Sub
        End If
        avrConnectStatus = 1
        DeviceInfo.Text = AvrDeviceVerTxt + "  boot " + AvrBootVer + "  software " + AvrSoftwareVer + "  data " + AvrDataVer
        ReadButton.Enabled = True
        WriteButton.Enabled = True
    End Sub

    Private Sub ReadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadButton.Click
        avrEepDataString = ""
        ' EEPROM addresses 2 to 8 hold the settings.
        For address = 2 To 8
            AVR_SetAddress(address)
            If comErr = 0 Then avrEepDataString += ConvertDecToStr(AVR_ReadEeprom())
            If comErr = 1 Then
                MsgBox("Read error!", MsgBoxStyle.OkOnly, "Error!")
                Exit Sub
            End If
        Next
        avrDataString = ConvertAvrEepDataToString_ppvrg(avrEepDataString)
        ShowDataString_ppvrg()
        ' Under Mono a NumericUpDown does not always take text set in code as its Value.
        For Each setting In {OpenClose, CloseOpen, OpenTime}
            setting.Value = setting.Text
        Next
    End Sub

    Private Sub WriteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteButton.Click
        CollectData_ppvrg()
        ConvertAvrStringToEepData_ppvrg(avrDataString)
        ' Writing starts at address 0, so all dataArraySize bytes go back, including the two below
        ' the settings that Read skips. Exit For stops at the first failing byte and leaves the
        ' earlier ones written. AVR_ApplyNewSettings runs only when every byte succeeded.
        For address = 0 To dataArraySize - 1
            AVR_SetAddress(address)
            If comErr = 0 Then AVR_WriteEeprom(dataArray(address))
            If comErr = 1 Then Exit For
        Next
        If comErr = 0 Then AVR_ApplyNewSettings()
        If comErr = 1 Then MsgBox("Write error!", MsgBoxStyle.OkOnly, "Error!")
    End Sub

End Class
