' Returns a trimmed entry from a string array, or an empty string when the array is Nothing or the
' index is out of range. The three-argument overload builds on this and substitutes a caller
' default.
Namespace common
Public Class ResourceTools
    Public Shared Function getResourceString(ByVal resourceArr As String(), ByVal index As Integer) As String
        Dim rtnVal As String
        Try
            If resourceArr IsNot Nothing Then
                rtnVal = resourceArr(index).Trim
            Else
                rtnVal = String.Empty
            End If
        Catch exIOOR As IndexOutOfRangeException
            rtnVal = String.Empty
        End Try
        Return rtnVal
    End Function
    Public Shared Function getResourceString(ByVal resourceArr As String(), ByVal index As Integer, ByVal defaultValue As String) As String
        Dim rtnVal As String = getResourceString(resourceArr, index)
        ' An entry that is only whitespace trims to empty, so it also falls back to the default.
        If rtnVal.Length = 0 Then
            Return defaultValue
        Else
            Return rtnVal
        End If
    End Function
End Class
End Namespace
