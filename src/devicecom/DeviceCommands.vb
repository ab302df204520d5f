' Defines the commands the program sends to devices over the RCI and CI protocols, and a lookup
' that maps a raw value and protocol back to a command object. DeviceCommand holds a name, a raw
' value, the value's wire type and a protocol, and bases equality on value plus protocol.
' RCIcommand, RCISubCommand and CiCommand each fix the protocol and expose their known commands as
' shared instances; RCISubCommand also carries a byte size. The shared constructor of
' DeviceCommands registers every RCIcommand and CiCommand instance, but no sub commands, in one
' Hashtable keyed by value plus protocol. getCommand reads that table and returns an "unknown"
' placeholder for values it does not hold.
Imports ObdeRa.common

Namespace devicecom

#Region "DeviceCommand"

''' <summary>
''' All four fields are set only in the protected constructor and exposed read-only, so an instance
''' never changes after construction. Equals and GetHashCode use only value and protocol; name and
''' type play no part in identity.
''' </summary>
Public Class DeviceCommand

''' <summary>
''' Name of command
''' </summary>
Private m_name As String

''' <summary>
''' Value to identify the command withing the protocoll
''' </summary>
Private m_cmdValue As Object

''' <summary>
''' Type of cmdValue. Used to build the transmission
''' buffer
''' </summary>
Private m_cmdType As Type

''' <summary>
''' Communication protocoll for which the command is valid.
''' </summary>
Private m_protocoll As DeviceProtocoll


''' <summary>
''' Placeholder for a value with no registered command, as built by getCommand: the name is
''' "unknown" and the type is Byte, whatever cmdValue actually holds.
''' </summary>
Public Sub New(ByVal cmdValue As Object, ByVal protocoll As DeviceProtocoll)
Me.New("unknown",cmdValue,GetType(Byte),protocoll)
End Sub


''' <summary>
''' Subclasses pass their own protocol here; the fields keep the arguments as given, with no check
''' for Nothing.
''' </summary>
Protected Sub New(ByVal name As String, _
                  ByVal cmdValue As Object, _
                  ByVal cmdType As Type, _
                  ByVal protocoll As DeviceProtocoll)
m_name = name
m_cmdValue = cmdValue
m_cmdType = cmdType
m_protocoll = protocoll
End Sub


Public ReadOnly Property Name() As String
Get
Return m_name
End Get
End Property

Public ReadOnly Property CmdValue() As Object
Get
Return m_cmdValue
End Get
End Property

Public ReadOnly Property CmdType() As Type
Get
Return m_cmdType
End Get
End Property

Public ReadOnly Property CmdComment() As String
Get
    ' Gives localized progress text for a few read, identity and delete commands, and an empty
    ' string for every other command. Each text comes from ResourceTools with a language setting
    ' from PRFrmMain, a text index and a default English text; the identity commands use BootLng
    ' index 15, and the others use IniLng.
    Dim comment As String = ""
    ' This first chain applies only to RCI commands, so a command of another protocol with the
    ' same value gets no text from it.
    If m_protocoll = DeviceProtocoll.RCI Then
    ' These are late-bound comparisons on Object values, so they compare numbers: a command
    ' holding &H20 matches THERAPY_READ.
    If ( m_cmdValue = RCIcommand.PARAMETER_READ_CPAP.CmdValue) Then
        comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng,2, "Reading Parameters")
    Else
        If ( m_cmdValue = RCIcommand.PATIENT_READ.CmdValue) Then
            comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng,33, "Reading Patient Data")
        Else
            If ( m_cmdValue = RCIcommand.THERAPY_READ.CmdValue) Then
                comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 17, "Reading Device Memory")
            Else
                If m_cmdValue = RCIcommand.DEVICE_IDENTITY.CmdValue Then
                    comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng,15,"Reading device identity ......")
                Else
                    If m_cmdValue = RCIcommand.THERAPY_DELETE.CmdValue Then
                        comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 24, "Please don't switch off the device!")
                    End If
                End If
            End If
        End If
    End If
    End If

    ' This chain has no protocol test and runs after the RCI chain. Any command whose value equals
    ' one of these four CI values gets the CI text, replacing an RCI text; for example, value 116
    ' matches MEMORY_READ_ALL under either protocol.
    If ( m_cmdValue = CiCommand.PARAMETER_READ_ALL.CmdValue) Then
        comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng,2, "Reading Parameters")
    Else
        If ( m_cmdValue = CiCommand.MEMORY_READ_ALL.CmdValue) Then
            comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 17, "Reading Device Memory")
        Else
            If m_cmdValue = CiCommand.DEVICE_IDENTITY.CmdValue Then
                comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng,15,"Reading device identity ......")
            Else
                If m_cmdValue = CiCommand.DEVICE_KIND_IDENTITY.CmdValue Then
                    comment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng,15,"Reading device identity ......")
                End If
            End If
        End If
    End If


    Return comment
