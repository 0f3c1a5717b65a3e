' Runs a Windows Forms test panel for an OPOS cash drawer control, taking it through the OPOS
' order of Open, ClaimDevice, DeviceEnabled, drawer operations, ReleaseDevice and Close. At load,
' AssignDevices scans the registry and fills the device list with logical names whose DeviceName
' matches one of four fixed values. After each step, the Claimed and Enabled flags record the
' device's state, and UpdateState uses them to enable only the controls that fit the current
' stage. Results, property dumps and device events are added to the top of TextBox1, so the newest
' entry is first. Failed calls go to ProcessOPOSError, which shows the result codes in a dialog.
Imports RaldeTec.OPOSCONST
Imports Microsoft.Win32

Public Class Form1

    ''' <summary>
    ''' Set from the combo box selection and passed to Open. It holds a registry subkey name under
    ''' the cash drawer service key.
    ''' </summary>
    Private LogicalDeviceName As String ' OPOS Logical Device Name String variable Global definition
    Private CRLF As String              ' Carriage Return / Line Feed String
    ''' <summary>
    ''' Shared by every handler: each call stores its return here, then reads ResultCode right
    ''' after, before any other call can overwrite it.
    ''' </summary>
    Private ReturnValue As Integer      ' means to indicate the method has passed/failed
    Private ResultCode As Integer       ' OPOS result code
    ''' <summary>
    ''' Counts the log entries added to TextBox1. Once it passes 6, vertical scroll bars are turned
    ''' on. Clear resets it.
    ''' </summary>
    Private TextCount As Integer        ' text edit count
    Private Claimed As Boolean          ' claim flag
    ''' <summary>
    ''' Because the field is named Enabled, it hides the form's own Enabled property inside this
    ''' class, so every Enabled in this class means this flag.
    ''' </summary>
    Private Enabled As Boolean          ' device enabled flag

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Call Initialize()
    End Sub

    Private Sub Initialize()

        ' If the registry scan finds nothing, LogicalDeviceName stays empty and UpdateState(0)
        ' disables every control, so Open can never run with it.
        LogicalDeviceName = ""
        ComboBox1.Items.Clear()

        If AssignDevices() Then

            ' Selecting index 0 raises SelectedIndexChanged, which copies the first device name
            ' into LogicalDeviceName before any button can be used.
            ComboBox1.SelectedIndex = 0

        Else

            MessageBox.Show("No RENLAVIO OPOS USB Cash Drawer devices registered" & System.Environment.NewLine & "Please use the RENLAVIO OPOS USB Utility (APGOPOSMDUSBUtility)", "RENLAVIO OPOS MD USB Sample", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Call UpdateState(0)
            Exit Sub

        End If

        Claimed = False
        Enabled = False
        ' CRLF is set only on this path. Code 0 above leaves no control enabled that could write
        ' text with it.
        CRLF = Chr(13) + Chr(10)
        Call UpdateState(1)
        TextCount = 0

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        LogicalDeviceName = ComboBox1.Text

    End Sub

    'Open
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Success is judged from the control's ResultCode, not from ReturnValue. ReturnValue is
        ' only passed on to the error dialog.
        ReturnValue = m_CashDrawer.Open(LogicalDeviceName)
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode = OPOS_SUCCESS Then

            ' Setting Checked to a value it already has raises no CheckedChanged event. If a box
            ' was checked, the handler runs with Enabled already False, or, for CheckBox2, sends
            ' FreezeEvents False to the newly opened device.
            CheckBox1.Checked = False
            Claimed = False
            Enabled = False
            CheckBox2.Checked = False
            Call UpdateState(2)

        Else

            ProcessOPOSError("Open Method", ReturnValue)

        End If

    End Sub

    'Claim
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Waits up to 1000 ms for exclusive access. On success, code 3 hides Claim and shows
        ' Release.
        ReturnValue = m_CashDrawer.ClaimDevice(1000)
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode = OPOS_SUCCESS Then

            Claimed = True
            Call UpdateState(3)

        Else

            ProcessOPOSError("ClaimDevice Method", ReturnValue)

        End If

    End Sub

    'DeviceEnabled
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked Then

            ' Setting the property is the enable request. There is no return value, so -1 is
            ' passed to ProcessOPOSError to print only the codes.
            m_CashDrawer.DeviceEnabled = True
            ResultCode = m_CashDrawer.ResultCode

            If ResultCode = OPOS_SUCCESS Then

                Enabled = True
                Call UpdateState(4)

            Else

                ' Unchecking re-enters this handler in the Else branch. Enabled is still False
                ' there, so nothing is sent to the device.
                CheckBox1.Checked = False
                Enabled = False
                ProcessOPOSError("Set DeviceEnabled(True) Property", -1)

            End If

        Else

            ' Guards the programmatic unchecks in Open, Release and Close, which happen with Enabled
            ' already False.
            If Enabled Then

                ' Drawer state only blocks disabling on the one model that VerifyDrawerClosed
                ' checks. For any other device, the check always passes.
                If Not VerifyDrawerClosed() Then

                    MsgBox("Please close the Cash Drawer before Disabling the device", MsgBoxStyle.OkOnly, "RENLAVIO OPOS MD USB Sample")
                    ' Re-checking re-runs the checked branch above, which sets DeviceEnabled to
                    ' True again and calls UpdateState(4). The device never left the enabled
                    ' state.
                    CheckBox1.Checked = True
                    Exit Sub

                End If

                m_CashDrawer.DeviceEnabled = False
                ResultCode = m_CashDrawer.ResultCode

                If ResultCode = OPOS_SUCCESS Then

                    Enabled = False
                    Call UpdateState(3)

                Else

                    ' The box is already unchecked here, so this raises no event. The flag is
                    ' cleared even though the disable request failed.
                    CheckBox1.Checked = False
                    Enabled = False
                    ProcessOPOSError("Set DeviceEnabled(False) Property", -1)

                End If

            End If

        End If
        
    End Sub

    'OpenDrawer
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' Only the error path does anything. Drawer open and close changes come back through
        ' StatusUpdateEvent and are logged by ProcessDrawerStatus.
        ReturnValue = m_CashDrawer.OpenDrawer()
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode <> OPOS_SUCCESS Then

            ProcessOPOSError("OpenDrawer Method", ReturnValue)

        End If

    End Sub

    'WaitForDrawerClose
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' The call does not return until the drawer is closed or it fails.
        Dim BeepTimeout As Integer = 2500
        ' All four values are passed in this order to WaitForDrawerClose. All but the frequency
        ' are milliseconds.
        Dim BeepFrequency As Integer = 500
        Dim BeepDuration As Integer = 100
        Dim DrawerClosedTimeout As Integer = 1000

        ReturnValue = m_CashDrawer.WaitForDrawerClose(BeepTimeout, BeepFrequency, BeepDuration, DrawerClosedTimeout)
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode <> OPOS_SUCCESS Then

            ProcessOPOSError("WaitForDrawerClose Method", ReturnValue)

        End If

    End Sub

    'DirectIO
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        ' Sends command 1 with pData left at 0 and an empty string. Any reply from the device
        ' shows up through DirectIOEvent.
        Dim EventNumber As Integer = 1
        Dim pData As Integer
        Dim pString As String = ""

        ReturnValue = m_CashDrawer.DirectIO(EventNumber, pData, pString)
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode <> OPOS_SUCCESS Then

            ProcessOPOSError("DirectIO Method", ReturnValue)

        End If

    End Sub

    'Properties
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Dim State, iValue As Integer
        Dim stringValue As String
        Dim booleanValue As Boolean = True
        Dim time As String = Format(Now(), "HH:mm:ss")
        Dim timestamp As String = "Time stamp [ " & time & " ]"
        ' Saves the current log so the property dump goes on top and the older text is added back
        ' after it.
        Dim Temp As String = TextBox1.Text

        TextBox1.Text = "OPOS Properties - " & timestamp
        TextBox1.Text += CRLF
        TextBox1.Text += CRLF

        booleanValue = m_CashDrawer.CapCompareFirmwareVersion
        If booleanValue Then
            stringValue = "CapCompareFirmwareVersion = True"
        Else
            stringValue = "CapCompareFirmwareVersion = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        iValue = m_CashDrawer.CapPowerReporting
        If iValue = OPOS_PR_ADVANCED Then
            stringValue = "CapPowerReporting = OPOS_PR_ADVANCED"
        ElseIf iValue Then
            stringValue = "CapPowerReporting = OPOS_PR_STANDARD"
        Else
            stringValue = "CapPowerReporting = OPOS_PR_NONE"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.CapStatisticsReporting
        If booleanValue Then
            stringValue = "CapStatisticsReporting = True"
        Else
            stringValue = "CapStatisticsReporting = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.CapStatus
        If booleanValue Then
            stringValue = "CapStatus = True"
        Else
            stringValue = "CapStatus = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.CapStatusMultiDrawerDetect
        If booleanValue Then
            stringValue = "CapStatusMultiDrawerDetect = True"
        Else
            stringValue = "CapStatusMultiDrawerDetect = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.CapUpdateFirmware
        If booleanValue Then
            stringValue = "CapUpdateFirmware = True"
        Else
            stringValue = "CapUpdateFirmware = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.CapUpdateStatistics
        If booleanValue Then
            stringValue = "CapUpdateStatistics = True"
        Else
            stringValue = "CapUpdateStatistics = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        ' Runs an internal health check only to fill CheckHealthText. Its return value is not
        ' checked.
        Call m_CashDrawer.CheckHealth(OPOS_CH_INTERNAL)
        stringValue = m_CashDrawer.CheckHealthText
        stringValue = "CheckHealthText = " & stringValue
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.Claimed
        If booleanValue Then
            stringValue = "Claimed = True"
        Else
            stringValue = "Claimed = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.DeviceEnabled
        If booleanValue Then
            stringValue = "DeviceEnabled = True"
        Else
            stringValue = "DeviceEnabled = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        ' The State line below is chosen from this read. DrawerOpened is asked only while enabled.
        State = m_CashDrawer.CtlState
        If Enabled Then

            Select Case State
                Case OPOS_S_CLOSED
                    ' nothing necessary
                Case OPOS_S_IDLE
                    booleanValue = m_CashDrawer.DrawerOpened
                    ' Checked before using the value, so a failed read opens the error dialog
                    ' instead of printing a drawer state.
                    If m_CashDrawer.ResultCode = OPOS_SUCCESS Then
                        If Not booleanValue Then
                            stringValue = "DrawerOpened = False"
                        ElseIf booleanValue = True Then
                            stringValue = "DrawerOpened = True"
                        End If
                    Else
                        ProcessOPOSError("DrawerOpened Property", -1)
                    End If
                Case OPOS_S_ERROR
                    stringValue = "DrawerOpened = Unknown"
                Case Else
                  ' nothing necessary
            End Select

        Else

            ' While the form's flag says disabled, the drawer is reported as not opened without
            ' asking the device.
            stringValue = "DrawerOpened = False"

        End If

        stringValue += CRLF
        TextBox1.Text += stringValue

        booleanValue = m_CashDrawer.FreezeEvents
        If booleanValue Then
            stringValue = "FreezeEvents = True"
        Else
            stringValue = "FreezeEvents = False"
        End If
        stringValue += CRLF
        TextBox1.Text += stringValue

        iValue = m_CashDrawer.PowerNotify
        Select Case iValue
            ' Only the values 0 and 1 get a label here.
            Case 0
                stringValue = "PowerNotify = OPOS_PN_DISABLED"
            Case 1
                stringValue = "PowerNotify = OPOS_PN_ENABLED"
        End Select
        stringValue += CRLF
        TextBox1.Text += stringValue

        iValue = m_CashDrawer.PowerState
        Select Case iValue
            Case OPOS_PS_UNKNOWN
                stringValue = "PowerState = OPOS_PS_UNKNOWN"
            Case OPOS_PS_ONLINE
                stringValue = "PowerState = OPOS_PS_ONLINE"
            Case OPOS_PS_OFF
                stringValue = "PowerState = OPOS_PS_OFF"
            Case OPOS_PS_OFFLINE
                stringValue = "PowerState = OPOS_PS_OFFLINE"
            Case OPOS_PS_OFF_OFFLINE
                stringValue = "PowerState = OPOS_PS_OFF_OFFLINE"
        End Select
        stringValue += CRLF
        TextBox1.Text += stringValue

        ' Uses the CtlState value read before the DrawerOpened section, not a new read.
        Select Case State
            Case OPOS_S_CLOSED
                stringValue = "State = OPOS_S_CLOSED"
            Case OPOS_S_IDLE
                stringValue = "State = OPOS_S_IDLE"
            Case OPOS_S_BUSY
                stringValue = "State = OPOS_S_BUSY"
            Case OPOS_S_ERROR
                stringValue = "State = OPOS_S_ERROR"
        End Select
        stringValue += CRLF
        TextBox1.Text += stringValue

        stringValue = m_CashDrawer.ControlObjectDescription
        stringValue = "ControlObjectDescription = " & stringValue
        stringValue += CRLF
        TextBox1.Text += stringValue

        iValue = m_CashDrawer.ControlObjectVersion
        stringValue = "ControlObjectVersion = " & iValue.ToString()
        stringValue += CRLF
        TextBox1.Text += stringValue

        stringValue = m_CashDrawer.ServiceObjectDescription
        stringValue = "ServiceObjectDescription = " & stringValue
        stringValue += CRLF
        TextBox1.Text += stringValue

        iValue = m_CashDrawer.ServiceObjectVersion
        stringValue = "ServiceObjectVersion = " & iValue.ToString()
        stringValue += CRLF
        TextBox1.Text += stringValue

        stringValue = m_CashDrawer.DeviceDescription
        stringValue = "DeviceDescription = " & stringValue
        stringValue += CRLF
        TextBox1.Text += stringValue

        stringValue = m_CashDrawer.DeviceName
        stringValue = "DeviceName = " & stringValue
        ' DeviceName is the last line and has no CRLF of its own. The two CRLFs below separate it
        ' from the earlier log.
        TextBox1.Text += stringValue

        TextBox1.Text += CRLF
        TextBox1.Text += CRLF
        TextBox1.Text += Temp

        ' Scroll bars are turned on here on every run, without checking TextCount as the event
        ' loggers do.
        TextBox1.ScrollBars = ScrollBars.Vertical
        TextBox1.Update()

    End Sub

    'Retrieve Statistics
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        Dim statistics, FileName As String

        ' Starts empty; after the call, it holds the statistics XML that is written to the file.
        statistics = ""
        ReturnValue = m_CashDrawer.RetrieveStatistics(statistics)
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode = OPOS_SUCCESS Then

            ' The file goes next to the executable and is replaced on every retrieval.
            FileName = My.Application.Info.DirectoryPath & "\OPOSStatisticsSample.xml"

            If Not Dir(FileName) = "" Then
                ' Binary mode does not truncate an existing file, so deleting it first stops bytes
                ' from a longer earlier file from staying after the new XML.
                Kill(FileName)
            End If

            ' Uses fixed file number 1. It is opened, written and closed in one step, so no other
            ' handle stays open.
            FileOpen(1, FileName, OpenMode.Binary, OpenAccess.Write)
            FilePut(1, statistics)
            FileClose(1)
            ' Opens OPOSXMLView only after FileClose, so the file is complete by then.
            OPOSXMLView.Show()

        Else

            ProcessOPOSError("RetrieveStatistics Method", ReturnValue)

        End If

    End Sub

    'Check Health
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        Dim Temp, Check As String

        ReturnValue = m_CashDrawer.CheckHealth(OPOS_CH_INTERNAL)
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode = OPOS_SUCCESS Then

            Temp = TextBox1.Text
            ' The text is read only after the call succeeds, so it describes this check.
            Check = "CheckHealth = " & m_CashDrawer.CheckHealthText

            TextBox1.Text = Check
            TextBox1.Text += CRLF
            TextBox1.Text += CRLF
            TextBox1.Text += Temp

            TextCount += 1
            If TextCount > 6 Then
                TextBox1.ScrollBars = ScrollBars.Vertical
            End If

        Else

            ProcessOPOSError("CheckHealth Method", ReturnValue)

        End If

    End Sub

    'Freeze Events
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

        If CheckBox2.Checked Then

            m_CashDrawer.FreezeEvents = True
            ResultCode = m_CashDrawer.ResultCode

            If ResultCode <> OPOS_SUCCESS Then

                ' Unchecking re-enters this handler in the Else branch, which sends FreezeEvents
                ' False and may open a second dialog if that fails too.
                CheckBox2.Checked = False
                ProcessOPOSError("Set FreezeEvents(True) Property", -1)

            End If

        Else

            m_CashDrawer.FreezeEvents = False
            ResultCode = m_CashDrawer.ResultCode

            If ResultCode <> OPOS_SUCCESS Then

                ' The box is already unchecked here, so no event fires. The device's FreezeEvents
                ' value is left as the control reports it.
                CheckBox2.Checked = False
                ProcessOPOSError("Set FreezeEvents(False) Property", -1)

            End If

        End If

    End Sub

    'Release
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        ReturnValue = m_CashDrawer.ReleaseDevice()
        ResultCode = m_CashDrawer.ResultCode

        If ResultCode = OPOS_SUCCESS Then

            ' ReleaseDevice also disables the device. Enabled goes False before the uncheck, as in Close.
            Claimed = False
            Enabled = False
            CheckBox1.Checked = False
            ' With Claimed False, code 3 shows Claim again and keeps the enable box available, but
            ' hides the drawer operations.
            Call UpdateState(3)

        Else

            ProcessOPOSError("ReleaseDevice Method", ReturnValue)

        End If

    End Sub

    'Close
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        If Enabled Then

            ' Only a device whose DeviceDescription equals this exact model string blocks Close
            ' while enabled. Other devices close while enabled.
            If m_CashDrawer.DeviceDescription().CompareTo("RENLAVIO Model 554A") = 0 Then

                MsgBox("Please Disable the Cash Drawer device before Closing", MsgBoxStyle.OkOnly, "RENLAVIO OPOS MD USB Sample")
                Exit Sub

            End If

        End If

        ' The return is stored but not checked. The flags, checkboxes, log and controls are reset
        ' whether Close succeeds or not.
        ReturnValue = m_CashDrawer.Close()
        Claimed = False
        Enabled = False
        ' Enabled is already False, so the CheckBox1 handler does nothing. Unchecking CheckBox2
        ' does send FreezeEvents False to the control.
        CheckBox1.Checked = False
        CheckBox2.Checked = False
        TextBox1.Text = ""
        Call UpdateState(1)

    End Sub

    'Clear
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        TextBox1.Text = ""
        TextCount = 0
        ' Resets the scroll bars together with TextCount, so they come back only after more than 6
        ' new entries.
        TextBox1.ScrollBars = ScrollBars.None

    End Sub

    ''' <summary>
    ''' Returns False to block disabling only for the one model string. It does so when DrawerOpened
    ''' reads True or when the read fails, so an unknown state counts as open.
    ''' </summary>
    Private Function VerifyDrawerClosed() As Boolean

        Dim DrawerIsOpened As Boolean

        If m_CashDrawer.DeviceDescription().CompareTo("RENLAVIO Model 554A") = 0 Then

            DrawerIsOpened = m_CashDrawer.DrawerOpened
            If m_CashDrawer.ResultCode <> OPOS_SUCCESS Then
                Return False
            Else
                If Not DrawerIsOpened Then
                    Return True
                ElseIf DrawerIsOpened Then
                    Return False
                End If
            End If

        Else

            Return True

        End If

        Return True

    End Function

    Private Sub ProcessDeviceState(ByVal State As Integer)

        Dim Str As String
        Dim time As String = Format(Now(), "HH:mm:ss")
        Dim timestamp As String = "Time stamp [ " & time & " ]"
        Dim Temp As String = TextBox1.Text

        ' Starts each entry with a timestamped header line. The status text follows it, then the
        ' earlier log is added below.
        Str = "Status Update Event: Drawer State - " & timestamp

        TextBox1.Text = Str
        TextBox1.Text += CRLF

        Select Case State
            ' Only online and off-offline have text of their own. For any other state, Str keeps
            ' the header text.
            Case OPOS_PS_ONLINE
                Str = "Cash Drawer is Online"
            Case OPOS_PS_OFF_OFFLINE
                Str = "Cash Drawer is Offline"
        End Select

        TextBox1.Text += Str
        TextBox1.Text += CRLF
        TextBox1.Text += CRLF
        TextBox1.Text += Temp

        TextCount += 1

        If TextCount > 6 Then

            TextBox1.ScrollBars = ScrollBars.Vertical

        End If

        TextBox1.Update()

    End Sub

    Private Sub ProcessDrawerStatus(ByVal Status As Integer)

        Dim Str As String
        Dim time As String = Format(Now(), "HH:mm:ss")
        Dim timestamp As String = "Time stamp [ " & time & " ]"
        Dim Temp As String = TextBox1.Text

        Str = "Status Update Event: Drawer Status - " & timestamp

        TextBox1.Text = Str
        TextBox1.Text += CRLF

        Select Case Status
            ' 1 means open and 0 means closed. These are the only two values StatusUpdateEvent
            ' sends here.
            Case 1
                Str = "Cash Drawer is Open"
            Case 0
                Str = "Cash Drawer is Closed"
        End Select

        TextBox1.Text += Str
        TextBox1.Text += CRLF
        TextBox1.Text += CRLF
        TextBox1.Text += Temp

        TextCount += 1

        If TextCount > 6 Then

            TextBox1.ScrollBars = ScrollBars.Vertical

        End If

        TextBox1.Update()

    End Sub

    Private Sub m_CashDrawer_DirectIOEvent(sender As Object, e As AxOposCashDrawer_CCO._IOPOSCashDrawerEvents_DirectIOEventEvent) Handles m_CashDrawer.DirectIOEvent


        Dim Str As String
        Dim time As String = Format(Now(), "HH:mm:ss")
        Dim timestamp As String = "Time stamp [ " & time & " ]"
        Dim Temp As String = TextBox1.Text

        Str = "Direct IO Event - " & timestamp

        TextBox1.Text = Str
        TextBox1.Text += CRLF
        ' Logs the three values the control sends with the event. The string is labelled Command.
        Str = "EventNumber = " & e.eventNumber.ToString() & ", Command = " & e.pString.ToString() & ", pData = " & e.pData.ToString()

        TextBox1.Text += Str
        TextBox1.Text += CRLF
        TextBox1.Text += CRLF
        TextBox1.Text += Temp

        TextCount += 1

        If TextCount > 6 Then

            TextBox1.ScrollBars = ScrollBars.Vertical

        End If

        TextBox1.Update()

    End Sub

    ''' <summary>
    ''' Data values 0 and 1 are drawer status, and OPOS_PS_ONLINE and OPOS_PS_OFF_OFFLINE go to
    ''' ProcessDeviceState. Any other value is not logged.
    ''' </summary>
    Private Sub m_CashDrawer_StatusUpdateEvent(sender As Object, e As AxOposCashDrawer_CCO._IOPOSCashDrawerEvents_StatusUpdateEventEvent) Handles m_CashDrawer.StatusUpdateEvent

        ' Values 0 and 1 are caught first, before the power-state constants are compared.
        Select Case e.data

            Case 0
                ProcessDrawerStatus(0)
            Case 1
                ProcessDrawerStatus(1)
            Case OPOS_PS_ONLINE
                ProcessDeviceState(OPOS_PS_ONLINE)
            Case OPOS_PS_OFF_OFFLINE
                ProcessDeviceState(OPOS_PS_OFF_OFFLINE)

        End Select

    End Sub

    Private Sub ProcessOPOSError(ByVal Method As String, ByVal ReturnValue As Integer)

        ' These locals hide the form's ResultCode field, so the codes shown are read fresh from
        ' the control at the time of the dialog.
        Dim ErrorText As String, ResultCode As Integer, ResultCodeExtended As Integer

        ResultCode = m_CashDrawer.ResultCode
        ResultCodeExtended = m_CashDrawer.ResultCodeExtended

        ' -1 is the value passed when a property was set, since a set returns nothing. For
        ' example, ("Open Method", 106) adds "Return Value = 106", while ("Set DeviceEnabled(True)
        ' Property", -1) shows only the two codes.
        If ReturnValue = -1 Then

            ErrorText = "OPOS Error: " & Method & System.Environment.NewLine & "ResultCode = " & ResultCode & ", ResultCodeExtended = " & ResultCodeExtended

        Else

            ErrorText = "OPOS Error: " & Method & System.Environment.NewLine & "Return Value = " & ReturnValue & ", ResultCode = " & ResultCode & ", ResultCodeExtended = " & ResultCodeExtended

        End If

        MsgBox(ErrorText, MsgBoxStyle.OkOnly, "RENLAVIO OPOS MD USB Sample")

    End Sub

    Private Function AssignDevices() As Boolean

        Dim registrykey As RegistryKey
        ' Declared with an upper bound of 128, so it has 129 slots. Only 0 to 127 are cleared, and
        ' RetrieveRegistrySubKeys fills at most 128.
        Dim keys(128) As String
        Dim Status As Boolean = False
        Dim Count, i As Integer
        Dim ValueName As String
        Dim Name As Object

        For i = 0 To 127

            keys(i) = ""

        Next

        ' Count is how many slots hold subkey names. Only those slots are read below.
        Count = RetrieveRegistrySubKeys(keys)
        ValueName = "DeviceName"
        i = 0

        While i < Count

            ' Each subkey name under the cash drawer service key is a logical device name. Its
            ' DeviceName value decides if it is listed.
            registrykey = Registry.LocalMachine.OpenSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer\" & keys(i))
            Name = registrykey.GetValue(ValueName)

            ' A subkey is listed only if its DeviceName equals one of these four exact strings.
            ' All other drawers registered on the machine are skipped.
            If Name = "APGUSBMDCD-1" Or Name = "APGUSBMDCD-2" Or Name = "APGUSBMDCD-3" Or Name = "APGUSBMDCD-4" Then

                ' The subkey name is added, not the DeviceName value, because the subkey name is
                ' what Open takes.
                ComboBox1.Items.Add(keys(i))
                Status = True

            End If

            registrykey.Close()
            i += 1

        End While

        ' True when at least one subkey matched. Initialize then selects index 0.
        AssignDevices = Status

    End Function

    Private Function RetrieveRegistrySubKeys(ByRef KeyList() As String) As Integer

        Dim registrykey As RegistryKey
        Dim KeyName() As String
        Dim Count As Integer = 0

        registrykey = Registry.LocalMachine.OpenSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer")

        ' With no cash drawer service key, it returns 0, and AssignDevices lists nothing.
        If registrykey Is Nothing Then

            Return 0

        End If

        KeyName = registrykey.GetSubKeyNames()

        For Each Key As String In KeyName

            KeyList(Count) = Key
            Count += 1

            ' Stops after storing the 128th name, so there is no write past slot 127. For example,
            ' 200 subkeys give slots 0 to 127 and a return of 128.
            If Count > 127 Then

                Exit For

            End If

        Next

        registrykey.Close()
        RetrieveRegistrySubKeys = Count

    End Function

    ''' <summary>
    ''' Codes: 0 means no device, with every control disabled. 1 means closed, with only the list,
    ''' Open and Clear enabled. 2 means open but not claimed. 3 means open and uses the Claimed and
    ''' Enabled flags. 4 means enabled.
    ''' </summary>
    Private Sub UpdateState(ByVal code As Integer)

        ' Every device control is disabled first, so each code only has to list what it turns on.
        ComboBox1.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False
        CheckBox1.Enabled = False
        Button3.Enabled = False
        Button4.Enabled = False
        Button5.Enabled = False
        Button6.Enabled = False
        Button7.Enabled = False
        Button8.Enabled = False
        CheckBox2.Enabled = False
        Button9.Enabled = False
        Button10.Enabled = False

        Select Case code
            Case 0
                ' Button11 (Clear) is changed only by codes 0 and 1, so it keeps its last setting
                ' in codes 2 to 4.
                Button11.Enabled = False
            Case 1
                ComboBox1.Enabled = True
                Button1.Enabled = True
                Button11.Enabled = True
            Case 2
                Button2.Enabled = True
                CheckBox1.Enabled = True
                Button6.Enabled = True
                Button10.Enabled = True
            Case 3
                If Not Claimed Then
                    Button2.Enabled = True
                End If
                CheckBox1.Enabled = True
                ' The drawer operations, statistics, health check and freeze control need the
                ' device enabled. Code 4 turns them on without checking the flag.
                If Enabled Then
                    Button3.Enabled = True
                    Button4.Enabled = True
                    Button5.Enabled = True
                    Button7.Enabled = True
                    Button8.Enabled = True
                    CheckBox2.Enabled = True
                End If
                Button6.Enabled = True
                If Claimed Then
                    Button9.Enabled = True
                End If
                Button10.Enabled = True
            Case 4
                If Not Claimed Then
                    Button2.Enabled = True
                End If
                CheckBox1.Enabled = True
                Button3.Enabled = True
                Button4.Enabled = True
                Button5.Enabled = True
                Button6.Enabled = True
                Button7.Enabled = True
                Button8.Enabled = True
                CheckBox2.Enabled = True
                If Claimed Then
                    Button9.Enabled = True
                End If
                Button10.Enabled = True
            Case Else

        End Select

    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Uses the same single-model check as Close. Cancelling the close event keeps the form
        ' open until the user unchecks DeviceEnabled.
        If Enabled Then

            If m_CashDrawer.DeviceDescription().CompareTo("RENLAVIO Model 554A") = 0 Then

                MsgBox("Please Disable the Cash Drawer device before Terminating the Application", MsgBoxStyle.OkOnly, "RENLAVIO OPOS MD USB Sample")
                e.Cancel = True
                Exit Sub

            End If

        End If

        ' Runs even if Open never succeeded. The return is stored but not checked, so a failed
        ' Close does not stop the form from closing.
        ReturnValue = m_CashDrawer.Close()

    End Sub
End Class
