 ''' <summary>
 ''' Asks coredll to switch the phone on, reset it or set it idle. Each of the three subs makes the
 ''' same three calls in the same order: turn on unattended mode, set the system power state with
 ''' POWER_FORCE, then turn unattended mode off again. A forced state change therefore always runs
 ''' inside a bracket of unattended mode.
 ''' </summary>
 Friend Class PowerState

  <DllImport("coredll.dll", EntryPoint:="PowerPolicyNotify", CharSet:=CharSet.Unicode)> _
  Public Shared Function PowerPolicyNotify(ByVal dwMessage As Integer, ByVal dwData As Integer) As Boolean
  End Function

  <DllImport("coredll.dll", EntryPoint:="SetSystemPowerState", SetLastError:=True)> _
  Public Shared Function SetSystemPowerState (ByVal psState As String, ByVal StateFlags As Integer, ByVal Options As Integer)As Integer
  End Function

  Enum PPN_Message As Integer
   PPN_REEVALUATESTATE = 1
   PPN_POWERCHANGE = 2
   PPN_UNATTENDEDMODE = 3
   PPN_OEMBASE = 65536
   PPN_SUSPENDKEYPRESSED = 4
   PPN_SUSPENDKEYRELEASED = 5
   PPN_APPBUTTONPRESSED = 6
   ''' <summary>
   ''' This member has the value 4, the same as PPN_SUSPENDKEYPRESSED, so the two names are the same
   ''' message number.
   ''' </summary>
   PPN_POWERBUTTONPRESSED  = 4
  End Enum
  
  Enum PowerRequirement As Integer
   POWER_NAME = &H1
   POWER_FORCE = &H1000
   POWER_DUMPDW = &H2000 
  End Enum

  Enum POWER_STATE As Integer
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

  Sub PowerOn()
   ' Both return values are ignored, so a failed power request does not stop the download.
   PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
   ' vbNullString goes out as a null name, so the state is picked by the flag in StateFlags alone.
   ' POWER_FORCE travels in Options.
   SetSystemPowerState(vbNullString, POWER_STATE.POWER_STATE_ON, _
                                   PowerRequirement.POWER_FORCE)
   ' The unattended-mode request is released again once the state is set.
   PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
  End Sub

  ''' <summary>
  ''' Follows the same bracket as PowerOn but asks for POWER_STATE_RESET.
  ''' </summary>
  Sub SystemReset()
   PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
   SetSystemPowerState(vbNullString, POWER_STATE.POWER_STATE_RESET, _
                                   PowerRequirement.POWER_FORCE)
   PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
  End Sub

  ''' <summary>
  ''' Follows the same bracket as PowerOn but asks for POWER_STATE_IDLE.
  ''' </summary>
  Sub Idle()
   PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 1)
   SetSystemPowerState(vbNullString, POWER_STATE.POWER_STATE_IDLE, _
                                   PowerRequirement.POWER_FORCE)
   PowerPolicyNotify(PPN_Message.PPN_UNATTENDEDMODE, 0)
  End Sub
 End Class