End Get
End Property

Public ReadOnly Property Protocoll() As DeviceProtocoll
Get
Return m_protocoll
End Get
End Property

Public Overrides Function GetHashCode() As Integer
	' Late-bound sum of the value and the protocol's number: THERAPY_READ, value &H20 with
	' protocol number p, hashes to 32 + p. Commands that are equal by Equals share value and
	' protocol, so they always get the same hash.
	Return CmdValue + Convert.ToInt16(Protocoll)
End Function


Public Overrides Function Equals(ByVal obj As Object) As Boolean
' TypeOf accepts every subclass, so an RCIcommand and an RCISubCommand with the same value compare
' equal. Equals on boxed values also compares their runtime type: a value stored as Integer 5 does
' not equal one stored as Byte 5.
If TypeOf obj Is DeviceCommand Then
	Dim cmd As DeviceCommand = CType(obj, DeviceCommand)
	Return CmdValue.Equals(cmd.CmdValue) And Protocoll.Equals(cmd.Protocoll)
End If
Return False
End Function


Public Overrides Function ToString() As String
' Example: THERAPY_READ prints "command: therapyRead, Value: 20, Type: System.Byte, Protocoll:
' RCI".
Dim result As System.Text.StringBuilder = New System.Text.StringBuilder()
result.Append("command: ")
result.Append(Name)
result.Append(", Value: ")
' x2 gives lowercase hex of at least two digits, so 13 prints "0d" and &H101 prints "101".
' Convert.ToInt32 requires a numeric value.
result.Append(Convert.ToInt32(CmdValue).ToString("x2"))
result.Append(", Type: ")
result.Append(CmdType)
result.Append(", Protocoll: ")
result.Append(Protocoll.ToString())
Return result.ToString()
End Function
End Class

#End Region



#Region "RCIcommand"

