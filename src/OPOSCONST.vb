''' <summary>
''' The OPOS constants that Form1 uses, at their standard values.
''' </summary>
Module OPOSCONST

    Public Const OPOS_SUCCESS As Integer = 0

    Public Const OPOS_CH_INTERNAL As Integer = 1

    Public Const OPOS_PR_ADVANCED As Integer = 2

    Public Const OPOS_S_CLOSED As Integer = 1
    Public Const OPOS_S_IDLE As Integer = 2
    Public Const OPOS_S_BUSY As Integer = 3
    Public Const OPOS_S_ERROR As Integer = 4

    Public Const OPOS_PS_UNKNOWN As Integer = 2000
    Public Const OPOS_PS_ONLINE As Integer = 2001
    Public Const OPOS_PS_OFF As Integer = 2002
    Public Const OPOS_PS_OFFLINE As Integer = 2003
    Public Const OPOS_PS_OFF_OFFLINE As Integer = 2004

End Module
