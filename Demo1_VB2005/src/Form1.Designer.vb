<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private mainMenu1 As System.Windows.Forms.MainMenu
    Private WithEvents Button_MasterID As System.Windows.Forms.Button
    Private WithEvents ComboBox_MasterID As System.Windows.Forms.ComboBox
    Private WithEvents Button_GetFirmwareVer As System.Windows.Forms.Button
    Private WithEvents ComboBox_Slot As System.Windows.Forms.ComboBox
    Private WithEvents Label_SlotNo As System.Windows.Forms.Label
    Private WithEvents Button_SetMasterID As System.Windows.Forms.Button
    Private WithEvents Button_BaudRate As System.Windows.Forms.Button
    Private WithEvents ComboBox_BaudRate As System.Windows.Forms.ComboBox
    Private WithEvents Button_SetBaudRate As System.Windows.Forms.Button
    Private WithEvents Button_ResetFirmware As System.Windows.Forms.Button
    Private WithEvents Button_SearchAllSlave As System.Windows.Forms.Button
    Private WithEvents Label_Transfer As System.Windows.Forms.Label
    Private WithEvents Button_GetAllSlaveInfo As System.Windows.Forms.Button
    Private WithEvents ListBox_AllSlave As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.mainMenu1 = New System.Windows.Forms.MainMenu
		Me.Button_GetFirmwareVer = New System.Windows.Forms.Button
		Me.Button_MasterID = New System.Windows.Forms.Button
		Me.ComboBox_MasterID = New System.Windows.Forms.ComboBox
		Me.ComboBox_Slot = New System.Windows.Forms.ComboBox
		Me.Label_SlotNo = New System.Windows.Forms.Label
		Me.Button_SetMasterID = New System.Windows.Forms.Button
		Me.Button_BaudRate = New System.Windows.Forms.Button
		Me.ComboBox_BaudRate = New System.Windows.Forms.ComboBox
		Me.Button_SetBaudRate = New System.Windows.Forms.Button
		Me.Button_ResetFirmware = New System.Windows.Forms.Button
		Me.Button_SearchAllSlave = New System.Windows.Forms.Button
		Me.Label_Transfer = New System.Windows.Forms.Label
		Me.Button_GetAllSlaveInfo = New System.Windows.Forms.Button
		Me.ListBox_AllSlave = New System.Windows.Forms.ListBox
		Me.SuspendLayout()
		'
		'Button_GetFirmwareVer
		'
		Me.Button_GetFirmwareVer.Location = New System.Drawing.Point(168, 40)
		Me.Button_GetFirmwareVer.Name = "Button_GetFirmwareVer"
		Me.Button_GetFirmwareVer.Size = New System.Drawing.Size(101, 23)
		Me.Button_GetFirmwareVer.TabIndex = 0
		Me.Button_GetFirmwareVer.Text = "Firmware Ver"
		'
		'Button_MasterID
		'
		Me.Button_MasterID.Location = New System.Drawing.Point(13, 69)
		Me.Button_MasterID.Name = "Button_MasterID"
		Me.Button_MasterID.Size = New System.Drawing.Size(72, 23)
		Me.Button_MasterID.TabIndex = 1
		Me.Button_MasterID.Text = "Master ID"
		'
		'ComboBox_MasterID
		'
		Me.ComboBox_MasterID.Items.Add("0")
		Me.ComboBox_MasterID.Items.Add("1")
		Me.ComboBox_MasterID.Items.Add("2")
		Me.ComboBox_MasterID.Items.Add("3")
		Me.ComboBox_MasterID.Items.Add("4")
		Me.ComboBox_MasterID.Items.Add("5")
		Me.ComboBox_MasterID.Items.Add("6")
		Me.ComboBox_MasterID.Items.Add("7")
		Me.ComboBox_MasterID.Items.Add("8")
		Me.ComboBox_MasterID.Items.Add("9")
		Me.ComboBox_MasterID.Items.Add("10")
		Me.ComboBox_MasterID.Items.Add("11")
		Me.ComboBox_MasterID.Items.Add("12")
		Me.ComboBox_MasterID.Items.Add("13")
		Me.ComboBox_MasterID.Items.Add("14")
		Me.ComboBox_MasterID.Items.Add("15")
		Me.ComboBox_MasterID.Items.Add("16")
		Me.ComboBox_MasterID.Items.Add("17")
		Me.ComboBox_MasterID.Items.Add("18")
		Me.ComboBox_MasterID.Items.Add("19")
		Me.ComboBox_MasterID.Items.Add("20")
		Me.ComboBox_MasterID.Items.Add("21")
		Me.ComboBox_MasterID.Items.Add("22")
		Me.ComboBox_MasterID.Items.Add("23")
		Me.ComboBox_MasterID.Items.Add("24")
		Me.ComboBox_MasterID.Items.Add("25")
		Me.ComboBox_MasterID.Items.Add("26")
		Me.ComboBox_MasterID.Items.Add("27")
		Me.ComboBox_MasterID.Items.Add("28")
		Me.ComboBox_MasterID.Items.Add("29")
		Me.ComboBox_MasterID.Items.Add("30")
		Me.ComboBox_MasterID.Items.Add("31")
		Me.ComboBox_MasterID.Items.Add("32")
		Me.ComboBox_MasterID.Items.Add("33")
		Me.ComboBox_MasterID.Items.Add("34")
		Me.ComboBox_MasterID.Items.Add("35")
		Me.ComboBox_MasterID.Items.Add("36")
		Me.ComboBox_MasterID.Items.Add("37")
		Me.ComboBox_MasterID.Items.Add("38")
		Me.ComboBox_MasterID.Items.Add("39")
		Me.ComboBox_MasterID.Items.Add("40")
		Me.ComboBox_MasterID.Items.Add("41")
		Me.ComboBox_MasterID.Items.Add("42")
		Me.ComboBox_MasterID.Items.Add("43")
		Me.ComboBox_MasterID.Items.Add("44")
		Me.ComboBox_MasterID.Items.Add("45")
		Me.ComboBox_MasterID.Items.Add("46")
		Me.ComboBox_MasterID.Items.Add("47")
		Me.ComboBox_MasterID.Items.Add("48")
		Me.ComboBox_MasterID.Items.Add("49")
		Me.ComboBox_MasterID.Items.Add("50")
		Me.ComboBox_MasterID.Items.Add("51")
		Me.ComboBox_MasterID.Items.Add("52")
		Me.ComboBox_MasterID.Items.Add("53")
		Me.ComboBox_MasterID.Items.Add("54")
		Me.ComboBox_MasterID.Items.Add("55")
		Me.ComboBox_MasterID.Items.Add("56")
		Me.ComboBox_MasterID.Items.Add("57")
		Me.ComboBox_MasterID.Items.Add("58")
		Me.ComboBox_MasterID.Items.Add("59")
		Me.ComboBox_MasterID.Items.Add("60")
		Me.ComboBox_MasterID.Items.Add("61")
		Me.ComboBox_MasterID.Items.Add("62")
		Me.ComboBox_MasterID.Items.Add("63")
		Me.ComboBox_MasterID.Location = New System.Drawing.Point(91, 69)
		Me.ComboBox_MasterID.Name = "ComboBox_MasterID"
		Me.ComboBox_MasterID.Size = New System.Drawing.Size(71, 23)
		Me.ComboBox_MasterID.TabIndex = 4
		'
		'ComboBox_Slot
		'
		Me.ComboBox_Slot.Items.Add("0")
		Me.ComboBox_Slot.Items.Add("1")
		Me.ComboBox_Slot.Items.Add("2")
		Me.ComboBox_Slot.Items.Add("3")
		Me.ComboBox_Slot.Items.Add("4")
		Me.ComboBox_Slot.Items.Add("5")
		Me.ComboBox_Slot.Items.Add("6")
		Me.ComboBox_Slot.Items.Add("7")
		Me.ComboBox_Slot.Location = New System.Drawing.Point(91, 40)
		Me.ComboBox_Slot.Name = "ComboBox_Slot"
		Me.ComboBox_Slot.Size = New System.Drawing.Size(71, 23)
		Me.ComboBox_Slot.TabIndex = 0
		'
		'Label_SlotNo
		'
		Me.Label_SlotNo.Location = New System.Drawing.Point(13, 40)
		Me.Label_SlotNo.Name = "Label_SlotNo"
		Me.Label_SlotNo.Size = New System.Drawing.Size(72, 23)
		Me.Label_SlotNo.Text = "Slot No."
		'
		'Button_SetMasterID
		'
		Me.Button_SetMasterID.Location = New System.Drawing.Point(168, 69)
		Me.Button_SetMasterID.Name = "Button_SetMasterID"
		Me.Button_SetMasterID.Size = New System.Drawing.Size(52, 23)
		Me.Button_SetMasterID.TabIndex = 6
		Me.Button_SetMasterID.Text = "Set"
		'
		'Button_BaudRate
		'
		Me.Button_BaudRate.Location = New System.Drawing.Point(13, 98)
		Me.Button_BaudRate.Name = "Button_BaudRate"
		Me.Button_BaudRate.Size = New System.Drawing.Size(72, 23)
		Me.Button_BaudRate.TabIndex = 7
		Me.Button_BaudRate.Text = "Baud Rate"
		'
		'ComboBox_BaudRate
		'
		Me.ComboBox_BaudRate.Items.Add("125k bps")
		Me.ComboBox_BaudRate.Items.Add("250k bps")
		Me.ComboBox_BaudRate.Items.Add("500k bps")
		Me.ComboBox_BaudRate.Location = New System.Drawing.Point(91, 98)
		Me.ComboBox_BaudRate.Name = "ComboBox_BaudRate"
		Me.ComboBox_BaudRate.Size = New System.Drawing.Size(71, 23)
		Me.ComboBox_BaudRate.TabIndex = 8
		'
		'Button_SetBaudRate
		'
		Me.Button_SetBaudRate.Location = New System.Drawing.Point(168, 98)
		Me.Button_SetBaudRate.Name = "Button_SetBaudRate"
		Me.Button_SetBaudRate.Size = New System.Drawing.Size(52, 23)
		Me.Button_SetBaudRate.TabIndex = 9
		Me.Button_SetBaudRate.Text = "Set"
		'
		'Button_ResetFirmware
		'
		Me.Button_ResetFirmware.Location = New System.Drawing.Point(226, 98)
		Me.Button_ResetFirmware.Name = "Button_ResetFirmware"
		Me.Button_ResetFirmware.Size = New System.Drawing.Size(113, 23)
		Me.Button_ResetFirmware.TabIndex = 10
		Me.Button_ResetFirmware.Text = "Reset Firmware"
		'
		'Button_SearchAllSlave
		'
		Me.Button_SearchAllSlave.Location = New System.Drawing.Point(13, 127)
		Me.Button_SearchAllSlave.Name = "Button_SearchAllSlave"
		Me.Button_SearchAllSlave.Size = New System.Drawing.Size(149, 23)
		Me.Button_SearchAllSlave.TabIndex = 11
		Me.Button_SearchAllSlave.Text = "Search All Slaves"
		'
		'Label_Transfer
		'
		Me.Label_Transfer.Location = New System.Drawing.Point(169, 127)
		Me.Label_Transfer.Name = "Label_Transfer"
		Me.Label_Transfer.Size = New System.Drawing.Size(51, 20)
		Me.Label_Transfer.Text = "---->>"
		'
		'Button_GetAllSlaveInfo
		'
		Me.Button_GetAllSlaveInfo.Location = New System.Drawing.Point(226, 127)
		Me.Button_GetAllSlaveInfo.Name = "Button_GetAllSlaveInfo"
		Me.Button_GetAllSlaveInfo.Size = New System.Drawing.Size(165, 23)
		Me.Button_GetAllSlaveInfo.TabIndex = 13
		Me.Button_GetAllSlaveInfo.Text = "Get All Slave Information"
		'
		'ListBox_AllSlave
		'
		Me.ListBox_AllSlave.Location = New System.Drawing.Point(13, 153)
		Me.ListBox_AllSlave.Name = "ListBox_AllSlave"
		Me.ListBox_AllSlave.Size = New System.Drawing.Size(378, 242)
		Me.ListBox_AllSlave.TabIndex = 14
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.AutoScroll = True
		Me.ClientSize = New System.Drawing.Size(406, 406)
		Me.Controls.Add(Me.ListBox_AllSlave)
		Me.Controls.Add(Me.Button_GetAllSlaveInfo)
		Me.Controls.Add(Me.Label_Transfer)
		Me.Controls.Add(Me.Button_SearchAllSlave)
		Me.Controls.Add(Me.Button_ResetFirmware)
		Me.Controls.Add(Me.Button_SetBaudRate)
		Me.Controls.Add(Me.ComboBox_BaudRate)
		Me.Controls.Add(Me.Button_BaudRate)
		Me.Controls.Add(Me.Button_SetMasterID)
		Me.Controls.Add(Me.Label_SlotNo)
		Me.Controls.Add(Me.ComboBox_Slot)
		Me.Controls.Add(Me.ComboBox_MasterID)
		Me.Controls.Add(Me.Button_MasterID)
		Me.Controls.Add(Me.Button_GetFirmwareVer)
		Me.Menu = Me.mainMenu1
		Me.Name = "Form1"
		Me.Text = "Form1"
		Me.ResumeLayout(False)

	End Sub

End Class