''' <summary>
''' Known RCI commands as shared instances, all Byte typed and bound to RCI by the constructor.
''' Because the constructor is protected, new instances come only from these fields or from
''' subclasses.
''' </summary>
Public Class RCIcommand
    Inherits DeviceCommand


''' <summary>
''' Written in decimal: 80 is &amp;H50, alongside the hex literals below. Each value here also forms
''' a key in DeviceCommands, so it must not repeat another RCI value.
''' </summary>
Public Shared DEVICE_IDENTITY As RCIcommand = New RCIcommand("deviceIdentity",80,GetType(Byte))

Public Shared PARAMETER_READ_CPAP As RCIcommand = New RCIcommand("parameterReadCpap",&H0,GetType(Byte))
Public Shared PARAMETER_READ_AIB As RCIcommand = New RCIcommand("parameterReadAib",&H4,GetType(Byte))
Public Shared PARAMETER_READ_PDB As RCIcommand = New RCIcommand("parameterReadPdb",&H8,GetType(Byte))
Public Shared PARAMETER_READ_REMOTE As RCIcommand = New RCIcommand("parameterReadRemote",&HC,GetType(Byte))
Public Shared PARAMETER_WRITE_CPAP As RCIcommand = New RCIcommand("parameterWriteCpap",&H10,GetType(Byte))
Public Shared PARAMETER_WRITE_AIB As RCIcommand = New RCIcommand("parameterWriteAib",&H14,GetType(Byte))
Public Shared PARAMETER_WRITE_PDB As RCIcommand = New RCIcommand("parameterWritePdb",&H18,GetType(Byte))
Public Shared PARAMETER_WRITE_REMOTE As RCIcommand = New RCIcommand("parameterWriteRemote",&H1C,GetType(Byte))

Public Shared THERAPY_READ As RCIcommand = New RCIcommand("therapyRead",&H20,GetType(Byte))
Public Shared THERAPY_DELETE As RCIcommand = New RCIcommand("therapyDelete",&H30,GetType(Byte))
Public Shared REALTIME_READ As RCIcommand = New RCIcommand("realTimeRead",&H40,GetType(Byte))
Public Shared DEBUG_READ As RCIcommand = New RCIcommand("debugRead",&H60,GetType(Byte))

Public Shared PATIENT_READ As RCIcommand = New RCIcommand("patientRead",&H70,GetType(Byte))
Public Shared PATIENT_WRITE As RCIcommand = New RCIcommand("patientWrite",&H80,GetType(Byte))

Public Shared AIB_IDENTIFY As RCIcommand = New RCIcommand("aibIdentify",&H54,GetType(Byte))
Public Shared AIB_READ As RCIcommand = New RCIcommand("aibRead",&H90,GetType(Byte))

Public Shared PDB_IDENTIFY As RCIcommand = New RCIcommand("pdbIdentify",&H58,GetType(Byte))

Public Shared REMOTE_IDENTIFY As RCIcommand = New RCIcommand("remoteIdentify",&H5C,GetType(Byte))

Public Shared UPDATER_START_CPAP As RCIcommand = New RCIcommand("updaterStartCpap",&HA0,GetType(Byte))
Public Shared UPDATER_START_AIB As RCIcommand = New RCIcommand("updaterStartAib",&HA4,GetType(Byte))
Public Shared UPDATER_START_PDB As RCIcommand = New RCIcommand("updaterStartPdb",&HA8,GetType(Byte))
Public Shared UPDATER_START_REMOTE As RCIcommand = New RCIcommand("updaterStartRemote",&HAC,GetType(Byte))

Public Shared EEPROM_READ As RCIcommand = New RCIcommand("eepromRead",&HE0,GetType(Byte))
Public Shared EEPROM_WRITE As RCIcommand = New RCIcommand("eepromWrite",&HEC,GetType(Byte))

Public Shared FLASH_DELETE As RCIcommand = New RCIcommand("flashDelete",&HE4,GetType(Byte))
Public Shared FLASH_WRITE As RCIcommand = New RCIcommand("flashWrite",&HF4,GetType(Byte))
Public Shared FLASH_READ As RCIcommand = New RCIcommand("flashRead",&HF0,GetType(Byte))

Public Shared PROCESSOR_IDENTIFY As RCIcommand = New RCIcommand("processorIdentify",&HF8,GetType(Byte))
Public Shared PROCESSOR_RESTART_IN_APPLICATION As RCIcommand = New RCIcommand("processorRestartInApplication", &HFC, GetType(Byte))

Public Shared DEVICELIST_TYPE_READ As RCIcommand = New RCIcommand("deviceListOrTypeRead",&HB0, GetType(Byte))
Public Shared DEVICETYPE_WRITE As RCIcommand = New RCIcommand("deviceTypeWrite",&HC0, GetType(Byte))

Public Shared ACCEPT_SUBCOMMANDS As RCIcommand = New RCIcommand("acceptSupcommands",&HD0, GetType(Byte))


Protected Sub New(ByVal name As String, _
                  ByVal cmdValue As Object, _
                  ByVal cmdType As Type)
    ' Fixes the protocol to RCI for every instance.
    MyBase.New(name, cmdValue, cmdType, DeviceProtocoll.RCI)
End Sub

End Class
#End Region


#Region "RCISubSommmand"

''' <summary>
''' Sub command values overlap with RCIcommand values under the same protocol, and no sub command is
''' registered in DeviceCommands, so getCommand never returns one. By Equals, DEVICETYPE_READ
''' (&amp;H0) equals RCIcommand.PARAMETER_READ_CPAP.
''' </summary>
Public Class RCISubCommand
Inherits DeviceCommand

