' Wraps a trimmed serial text and reads integer fields from fixed character positions. Each field
' is -1 when the text is too short or the slice is not numeric. Equality compares the stored text,
' and cloning builds a new instance from the same text.
Namespace devicedef

Public Class SerialNumber
  Implements ICloneable

  ' format: YY Y ZZ NNNN
  ' YY :: Year ( Jahrgang 9 Jahre)
  ' Y  :: Month (alphabetisch)
  ' ZZ :: revision number (alphabetisch)
  ' NNNN :: serial number

  Private m_serialText As String

  ''' <summary>
  ''' Spaces are trimmed first, so the positions below count from the first non-space character.
  ''' </summary>
  Public Sub New(ByVal serialText As String)
    m_serialText = serialText.Trim
  End Sub

  Public ReadOnly Property Year() As Integer
    Get
      Year = -1
      If Not m_serialText Is Nothing Then
        Dim Text As String
        If m_serialText.Length > 3 Then

          ' Reads zero-based characters 1 and 2. For "A12B3456" this gives 12.
          Text = m_serialText.Substring(1, 2)
          If IsNumeric(Text) Then
            Year = CInt(Text)
          End If
        End If
      End If
    End Get
  End Property

  Public ReadOnly Property Month() As Integer
    Get
      Month = -1
      If Not m_serialText Is Nothing Then
        Dim Text As String
        If m_serialText.Length > 4 Then

          ' A letter at index 3 is not numeric and yields -1.
          Text = m_serialText.Substring(3, 1)
          If IsNumeric(Text) Then
            Month = CInt(Text)
          End If

        End If
      End If
    End Get
  End Property

  Public ReadOnly Property Number() As Integer
    Get
      Number = -1
      If Not m_serialText Is Nothing Then
        Dim Text As String
        If m_serialText.Length >= 8 Then

          ' For "A12B3456", characters 4 to 7 give 3456.
          Text = m_serialText.Substring(4, 4)
          If IsNumeric(Text) Then
            Number = CInt(Text)
          End If
        End If
      End If
    End Get
  End Property

  Public Overrides Function toString() As String
    toString = m_serialText
  End Function

  Public Overrides Function Equals(ByVal obj1 As Object) As Boolean
    If Not obj1 Is Nothing Then
      Try
        Dim Obj2 As SerialNumber
        Obj2 = CType(obj1, SerialNumber)
        ' A non-SerialNumber argument makes CType throw, which is caught and returns False.
        If Not m_serialText Is Nothing And Not Obj2.toString Is Nothing Then
          Return m_serialText.Equals(Obj2.toString)
        ElseIf Obj2 Is Nothing And obj1 Is Nothing Then
          Return True
        Else
          Return False
        End If
      Catch ex As Exception
        Return False
      End Try
    Else
      Return False
    End If
  End Function

#Region "ICloneable Members"

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return New SerialNumber(m_serialText)
  End Function

#End Region

End Class
End Namespace
