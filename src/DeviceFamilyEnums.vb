Option Strict Off
Option Explicit On

' Enums that single device families use unqualified. Where the code compares them with
' Deklarationen.ServiceMode, a device byte or an array index, the numbers are those of the
' numeric twin code in the sibling families (noted at each enum).

Partial Public Class BiLevel

    ''' <summary>
    ''' Patient table index of the older patient record (saveParaChanges, index - 256).
    ''' </summary>
    Public Enum StandParaNames
        PatIDUpper = 0
        PatIDMiddle = 1
        PatIDLower = 2
        PatDateD = 3
        PatDateM = 4
        PatDateY = 5
        Department = 6
        PatIdent = 7
        PatName = 8
        PatNumber = 9
        FirstDiagnos = 10
        Technics = 11
        PatientType = 12
        PatientSex = 13
        SecondDiagnos = 14
        Physician = 15
    End Enum

    ''' <summary>
    ''' Value of PatientPara(PatientNames.Sex): FrmPatient writes 1 for male and 2 for female.
    ''' </summary>
    Public Enum Sex
        Male = 1
        Female = 2
    End Enum

    ''' <summary>
    ''' Compared with Deklarationen.UnitWeight / UnitHeight (0 metric, 1 imperial).
    ''' </summary>
    Public Enum Unit
        none = 0
        imp = 1
    End Enum

    ''' <summary>
    ''' Kind of parameter block given to WriteDeviceParameters: 0 for a block read from the device.
    ''' </summary>
    Public Enum ParaBlock
        read = 0
    End Enum

End Class

Partial Public Class MonoLevel

    Public Enum CommandTypes
        READ_DEVICEPARAMETER = &H61
    End Enum

End Class

Partial Public Class FlexTREND1700

    ''' <summary>
    ''' Patient table index, joined with Deklarationen.PatientNames.
    ''' </summary>
    Public Enum Parameter_Neu
        PatientId = Deklarationen.PatientNames.ID
        LastName = Deklarationen.PatientNames.LastName
        FirstName = Deklarationen.PatientNames.FirstName
        Street = Deklarationen.PatientNames.Street
        City = Deklarationen.PatientNames.City
        ZipCode = Deklarationen.PatientNames.Zip
        Gender = Deklarationen.PatientNames.Sex
        Birthday = Deklarationen.PatientNames.Birthday
        Weight = Deklarationen.PatientNames.Weight
        Height = Deklarationen.PatientNames.Height
        BpMax = Deklarationen.PatientNames.BPsys
        BpMin = Deklarationen.PatientNames.BPdias
        Phone = Deklarationen.PatientNames.Phone
        Insurance = Deklarationen.PatientNames.Insurance
        GP = Deklarationen.PatientNames.Physician
        Comment = Deklarationen.PatientNames.Comment
    End Enum

    ''' <summary>
    ''' Result of PortCommunication.WriteData: 0 is success.
    ''' </summary>
    Public Enum ComResult
        Ok = 0
    End Enum

End Class

Partial Public Class PointCPAP

    ''' <summary>
    ''' Patient table index, joined with Deklarationen.PatientNames.
    ''' </summary>
    Public Enum PatNames
        PatID = Deklarationen.PatientNames.ID
        LName = Deklarationen.PatientNames.LastName
        FName = Deklarationen.PatientNames.FirstName
        Street = Deklarationen.PatientNames.Street
        City = Deklarationen.PatientNames.City
        ZipCode = Deklarationen.PatientNames.Zip
        Sex = Deklarationen.PatientNames.Sex
        DOB = Deklarationen.PatientNames.Birthday
        Weight = Deklarationen.PatientNames.Weight
        Height = Deklarationen.PatientNames.Height
        PMax = Deklarationen.PatientNames.BPsys
        PMin = Deklarationen.PatientNames.BPdias
        Phone = Deklarationen.PatientNames.Phone
        Insurance = Deklarationen.PatientNames.Insurance
        PCP = Deklarationen.PatientNames.Physician
        Note = Deklarationen.PatientNames.Comment
    End Enum

    ''' <summary>
    ''' Compared with Deklarationen.UnitWeight / UnitHeight (0 metric, 1 imperial).
    ''' </summary>
    Public Enum Units
        METRIC = 0
        IMPERIAL = 1
    End Enum

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode (0, 1, 2 as in Viva2.TimesCountersView).
    ''' </summary>
    Public Enum Mode
        Intro = 0
        Extern = 1
        Internal = 2
    End Enum

End Class

Partial Public Class PointS20

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode (point, service, install).
    ''' </summary>
    Public Enum eops20ServiceMode
        ModePoint = 0
        ModeService = 1
        ModeInstall = 2
    End Enum

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode (twin: PointCPAP.TimesCountersViewValues with 0, 1, 2).
    ''' </summary>
    Public Enum Configurations
        EndUserOptions = 0
        Manufacturer = 1
        Repaircenter = 2
    End Enum

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode (twin: PointCPAP.TimesCountersViewValues, filter age
    ''' editable in mode 2).
    ''' </summary>
    Public Enum ServiceLevels
        Expert = 2
    End Enum

End Class

Partial Public Class PRISMA2

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode.
    ''' </summary>
    Public Enum eSERVICEMODE
        SM_SAFETY = 0
        SM_SERVICE = 1
        SM_DEVELOPER = 2
    End Enum

End Class

Partial Public Class TRENDevent

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode (twin: AutoTREND1700 writes the
    ''' counters from ServiceMode 1 on).
    ''' </summary>
    Public Enum UserType
        DEV = 1
    End Enum

End Class

Partial Public Class VetT2

    ''' <summary>
    ''' Service levels of this family, compared with Deklarationen.ServiceMode (twin: AutoTREND1700,
    ''' counters from mode 1 on, display settings in mode 2 only).
    ''' </summary>
    Public Enum ServiceModes
        Configuration = 1
        Service = 2
    End Enum

    ''' <summary>
    ''' Service levels for reading the parameter block (the same levels as ServiceModes above).
    ''' </summary>
    Public Enum enService
        ServiceDriver = 1
        Service = 2
    End Enum

    ''' <summary>
    ''' Service levels of the times and counters view (twin: VetT2.WriteValuesOfViewTimesCounters, filter age editable in mode 2,
    ''' and in mode 1 for the listed models).
    ''' </summary>
    Public Enum e_ServiceMode
        AGu = 1
        CPDu = 2
    End Enum

    ''' <summary>
    ''' Index into PRFrmMain.PatLng of the patient view captions.
    ''' </summary>
    Public Enum EditPatient
        rBtnMale = 16
        rBtnFemale = 17
    End Enum

End Class

Namespace devicedef

    ''' <summary>
    ''' Service level, compared with Deklarationen.ServiceMode (0 user, 1 service, 2 internal).
    ''' </summary>
    Public Enum ServiceModeCode
        USER = 0
        SERVICE = 1
        INTERNAL = 2
    End Enum

End Namespace