''' <summary>
''' No command, e.g. for request data after pdb firmware update
''' </summary>
Public Shared EMPTY_COMMAND As RCISubCommand
Public Shared DEVICETYPE_READ As RCISubCommand = New RCISubCommand("DeviceTypeRead", &H0,GetType(Byte), 1)
Public Shared DEVICELIST_READ As RCISubCommand = New RCISubCommand("DeviceListRead", &H1,GetType(Byte), 1)
''' <summary>
''' The Int16 entries have size 2 because values such as &amp;H101 (257) and &amp;H300 (768) do not
''' fit in one byte. The Byte entries have size 1.
''' </summary>
Public Shared CALIBRATION_START_MOTORVOLTAGE As RCISubCommand = New RCISubCommand("StartCalibrationMotorVoltage", &H101,GetType(Int16), 2)
Public Shared CALIBRATION_READ_MOTORVOLTAGE As RCISubCommand = New RCISubCommand("ReadCalibrationMotorVoltage", &H100,GetType(Int16), 2)
Public Shared CALIBRATION_OK As RCISubCommand = New RCISubCommand("DoneCalibrationMotorVoltage", &H200, GetType(Int16), 2)
Public Shared CALIBRATION_failed As RCISubCommand = New RCISubCommand("FailedCalibrationMotorVoltage", &H300, GetType(Int16), 2)
Public Shared RCI_PROTOCOLVERSION_READ As RCISubCommand = New RCISubCommand("RCIprotocolVersionRead", &H2,GetType(Byte), 1)
Public Shared OVERPRESSURE_CALIBRATION_START As RCISubCommand = New RCISubCommand("StartOverpressureCalibration", &H3,GetType(Byte), 1)
Public Shared OVERPRESSURE_CALIBRATION_READ As RCISubCommand = New RCISubCommand("ReadOverpressureCalibration", &H4,GetType(Byte), 1)
Public Shared BARO_TEST_READ As RCISubCommand = New RCISubCommand("ReadBaroTestValues", &H5,GetType(Byte), 1)
Public Shared MIC_TEST_START As RCISubCommand = New RCISubCommand("StartMicTestState", &H6,GetType(Byte), 1)
Public Shared MIC_TEST_READ As RCISubCommand = New RCISubCommand("ReadMicTestState", &H7,GetType(Byte), 1)

''' <summary>
''' Size in bytes of the sub command. 
''' It is only used for the commands which have multiple
''' size. If the subommand has always the same size the value is unset
''' (not recommended for pdb commands.
''' </summary>
Private m_cmdSize As Integer


''' <summary>
''' Returns the size given to the constructor: 1 for each Byte entry and 2 for each Int16 entry
''' here.
''' </summary>
Public ReadOnly Property CmdSize() As Integer
Get
Return m_cmdSize
End Get
End Property


Protected Sub New(ByVal name As String, _
                  ByVal cmdValue As Object, _
                  ByVal cmdType As Type, _
                  ByVal cmdSize As Integer)
MyBase.New(name, cmdValue, cmdType, DeviceProtocoll.RCI)
m_cmdSize = cmdSize
End Sub

End Class
#End Region


#Region "CI commands"


''' <summary>
''' Known CI commands, mixing decimal and hex values: &amp;H41 is 65 and &amp;H61 is 97. Decimal 80
''' and 112 equal the RCI values of DEVICE_IDENTITY and PATIENT_READ (&amp;H70), so only the
''' protocol tells these pairs apart.
''' </summary>
Public Class CiCommand
Inherits DeviceCommand


Public Shared TURBINE_ON_OFF As CiCommand = New CiCommand("turbineOnOff",33,GetType(Byte))

Public Shared DEVICE_IDENTITY As CiCommand = New CiCommand("deviceIdentity",63,GetType(Byte))
Public Shared DEVICE_KIND_IDENTITY As CiCommand = New CiCommand("deviceKindIdentity",13,GetType(Byte))

Public Shared PARAMETER_WRITE_ALL As CiCommand = New CiCommand("writeAllParameter",&H41, GetType(Byte))
Public Shared PARAMETER_WRITE_PRESSURE As CiCommand = New CiCommand("writePressureParameter",80, GetType(Byte))
Public Shared PARAMETER_READ_ALL As CiCommand = New CiCommand("readAllParameter",&H61, GetType(Byte))
Public Shared PARAMETER_READ_PRESSURE As CiCommand = New CiCommand("readPressureParameter",112, GetType(Byte))
Public Shared MEMORY_READ_ALL As CiCommand = New CiCommand("readAllMemory",116, GetType(Byte))

Protected Sub New(ByVal name As String, _
                  ByVal cmdValue As Object, _
                  ByVal cmdType As Type)
    ' Fixes the protocol to CI for every instance.
    MyBase.New(name, cmdValue, cmdType, DeviceProtocoll.CI)
End Sub
End Class

#End Region


#Region "DeviceCommands"

Public Class DeviceCommands
    ''' <summary>
    ''' Keyed by the numeric sum of a command's value and its protocol. It is filled once in the
    ''' shared constructor and afterwards only read by getCommand.
    ''' </summary>
    Private Shared m_commands As New Hashtable()

    ''' <summary>
    ''' Runs once before DeviceCommands is first used, so the table is complete before any
    ''' getCommand call.
    ''' </summary>
    Shared Sub New()
        initParameter()
    End Sub

#Region "register device commands"

    Private Shared Sub initParameter()

        ' The key is a late-bound sum of the value and the protocol's number. Hashtable.Add throws
        ' on a duplicate key, and inside a shared constructor that surfaces as a
        ' TypeInitializationException that leaves DeviceCommands unusable. A new command's value
        ' plus protocol must therefore differ from every existing key, across both protocols.
        m_commands.Add(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceProtocoll.RCI, RCIcommand.DEVICE_IDENTITY)

        m_commands.Add(RCIcommand.PARAMETER_READ_CPAP.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_READ_CPAP)
        m_commands.Add(RCIcommand.PARAMETER_READ_AIB.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_READ_AIB)
        m_commands.Add(RCIcommand.PARAMETER_READ_PDB.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_READ_PDB)
        m_commands.Add(RCIcommand.PARAMETER_READ_REMOTE.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_READ_REMOTE)
        m_commands.Add(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_WRITE_CPAP)
        m_commands.Add(RCIcommand.PARAMETER_WRITE_AIB.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_WRITE_AIB)
        m_commands.Add(RCIcommand.PARAMETER_WRITE_PDB.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_WRITE_PDB)
        m_commands.Add(RCIcommand.PARAMETER_WRITE_REMOTE.CmdValue + DeviceProtocoll.RCI, RCIcommand.PARAMETER_WRITE_REMOTE)

        m_commands.Add(RCIcommand.THERAPY_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.THERAPY_READ)
        m_commands.Add(RCIcommand.THERAPY_DELETE.CmdValue + DeviceProtocoll.RCI, RCIcommand.THERAPY_DELETE)
        m_commands.Add(RCIcommand.REALTIME_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.REALTIME_READ)
        m_commands.Add(RCIcommand.DEBUG_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.DEBUG_READ)
        m_commands.Add(RCIcommand.PATIENT_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.PATIENT_READ)
        m_commands.Add(RCIcommand.PATIENT_WRITE.CmdValue + DeviceProtocoll.RCI, RCIcommand.PATIENT_WRITE)
        m_commands.Add(RCIcommand.AIB_IDENTIFY.CmdValue + DeviceProtocoll.RCI, RCIcommand.AIB_IDENTIFY)
        m_commands.Add(RCIcommand.AIB_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.AIB_READ)

        m_commands.Add(RCIcommand.PDB_IDENTIFY.CmdValue + DeviceProtocoll.RCI, RCIcommand.PDB_IDENTIFY)

        m_commands.Add(RCIcommand.REMOTE_IDENTIFY.CmdValue + DeviceProtocoll.RCI, RCIcommand.REMOTE_IDENTIFY)

        m_commands.Add(RCIcommand.UPDATER_START_CPAP.CmdValue + DeviceProtocoll.RCI, RCIcommand.UPDATER_START_CPAP)
        m_commands.Add(RCIcommand.UPDATER_START_AIB.CmdValue + DeviceProtocoll.RCI, RCIcommand.UPDATER_START_AIB)
        m_commands.Add(RCIcommand.UPDATER_START_PDB.CmdValue + DeviceProtocoll.RCI, RCIcommand.UPDATER_START_PDB)
        m_commands.Add(RCIcommand.UPDATER_START_REMOTE.CmdValue + DeviceProtocoll.RCI, RCIcommand.UPDATER_START_REMOTE)

        m_commands.Add(RCIcommand.EEPROM_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.EEPROM_READ)
        m_commands.Add(RCIcommand.EEPROM_WRITE.CmdValue + DeviceProtocoll.RCI, RCIcommand.EEPROM_WRITE)

        m_commands.Add(RCIcommand.FLASH_DELETE.CmdValue + DeviceProtocoll.RCI, RCIcommand.FLASH_DELETE)
        m_commands.Add(RCIcommand.FLASH_WRITE.CmdValue + DeviceProtocoll.RCI, RCIcommand.FLASH_WRITE)
        m_commands.Add(RCIcommand.FLASH_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.FLASH_READ)

        m_commands.Add(RCIcommand.PROCESSOR_IDENTIFY.CmdValue + DeviceProtocoll.RCI, RCIcommand.PROCESSOR_IDENTIFY)
        m_commands.Add(RCIcommand.PROCESSOR_RESTART_IN_APPLICATION.CmdValue + DeviceProtocoll.RCI, RCIcommand.PROCESSOR_RESTART_IN_APPLICATION)

        m_commands.Add(RCIcommand.DEVICELIST_TYPE_READ.CmdValue + DeviceProtocoll.RCI, RCIcommand.DEVICELIST_TYPE_READ)
        m_commands.Add(RCIcommand.DEVICETYPE_WRITE.CmdValue + DeviceProtocoll.RCI, RCIcommand.DEVICETYPE_WRITE)

        m_commands.Add(RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue + DeviceProtocoll.RCI, RCIcommand.ACCEPT_SUBCOMMANDS)

        ' CI commands are keyed with the CI protocol, so their sums differ from RCI keys with the
        ' same value only by the difference between the two protocol numbers.
        m_commands.Add(CiCommand.TURBINE_ON_OFF.CmdValue + DeviceProtocoll.CI, CiCommand.TURBINE_ON_OFF)
        m_commands.Add(CiCommand.DEVICE_IDENTITY.CmdValue + DeviceProtocoll.CI, CiCommand.DEVICE_IDENTITY)
        m_commands.Add(CiCommand.DEVICE_KIND_IDENTITY.CmdValue + DeviceProtocoll.CI, CiCommand.DEVICE_KIND_IDENTITY)
        m_commands.Add(CiCommand.PARAMETER_WRITE_ALL.CmdValue + DeviceProtocoll.CI, CiCommand.PARAMETER_WRITE_ALL)
        m_commands.Add(CiCommand.PARAMETER_WRITE_PRESSURE.CmdValue + DeviceProtocoll.CI, CiCommand.PARAMETER_WRITE_PRESSURE)
        m_commands.Add(CiCommand.PARAMETER_READ_ALL.CmdValue + DeviceProtocoll.CI, CiCommand.PARAMETER_READ_ALL)
        m_commands.Add(CiCommand.PARAMETER_READ_PRESSURE.CmdValue + DeviceProtocoll.CI, CiCommand.PARAMETER_READ_PRESSURE)
        m_commands.Add(CiCommand.MEMORY_READ_ALL.CmdValue + DeviceProtocoll.CI, CiCommand.MEMORY_READ_ALL)
    End Sub

#End Region


    ''' <summary>
    ''' Returns Nothing for a Nothing value, the registered instance for a known value and protocol,
    ''' and otherwise a new "unknown" command.
    ''' </summary>
    Public Shared Function getCommand(ByVal cmdValue As Object, ByVal protocoll As DeviceProtocoll) As DeviceCommand
        If Not (cmdValue Is Nothing) Then
            Dim cmd As Object
            ' Builds the key the same way as initParameter. Hashtable compares boxed keys with
            ' Equals, so the lookup matches only when the sum has the same number and numeric type
            ' as a registered key.
            cmd = DeviceCommands.m_commands(cmdValue + protocoll)
            If Not (cmd Is Nothing) Then
                Return CType(cmd, DeviceCommand)
            Else
                ' A new object is made on each call and is not cached. Two calls for the same
                ' unknown value return distinct objects that still compare equal.
                Return New DeviceCommand(cmdValue, protocoll)
            End If
        Else
            ' A Nothing value cannot form a key, so the caller receives Nothing rather than a
            ' placeholder.
            Return Nothing
        End If
    End Function

End Class
#End Region

End Namespace
