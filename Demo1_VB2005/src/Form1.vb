' Drives an I-87124 module through the static I87124SDK calls from a single Windows form. Load
' opens the module and Closed releases it, so every button handler runs between those two calls.
' Each handler passes the selected index of ComboBox_Slot as the slot argument. Results go to
' message boxes or combo boxes, where a combo box index doubles as the value itself. Finding slave
' devices takes two steps: one button starts the search, and a later button polls for completion
' and lists what was found.
Imports I87124_DotNET

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(My.Forms.Form1)
    End Sub

    ''' <summary>
    ''' The module is opened before any handler can call the SDK. Slot index 0 is preselected so
    ''' that every handler has a valid slot argument from the start.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        I87124_DotNET.I87124SDK.I87124_ActiveModule()
        ComboBox_Slot.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Releases the module opened in Load once the form has closed.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        I87124_DotNET.I87124SDK.I87124_CloseModule()
    End Sub

    Private Sub Button_GetFirmwareVer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_GetFirmwareVer.Click
        Dim version As UInt32 = 0

        version = I87124SDK.I87124_GetFirmwareVersion(ComboBox_Slot.SelectedIndex)

        ' The version is shown in hexadecimal. For example, 258 displays as "102".
        MessageBox.Show("The I-87124 Firmware version is " & Convert.ToString(version, 16))

    End Sub

    Private Sub Button_MasterID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_MasterID.Click
        Dim masterID As UInt32 = 0

        masterID = I87124SDK.I87124_GetMasterMACID(ComboBox_Slot.SelectedIndex)

        ' Results of 64 or more are treated as error codes. Only 0 to 63 reach the combo box,
        ' whose index is the ID itself.
        If masterID >= 64 Then
            MessageBox.Show("Get Master ID Error(" & masterID & ")!")
            Return
        End If

        ComboBox_MasterID.SelectedIndex = masterID

    End Sub


    Private Sub Button_SetMasterID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SetMasterID.Click
        Dim masterID As UInt32 = 0
        Dim retVal As UInt32 = 0

        ' SelectedIndex is -1 when nothing is chosen, so this guard runs before the CByte
        ' conversion.
        If ComboBox_MasterID.SelectedIndex < 0 Then
            MessageBox.Show("Please select a Master ID!")
            Return
        End If

        masterID = CByte(ComboBox_MasterID.SelectedIndex)

        ' The SDK returns 0 on success. Any other value is reported as an error code.
        retVal = I87124SDK.I87124_SetMasterMACID(ComboBox_Slot.SelectedIndex, masterID)

        If retVal <> 0 Then
            MessageBox.Show("Set Master ID Error(" & retVal & ")!")
            Return
        End If

        MessageBox.Show("Set Master ID OK!")

    End Sub

    Private Sub Button_BaudRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_BaudRate.Click
        Dim baudRate As UInt32 = 0

        baudRate = I87124SDK.I87124_GetBaudRate(ComboBox_Slot.SelectedIndex)

        ' Only 0, 1 and 2 are valid indexes into ComboBox_BaudRate. Larger results are shown as
        ' error codes.
        If baudRate >= 3 Then
            MessageBox.Show("Get Baud Rate Error(" & baudRate & ")!")
            Return
        End If

        ComboBox_BaudRate.SelectedIndex = baudRate
    End Sub

    Private Sub Button_SetBaudRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SetBaudRate.Click
        Dim baudRate As UInt32 = 0
        Dim retVal As UInt32 = 0

        If ComboBox_BaudRate.SelectedIndex < 0 Then
            MessageBox.Show("Please select a Baud Rate!")
            Return
        End If

        ' Uses the same convention as the master ID, where the combo index is the value sent to
        ' the module.
        baudRate = CByte(ComboBox_BaudRate.SelectedIndex)

        retVal = I87124SDK.I87124_SetBaudRate(ComboBox_Slot.SelectedIndex, baudRate)

        If retVal <> 0 Then
            MessageBox.Show("Set BaudRate Error(" & retVal & ")!")
            Return
        End If

        MessageBox.Show("Set BaudRate OK!")
    End Sub

    Private Sub Button_ResetFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ResetFirmware.Click
        ' The return value is ignored, and no confirmation is shown.
        I87124SDK.I87124_ResetFirmware(ComboBox_Slot.SelectedIndex)

    End Sub

    Private Sub Button_SearchAllSlave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SearchAllSlave.Click
        Dim retVal As UInt32 = 0

        ' This call only starts the search. Results are read later in Button_GetAllSlaveInfo_Click
        ' after I87124_IsSearchOK returns 0.
        retVal = I87124SDK.I87124_SearchAllDevices(ComboBox_Slot.SelectedIndex)

        If retVal <> 0 Then
            MessageBox.Show("Search All Slaves Error(" & retVal & ")!")
            Return
        End If

        MessageBox.Show("Start to search all slave devices!" & vbLf & "Please wait for about 30 seconds!")

    End Sub

    Private Sub Button_GetAllSlaveInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_GetAllSlaveInfo.Click
        Dim slaveCount As UInt16
        ' VB array bounds are upper indexes, so each array has 129 elements (0 to 128). The SDK
        ' fills the first slaveCount entries, and entry i describes the same device in all four
        ' arrays.
        Dim outputLen(128) As UInt16
        Dim inputLen(128) As UInt16
        Dim macIDByte() As Byte = New Byte(128) {}
        Dim ioType(128) As Byte
        Dim retVal As UInt32 = 0
        Dim index As UInt16

        retVal = I87124SDK.I87124_IsSearchOK(ComboBox_Slot.SelectedIndex)

        ' 1055 means the search is still running, so the user is asked to retry later. Any other
        ' nonzero value is an error.
        If retVal = 1055 Then
            MessageBox.Show("I-87124 is still searching the slave devices! Please wait!")
            Return
        End If

        If retVal <> 0 Then
            MessageBox.Show("There is an error!(" & retVal & ")!")
            Return
        End If

        retVal = I87124SDK.I87124_GetSearchedDevices(ComboBox_Slot.SelectedIndex, slaveCount, macIDByte, ioType, inputLen, outputLen)

        If retVal <> 0 Then
            MessageBox.Show("There is an error!(" & retVal & ")!")
            Return
        End If

        ListBox_AllSlave.Items.Add("Slave ID  ,  I/O Type  ,  InputLen  , OutputLen")

        index = 0
        While index < slaveCount
            ' The I/O type code selects the label. Explicit devices print fixed lengths of 00.
            ' Unknown codes fall into Case Else and add no row, but index still advances.
            Select Case ioType(index)
                Case 0
                    ListBox_AllSlave.Items.Add(macIDByte(index) & ",  Explicit  ,    00    ,  00")
                Case 1
                    ListBox_AllSlave.Items.Add(macIDByte(index) & ",  Poll  ,  " & inputLen(index) & ",  " & outputLen(index))
                Case 2
                    ListBox_AllSlave.Items.Add(macIDByte(index) & ",  Strobe  ,  " & inputLen(index) & ",  " & outputLen(index))
                Case 3
                    ListBox_AllSlave.Items.Add(macIDByte(index) & ",  COS  ,  " & inputLen(index) & ",  " & outputLen(index))
                Case 4
                    ListBox_AllSlave.Items.Add(macIDByte(index) & ",  Cyclic  ,  " & inputLen(index) & ",  " & outputLen(index))
                Case Else
            End Select
            index = index + 1
        End While

    End Sub

End Class
