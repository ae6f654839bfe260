''' <summary>
''' Wraps two coredll.dll power functions so that instance methods can send power-policy
''' notifications and force a system power state.
''' </summary>
Friend Class PowerState

    ''' <summary>
    ''' Takes a PPN_Message value and one integer argument; for unattended mode, 1 requests it and 0
    ''' releases it.
    ''' </summary>
    Public Declare Unicode Function PowerPolicyNotify Lib "coredll.dll" (ByVal dwMessage As Integer, ByVal dwData As Integer) As Boolean

    ''' <summary>
    ''' The empty body never runs because DllImport binds calls to the native export, and
    ''' SetLastError keeps a failed call's error code readable.
    ''' </summary>
    <Runtime.InteropServices.DllImport("coredll.dll", SetLastError:=True)> _
    Public Shared Function SetSystemPowerState(ByVal psState As String, ByVal StateFlags As Integer, ByVal Options As Integer) As Integer : End Function

    Public Enum PowerRequirement As Integer
        POWER_NAME = &H1
        POWER_FORCE = &H1000
        POWER_DUMPDW = &H2000
    End Enum
    ''' <summary>
    ''' Each flag occupies its own bit, so flags can be combined with Or.
    ''' </summary>
    Public Enum PowerStateFlags As Integer
        POWER_STATE_ON = &H10000
        POWER_STATE_OFF = &H20000
        POWER_STATE_CRITICAL = &H40000
        POWER_STATE_BOOT = &H80000
        POWER_STATE_IDLE = &H100000
        POWER_STATE_SUSPEND = &H200000
        POWER_STATE_UNATTENDED = &H400000
        POWER_STATE_RESET = &H800000
        POWER_STATE_USERIDLE = &H1000000
        POWER_STATE_PASSWORD = &H10000000
    End Enum
    Public Enum PPN_Message As Integer
        PPN_REEVALUATESTATE = 1
        PPN_POWERCHANGE = 2
        PPN_SUSPENDKEYPRESSED = 4
        PPN_SUSPENDKEYRELEASED = 5
        PPN_APPBUTTONPRESSED = 6
        ''' <summary>
        ''' Shares the value 4 with PPN_SUSPENDKEYPRESSED, so the two cannot be told apart once
        ''' passed.
        ''' </summary>
        PPN_POWERBUTTONPRESSED = 4
        PPN_UNATTENDEDMODE = 3
        PPN_OEMBASE = 65536
    End Enum

    Public Sub PowerOn()
        ' Unattended mode is requested before the power state changes so the device keeps running
        ' meanwhile, and released after it.
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
        ' With a Nothing state name, the flags alone select the state.
        SetSystemPowerState(Nothing, PowerStateFlags.POWER_STATE_ON, PowerRequirement.POWER_FORCE)
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
    End Sub

    Public Sub SystemReset()
        ' Requests unattended mode before forcing the reset, and no release call follows.
        PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
        SetSystemPowerState(Nothing, PowerStateFlags.POWER_STATE_RESET, PowerRequirement.POWER_FORCE)
    End Sub

End Class
