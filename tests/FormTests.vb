Imports System.IO
Imports Xunit

''' <summary>
''' Connect, Read and Write through the program's own Form1, shown, against the stand-in.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly eepromFile As String = Path.GetTempFileName()
    ''' <summary>
    ''' The default instance is used, so every test drives the same form and sees the control values
    ''' earlier tests left.
    ''' </summary>
    Private ReadOnly form As DalveLin.Form1 = DalveLin.My.MyProject.Forms.Form1

    ''' <summary>
    ''' Starts the device from the given EEPROM bytes, then shows the form and connects.
    ''' </summary>
    Private Sub Connect(ByVal eeprom As Byte())
        File.WriteAllBytes(eepromFile, eeprom)
        Environment.SetEnvironmentVariable("FTSTUB_EEPROM", eepromFile)
        Environment.SetEnvironmentVariable("FTSTUB_NO_DEVICE", Nothing)
        ' The Connect handler connects only while ftConnectStatus is 0. Resetting it makes each
        ' test open the link again from its own EEPROM file.
        ftConnectStatus = 0
        ' PerformClick raises Click only on a button that can be selected, so the form is shown
        ' first.
        form.Show()
        form.ConnectButton.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(eepromFile)
    End Sub

    <Fact>
    Public Sub ReadShowsTheEepromSettings()
        ' Bytes 2 to 8 decode as follows. 2C 01, low byte first, is 300, shown as 3000. E8 03 is
        ' 1000, shown as 10000. 250 is shown as 2500. The 1 and 0 set the check boxes.
        Connect({0, 0, &H2C, &H1, &HE8, &H3, 250, 1, 0})
        Assert.StartsWith("PPV-RG2", form.DeviceInfo.Text)
        form.ReadButton.PerformClick()
        Assert.Equal(3000D, form.OpenClose.Value)
        Assert.Equal(10000D, form.CloseOpen.Value)
        Assert.Equal(2500D, form.OpenTime.Value)
        Assert.True(form.Compensation.Checked)
        Assert.False(form.PwTest.Checked)
    End Sub

    <Fact>
    Public Sub WritePutsTheControlValuesIntoTheEeprom()
        Connect({})
        form.OpenClose.Value = 3000
        form.CloseOpen.Value = 655350
        form.OpenTime.Value = 120
        form.Compensation.Checked = False
        form.PwTest.Checked = True
        form.WriteButton.PerformClick()
        ' Each control value is divided by 10 and stored low byte first. 3000 becomes 300, giving
        ' 2C 01. 655350 becomes 65535, giving FF FF. 120 becomes 12. Unchecked gives 0 and checked
        ' gives 1. Bytes 0 and 1 come out as 1 and 2 even though the file started empty.
        Assert.Equal(New Byte() {1, 2, &H2C, &H1, &HFF, &HFF, 12, 0, 1}, File.ReadAllBytes(eepromFile).Take(9))
    End Sub

    <Fact>
    Public Sub ReadTwiceThenWriteWritesBackWhatWasRead()
        Dim eeprom As Byte() = {1, 2, &H10, &H20, &H30, &H40, 77, 0, 1}
        Connect(eeprom)
        form.ReadButton.PerformClick()
        form.ReadButton.PerformClick()
        form.WriteButton.PerformClick()
        ' Two reads in a row must leave the controls unchanged, so a write stores back exactly the
        ' nine bytes that were read.
        Assert.Equal(eeprom, File.ReadAllBytes(eepromFile).Take(9))
    End Sub

End Class
