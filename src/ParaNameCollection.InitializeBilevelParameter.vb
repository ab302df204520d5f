' Fills the global Device.DevicePara table with the descriptor of every bilevel parameter. A fresh
' array sized from ParaNames.ParameterCountBilevel replaces any earlier table. Each slot,
' addressed by its ParaNames member, gets a name, data type, Min/Max range, step, conversion
' factor, default, unit, mode string and Form/Factory flags. Every entry starts unchanged, with
' Changed 0 and both Saved and Value equal to Def, so a freshly built table matches its defaults
' and all earlier edits are lost. The only outside state read is the current device's software
' version in devicelog.DeviceModel, which decides the Factory flag of Language.
#Region " Deklaration der globalen logischen Geräte (klassenübergreifend) "

Partial Public Class ParaNameCollection
    ''' <summary>
    ''' Each With block targets one slot by its enum index, so the blocks can be reordered freely,
    ''' but the allocation on the next line must run first. A slot that gets no block here keeps
    ''' whatever default contents the new array gives it.
    ''' </summary>
    Public Sub initializeBilevelParameter()
        ' VB array bounds are upper indices, so this holds ParameterCountBilevel + 1 slots, 0
        ' through ParameterCountBilevel. Every ParaNames index used below has to fall in that
        ' range, or the assignment throws IndexOutOfRangeException. Assigning a new array drops
        ' everything DevicePara held before, including edited values and Changed flags.
        Device.DevicePara = New Device.Parameter(Deklarationen.ParaNames.ParameterCountBilevel) {}
        ' The fields are written straight into the array element with no New per slot, which works
        ' only because each slot already exists as a value-type Device.Parameter. Copying an
        ' element to a local and editing that copy would leave the table unchanged.
        With Device.DevicePara(Deklarationen.ParaNames.MaskTestTime)
            .Name = "MaskTestTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 90
            ' With Min 0, Max 90 and VStep 5 the range holds 19 step-aligned values, 0, 5, … 90,
            ' and the default 0 is the lowest of them.
            .VStep = 5
            .Convert = 1
            .Def = 0
            .Unit = "s"
            .Mode = "All"
            ' Changed starts at 0 and Saved equals Value equals Def in every entry of this table,
            ' so a newly built table has no entry marked changed and no gap between Value and
            ' Saved.
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            ' Factory is True for most entries. It is False for FilterTime, StandByTime,
            ' BlowerTime, TherapyTime, StandByRealTime, BlowerRealTime, the seven date, time and
            ' weekday fields, SerialNumber, IntroText, BlowerState, IsBiLevel and TxtOffset, and
            ' for Language on software 4.7 or newer.
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState)
            .Name = "MaskAlarmState"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            ' A 0-to-1 integer that starts at 1. The only other 0/1 entries that default to 1 are
            ' LCD, MenuScroll and BlockTMode; all the rest start at 0.
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime)
            .Name = "MaskAlarmTime"
            .DataTyp = Device.DataTypes.Int
            ' Min is 5, not 0, so with VStep 5 the values run 5, 10, … 60, twelve in all; the
            ' default 10 is the second of them.
            .Min = 5
            .Max = 60
            .VStep = 5
            .Convert = 1
            .Def = 10
            .Unit = "s"
            .Mode = "All"
            .Changed = 0
            .Saved = 10
            .Value = 10
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress)
            .Name = "MaskAlarmPress"
            .DataTyp = Device.DataTypes.Int
            .Min = 10
            .Max = 50
            .VStep = 5
            ' Convert is 10 only here and in PressureInsp, PressureExsp, SlopeInsp and SlopeExsp;
            ' every other entry uses 1. Min, Max, Def, Saved and Value of these five are all whole
            ' numbers in the same scale. Here, 10 to 50 in steps of 5 gives 9 values, with 30 the
            ' fifth.
            .Convert = 10
            .Def = 30
            .Unit = "hPa"
            .Mode = "All"
            .Changed = 0
            .Saved = 30
            .Value = 30
            .Form = 0
            .Factory = True
        End With
        ' This slot is the parameter named Mode, allowing 3 to 6 and defaulting to its minimum 3.
        ' The .Mode = "All" inside it sets the descriptor's Mode attribute, a separate string
        ' field present in every entry.
        With Device.DevicePara(Deklarationen.ParaNames.Mode)
            .Name = "Mode"
            .DataTyp = Device.DataTypes.Int
            .Min = 3
            .Max = 6
            .VStep = 1
            .Convert = 1
            .Def = 3
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 3
            .Value = 3
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.Language)
            .Name = "Language"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 254
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            ' Language is the only entry whose Factory flag depends on runtime state. A current
            ' device with SoftwareVersion below 4.7 makes it True, and 4.7 or above makes it
            ' False; for example 4.6 gives True and 4.8 gives False. The check goes through the
            ' DeviceModel singleton, so its CurrentDevice has to be set when this method runs.
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion < 4.7F Then
                .Factory = True
            Else
                .Factory = False
            End If
        End With
        With Device.DevicePara(Deklarationen.ParaNames.AutoState)
            .Name = "AutoState"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.PinCode)
            .Name = "PinCode"
            ' A string entry. Min and Max keep the numbers 0 and 4, while Def, Saved and Value
            ' hold the text "0000", whose four characters match Max. Convert and VStep are still
            ' set to 1, as in the numeric entries.
            .DataTyp = Device.DataTypes.Str
            .Min = 0
            .Max = 4
            .VStep = 1
            .Convert = 1
            .Def = "0000"
            .Unit = ""
            .Mode = "All"
            .Changed = 0
            .Saved = "0000"
            .Value = "0000"
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.FilterTime)
            .Name = "FilterTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            ' 2147483646 is one below Int32.MaxValue (2147483647). The same bound is used by each
            ' of FilterTime, StandByTime, BlowerTime, TherapyTime, StandByRealTime and
            ' BlowerRealTime.
            .Max = 2147483646
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "h"
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            ' Form is 1 for every entry whose unit is "h", for the alarm clock, date, time and
            ' weekday fields, for SerialNumber and for the three Boolean menu flags at the end;
            ' all other entries use 0.
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.AlarmClockState)
            .Name = "AlarmClockState"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour)
            .Name = "AlarmClockHour"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            ' Hours run 0 to 23 and minutes 0 to 59 in single steps. The default alarm is 7 for
            ' the hour and 0 for the minute in the next entry.
            .Max = 23
            .VStep = 1
            .Convert = 1
            .Def = 7
            .Unit = "h"
            .Mode = "All"
            .Changed = 0
            .Saved = 7
            .Value = 7
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute)
            .Name = "AlarmClockMinute"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 59
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "min"
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber)
            .Name = "AlarmClockSlumber"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 30
            ' 0 to 30 in steps of 5 gives 7 values, 0, 5, … 30; the default 5 is the second of
            ' them.
            .VStep = 5
            .Convert = 1
            .Def = 5
            .Unit = "min"
            .Mode = "All"
            .Changed = 0
            .Saved = 5
            .Value = 5
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.HeatingStep)
            .Name = "HeatingStep"
            .DataTyp = Device.DataTypes.Int
            .Min = 1
            .Max = 5
            .VStep = 1
            .Convert = 1
            ' The default 5 sits at the top of the 1-to-5 range, unlike Trigger below, which uses
            ' the same range and step with default 3.
            .Def = 5
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 5
            .Value = 5
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.LCD)
            .Name = "LCD"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.BlowerState)
            .Name = "BlowerState"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            ' BlowerState is a 0/1 entry with Form 0 and Factory False, unlike BlowerCycle,
            ' BlowerTime and BlowerRealTime, which all have Form 1.
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.FilterCycle)
            .Name = "FilterCycle"
            .DataTyp = Device.DataTypes.Int
            .Min = 100
            .Max = 1000
            ' 100 to 1000 in steps of 50 gives 19 values. The default 250 is 100 + 3 × 50, so it
            ' lies on that grid.
            .VStep = 50
            .Convert = 1
            .Def = 250
            .Unit = "h"
            ' Mode takes three spellings in this table: "All" for most entries, "Extern" for
            ' FilterCycle, BlowerCycle, StandByTime, BlowerTime and TherapyTime, and "Intern" for
            ' SerialNumber, StandByCycle, StandByRealTime and BlowerRealTime. Any comparison
            ' against Mode depends on these exact strings.
            .Mode = "Extern"
            .Changed = 0
            .Saved = 250
            .Value = 250
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.BlowerCycle)
            .Name = "BlowerCycle"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            ' 65535 is the largest unsigned 16-bit value, the same bound TxtOffset uses. The
            ' default 5000, with VStep 1, lies well inside it.
            .Max = 65535
            .VStep = 1
            .Convert = 1
            .Def = 5000
            .Unit = "h"
            .Mode = "Extern"
            .Changed = 0
            .Saved = 5000
            .Value = 5000
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.StandByTime)
            .Name = "StandByTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 2147483646
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "h"
            .Mode = "Extern"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.BlowerTime)
            .Name = "BlowerTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 2147483646
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "h"
            .Mode = "Extern"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.TherapyTime)
            .Name = "TherapyTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 2147483646
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "h"
            .Mode = "Extern"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.SerialNumber)
            .Name = "SerialNumber"
            .DataTyp = Device.DataTypes.Str
            .Min = 0
            ' Like IntroText, a string with Max 32 and an empty default, Saved and Value. The two
            ' differ in Mode ("Intern" here, "All" there) and in Form (1 here, 0 there).
            .Max = 32
            .VStep = 1
            .Convert = 1
            .Def = ""
            .Unit = " "
            .Mode = "Intern"
            .Changed = 0
            .Saved = ""
            .Value = ""
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.IntroText)
            .Name = "IntroText"
            .DataTyp = Device.DataTypes.Str
            .Min = 0
            .Max = 32
            .VStep = 1
            .Convert = 1
            .Def = ""
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = ""
            .Value = ""
            .Form = 0
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.MenuType)
            .Name = "MenuType"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = ""
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.StandByCycle)
            .Name = "StandByCycle"
            .DataTyp = Device.DataTypes.Int
            .Min = 10000
            .Max = 100000
            ' 10000 to 100000 in steps of 500 gives 181 values. The default 17500 is 10000 + 15 ×
            ' 500, so it lies on that grid.
            .VStep = 500
            .Convert = 1
            .Def = 17500
            .Unit = "h"
            .Mode = "Intern"
            .Changed = 0
            .Saved = 17500
            .Value = 17500
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.StandByRealTime)
            .Name = "StandByRealTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 2147483646
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "h"
            .Mode = "Intern"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime)
            .Name = "BlowerRealTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 2147483646
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "h"
            .Mode = "Intern"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.PressureInsp)
            .Name = "PressureInsp"
            .DataTyp = Device.DataTypes.Int
            .Min = 30
            .Max = 180
            .VStep = 5
            ' Inspiration and expiration pressure share the range 30 to 180 with VStep 5 and
            ' Convert 10, giving 31 values each. Their defaults differ: 120 here and 60 in
            ' PressureExsp.
            .Convert = 10
            .Def = 120
            .Unit = "hPa"
            .Mode = "All"
            .Changed = 0
            .Saved = 120
            .Value = 120
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.PressureExsp)
            .Name = "PressureExsp"
            .DataTyp = Device.DataTypes.Int
            .Min = 30
            .Max = 180
            .VStep = 5
            .Convert = 10
            .Def = 60
            .Unit = "hPa"
            .Mode = "All"
            .Changed = 0
            .Saved = 60
            .Value = 60
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.SlopeInsp)
            .Name = "SlopeInsp"
            .DataTyp = Device.DataTypes.Int
            .Min = 1
            .Max = 15
            .VStep = 1
            .Convert = 10
            .Def = 3
            .Unit = "s"
            .Mode = "All"
            .Changed = 0
            .Saved = 3
            .Value = 3
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.SlopeExsp)
            .Name = "SlopeExsp"
            .DataTyp = Device.DataTypes.Int
            ' SlopeExsp may go down to 0, while SlopeInsp stops at 1. Both end at 15, use Convert
            ' 10 and default to 3.
            .Min = 0
            .Max = 15
            .VStep = 1
            .Convert = 10
            .Def = 3
            .Unit = "s"
            .Mode = "All"
            .Changed = 0
            .Saved = 3
            .Value = 3
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.MenuScroll)
            .Name = "MenuScroll"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.DisplayAccuracy)
            .Name = "DisplayAccuracy"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.Trigger)
            .Name = "Trigger"
            .DataTyp = Device.DataTypes.Int
            .Min = 1
            .Max = 5
            .VStep = 1
            .Convert = 1
            .Def = 3
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 3
            .Value = 3
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.HeatingDisplay)
            .Name = "HeatingDisplay"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.Frequency)
            .Name = "Frequency"
            .DataTyp = Device.DataTypes.Int
            .Min = 5
            .Max = 30
            .VStep = 1
            .Convert = 1
            .Def = 10
            .Unit = "bpm"
            .Mode = "All"
            .Changed = 0
            .Saved = 10
            .Value = 10
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.InspirationPerCent)
            .Name = "InspirationPerCent"
            .DataTyp = Device.DataTypes.Int
            .Min = 20
            .Max = 80
            ' 20 to 80 in steps of 1 gives 61 values, with the default 30 near the low end.
            .VStep = 1
            .Convert = 1
            .Def = 30
            .Unit = "%"
            .Mode = "All"
            .Changed = 0
            .Saved = 30
            .Value = 30
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.DelayTime)
            .Name = "DelayTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 20
            .VStep = 1
            .Convert = 1
            .Def = 5
            .Unit = "s"
            .Mode = "All"
            .Changed = 0
            .Saved = 5
            .Value = 5
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.HeatingState)
            .Name = "HeatingState"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.BlockGate)
            .Name = "BlockGate"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            ' 0 to 255 is the range of one unsigned byte. The default 10 is in minutes, like
            ' AlarmClockMinute and SoftStartTime.
            .Max = 255
            .VStep = 1
            .Convert = 1
            .Def = 10
            .Unit = "min"
            .Mode = "All"
            .Changed = 0
            .Saved = 10
            .Value = 10
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.BlockTMode)
            .Name = "BlockTMode"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.IsBiLevel)
            .Name = "IsBiLevel"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            ' Like every entry, IsBiLevel starts at its default 0; this method never sets it to 1.
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.TxtOffset)
            .Name = "TxtOffset"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 65535
            .VStep = 1
            .Convert = 1
            ' The default 242 lies inside 0 to 65535. This entry keeps Factory False and Form 0.
            .Def = 242
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 242
            .Value = 242
            .Form = 0
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.DateDay)
            .Name = "DateDay"
            .DataTyp = Device.DataTypes.Int
            .Min = 1
            ' Each date and time range is fixed per field: DateDay allows 1 to 31 whatever
            ' DateMonth holds, and DateYear allows 0 to 9998. All seven date, time and weekday
            ' fields have Form 1, Factory False and a default equal to their minimum.
            .Max = 31
            .VStep = 1
            .Convert = 1
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.DateMonth)
            .Name = "DateMonth"
            .DataTyp = Device.DataTypes.Int
            .Min = 1
            .Max = 12
            .VStep = 1
            .Convert = 1
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.DateYear)
            .Name = "DateYear"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 9998
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.TimeHour)
            .Name = "TimeHour"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 23
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.TimeMinute)
            .Name = "TimeMinute"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 59
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.TimeSecond)
            .Name = "TimeSecond"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 59
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 1
            .Factory = False
        End With
        With Device.DevicePara(Deklarationen.ParaNames.WeekDay)
            .Name = "WeekDay"
            .DataTyp = Device.DataTypes.Int
            ' WeekDay counts 1 to 7, not 0 to 6, and starts at 1.
            .Min = 1
            .Max = 7
            .VStep = 1
            .Convert = 1
            .Def = 1
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 1
            .Value = 1
            .Form = 1
            .Factory = False
        End With
        ' SoftStartTime runs 0 to 60 minutes in single steps and is paired with the 0/1
        ' SoftStartState that follows; both default to 0.
        With Device.DevicePara(Deklarationen.ParaNames.SoftStartTime)
            .Name = "SoftStartTime"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 60
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = "min"
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.SoftStartState)
            .Name = "SoftStartState"
            .DataTyp = Device.DataTypes.Int
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = 0
            .Unit = " "
            .Mode = "All"
            .Changed = 0
            .Saved = 0
            .Value = 0
            .Form = 0
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked)
            .Name = "MenuTypeChangeBlocked"
            ' The last three entries use DataTyp Bool. Min and Max stay the numbers 0 and 1, while
            ' Def, Saved and Value are the Boolean False, making them the only entries here whose
            ' defaults are neither numbers nor strings.
            .DataTyp = Device.DataTypes.Bool
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = False
            .Unit = ""
            .Mode = "All"
            .Changed = 0
            .Saved = False
            .Value = False
            .Form = 1
            .Factory = True
        End With
        ' SaveMenuPermanent and SaveMenuTemporary repeat the MenuTypeChangeBlocked descriptor
        ' field for field, differing only in Name and slot index.
        With Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent)
            .Name = "SaveMenuPermanent"
            .DataTyp = Device.DataTypes.Bool
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = False
            .Unit = ""
            .Mode = "All"
            .Changed = 0
            .Saved = False
            .Value = False
            .Form = 1
            .Factory = True
        End With
        With Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary)
            .Name = "SaveMenuTemporary"
            .DataTyp = Device.DataTypes.Bool
            .Min = 0
            .Max = 1
            .VStep = 1
            .Convert = 1
            .Def = False
            .Unit = ""
            .Mode = "All"
            .Changed = 0
            .Saved = False
            .Value = False
            .Form = 1
            .Factory = True
        End With
    End Sub
End Class
#End Region
