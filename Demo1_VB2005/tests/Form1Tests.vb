Imports System.Reflection
Imports Demo1_VB2005
Imports I87124_DotNET
Imports Xunit

' Clicks each button of Form1 against the card's stand-in (stubs/) and its sample bus file
' stubs/bus.txt: slot 0 holds a card with slaves 5, 10, 12 and 13, slot 1 holds none.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own fresh
    ''' form and starts from slot 0.
    ''' </summary>
    Private ReadOnly form As New Form1()

    Public Sub New()
        ' The first test relies on Show having selected slot 0 and left the card's firmware
        ' readable.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the form closes the cards; the first test checks this because the firmware call
        ' afterward returns 1000 or more.
        form.Close()
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Only the form's top-level controls are searched by name; an unknown name gives Nothing,
        ' so the caller's next member call fails.
        Return CType(form.Controls(name), T)
    End Function

    ' Clicks the button and returns the text of the message box it shows, closed by a timer;
    ' Nothing where it shows none.
    Private Function Click(ByVal name As String) As String
        Dim text As String = Nothing
        ' PerformClick blocks while a message box is open; the tick handler runs during that wait,
        ' reads the box's text and closes it so the click can return.
        Dim closer As New Timer()
        closer.Interval = 50
        AddHandler closer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If box IsNot form Then
                        ' The text comes from the box's non-public instance field msgbox_text by
                        ' reflection; the first open form other than the test form is taken to be
                        ' the box.
                        text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                        box.Close()
                        Exit For
                    End If
                Next
            End Sub
        closer.Start()
        Try
            Find(Of Button)(name).PerformClick()
        Finally
            ' Stopping in Finally keeps a failed click from leaving a live timer behind; where no
            ' box opens, the click returns at once and text stays Nothing.
            closer.Stop()
        End Try
        Return text
    End Function

    <Fact>
    Public Sub StartOpensTheCardsWithSlotZeroAndClosingClosesThem()
        Assert.Equal(0, Find(Of ComboBox)("ComboBox_Slot").SelectedIndex)
        ' &H110 is hex, and the next test expects the message to show "110", so the form prints
        ' the version in hex.
        Assert.Equal(&H110UI, I87124SDK.I87124_GetFirmwareVersion(0))

        form.Close()

        Assert.True(I87124SDK.I87124_GetFirmwareVersion(0) >= 1000)
    End Sub

    <Fact>
    Public Sub FirmwareVerShowsTheVersionInHex()
        Assert.Equal("The I-87124 Firmware version is 110", Click("Button_GetFirmwareVer"))
    End Sub

    <Fact>
    Public Sub MasterIDSelectsTheCardsID()
        I87124SDK.I87124_SetMasterMACID(0, 9)
        ' A successful read shows no box; it only moves the combo, whose index equals the ID, so
        ' ID 9 gives index 9.
        Assert.Null(Click("Button_MasterID"))
        Assert.Equal(9, Find(Of ComboBox)("ComboBox_MasterID").SelectedIndex)

        Find(Of ComboBox)("ComboBox_Slot").SelectedIndex = 1
        ' Slot 1 holds no card, so every button that talks to the card reports an error there.
        Assert.StartsWith("Get Master ID Error(", Click("Button_MasterID"))
    End Sub

    <Fact>
    Public Sub SetMasterIDSetsTheSelectedID()
        Assert.Equal("Please select a Master ID!", Click("Button_SetMasterID"))

        Find(Of ComboBox)("ComboBox_MasterID").SelectedIndex = 12
        Assert.Equal("Set Master ID OK!", Click("Button_SetMasterID"))
        ' Selecting index 12 writes master ID 12 to the card in slot 0.
        Assert.Equal(12UI, I87124SDK.I87124_GetMasterMACID(0))

        Find(Of ComboBox)("ComboBox_Slot").SelectedIndex = 1
        Assert.StartsWith("Set Master ID Error(", Click("Button_SetMasterID"))
    End Sub

    <Fact>
    Public Sub BaudRateSelectsTheCardsRate()
        I87124SDK.I87124_SetBaudRate(0, 1)
        Assert.Null(Click("Button_BaudRate"))
        Assert.Equal(1, Find(Of ComboBox)("ComboBox_BaudRate").SelectedIndex)

        Find(Of ComboBox)("ComboBox_Slot").SelectedIndex = 1
        Assert.StartsWith("Get Baud Rate Error(", Click("Button_BaudRate"))
    End Sub

    <Fact>
    Public Sub SetBaudRateSetsTheSelectedRate()
        Assert.Equal("Please select a Baud Rate!", Click("Button_SetBaudRate"))

        Find(Of ComboBox)("ComboBox_BaudRate").SelectedIndex = 2
        Assert.Equal("Set BaudRate OK!", Click("Button_SetBaudRate"))
        ' Index 2 is written as baud rate code 2.
        Assert.Equal(2UI, I87124SDK.I87124_GetBaudRate(0))

        Find(Of ComboBox)("ComboBox_Slot").SelectedIndex = 1
        Assert.StartsWith("Set BaudRate Error(", Click("Button_SetBaudRate"))
    End Sub

    <Fact>
    Public Sub ResetFirmwareForgetsTheSearch()
        I87124SDK.I87124_SearchAllDevices(0)
        Click("Button_ResetFirmware")
        ' IsSearchOK returns 0 once a search has run, and non-zero again after the reset.
        Assert.NotEqual(0UI, I87124SDK.I87124_IsSearchOK(0))
    End Sub

    <Fact>
    Public Sub SearchAllSlavesStartsTheSearch()
        Assert.StartsWith("Start to search all slave devices!", Click("Button_SearchAllSlave"))
        Assert.Equal(0UI, I87124SDK.I87124_IsSearchOK(0))
    End Sub

    <Fact>
    Public Sub GetAllSlaveInformationListsTheSlavesFound()
        Dim list As ListBox = Find(Of ListBox)("ListBox_AllSlave")
        ' Before any search, the button reports an error and leaves the list empty.
        Assert.StartsWith("There is an error!(", Click("Button_GetAllSlaveInfo"))
        Assert.Empty(list.Items)

        I87124SDK.I87124_SearchAllDevices(0)
        Click("Button_GetAllSlaveInfo")

        ' The rows are slaves 5, 10, 12 and 13 in ID order; the explicit slave shows 00 for both
        ' lengths instead of numbers.
        Assert.Equal({"Slave ID  ,  I/O Type  ,  InputLen  , OutputLen",
                      "5,  Poll  ,  8,  4",
                      "10,  Explicit  ,    00    ,  00",
                      "12,  COS  ,  2,  2",
                      "13,  Strobe  ,  4,  1"}, list.Items.Cast(Of String)())
    End Sub

End Class
