' Plain record describing one communication device: id, serial, description, connection type and
' index, all set in the constructor and writable afterwards. Only the serial takes part in
' equality, hashing and the string form, so entries differing in any other field still count as
' the same device.
Namespace devicecom
Public Class CommDeviceInfo
    Implements CommDevice

    Private m_id As Integer
    Private m_serial As String
    Private m_description As String
    Private m_type As CommFactory.CommType
    Private m_index As Integer

    Public Sub New(ByVal id As Integer, ByVal serial As String, ByVal description As String, ByVal [type] As CommFactory.CommType, ByVal aIndex As Integer)
        m_id = id
        m_serial = serial
        m_description = description
        m_type = [type]
        m_index = aIndex
    End Sub

    Public Property Description() As String Implements CommDevice.Description
        Get
            Return m_description
        End Get
        Set(ByVal value As String)
            m_description = value
        End Set
    End Property

    Public Property ID() As Integer Implements CommDevice.ID
        Get
            Return m_id
        End Get
        Set(ByVal value As Integer)
            m_id = value
        End Set
    End Property

    Public Property Serial() As String Implements CommDevice.Serial
        Get
            Return m_serial
        End Get
        Set(ByVal value As String)
            m_serial = value
        End Set
    End Property

    Public Property [Type]() As CommFactory.CommType Implements CommDevice.Type
        Get
            Return m_type
        End Get
        Set(ByVal value As CommFactory.CommType)
            m_type = value
        End Set
    End Property

    Public Property Index() As Integer Implements CommDevice.Index
        Get
            Return m_index
        End Get
        Set(ByVal value As Integer)
            m_index = value
        End Set
    End Property

    Public Overrides Function GetHashCode() As Integer
        ' Same basis as Equals, so instances with equal serials hash alike, as hash-based
        ' collections need.
        Return Serial.GetHashCode()
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim result As Boolean = False
        Dim other As Object
        If TypeOf obj Is CommDevice Then
            ' other is typed Object, so other.Serial below is resolved late-bound at run time.
            other = CType(obj, CommDevice)
            ' With a Nothing serial the result stays False, even against this same instance.
            If Serial IsNot Nothing Then
                ' String.Equals is ordinal, so case matters: serial ABC does not equal abc.
                result = Serial.Equals(other.Serial)
            End If
        End If
        Return result
    End Function

    Public Overrides Function ToString() As String
        ' Returns the serial itself, which is Nothing when none was given.
        Return Serial
    End Function

End Class
End Namespace
