' Keeps one shared catalogue of the breath devices the program accepts. Each device is a
' BreathDevice built once from an identifier string, a display name, a Boolean flag and a
' DeviceGroup, and each is held in a public shared field. The shared constructor creates a
' Hashtable and fills it through initAcceptedDevices, keyed by those identifiers. Callers can read
' a device from its field, walk the table through Devices, or turn an identifier into a device
' with getAcceptedDevice, which upper-cases its input before the lookup. The CLR runs the shared
' constructor once, on first use of the class, so the table is complete before any of these reads.
Option Strict Off
Option Explicit On

Namespace devicedef

    ''' <summary>
    ''' NotInheritable and holding only Shared members, so it is used without an instance; all its
    ''' state lives in the shared device fields and in m_devices.
    ''' </summary>
    Public NotInheritable Class AcceptedDevices

        ''' <summary>
        ''' Maps an upper-case identifier to its BreathDevice. It is created and filled once by the
        ''' shared constructor and handed out as-is by Devices, so any change a caller makes to it
        ''' is also seen by getAcceptedDevice. A Hashtable with the default comparer matches string
        ''' keys case-sensitively, which is why lookups upper-case their input.
        ''' </summary>
        Private Shared m_devices As Hashtable

        ''' <summary>
        ''' Every identifier that gets registered in the table is written in capitals, so it can
        ''' match a key produced by ToUpperInvariant. Because these are Shared field initializers,
        ''' VB runs them in textual order before the body of Shared Sub New, so none of them is
        ''' Nothing when initAcceptedDevices reads them.
        ''' </summary>
        Public Shared AUTOTREND As BreathDevice = New BreathDevice("AUTOTREND", "AutoTREND", False, DeviceGroup.CPAP)
        Public Shared FLEXTREND As BreathDevice = New BreathDevice("FLEXTREND", "TREND 210", False, DeviceGroup.CPAP)
        Public Shared TREND_EVENT As BreathDevice = New BreathDevice("TRENDEVENT", "TRENDevent", False, DeviceGroup.CPAP)
        Public Shared POINT As BreathDevice = New BreathDevice("POINT", "point", False, DeviceGroup.CPAP)
        Public Shared POINTS20 As BreathDevice = New BreathDevice("POINTS20", "point BILEVEL", False, DeviceGroup.CPAP)
        Public Shared POINT2AUTOCPAP As BreathDevice = New BreathDevice("POINT2AUTOCPAP", "point 2 AutoCPAP", False, DeviceGroup.CPAP)
        ''' <summary>
        ''' The identifier given here is "POINT2", not the field name POINT2CPAP; the field name
        ''' plays no part in lookups.
        ''' </summary>
        Public Shared POINT2CPAP As BreathDevice = New BreathDevice("POINT2", "point 2 CPAP", False, DeviceGroup.CPAP)
        Public Shared POINT2ST20 As BreathDevice = New BreathDevice("POINT2ST20", "point 2 BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared POINT2S20 As BreathDevice = New BreathDevice("POINT2S20", "point 2 BILEVEL", False, DeviceGroup.CPAP)
        Public Shared POINT2ST25 As BreathDevice = New BreathDevice("POINT2ST25", "point 2 BILEVEL ST25", False, DeviceGroup.CPAP)
        Public Shared ATMOVITALST20 As BreathDevice = New BreathDevice("ATMOVITALST20", "AtmoVital BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared ATMOVITALST25 As BreathDevice = New BreathDevice("ATMOVITALST25", "AtmoVital BILEVEL ST25", False, DeviceGroup.CPAP)
        Public Shared ATMOVITALS20 As BreathDevice = New BreathDevice("ATMOVITALS20", "AtmoVital BILEVEL S20", False, DeviceGroup.CPAP)
        Public Shared CARAAUTOCPAP As BreathDevice = New BreathDevice("CARAAUTOCPAP", "CARA AutoCPAP", False, DeviceGroup.CPAP)
        Public Shared CARACPAP As BreathDevice = New BreathDevice("CARA", "CARA CPAP", False, DeviceGroup.CPAP)
        Public Shared ATMOVITALAUTOCPAP As BreathDevice = New BreathDevice("ATMOVITALAUTOCPAP", "AtmoVital AutoCPAP", False, DeviceGroup.CPAP)
        Public Shared ATMOVITALCPAP As BreathDevice = New BreathDevice("ATMOVITALCPAP", "AtmoVital CPAP", False, DeviceGroup.CPAP)
        Public Shared PRUEFENPOINT2 As BreathDevice = New BreathDevice("PRUEFENPOINT2", "PRUEFEN POINT2", False, DeviceGroup.CPAP)
        ''' <summary>
        ''' VIVA2, PRISMA2 and MELODY2 share their display names with VIVA, PRISMA and MELODY
        ''' further down. They differ only in identifier and in the third argument, so the display
        ''' name alone does not tell these devices apart.
        ''' </summary>
        Public Shared VIVA2 As BreathDevice = New BreathDevice("VIVA2", "VIVA", False, DeviceGroup.CPAP)
        Public Shared PRISMA2 As BreathDevice = New BreathDevice("PRISMA2", "PRISMA", False, DeviceGroup.CPAP)
        Public Shared MELODY2 As BreathDevice = New BreathDevice("MELODY2", "MELODY", False, DeviceGroup.CPAP)
        ''' <summary>
        ''' The VECTORETI identifiers differ from the VECTORET ones below only by the extra I, and
        ''' their display names differ only in the case of "et" versus "ET".
        ''' </summary>
        Public Shared VECTORETIFLEX As BreathDevice = New BreathDevice("VECTORETIFLEX", "VECTOR et CPAP", False, DeviceGroup.CPAP)
        Public Shared VECTORETIAUTO As BreathDevice = New BreathDevice("VECTORETIAUTO", "VECTOR et AUTO CPAP", False, DeviceGroup.CPAP)
        Public Shared VECTORETIS20 As BreathDevice = New BreathDevice("VECTORETIS20", "VECTOR et BILEVEL", False, DeviceGroup.CPAP)
        Public Shared VECTORETIST20 As BreathDevice = New BreathDevice("VECTORETIST20", "VECTOR et BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared VECTORETIST30 As BreathDevice = New BreathDevice("VECTORETIST30", "VECTOR et BILEVEL ST30", False, DeviceGroup.CPAP)
        Public Shared VECTORETFLEX As BreathDevice = New BreathDevice("VECTORETFLEX", "VECTOR ET CPAP", False, DeviceGroup.CPAP)
        Public Shared VECTORETAUTO As BreathDevice = New BreathDevice("VECTORETAUTO", "VECTOR ET AUTO CPAP", False, DeviceGroup.CPAP)
        Public Shared VECTORETS20 As BreathDevice = New BreathDevice("VECTORETS20", "VECTOR ET BILEVEL", False, DeviceGroup.CPAP)
        Public Shared VECTORETST20 As BreathDevice = New BreathDevice("VECTORETST20", "VECTOR ET BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared VECTORETST30 As BreathDevice = New BreathDevice("VECTORETST30", "VECTOR ET BILEVEL ST30", False, DeviceGroup.CPAP)
        Public Shared CARATETIFLEX As BreathDevice = New BreathDevice("CARATETIFLEX", "CARAT et CPAP", False, DeviceGroup.CPAP)
        Public Shared CARATETIAUTO As BreathDevice = New BreathDevice("CARATETIAUTO", "CARAT et AUTO CPAP", False, DeviceGroup.CPAP)
        Public Shared CARATETIS20 As BreathDevice = New BreathDevice("CARATETIS20", "CARAT et BILEVEL", False, DeviceGroup.CPAP)
        Public Shared CARATETIST20 As BreathDevice = New BreathDevice("CARATETIST20", "CARAT et BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared CARATETIST30 As BreathDevice = New BreathDevice("CARATETIST30", "CARAT et BILEVEL ST30", False, DeviceGroup.CPAP)
        Public Shared TREND2FLEX As BreathDevice = New BreathDevice("TREND2FLEX", "TREND II CPAP", False, DeviceGroup.CPAP)
        Public Shared TREND2AUTO As BreathDevice = New BreathDevice("TREND2AUTO", "TREND II AUTO", False, DeviceGroup.CPAP)
        Public Shared TREND2S20 As BreathDevice = New BreathDevice("TREND2S20", "TREND II BILEVEL", False, DeviceGroup.CPAP)
        Public Shared TREND2ST20 As BreathDevice = New BreathDevice("TREND2ST20", "TREND II BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared TREND2ST30 As BreathDevice = New BreathDevice("TREND2ST30", "TREND II BILEVEL ST30", False, DeviceGroup.CPAP)
        Public Shared ATMOIVORYFLEX As BreathDevice = New BreathDevice("ATMOIVORYFLEX", "AtmoIvory CPAP", False, DeviceGroup.CPAP)
        Public Shared ATMOIVORYAUTO As BreathDevice = New BreathDevice("ATMOIVORYAUTO", "AtmoIvory AutoCPAP", False, DeviceGroup.CPAP)
        Public Shared ATMOIVORYS20 As BreathDevice = New BreathDevice("ATMOIVORYS20", "AtmoIvory BILEVEL", False, DeviceGroup.CPAP)
        Public Shared ATMOIVORYST20 As BreathDevice = New BreathDevice("ATMOIVORYST20", "AtmoIvory BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared ATMOIVORYST30 As BreathDevice = New BreathDevice("ATMOIVORYST30", "AtmoIvory BILEVEL ST30", False, DeviceGroup.CPAP)
        Public Shared VIVA4FLEX As BreathDevice = New BreathDevice("VIVA4FLEX", "VIVA II CPAP", False, DeviceGroup.CPAP)
        Public Shared VIVA4AUTO As BreathDevice = New BreathDevice("VIVA4AUTO", "VIVA II AUTO", False, DeviceGroup.CPAP)
        Public Shared PRISMA4S20 As BreathDevice = New BreathDevice("PRISMA4S20", "PRISMA II BILEVEL S", False, DeviceGroup.CPAP)
        Public Shared MELODY4ST20 As BreathDevice = New BreathDevice("MELODY4ST20", "MELODY II BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared MELODY4ST30 As BreathDevice = New BreathDevice("MELODY4ST30", "MELODY II BILEVEL ST30", False, DeviceGroup.CPAP)
        Public Shared ICARATETIAUTO As BreathDevice = New BreathDevice("ICARATETIAUTO", "i CARAT et AUTO", False, DeviceGroup.CPAP)
        Public Shared ICARATETIS20 As BreathDevice = New BreathDevice("ICARATETIS20", "i CARAT et BILEVEL", False, DeviceGroup.CPAP)
        Public Shared ICARATETIST20 As BreathDevice = New BreathDevice("ICARATETIST20", "i CARAT et BILEVEL ST20", False, DeviceGroup.CPAP)
        Public Shared ICARATETIST30 As BreathDevice = New BreathDevice("ICARATETIST30", "i CARAT et BILEVEL ST30", False, DeviceGroup.CPAP)
        ''' <summary>
        ''' From here through BILEVEL the third argument is True; every other device in the class
        ''' passes False.
        ''' </summary>
        Public Shared VIVA As BreathDevice = New BreathDevice("VIVA", "VIVA", True, DeviceGroup.CPAP)
        Public Shared PRISMA As BreathDevice = New BreathDevice("PRISMA", "PRISMA", True, DeviceGroup.CPAP)
        Public Shared MELODY As BreathDevice = New BreathDevice("MELODY", "MELODY", True, DeviceGroup.CPAP)
        Public Shared MONOLEVEL As BreathDevice = New BreathDevice("MONOLEVEL", "MONOLEVEL", True, DeviceGroup.CPAP)
        Public Shared CALYPSO As BreathDevice = New BreathDevice("CALYPSO", "CALYPSO", True, DeviceGroup.CPAP)
        Public Shared TRENDLIFE As BreathDevice = New BreathDevice("TRENDLIFE", "TRENDlife", True, DeviceGroup.CPAP)
        Public Shared BILEVELST33 As BreathDevice = New BreathDevice("BILEVELST33", "BILEVEL ST33", True, DeviceGroup.CPAP)
        Public Shared BILEVELST25 As BreathDevice = New BreathDevice("BILEVELST25", "BILEVEL ST25", True, DeviceGroup.CPAP)
        Public Shared BILEVELST20 As BreathDevice = New BreathDevice("BILEVELST20", "BILEVEL ST20", True, DeviceGroup.CPAP)
        Public Shared BILEVEL As BreathDevice = New BreathDevice("BILEVEL", "BILEVEL", True, DeviceGroup.CPAP)
        ''' <summary>
        ''' The devices from here on use DeviceGroup values other than CPAP: AIB for the two
        ''' TRENDinterface entries, then PDB, SD_Device and REMOTE.
        ''' </summary>
        Public Shared TRENDINTERFACE As BreathDevice = New BreathDevice("TRENDINTERFACE", "TRENDinterface", False, DeviceGroup.AIB)
        ''' <summary>
        ''' This identifier contains a space, and the lookup keeps it. For example, "TRENDinterface
        ''' alpha" upper-cases to "TRENDINTERFACE ALPHA" and finds this device, while
        ''' "TRENDINTERFACE_ALPHA" finds nothing.
        ''' </summary>
        Public Shared TRENDINTERFACE_ALPHA As BreathDevice = New BreathDevice("TRENDINTERFACE ALPHA", "TRENDinterface alpha", False, DeviceGroup.AIB)
        ''' <summary>
        ''' Field PDB is registered under its identifier "DATABOX", so lookups must use that string
        ''' rather than the field name.
        ''' </summary>
        Public Shared PDB As BreathDevice = New BreathDevice("DATABOX", "DATAbox", False, DeviceGroup.PDB)
        ''' <summary>
        ''' initAcceptedDevices adds no entry for this field, so it is reachable only here and not
        ''' through Devices or getAcceptedDevice.
        ''' </summary>
        Public Shared SD_Device As BreathDevice = New BreathDevice("SD_Device", "SD_Device", False, DeviceGroup.SD_Device)

        ''' <summary>
        ''' The four REMOTE-group devices are the last ones registered in initAcceptedDevices.
        ''' </summary>
        Public Shared TRENDREMOTE As BreathDevice = New BreathDevice("TRENDREMOTE", "TRENDremote", False, DeviceGroup.REMOTE)
        Public Shared SERVICEREMOTE As BreathDevice = New BreathDevice("SERVICEREMOTE", "SERVICEremote", False, DeviceGroup.REMOTE)
        Public Shared VECTORREMOTE As BreathDevice = New BreathDevice("VECTORREMOTE", "VECTORremote", False, DeviceGroup.REMOTE)
        Public Shared HULREMOTE As BreathDevice = New BreathDevice("HULREMOTE", "HULremote", False, DeviceGroup.REMOTE)



        ''' <summary>
        ''' Runs once, before the first access to any shared member of the class.
        ''' </summary>
        Shared Sub New()

            ' The table must exist before initAcceptedDevices runs, since that method only adds to
            ' it.
            m_devices = New Hashtable

            ' If any Add throws, for example on a repeated key, the exception leaves the shared
            ' constructor. The class then fails to initialise, and every later use of
            ' AcceptedDevices throws a TypeInitializationException.
            initAcceptedDevices()


        End Sub

        ''' <summary>
        ''' Registers every device field except SD_Device. Hashtable.Add throws on a key that is
        ''' already present, so each key in this list must be unique. The order of the calls has no
        ''' effect on lookups.
        ''' </summary>
        Private Shared Sub initAcceptedDevices()

            ' Where a key is written as a literal, it is the same string as the first constructor
            ' argument of that device, for example "TRENDEVENT" for TREND_EVENT. The remaining
            ' entries take their key from the device's ID property instead.
            m_devices.Add("AUTOTREND", AUTOTREND)
            m_devices.Add("FLEXTREND", FLEXTREND)
            m_devices.Add("TRENDEVENT", TREND_EVENT)
            m_devices.Add("POINT", POINT)
            m_devices.Add("POINTS20", POINTS20)
            m_devices.Add(POINT2AUTOCPAP.ID, POINT2AUTOCPAP)
            m_devices.Add(POINT2CPAP.ID, POINT2CPAP)
            m_devices.Add(POINT2ST20.ID, POINT2ST20)
            m_devices.Add(POINT2ST25.ID, POINT2ST25)
            m_devices.Add(POINT2S20.ID, POINT2S20)
            m_devices.Add(ATMOVITALST20.ID, ATMOVITALST20)
            m_devices.Add(ATMOVITALST25.ID, ATMOVITALST25)
            m_devices.Add(ATMOVITALS20.ID, ATMOVITALS20)
            m_devices.Add(CARAAUTOCPAP.ID, CARAAUTOCPAP)
            m_devices.Add(CARACPAP.ID, CARACPAP)
            m_devices.Add(ATMOVITALAUTOCPAP.ID, ATMOVITALAUTOCPAP)
            m_devices.Add(ATMOVITALCPAP.ID, ATMOVITALCPAP)
            m_devices.Add(PRUEFENPOINT2.ID, PRUEFENPOINT2)
            m_devices.Add("VIVA2", VIVA2)
            m_devices.Add("PRISMA2", PRISMA2)
            m_devices.Add("MELODY2", MELODY2)
            m_devices.Add("VECTORETIFLEX", VECTORETIFLEX)
            m_devices.Add("VECTORETIAUTO", VECTORETIAUTO)
            m_devices.Add("VECTORETIS20", VECTORETIS20)
            m_devices.Add("VECTORETIST20", VECTORETIST20)
            m_devices.Add("VECTORETIST30", VECTORETIST30)
            m_devices.Add("VECTORETAUTO", VECTORETAUTO)
            m_devices.Add("VECTORETFLEX", VECTORETFLEX)
            m_devices.Add("VECTORETS20", VECTORETS20)
            m_devices.Add("VECTORETST20", VECTORETST20)
            m_devices.Add("VECTORETST30", VECTORETST30)
            m_devices.Add("CARATETIFLEX", CARATETIFLEX)
            m_devices.Add("CARATETIAUTO", CARATETIAUTO)
            m_devices.Add("CARATETIS20", CARATETIS20)
            m_devices.Add("CARATETIST20", CARATETIST20)
            m_devices.Add("CARATETIST30", CARATETIST30)
            m_devices.Add("TREND2FLEX", TREND2FLEX)
            m_devices.Add("TREND2AUTO", TREND2AUTO)
            m_devices.Add("TREND2S20", TREND2S20)
            m_devices.Add("TREND2ST20", TREND2ST20)
            m_devices.Add("TREND2ST30", TREND2ST30)
            m_devices.Add("VIVA4FLEX", VIVA4FLEX)
            m_devices.Add("VIVA4AUTO", VIVA4AUTO)
            m_devices.Add("PRISMA4S20", PRISMA4S20)
            m_devices.Add("MELODY4ST20", MELODY4ST20)
            m_devices.Add("MELODY4ST30", MELODY4ST30)
            m_devices.Add("ICARATETIAUTO", ICARATETIAUTO)
            m_devices.Add("ICARATETIS20", ICARATETIS20)
            m_devices.Add("ICARATETIST20", ICARATETIST20)
            m_devices.Add("ICARATETIST30", ICARATETIST30)
            m_devices.Add(ATMOIVORYAUTO.ID, ATMOIVORYAUTO)
            m_devices.Add(ATMOIVORYFLEX.ID, ATMOIVORYFLEX)
            m_devices.Add(ATMOIVORYS20.ID, ATMOIVORYS20)
            m_devices.Add(ATMOIVORYST20.ID, ATMOIVORYST20)
            m_devices.Add(ATMOIVORYST30.ID, ATMOIVORYST30)
            ' These ten entries are exactly the devices built with True as their third argument.
            ' They are added in a different order from their declarations, which a hash lookup
            ' ignores.
            m_devices.Add("MELODY", MELODY)
            m_devices.Add("MONOLEVEL", MONOLEVEL)
            m_devices.Add("BILEVEL", BILEVEL)
            m_devices.Add("CALYPSO", CALYPSO)
            m_devices.Add("PRISMA", PRISMA)
            m_devices.Add("VIVA", VIVA)
            m_devices.Add("BILEVELST20", BILEVELST20)
            m_devices.Add("BILEVELST25", BILEVELST25)
            m_devices.Add("BILEVELST33", BILEVELST33)
            m_devices.Add("TRENDLIFE", TRENDLIFE)

            ' The non-CPAP groups come next: DATAbox and the two TRENDinterface devices, then the
            ' remotes.
            m_devices.Add("DATABOX", PDB)
            m_devices.Add("TRENDINTERFACE", TRENDINTERFACE)
            m_devices.Add("TRENDINTERFACE ALPHA", TRENDINTERFACE_ALPHA)

            m_devices.Add("TRENDREMOTE", TRENDREMOTE)
            m_devices.Add("SERVICEREMOTE", SERVICEREMOTE)
            m_devices.Add("VECTORREMOTE", VECTORREMOTE)
            m_devices.Add("HULREMOTE", HULREMOTE)

        End Sub

        ''' <summary>
        ''' Returns the live table itself, not a copy. Its values are typed Object and need a cast
        ''' to BreathDevice. Enumeration follows the Hashtable's internal layout, not the order of
        ''' registration.
        ''' </summary>
        Public Shared ReadOnly Property Devices() As Hashtable
            Get
                Return m_devices
            End Get
        End Property

        ''' <summary>
        ''' Turns an identifier from any caller into its registered device. For example, "points20"
        ''' becomes "POINTS20" and returns POINTS20. The input is not trimmed, so " POINT" with a
        ''' leading space finds nothing. Callers get Nothing both for a Nothing argument and for an
        ''' unknown identifier, and must check for it before use.
        ''' </summary>
        Public Shared Function getAcceptedDevice(ByVal deviceId As String) As BreathDevice
            ' This guard comes first because ToUpperInvariant would throw on a Nothing reference.
            ' The Hashtable indexer would also throw on a Nothing key.
            If (deviceId Is Nothing) Then
                Return Nothing
            End If
            ' The Hashtable indexer returns Nothing for an absent key. Option Strict Off allows
            ' the implicit narrowing from Object to BreathDevice here. ToUpperInvariant() does not
            ' depend on the current culture, and the stored keys are plain ASCII capitals.
            Return m_devices(deviceId.ToUpperInvariant())
        End Function

    End Class

End Namespace
