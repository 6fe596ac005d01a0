<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OpenCloseLabel = New System.Windows.Forms.Label()
        Me.OpenClose = New System.Windows.Forms.NumericUpDown()
        Me.CloseOpenLabel = New System.Windows.Forms.Label()
        Me.CloseOpen = New System.Windows.Forms.NumericUpDown()
        Me.OpenTimeLabel = New System.Windows.Forms.Label()
        Me.OpenTime = New System.Windows.Forms.NumericUpDown()
        Me.Compensation = New System.Windows.Forms.CheckBox()
        Me.PwTest = New System.Windows.Forms.CheckBox()
        Me.DeviceInfo = New System.Windows.Forms.Label()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.ReadButton = New System.Windows.Forms.Button()
        Me.WriteButton = New System.Windows.Forms.Button()
        CType(Me.OpenClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CloseOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OpenTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenCloseLabel
        '
        Me.OpenCloseLabel.AutoSize = True
        Me.OpenCloseLabel.Location = New System.Drawing.Point(12, 14)
        Me.OpenCloseLabel.Name = "OpenCloseLabel"
        Me.OpenCloseLabel.Text = "Open -> close:"
        '
        'OpenClose
        '
        Me.OpenClose.Location = New System.Drawing.Point(140, 12)
        Me.OpenClose.Maximum = New Decimal(New Integer() {655350, 0, 0, 0})
        Me.OpenClose.Name = "OpenClose"
        Me.OpenClose.Size = New System.Drawing.Size(120, 20)
        Me.OpenClose.TabIndex = 0
        '
        'CloseOpenLabel
        '
        Me.CloseOpenLabel.AutoSize = True
        Me.CloseOpenLabel.Location = New System.Drawing.Point(12, 40)
        Me.CloseOpenLabel.Name = "CloseOpenLabel"
        Me.CloseOpenLabel.Text = "Close -> open:"
        '
        'CloseOpen
        '
        Me.CloseOpen.Location = New System.Drawing.Point(140, 38)
        Me.CloseOpen.Maximum = New Decimal(New Integer() {655350, 0, 0, 0})
        Me.CloseOpen.Name = "CloseOpen"
        Me.CloseOpen.Size = New System.Drawing.Size(120, 20)
        Me.CloseOpen.TabIndex = 1
        '
        'OpenTimeLabel
        '
        Me.OpenTimeLabel.AutoSize = True
        Me.OpenTimeLabel.Location = New System.Drawing.Point(12, 66)
        Me.OpenTimeLabel.Name = "OpenTimeLabel"
        Me.OpenTimeLabel.Text = "Opening time:"
        '
        'OpenTime
        '
        Me.OpenTime.Location = New System.Drawing.Point(140, 64)
        Me.OpenTime.Maximum = New Decimal(New Integer() {2550, 0, 0, 0})
        Me.OpenTime.Name = "OpenTime"
        Me.OpenTime.Size = New System.Drawing.Size(120, 20)
        Me.OpenTime.TabIndex = 2
        '
        'Compensation
        '
        Me.Compensation.AutoSize = True
        Me.Compensation.Location = New System.Drawing.Point(12, 92)
        Me.Compensation.Name = "Compensation"
        Me.Compensation.TabIndex = 3
        Me.Compensation.Text = "Compensation"
        '
        'PwTest
        '
        Me.PwTest.AutoSize = True
        Me.PwTest.Location = New System.Drawing.Point(140, 92)
        Me.PwTest.Name = "PwTest"
        Me.PwTest.TabIndex = 4
        Me.PwTest.Text = "Power-up test"
        '
        'DeviceInfo
        '
        Me.DeviceInfo.AutoSize = True
        Me.DeviceInfo.Location = New System.Drawing.Point(12, 122)
        Me.DeviceInfo.Name = "DeviceInfo"
        Me.DeviceInfo.Text = "Not connected"
        '
        'ConnectButton
        '
        Me.ConnectButton.Location = New System.Drawing.Point(12, 146)
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.Size = New System.Drawing.Size(80, 23)
        Me.ConnectButton.TabIndex = 5
        Me.ConnectButton.Text = "Connect"
        '
        'ReadButton
        '
        Me.ReadButton.Enabled = False
        Me.ReadButton.Location = New System.Drawing.Point(98, 146)
        Me.ReadButton.Name = "ReadButton"
        Me.ReadButton.Size = New System.Drawing.Size(80, 23)
        Me.ReadButton.TabIndex = 6
        Me.ReadButton.Text = "Read"
        '
        'WriteButton
        '
        Me.WriteButton.Enabled = False
        Me.WriteButton.Location = New System.Drawing.Point(184, 146)
        Me.WriteButton.Name = "WriteButton"
        Me.WriteButton.Size = New System.Drawing.Size(80, 23)
        Me.WriteButton.TabIndex = 7
        Me.WriteButton.Text = "Write"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(276, 181)
        Me.Controls.Add(Me.OpenCloseLabel)
        Me.Controls.Add(Me.OpenClose)
        Me.Controls.Add(Me.CloseOpenLabel)
        Me.Controls.Add(Me.CloseOpen)
        Me.Controls.Add(Me.OpenTimeLabel)
        Me.Controls.Add(Me.OpenTime)
        Me.Controls.Add(Me.Compensation)
        Me.Controls.Add(Me.PwTest)
        Me.Controls.Add(Me.DeviceInfo)
        Me.Controls.Add(Me.ConnectButton)
        Me.Controls.Add(Me.ReadButton)
        Me.Controls.Add(Me.WriteButton)
        Me.Name = "Form1"
        Me.Text = "DalveLin"
        CType(Me.OpenClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CloseOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpenTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenCloseLabel As System.Windows.Forms.Label
    Friend WithEvents OpenClose As System.Windows.Forms.NumericUpDown
    Friend WithEvents CloseOpenLabel As System.Windows.Forms.Label
    Friend WithEvents CloseOpen As System.Windows.Forms.NumericUpDown
    Friend WithEvents OpenTimeLabel As System.Windows.Forms.Label
    Friend WithEvents OpenTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Compensation As System.Windows.Forms.CheckBox
    Friend WithEvents PwTest As System.Windows.Forms.CheckBox
    Friend WithEvents DeviceInfo As System.Windows.Forms.Label
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents ReadButton As System.Windows.Forms.Button
    Friend WithEvents WriteButton As System.Windows.Forms.Button

End Class
