' Maps integer mode codes to a fixed set of shared mode instances, each holding a code and a
' display label. Some shared fields are extra names that point to the same instances. getMode
' turns a code back into an instance. For code 0, it asks the DeviceModel singleton for the
' current device. getParameterEntryList flattens modes into value/label entries for lists.
Imports ObdeRa.devicelog

Namespace devicedef
''' <summary>
''' Holds any value together with its display text. Both are set once in the constructor and are
''' read-only afterwards.
''' </summary>
Public Class Value_NameEntry


    Public Sub New(ByVal val As Object, ByVal displayValue As String)
        m_value = val
        m_displayValue = displayValue
    End Sub

    Private m_displayValue As String
    Public ReadOnly Property DisplayValue() As String
        Get
            Return m_displayValue
        End Get
    End Property

    Private m_value As Object
    Public ReadOnly Property Value() As Object
        Get
            Return m_value
        End Get
    End Property

End Class

''' <summary>
''' The constructor is private, so new modes can only be made inside this class. MONOLEVEL and CPAP
''' both carry code 0 but are separate objects. They differ by reference and label, not by Value.
''' </summary>
Public NotInheritable Class DeviceMode

    Public Shared NODEFINED As New DeviceMode(-1, "NoDefined")

    Public Shared MONOLEVEL As New DeviceMode(0, "MonoLevel")

    'try to unify device mode for Monolevel and CPAP that is the same stuff
    Public Shared CPAP As New DeviceMode(0, "CPAP")

    Public Shared APAP As New DeviceMode(1, "APAP")

    Public Shared FPAP As New DeviceMode(2, "FLEX")

    Public Shared BIPAPS As New DeviceMode(3, "Bilevel S")

    Public Shared BIPAPST As New DeviceMode(4, "Bilevel ST")

    Public Shared BIPAPT As New DeviceMode(5, "Bilevel T")

    Public Shared BIPAPPCV As New DeviceMode(6, "PCV")

    ' Other names of the modes above (the same instances), as the views name them.
    Public Shared Flex As DeviceMode = FPAP

    Public Shared BiLevel_S As DeviceMode = BIPAPS

    Public Shared BiLevel_ST As DeviceMode = BIPAPST

    Public Shared BiLevel_T As DeviceMode = BIPAPT

    Public Shared PCV As DeviceMode = BIPAPPCV

    'private constructor for internal use
    Private Sub New(ByVal value As Integer, ByVal label As String)
        m_value = value
        m_label = label
    End Sub

    Private m_value As Integer
    Public ReadOnly Property Value() As Integer
        Get
            Return m_value
        End Get
    End Property


    Private m_label As String
    '''<summary>
    ''' returns the DisplayValue
    '''</summary>
    Public ReadOnly Property DisplayValue() As String
        Get
            Return m_label
        End Get
    End Property

#Region "Class helper"

    ''' <summary>
    ''' Returns a new ArrayList with one entry per array element, in array order. The Integer code
    ''' is boxed as the entry's value. For example, {APAP, FPAP} gives (1,"APAP") and (2,"FLEX"). A
    ''' Nothing array gives an empty list.
    ''' </summary>
    Public Shared Function getParameterEntryList(ByVal modiList As DeviceMode()) As IList
        Dim paraList As IList = New ArrayList

        If modiList IsNot Nothing Then

            For i As Integer = 0 To modiList.GetLength(0) - 1
                paraList.Add(New Value_NameEntry(modiList(i).Value, modiList(i).DisplayValue))
            Next

        End If

        Return paraList
    End Function

    ''' <summary>
    ''' Codes 1 to 6 map directly to their instances, so 3 gives BIPAPS. Any other code, such as 7
    ''' or -1, gives NODEFINED.
    ''' </summary>
    Public Shared Function getMode(ByVal modeValue As Integer) As DeviceMode
        Select Case (modeValue)
            Case 0
                Return getCorrectMonolevelMode()
            Case 1
                Return DeviceMode.APAP
            Case 2
                Return DeviceMode.FPAP
            Case 3
                Return DeviceMode.BIPAPS
            Case 4
                Return DeviceMode.BIPAPST
            Case 5
                Return DeviceMode.BIPAPT
            Case 6
                Return DeviceMode.BIPAPPCV
            Case Else
                Return DeviceMode.NODEFINED
        End Select
    End Function

    'For basic devicetypeidentification moved to deviceModel class
    Private Shared Function getCorrectMonolevelMode() As DeviceMode
        ' The result depends on which device is current at the moment of the call. So the same
        ' code 0 can resolve to different instances over time.
        Dim model As DeviceModel = DeviceModel.getInstance

        If model.CurrentDevice IsNot Nothing Then
            ' If any of the four IDs matches, the result is MONOLEVEL. Every other known device
            ' gets CPAP.
            If model.CurrentDevice.ID.Equals(AcceptedDevices.CALYPSO.ID) Or _
                model.CurrentDevice.ID.Equals(AcceptedDevices.MONOLEVEL.ID) Or _
                model.CurrentDevice.ID.Equals(AcceptedDevices.TRENDLIFE.ID) Or _
                model.CurrentDevice.ID.Equals(AcceptedDevices.VIVA.ID) Then
                Return DeviceMode.MONOLEVEL
            Else
                Return DeviceMode.CPAP
            End If
        Else
            ' With no current device, getMode(0) returns NODEFINED, whose Value is -1 rather than
            ' 0.
            Return DeviceMode.NODEFINED
        End If
    End Function

#End Region

End Class


End Namespace
