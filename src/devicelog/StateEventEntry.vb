' Decodes a device state event record into a state bit field and exposes each operating mode as a
' flag. As with the algorithm entries, the base class supplies the time offset and index, and
' TherapyHeader later sets Time. isTherapyStart and isTherapyEnd group the mode bits into start
' and end signals.
Option Strict On

Imports de.quateno.Util
Imports ObdeRa.devicedef

Namespace devicelog
Public Class StateEventEntry
    Inherits BaseEventEntry

    Private m_state As Integer

    Sub New(ByVal arr() As Byte, ByVal startIndex As Integer)
        MyBase.New(arr, startIndex)

        ' Same layout as the algorithm record: the state word is read at offset 3, after the field
        ' the base class reads at offset 1.
        m_state = ByteTools.decodeByte(arr, startIndex + 3, 2, True)
    End Sub

    Public ReadOnly Property State() As Integer
        Get
            Return m_state
        End Get
    End Property

    Public ReadOnly Property IsInitializing() As Boolean
        Get
            Return ((m_state And 1) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsStandby() As Boolean
        Get
            Return (m_state And 2) <> 0
        End Get
    End Property

    Public ReadOnly Property IsMaskTest() As Boolean
        Get
            Return (m_state And 4) <> 0
        End Get
    End Property

    Public ReadOnly Property IsSoftStart() As Boolean
        Get
            Return (m_state And 8) <> 0
        End Get
    End Property

    Public ReadOnly Property IsTherapy() As Boolean
        Get
            Return (m_state And 16) <> 0
        End Get
    End Property

    Public ReadOnly Property IsChecking() As Boolean
        Get
            Return (m_state And 32) <> 0
        End Get
    End Property

    ''' <summary>
    ''' Bit 64 is read against global state at call time. When DeviceModel's current device is the
    ''' AUTOTREND with SoftwareVersion at or below 1.305, the bit is inverted and a cleared bit
    ''' means alignment. With no current device or any other device, a set bit means alignment. The
    ''' same entry can therefore answer differently after the current device changes.
    ''' </summary>
    Public ReadOnly Property IsAlignment() As Boolean
        Get
            With DeviceModel.getInstance
                If .CurrentDevice IsNot Nothing Then
                    If .CurrentDevice.ID = AcceptedDevices.AUTOTREND.ID _
                            And .CurrentDevice.SoftwareVersion <= Convert.ToSingle(1.305) Then
                        Return ((m_state And 64) = 0)
                    End If
                End If
            End With
            Return ((m_state And 64) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsParameterChange() As Boolean
        Get
            Return ((m_state And 128) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsAlignmentAfterArtefact() As Boolean
        Get
            Return ((m_state And 32768) <> 0)
        End Get
    End Property

    Public ReadOnly Property IsWritingAccessActive() As Boolean
        Get
            Return ((m_state And 16384) <> 0)
        End Get
    End Property

    Public Function isTherapyStart() As Boolean
        ' True if mask test (4), soft start (8), therapy (16) or checking (32) is set, that is,
        ' when State And 60 is nonzero.
        If IsMaskTest Or IsSoftStart Or IsTherapy Or IsChecking Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function isTherapyEnd() As Boolean
        ' Only the standby bit (2) is tested. The bits are independent, so a state of 18 (2 + 16)
        ' makes both isTherapyStart and isTherapyEnd True.
        If IsStandby Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        sb.AppendFormat(">> state, index: {0}, time: {1}", EventIndex.ToString, Time.ToString)

        If IsInitializing Then
            sb.Append(", initializing")
        End If
        If IsStandby Then
            sb.Append(", standby")
        End If
        If IsMaskTest Then
            sb.Append(", masktest")
        End If
        If IsSoftStart Then
            sb.Append(", softstart")
        End If
        If IsTherapy Then
            sb.Append(", therapy")
        End If
        If IsChecking Then
            sb.Append(", check")
        End If
        If IsAlignment Then
            sb.Append(", alignment")
        End If
        If IsParameterChange Then
            sb.Append(", parameter change")
        End If
        If IsAlignmentAfterArtefact Then
            sb.Append(", alignment after artefact")
        End If

        Return sb.ToString
    End Function

End Class

End Namespace
