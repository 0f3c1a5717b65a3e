' STAND-IN: replaces the AxImp wrapper of the OPOS Cash Drawer ActiveX control and the USB cash drawer
' behind it, which need COM, a vendor service object and the device. It keeps OPOS's rules for one
' exclusive-use cash drawer over a simulated drawer, with only the members that Form1 uses. Mono hosts no
' ActiveX, so it is a plain Control.

''' <summary>
''' Stand-in for the OPOS Cash Drawer control and its drawer. Every method and property set leaves its
''' result in ResultCode; events are raised on the caller's thread, or held while FreezeEvents is True.
''' </summary>
Public Class AxOPOSCashDrawer
    Inherits Control
    Implements ISupportInitialize

    Private Const OPOS_SUCCESS As Integer = 0
    Private Const OPOS_E_CLOSED As Integer = 101
    Private Const OPOS_E_NOTCLAIMED As Integer = 103
    Private Const OPOS_E_DISABLED As Integer = 105
    Private Const OPOS_E_ILLEGAL As Integer = 106
    Private Const OPOS_E_NOEXIST As Integer = 109
    Private Const OPOS_S_CLOSED As Integer = 1
    Private Const OPOS_S_IDLE As Integer = 2
    Private Const OPOS_PS_UNKNOWN As Integer = 2000
    Private Const OPOS_PS_ONLINE As Integer = 2001

    Public Event DirectIOEvent(sender As Object, e As _IOPOSCashDrawerEvents_DirectIOEventEvent)
    Public Event StatusUpdateEvent(sender As Object, e As _IOPOSCashDrawerEvents_StatusUpdateEventEvent)

    Private m_ResultCode As Integer
    Private m_State As Integer = OPOS_S_CLOSED
    Private m_Claimed, m_Enabled, m_Frozen, m_DrawerOpened As Boolean
    Private m_DeviceName As String = ""
    Private m_DeviceDescription As String = ""
    Private m_CheckHealthText As String = ""
    Private m_DrawerGoodOpenCount As Integer
    Private ReadOnly m_HeldEvents As New List(Of Object)

    ''' <summary>The ActiveX control's saved state: kept, never used.</summary>
    Public Property OcxState As AxHost.State

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Public ReadOnly Property CapCompareFirmwareVersion As Boolean = False
    Public ReadOnly Property CapPowerReporting As Integer = 1 ' OPOS_PR_STANDARD
    Public ReadOnly Property CapStatisticsReporting As Boolean = True
    Public ReadOnly Property CapStatus As Boolean = True
    Public ReadOnly Property CapStatusMultiDrawerDetect As Boolean = False
    Public ReadOnly Property CapUpdateFirmware As Boolean = False
    Public ReadOnly Property CapUpdateStatistics As Boolean = False
    Public ReadOnly Property PowerNotify As Integer = 1 ' OPOS_PN_ENABLED: power events are reported
    Public ReadOnly Property ControlObjectDescription As String = "Cash drawer control stand-in (simulated drawer)"
    Public ReadOnly Property ControlObjectVersion As Integer = 1014000
    Public ReadOnly Property ServiceObjectDescription As String = "Cash drawer service object stand-in (simulated drawer)"
    Public ReadOnly Property ServiceObjectVersion As Integer = 1014000
    Public ReadOnly Property ResultCodeExtended As Integer = 0

    Public ReadOnly Property ResultCode As Integer
        Get
            Return m_ResultCode
        End Get
    End Property

    Public ReadOnly Property CtlState As Integer
        Get
            Return m_State
        End Get
    End Property

    Public ReadOnly Property Claimed As Boolean
        Get
            Return m_Claimed
        End Get
    End Property

    Public ReadOnly Property DeviceName As String
        Get
            Return m_DeviceName
        End Get
    End Property

    Public ReadOnly Property DeviceDescription As String
        Get
            Return m_DeviceDescription
        End Get
    End Property

    Public ReadOnly Property CheckHealthText As String
        Get
            Return m_CheckHealthText
        End Get
    End Property

    Public ReadOnly Property PowerState As Integer
        Get
            Return If(m_Enabled, OPOS_PS_ONLINE, OPOS_PS_UNKNOWN)
        End Get
    End Property

    Public ReadOnly Property DrawerOpened As Boolean
        Get
            SetResult(Needs(True))
            Return m_DrawerOpened
        End Get
    End Property

    ''' <summary>Enabling needs the claim and brings the device online (StatusUpdateEvent 2001).</summary>
    Public Property DeviceEnabled As Boolean
        Get
            Return m_Enabled
        End Get
        Set(value As Boolean)
            Dim code As Integer = Needs(False)
            If code = OPOS_SUCCESS AndAlso Not m_Claimed Then code = OPOS_E_NOTCLAIMED
            If SetResult(code) <> OPOS_SUCCESS OrElse value = m_Enabled Then Return
            m_Enabled = value
            If value Then Raise(New _IOPOSCashDrawerEvents_StatusUpdateEventEvent(OPOS_PS_ONLINE))
        End Set
    End Property

    ''' <summary>While True, events are held in order; set False, they are delivered.</summary>
    Public Property FreezeEvents As Boolean
        Get
            Return m_Frozen
        End Get
        Set(value As Boolean)
            If SetResult(Needs(False)) <> OPOS_SUCCESS Then Return
            m_Frozen = value
            While Not m_Frozen AndAlso m_HeldEvents.Count > 0
                Dim e As Object = m_HeldEvents(0)
                m_HeldEvents.RemoveAt(0)
                Raise(e)
            End While
        End Set
    End Property

    ''' <summary>Opens the logical device registered under name in the CashDrawer key that Form1 lists.</summary>
    Public Function Open(name As String) As Integer
        If m_State <> OPOS_S_CLOSED Then Return SetResult(OPOS_E_ILLEGAL)
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer\" & name)
            If key Is Nothing Then Return SetResult(OPOS_E_NOEXIST)
            m_DeviceName = CStr(key.GetValue("DeviceName", ""))
            m_DeviceDescription = CStr(key.GetValue("DeviceDescription", ""))
        End Using
        m_Frozen = False
        m_HeldEvents.Clear()
        m_State = OPOS_S_IDLE
        Return SetResult(OPOS_SUCCESS)
    End Function

    Public Function Close() As Integer
        If SetResult(Needs(False)) <> OPOS_SUCCESS Then Return m_ResultCode
        m_Enabled = False
        m_Claimed = False
        m_State = OPOS_S_CLOSED
        Return m_ResultCode
    End Function

    Public Function ClaimDevice(timeout As Integer) As Integer
        If SetResult(Needs(False)) = OPOS_SUCCESS Then m_Claimed = True
        Return m_ResultCode
    End Function

    Public Function ReleaseDevice() As Integer
        Dim code As Integer = Needs(False)
        If code = OPOS_SUCCESS AndAlso Not m_Claimed Then code = OPOS_E_ILLEGAL
        If code = OPOS_SUCCESS Then
            m_Enabled = False
            m_Claimed = False
        End If
        Return SetResult(code)
    End Function

    ''' <summary>Opens the simulated drawer and counts one more good open.</summary>
    Public Function OpenDrawer() As Integer
        If SetResult(Needs(True)) <> OPOS_SUCCESS Then Return m_ResultCode
        m_DrawerOpened = True
        m_DrawerGoodOpenCount += 1
        Raise(New _IOPOSCashDrawerEvents_StatusUpdateEventEvent(1))
        Return OPOS_SUCCESS
    End Function

    ''' <summary>The operator shuts the drawer after the beep; returns at once when it is already shut.</summary>
    Public Function WaitForDrawerClose(beepTimeout As Integer, beepFrequency As Integer, beepDuration As Integer, beepDelay As Integer) As Integer
        If SetResult(Needs(True)) <> OPOS_SUCCESS Then Return m_ResultCode
        If m_DrawerOpened Then
            m_DrawerOpened = False
            Raise(New _IOPOSCashDrawerEvents_StatusUpdateEventEvent(0))
        End If
        Return OPOS_SUCCESS
    End Function

    ''' <summary>The device answers with a DirectIOEvent carrying what it was sent.</summary>
    Public Function DirectIO(command As Integer, ByRef pData As Integer, ByRef pString As String) As Integer
        If SetResult(Needs(True)) <> OPOS_SUCCESS Then Return m_ResultCode
        Raise(New _IOPOSCashDrawerEvents_DirectIOEventEvent(command, pData, pString))
        Return OPOS_SUCCESS
    End Function

    Public Function CheckHealth(level As Integer) As Integer
        Dim checks() As String = {"Internal", "External", "Interactive"}
        Dim code As Integer = Needs(True)
        If code = OPOS_SUCCESS AndAlso (level < 1 OrElse level > checks.Length) Then code = OPOS_E_ILLEGAL
        If code = OPOS_SUCCESS Then
            m_CheckHealthText = checks(level - 1) & " HCheck: Successful, drawer " & If(m_DrawerOpened, "open", "closed")
        End If
        Return SetResult(code)
    End Function

    ''' <summary>Returns a UnifiedPOS statistics document with every count that the drawer keeps.</summary>
    Public Function RetrieveStatistics(ByRef statistics As String) As Integer
        If SetResult(Needs(True)) <> OPOS_SUCCESS Then Return m_ResultCode
        statistics = "<?xml version=""1.0""?>" & vbCrLf &
            <UPOSStat version="1.14.0">
                <Equipment>
                    <UnifiedPOSVersion>1.14</UnifiedPOSVersion>
                    <DeviceCategory UPOS="CashDrawer"/>
                    <ModelName><%= m_DeviceDescription %></ModelName>
                </Equipment>
                <Parameter>
                    <Name>DrawerGoodOpenCount</Name>
                    <Value><%= m_DrawerGoodOpenCount %></Value>
                </Parameter>
            </UPOSStat>.ToString()
        Return OPOS_SUCCESS
    End Function

    ''' <summary>OPOS_E_CLOSED while closed, OPOS_E_DISABLED when enabled is needed and it is not.</summary>
    Private Function Needs(enabled As Boolean) As Integer
        If m_State = OPOS_S_CLOSED Then Return OPOS_E_CLOSED
        If enabled AndAlso Not m_Enabled Then Return OPOS_E_DISABLED
        Return OPOS_SUCCESS
    End Function

    Private Function SetResult(code As Integer) As Integer
        m_ResultCode = code
        Return code
    End Function

    Private Sub Raise(e As Object)
        If m_Frozen Then
            m_HeldEvents.Add(e)
        ElseIf TypeOf e Is _IOPOSCashDrawerEvents_DirectIOEventEvent Then
            RaiseEvent DirectIOEvent(Me, DirectCast(e, _IOPOSCashDrawerEvents_DirectIOEventEvent))
        Else
            RaiseEvent StatusUpdateEvent(Me, DirectCast(e, _IOPOSCashDrawerEvents_StatusUpdateEventEvent))
        End If
    End Sub

End Class

Public Class _IOPOSCashDrawerEvents_DirectIOEventEvent
    Public eventNumber As Integer
    Public pData As Integer
    Public pString As String

    Public Sub New(eventNumber As Integer, pData As Integer, pString As String)
        Me.eventNumber = eventNumber
        Me.pData = pData
        Me.pString = pString
    End Sub
End Class

Public Class _IOPOSCashDrawerEvents_StatusUpdateEventEvent
    Public data As Integer

    Public Sub New(data As Integer)
        Me.data = data
    End Sub
End Class
