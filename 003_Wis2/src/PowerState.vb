' Wraps the Windows CE power APIs in coredll.dll so managed code can force the device on, reset it
' or suspend it. PowerOn, SystemReset and Standby each bracket the state change the same way: they
' notify the power policy of unattended mode with data 1, call SetSystemPowerState with one state
' flag and POWER_FORCE, then send the same notification with data 0. The enums supply the integer
' codes passed through the two imports.
Imports System.Runtime.InteropServices


Class PowerState
    Enum PPN_Message
        PPN_REEVALUATESTATE = 1
        PPN_POWERCHANGE = 2
        PPN_SUSPENDKEYPRESSED = 4
        PPN_SUSPENDKEYRELEASED = 5
        PPN_APPBUTTONPRESSED = 6

        ' Corresponds to System Keyboard driver event of [Power] button
        PPN_POWERBUTTONPRESSED = PPN_SUSPENDKEYPRESSED
        PPN_UNATTENDEDMODE = 3

        ' Vendor definitions
        PPN_OEMBASE = &H10000
    End Enum
    Enum PowerRequirement
        POWER_NAME = 1 ' Not a valid option to SetSystemPowerState()
        POWER_FORCE = 4096
        POWER_DUMPDW = 8192
    End Enum
    ''' <summary>
    ''' Each value is a single bit, for example 65536 is &amp;H10000, so several flags can be
    ''' Or-combined into StateFlags.
    ''' </summary>
    Enum PowerStateFlag
        POWER_STATE_ON = 65536
        POWER_STATE_OFF = 131072
        POWER_STATE_CRITICAL = 262144
        POWER_STATE_BOOT = 524288
        POWER_STATE_IDLE = 1048576
        POWER_STATE_SUSPEND = 2097152
        POWER_STATE_UNATTENDED = 4194304
        POWER_STATE_RESET = 8388608
        POWER_STATE_USERIDLE = 16777216
        POWER_STATE_PASSWORD = 268435456
    End Enum
    <DllImport("coredll.dll", EntryPoint:="PowerPolicyNotify", CharSet:=CharSet.Unicode)> _
    Public Shared Function PowerPolicyNotify( _
    ByVal dwMessage As Integer, _
    ByVal dwData As Integer) _
    As Boolean
    End Function
    ''' <summary>
    ''' With SetLastError set, a caller can read a failure code through Marshal.GetLastWin32Error
    ''' right after this call.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetSystemPowerState", SetLastError:=True)> _
    Public Shared Function SetSystemPowerState( _
    ByVal psState As String, _
    ByVal StateFlags As Integer, _
    ByVal Options As Integer) _
    As Integer
    End Function
    Public Sub PowerOn()
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
        ' With no state name, the flag alone selects the state.
        SetSystemPowerState(Nothing, PowerStateFlag.POWER_STATE_ON, PowerRequirement.POWER_FORCE)
        ' The unattended-mode request is released again once the state is set.
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
    End Sub

    ''' <summary>
    ''' This uses the same notify, set and release order as PowerOn, with the reset flag.
    ''' </summary>
    Public Sub SystemReset()
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
        SetSystemPowerState(Nothing, PowerStateFlag.POWER_STATE_RESET, PowerRequirement.POWER_FORCE)
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
    End Sub

    Public Sub Standby()
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
        SetSystemPowerState(Nothing, PowerStateFlag.POWER_STATE_SUSPEND, PowerRequirement.POWER_FORCE)
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
    End Sub
End Class
