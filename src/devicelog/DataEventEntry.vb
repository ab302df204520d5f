Option Strict On

Namespace devicelog
''' <summary>
''' Measurement record whose 16-bit value sits at startIndex + 3, so arr must reach startIndex + 4
''' or BitConverter throws.
''' </summary>
Public Class DataEventEntry
    Inherits BaseEventEntry

    ''' <summary>
    ''' Decodes one data event from a byte record: the base constructor reads the shared fields
    ''' (EventIndex, Time) from the same array and offset, and this class then reads a 16-bit value
    ''' three bytes past the start. Whether that value is read as signed or unsigned depends on the
    ''' kind. The kind and value are fixed at construction and only exposed read-only. ToString
    ''' joins a kind label, the base index and time, and the value into one log line.
    ''' </summary>
    Private m_value As Long
    Private m_kind As DataKind

    ''' <summary>
    ''' MyBase.New gets the same arr and startIndex, so EventIndex and Time describe the same record
    ''' that the value is read from.
    ''' </summary>
    Sub New(ByVal kind As DataKind, ByVal arr() As Byte, ByVal startIndex As Integer)
        MyBase.New(arr, startIndex)

        ' Only breath flow is signed. In the machine byte order BitConverter uses, bytes FF FF
        ' give -1 here and 65535 for every other kind.
        If kind = DataKind.EZM_BREATH_FLOW_CURRENT Then
            ' On a little-endian machine, bytes 00 80 give 0x8000, which is -32768 here; CLng
            ' widens it without changing the number.
            m_value = CLng(BitConverter.ToInt16(arr, startIndex + 3))
        Else
            ' The same bytes 00 80 give 32768 here; the UShort widens to Long implicitly, which
            ' Option Strict allows.
            m_value = BitConverter.ToUInt16(arr, startIndex + 3)
        End If
        ' Kind is stored only after the read succeeds, so if BitConverter throws, no entry is
        ' created.
        m_kind = kind
    End Sub

    ''' <summary>
    ''' A Long holds both the signed range -32768..32767 and the unsigned range 0..65535.
    ''' </summary>
    Public ReadOnly Property Value() As Long
        Get
            Return m_value
        End Get
    End Property

    Public ReadOnly Property Kind() As DataKind
        Get
            Return m_kind
        End Get
    End Property

    ''' <summary>
    ''' Builds a line such as "&gt;&gt; mode, index: i, time: t, value: v", where i and t are the
    ''' base members' own ToString text.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Kinds without a branch get no prefix, so their text is just ", value: n".
        Dim sb As New Text.StringBuilder


        ' The chain tests Kind in order and the first match wins; a new DataKind value falls
        ' through to the unlabeled form unless a branch is added.
        If Kind = DataKind.MASK_PRESSURE Then
            sb.AppendFormat(">> pressure, index: {0}, time: {1}", EventIndex.ToString,
                  Time.ToString)
        ElseIf Kind = DataKind.MIDDLE_SYSTEM_FLOW Then
            sb.AppendFormat(">> system flow, index: {0}, time: {1}", EventIndex.ToString,
                     Time.ToString)
        ElseIf Kind = DataKind.MODE Then
            sb.AppendFormat(">> mode, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_MODE Then
            sb.AppendFormat(">> EZM mode, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_BREATH_FLOW_CURRENT Then
            sb.AppendFormat(">> EZM breath flow, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_MASK_PRESSURE_ACTUAL Then
            sb.AppendFormat(">> EZM mask pressure, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_RELATIVE_BREATH_VOLUME Then
            sb.AppendFormat(">> EZM relative breath volume, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_RESISTANCE_SHORT Then
            sb.AppendFormat(">> EZM short resistance, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_RESISTANCE_LONG Then
            sb.AppendFormat(">> EZM long resistance, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_SNORE_LEVEL_CURRENT Then
            sb.AppendFormat(">> EZM current snore level, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_SNORE_LEVEL Then
            sb.AppendFormat(">> EZM snore level, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.OXYGEN_VALUE_QUALITY Then
            sb.AppendFormat(">> oxygen value, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.OXYGEN_PULS Then
            sb.AppendFormat(">> oxygen puls, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.OXYGEN_DEVICE_STATE Then
            sb.AppendFormat(">> oxygen device state, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_FREQUENCY Then
            sb.AppendFormat(">> EZM frequency, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        ElseIf Kind = DataKind.EZM_TIDAL_VOLUME Then
            sb.AppendFormat(">> EZM tidal volume, index: {0}, time: {1}", EventIndex.ToString,
                Time.ToString)
        End If

        ' The value is always appended, labeled or not; a negative breath flow prints with its
        ' minus sign.
        sb.AppendFormat(", value: {0}", Value.ToString)
        Return sb.ToString
    End Function

End Class

End Namespace
