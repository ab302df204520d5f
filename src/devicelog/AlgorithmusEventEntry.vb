' Decodes one algorithm event record from the device log into a state bit field and exposes each
' bit as a flag. The base constructor takes the time offset and record position, and this class
' then reads the state word. The owning TherapyHeader later sets Time, which ToString prints.
' isDelayedSavedStart and isDelayedEnd combine the saving-delayed bit with the apnoea and
' hypopnoea bits.
Option Strict On

Imports de.quateno.Util
Imports ObdeRa.devicedef

Namespace devicelog
Public Class AlgorithmusEventEntry
    Inherits BaseEventEntry

    ''' <summary>
    ''' Raw flag word. Each Is... property tests one bit of it, and nothing changes it after
    ''' construction.
    ''' </summary>
    Private m_state As Integer

    Sub New(ByVal arr() As Byte, ByVal startIndex As Integer)
        MyBase.New(arr, startIndex)

        ' The state word is read at offset 3 of the record, after the field the base class reads
        ' at offset 1, so startIndex + 3 onward must lie inside arr.
        m_state = ByteTools.decodeByte(arr, startIndex + 3, 2, True)
    End Sub

    Public ReadOnly Property State() As Integer
        Get
            Return m_state
        End Get
    End Property

    ''' <summary>
    ''' This is bit value 1. The other flags use 2, 4, 8, 16, 32, 64, 128, 512, 1024, 2048, 4096,
    ''' 8192, 16384 and 32768, so a state of 6 reports both hypopnoea and apnoea on.
    ''' </summary>
    Public ReadOnly Property IsFirstNormValueTaken() As Boolean
        Get
            Return ((m_state And 1) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsHypopnoeOn() As Boolean
        Get
            Return ((m_state And 2) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsApnoeOn() As Boolean
        Get
            Return ((m_state And 4) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsSavingDelayed() As Boolean
        Get
            Return ((m_state And 8) <> 0)
        End Get
    End Property

    ''' <summary>
    ''' True when the apnoea bit (4) or the hypopnoea bit (2) is set, whether or not the
    ''' saving-delayed bit is set.
    ''' </summary>
    Public ReadOnly Property IsOnoOfDelayedEventOn() As Boolean
        Get
            Return IsApnoeOn Or IsHypopnoeOn
        End Get
    End Property

    Public ReadOnly Property IsBreathResistance() As Boolean
        Get
            Return ((m_state And 16) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsPrevention() As Boolean
        Get
            Return ((m_state And 1024) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsFlattening() As Boolean
        Get
            Return ((m_state And 2048) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsCommonArtefact() As Boolean
       Get
            Return ((m_state And 512) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsLeckageIncreased() As Boolean
        Get
            Return ((m_state And 32) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsSnoreIncreased() As Boolean
        Get
            Return ((m_state And 64) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsNormValuesChanged() As Boolean
        Get
            Return ((m_state And 128) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsBasePressureOn() As Boolean
        Get
            Return ((m_state And 4096) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsPressureIncrementEnd() As Boolean
        Get
            Return ((m_state And 8192) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsHyperventilationOn() As Boolean
        Get
            Return ((m_state And 16384) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsMouthExpirationOn() As Boolean
        Get
            Return ((m_state And 32768) <> 0)
        End Get
    End Property


    ''' <summary>
    ''' VB evaluates And before Or, so this reads (delayed And apnoea) Or (delayed And hypopnoea). A
    ''' state of 12 (8 + 4) returns True, while 8 alone does not.
    ''' </summary>
    Public Function isDelayedSavedStart() As Boolean
        If IsSavingDelayed And IsApnoeOn Or
           IsSavingDelayed And IsHypopnoeOn Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This needs the saving-delayed bit with neither apnoea nor hypopnoea set, so 8 returns True
    ''' and 12 returns False. For any state, at most one of this and isDelayedSavedStart is True.
    ''' </summary>
    Public Function isDelayedEnd() As Boolean
        If IsSavingDelayed And Not IsApnoeOn And Not IsHypopnoeOn Then Return True
        Return False
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        ' Time keeps the default Date until TherapyHeader.AddEvent sets it, so an entry printed
        ' before being added shows that default.
        sb.AppendFormat(">> algorithmus, index: {0}, time: {1}", EventIndex.ToString, Time.ToString)

        ' Only set flags are appended, in a fixed order that is not strictly by bit value, so a
        ' state of 0 gives just the index and time.
        If IsFirstNormValueTaken Then
            sb.Append(", first norm value taken")
        End If
        If IsHypopnoeOn Then
            sb.Append(", hypopnoe on")
        End If
        If IsApnoeOn Then
            sb.Append(", apnoe on")
        End If
        If IsSavingDelayed Then
            sb.Append(", saving delayed")
        End If
        If IsBreathResistance Then
            sb.Append(", breath resistance")
        End If
        If IsPrevention Then
            sb.Append(", prevention algorithmus")
        End If
        If IsFlattening Then
            sb.Append(", flattening")
        End If
        If IsCommonArtefact Then
            sb.Append(", common artefact")
        End If
        If IsLeckageIncreased Then
            sb.Append(", leckage increased")
        End If
        If IsSnoreIncreased Then
            sb.Append(", snore increased")
        End If
        If IsNormValuesChanged Then
            sb.Append(", norm value changed")
        End If
        If IsBasePressureOn Then
            sb.Append(", base pressure on")
        End If
        If IsPressureIncrementEnd Then
            sb.Append(", pressure increment end")
        End If
        If IsHyperventilationOn Then
            sb.Append(", hyperventilation on")
        End If
        If IsMouthExpirationOn Then
            sb.Append(", mouth expiration on")
        End If

        Return sb.ToString
    End Function

End Class

End Namespace
