Namespace common
''' <summary>
''' Small helpers used all over the program.
''' </summary>
Public Class CommonTools

    ''' <summary>
    ''' The name of the program, as shown in message box titles and used for its folder in the
    ''' user's documents (Deklarationen.ProgName).
    ''' </summary>
    Public Shared Function getApplicationName() As String
        Return Deklarationen.ProgName
    End Function

    ''' <summary>
    ''' A key that no other call returns, e.g. to tell objects apart.
    ''' </summary>
    Public Shared Function getUniqueKey() As String
        Return System.Guid.NewGuid().ToString()
    End Function

End Class
End Namespace
