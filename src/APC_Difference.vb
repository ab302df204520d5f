''' <summary>
''' Texts of the process view of the parameter change log (APC).
''' </summary>
Public Class APC_Difference

    ''' <summary>
    ''' States of a device start entry (APC_Entry_ID.DeviceStart); its value is compared with
    ''' these members.
    ''' </summary>
    Public Enum ProcessViewStrings
        ReadMachineSetupFinalizedOK
    End Enum

End Class
