''' <summary>
''' One test for each job of the cash drawer sample, through Form1 with the registry data and the drawer
''' stand-in of stubs/: usbdrawer1 is the RENLAVIO Model 554A, usbdrawer2 another model.
''' </summary>
Public Class Form1Tests
    Inherits FormTest

    Private Sub EnableDevice(name As String)
        OpenDevice(name)
        Press("Button2", "CheckBox1")
    End Sub

    <Fact>
    Public Sub StartListsOnlyTheDrawersWithTheFourDeviceNames()
        Dim list As ComboBox = CType(Control("ComboBox1"), ComboBox)
        ' The items are sorted first because only which names are listed is checked, not the order
        ' they are listed in.
        Assert.Equal({"usbdrawer1", "usbdrawer2"}, list.Items.Cast(Of String)().OrderBy(Function(n) n))
        Assert.Equal(0, list.SelectedIndex)
        ' Usable sorts ordinally, so "Button11" comes before "ComboBox1" and, in later lists,
        ' "Button10" comes before "Button2".
        Assert.Equal({"Button1", "Button11", "ComboBox1"}, Usable())
    End Sub

    <Fact>
    Public Sub OpenOpensTheChosenLogicalName()
        OpenDevice("usbdrawer2")
        Assert.Equal("APGUSBMDCD-2", Drawer.DeviceName)
        Assert.Equal({"Button10", "Button11", "Button2", "Button6", "CheckBox1"}, Usable())
    End Sub

    <Fact>
    Public Sub ClaimSwapsClaimForRelease()
        OpenDevice("usbdrawer1")
        Press("Button2")
        Assert.False(Control("Button2").Enabled)
        Assert.True(Control("Button9").Enabled)
    End Sub

    <Fact>
    Public Sub EnableDeviceMakesTheDrawerButtonsUsable()
        EnableDevice("usbdrawer1")
        ' Button2 has dropped out because the device is claimed; the Online line comes from the
        ' StatusUpdateEvent 2001 that enabling raises.
        Assert.Equal({"Button10", "Button11", "Button3", "Button4", "Button5", "Button6", "Button7", "Button8", "Button9", "CheckBox1", "CheckBox2"}, Usable())
        Assert.Contains("Cash Drawer is Online", Log)
        Press("CheckBox1")
        ' With the drawer shut, unticking disables the device without a message box, and the
        ' drawer buttons go back to unusable.
        Assert.Equal({"Button10", "Button11", "Button6", "Button9", "CheckBox1"}, Usable())
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub EnableDeviceRefusals()
        ' Before Claim the device refuses, and the tick is undone.
        OpenDevice("usbdrawer1")
        Press("CheckBox1")
        Assert.Equal({"OPOS Error: Set DeviceEnabled(True) Property" & Environment.NewLine & "ResultCode = 103, ResultCodeExtended = 0"}, Boxes)
        Assert.False(CType(Control("CheckBox1"), CheckBox).Checked)

        ' The 554A with its drawer open stays enabled.
        Boxes.Clear()
        ' Claim, enable, open the drawer, then try to untick: the refusal leaves the tick in
        ' place.
        Press("Button2", "CheckBox1", "Button3", "CheckBox1")
        Assert.Equal({"Please close the Cash Drawer before Disabling the device"}, Boxes)
        Assert.True(CType(Control("CheckBox1"), CheckBox).Checked)
        Assert.True(Drawer.DeviceEnabled)
    End Sub

    <Fact>
    Public Sub OtherModelsDisableWithTheDrawerOpen()
        EnableDevice("usbdrawer2")
        ' Unlike usbdrawer1, this model disables with the drawer still open and shows no box.
        Press("Button3", "CheckBox1")
        Assert.Empty(Boxes)
        Assert.False(Drawer.DeviceEnabled)
    End Sub

    <Fact>
    Public Sub OpenDrawerLogsTheDrawerStatus()
        EnableDevice("usbdrawer1")
        Press("Button3")
        ' New entries go at the top of the log, so the status raised by OpenDrawer is in the first
        ' two lines.
        Assert.StartsWith("Status Update Event: Drawer Status - Time stamp [ ", LogLines(0))
        Assert.Equal("Cash Drawer is Open", LogLines(1))
    End Sub

    <Fact>
    Public Sub WaitForDrawerCloseReturnsOnceTheDrawerIsShut()
        EnableDevice("usbdrawer1")
        Press("Button3", "Button4")
        Assert.Equal("Cash Drawer is Closed", LogLines(1))
        Assert.False(Drawer.DrawerOpened)
    End Sub

    <Fact>
    Public Sub DirectIOLogsTheDeviceAnswer()
        EnableDevice("usbdrawer1")
        Press("Button5")
        Assert.StartsWith("Direct IO Event - Time stamp [ ", LogLines(0))
        Assert.Equal("EventNumber = 1, Command = , pData = 0", LogLines(1))
    End Sub

    <Fact>
    Public Sub PropertiesDumpsOneLineEachAboveTheLog()
        EnableDevice("usbdrawer1")
        Dim before As String = Log
        Press("Button6")
        Dim lines As String() = LogLines
        Assert.StartsWith("OPOS Properties - Time stamp [ ", lines(0))
        ' The header and the line after it are skipped, then exactly 21 names are checked, in this
        ' order.
        Assert.Equal({"CapCompareFirmwareVersion", "CapPowerReporting", "CapStatisticsReporting", "CapStatus",
                      "CapStatusMultiDrawerDetect", "CapUpdateFirmware", "CapUpdateStatistics", "CheckHealthText",
                      "Claimed", "DeviceEnabled", "DrawerOpened", "FreezeEvents", "PowerNotify", "PowerState", "State",
                      "ControlObjectDescription", "ControlObjectVersion", "ServiceObjectDescription",
                      "ServiceObjectVersion", "DeviceDescription", "DeviceName"},
                     lines.Skip(2).Take(21).Select(Function(l) l.Split({" = "}, StringSplitOptions.None)(0)))
        Assert.Contains("DeviceEnabled = True", lines)
        Assert.Contains("PowerState = OPOS_PS_ONLINE", lines)
        Assert.Contains("State = OPOS_S_IDLE", lines)
        Assert.Contains("DeviceName = APGUSBMDCD-1", lines)
        ' The dump is put above the earlier log, separated from it by a blank line.
        Assert.EndsWith(vbCrLf & vbCrLf & before, Log)
    End Sub

    <Fact>
    Public Sub PropertiesBeforeEnablingReportTheState()
        OpenDevice("usbdrawer1")
        Press("Button6")
        ' Before enabling, PowerState is OPOS_PS_UNKNOWN; reading DrawerOpened while disabled sets
        ' ResultCode 105 but still returns False.
        Assert.Single(LogLines, "State = OPOS_S_IDLE")
        Assert.Single(LogLines, "PowerState = OPOS_PS_UNKNOWN")
        Assert.Contains("DrawerOpened = False", LogLines)
    End Sub

    <Fact>
    Public Sub RetrieveStatisticsShowsTheReportedDocument()
        EnableDevice("usbdrawer1")
        ' One good open makes DrawerGoodOpenCount 1 in the statistics document that the view
        ' window shows.
        Press("Button3", "Button7")
        Dim view As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "OPOSXMLView")
        Dim shown As String = view.Controls("TextBox1").Text
        ' The file is looked up next to the program's assembly, the same folder that OPOSXMLView
        ' reads it from.
        Dim file As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(RaldeTec.Form1).Assembly.Location), "OPOSStatisticsSample.xml")
        Assert.Equal(IO.File.ReadAllText(file), shown)
        Dim count As XElement = XDocument.Parse(shown).Root.Elements("Parameter").Single(Function(p) p.Element("Name").Value = "DrawerGoodOpenCount")
        Assert.Equal("1", count.Element("Value").Value)
    End Sub

    <Fact>
    Public Sub CheckHealthLogsTheHealthText()
        EnableDevice("usbdrawer1")
        Press("Button8")
        Assert.NotEqual("", Drawer.CheckHealthText)
        Assert.Equal("CheckHealth = " & Drawer.CheckHealthText, LogLines(0))
    End Sub

    <Fact>
    Public Sub FreezeEventsHoldsEventsUntilUnticked()
        EnableDevice("usbdrawer1")
        Dim before As String = Log
        Press("CheckBox2", "Button3", "Button5")
        Assert.Equal(before, Log)
        Press("CheckBox2")
        ' Held events are delivered in the order they were raised, so the DirectIO entry,
        ' delivered last, sits above the drawer status entry.
        Assert.Equal("EventNumber = 1, Command = , pData = 0", LogLines(1))
        Assert.Equal("Cash Drawer is Open", LogLines(4))
    End Sub

    <Fact>
    Public Sub ReleaseGivesTheClaimUp()
        OpenDevice("usbdrawer1")
        Press("Button2", "Button9")
        Assert.False(Drawer.Claimed)
        Assert.True(Control("Button2").Enabled)
        Assert.False(Control("Button9").Enabled)

        ' Released while enabled: the device is disabled too, and so are the drawer buttons.
        Press("Button2", "CheckBox1", "Button9")
        Assert.False(CType(Control("CheckBox1"), CheckBox).Checked)
        Assert.Equal({"Button10", "Button11", "Button2", "Button6", "CheckBox1"}, Usable())
    End Sub

    <Fact>
    Public Sub CloseGoesBackToTheList()
        EnableDevice("usbdrawer1")
        Press("Button10")
        ' usbdrawer1 refuses Close while enabled and stays enabled.
        Assert.Equal({"Please Disable the Cash Drawer device before Closing"}, Boxes)
        Assert.True(Drawer.DeviceEnabled)
        Press("CheckBox1", "Button10")
        Assert.Equal(OPOS_S_CLOSED, Drawer.CtlState)
        ' Closing empties the log, and only the controls for choosing and opening a device stay
        ' usable.
        Assert.Equal("", Log)
        Assert.Equal({"Button1", "Button11", "ComboBox1"}, Usable())
    End Sub

    <Fact>
    Public Sub OtherModelsCloseAndQuitWhileEnabled()
        EnableDevice("usbdrawer2")
        Press("Button10")
        Assert.Equal(OPOS_S_CLOSED, Drawer.CtlState)
        EnableDevice("usbdrawer2")
        ' The instance is kept before the form closes, so the check below reads the same device
        ' afterwards.
        Dim device As AxOposCashDrawer_CCO.AxOPOSCashDrawer = Drawer
        ' Answering keeps dismissing message boxes, so a Close that shows one cannot block the
        ' test.
        Answering(Sub() Form.Close())
        Assert.Equal(OPOS_S_CLOSED, device.CtlState)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheLogAndDropsTheScrollBar()
        EnableDevice("usbdrawer1")
        ' Six DirectIO entries make the log long enough to get a vertical scroll bar.
        Press("Button5", "Button5", "Button5", "Button5", "Button5", "Button5")
        Dim box As TextBox = CType(Control("TextBox1"), TextBox)
        Assert.Equal(ScrollBars.Vertical, box.ScrollBars)
        Press("Button11")
        Assert.Equal("", box.Text)
        Assert.Equal(ScrollBars.None, box.ScrollBars)
    End Sub

    <Fact>
    Public Sub ComingOnlineLogsTheDrawerState()
        EnableDevice("usbdrawer1")
        Assert.StartsWith("Status Update Event: Drawer State - Time stamp [ ", LogLines(0))
        Assert.Equal("Cash Drawer is Online", LogLines(1))
    End Sub

    <Fact>
    Public Sub QuitClosesTheDevice()
        EnableDevice("usbdrawer1")
        Answering(Sub() Form.Close())
        Assert.Equal({"Please Disable the Cash Drawer device before Terminating the Application"}, Boxes)
        ' The refusal cancels the close, so the form is still shown.
        Assert.True(Form.Visible)
        Press("CheckBox1")
        Dim device As AxOposCashDrawer_CCO.AxOPOSCashDrawer = Drawer
        Answering(Sub() Form.Close())
        Assert.Equal(OPOS_S_CLOSED, device.CtlState)
    End Sub

    <Fact>
    Public Sub AFailedCallShowsItsReturnValueAndResultCodes()
        ' The device is disabled behind the form's back, so the drawer buttons that stay usable now fail.
        EnableDevice("usbdrawer1")
        Drawer.DeviceEnabled = False
        Press("Button3")
        Assert.Equal({"OPOS Error: OpenDrawer Method" & Environment.NewLine & "Return Value = 105, ResultCode = 105, ResultCodeExtended = 0"}, Boxes)
    End Sub

    Private Const OPOS_S_CLOSED As Integer = 1
End Class
