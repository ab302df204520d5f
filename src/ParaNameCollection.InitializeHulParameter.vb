' Builds the complete table of device parameter descriptors in DevicePara, one entry per ParaNames
' index. Each entry gets its limits, step, default, unit label and flags. The single method first
' reallocates the array, which wipes any earlier contents, then fills each slot in its own With
' block. It must therefore run before anything reads DevicePara, and running it again resets every
' working value to the defaults set here. Every entry starts with Changed False and with Value and
' Saved seeded, mostly from Def. Option Strict Off lets integer, string and Boolean values go into
' these members without explicit conversions.
Option Strict Off
Option Explicit On
Imports System
Imports ObdeRa.Device

Partial Public Class ParaNameCollection
	
	''' <summary>
	''' Takes no arguments and returns nothing; its only effect is the new DevicePara array. Every
	''' block writes the same fourteen members, except that the seven date and time blocks skip
	''' Factory. A new parameter needs a ParaNames member no greater than ParameterCountHul and a
	''' matching block here.
	''' </summary>
	Sub initializeHulParameter()
		' ReDim without Preserve allocates indices 0 through ParameterCountHul, so the array holds
		' ParameterCountHul + 1 slots and all previous entries are discarded. Any ParaNames index
		' below that is greater than ParameterCountHul throws IndexOutOfRangeException. Slots not
		' named in any block keep their default element values.
		ReDim DevicePara(ParaNames.ParameterCountHul)
           ' Min, Max, VStep and Def share one integer scale, and Convert and Unit are stored
           ' alongside them. Here 400 to 1800 in steps of 50 gives (1800 - 400) / 50 = 28 steps,
           ' or 29 allowed values. The default 500 lies on that grid at 400 + 2 * 50.
           With DevicePara(ParaNames.SoftPressBIPAP)
               .Name = "SoftPressBIPAP"
               .DataTyp = DataTypes.Int
               .Min = 400
               .Max = 1800
               .VStep = 50
               .Convert = 100
               .Def = 500
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               ' Saved and Value both start at the default, converted with CInt, and Changed is
               ' False, so the entry begins with no pending edit. Most blocks below repeat this
               ' pattern; the exceptions are noted where they occur.
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Range 0 to 60 in unit steps, with the default at the lower bound. Convert is 1 here,
           ' against 100 on the hPa entries, so the two scales differ by a factor of 100.
           With DevicePara(ParaNames.SoftStartTime)
               .Name = "SoftStartTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 60
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = "min"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 0 to 90 in steps of 5 gives 90 / 5 + 1 = 19 allowed values, and the default 0 is the
           ' first of them.
           With DevicePara(ParaNames.MaskTestTime)
               .Name = "MaskTestTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 90
               .VStep = 5
               .Convert = 1
               .Def = 0
               .Unit = "s"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Min 0, Max 1 and step 1 make this a two-valued setting stored as Int rather than
           ' Bool. Its default is the upper value, 1.
           With DevicePara(ParaNames.MaskAlarmState)
               .Name = "MaskAlarmState"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = 1
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 0 to 60 in steps of 5 gives 13 values. The default 10 is the third grid value: 0, 5,
           ' 10.
           With DevicePara(ParaNames.MaskAlarmTime)
               .Name = "MaskAlarmTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 60
               .VStep = 5
               .Convert = 1
               .Def = 10
               .Unit = "s"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Shares Convert 100 and the hPa unit with the other pressure entries. 100 to 400 in
           ' steps of 50 gives 7 values, and the default 300 is 100 + 4 * 50.
           With DevicePara(ParaNames.MaskAlarmPress)
               .Name = "MaskAlarmPress"
               .DataTyp = DataTypes.Int
               .Min = 100
               .Max = 400
               .VStep = 50
               .Convert = 100
               .Def = 300
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' The entry named Mode is distinct from the .Mode member written inside every block,
           ' which holds a group string such as "All", "Extern" or "Intern".
           With DevicePara(ParaNames.Mode)
               .Name = "Mode"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 1
               .Def = 4
               .Unit = " "
               .Mode = "All"
               .Changed = False
               ' Saved is set to 3 while Def and Value are 4, so Value and Saved are unequal right
               ' after initialization even though Changed is False.
               .Saved = 3
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Upper bound 254 also appears on Mode and on the Display and EEPROMStorage entries.
           ' Default 1.
           With DevicePara(ParaNames.Language)
               .Name = "Language"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 1
               .Def = 1
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Another two-valued Int setting, this one defaulting to 0.
           With DevicePara(ParaNames.AutoState)
               .Name = "AutoState"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 100 to 400 in steps of 20 gives (400 - 100) / 20 = 15 steps, or 16 values. The
           ' default 200 is 100 + 5 * 20. AutoPress2 further down has the same limits but a
           ' default of 300.
           With DevicePara(ParaNames.AutoPress)
               .Name = "AutoPress"
               .DataTyp = DataTypes.Int
               .Min = 100
               .Max = 400
               .VStep = 20
               .Convert = 100
               .Def = 200
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Lower bound is 1, so 0 falls outside the allowed range. The default 5 lies inside 1
           ' to 10.
           With DevicePara(ParaNames.AutoTime)
               .Name = "AutoTime"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 10
               .VStep = 1
               .Convert = 1
               .Def = 5
               .Unit = "s"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Two-valued, default 1. Unit is an empty string here, while many other unitless
           ' entries use a single space, so code that compares Unit text must accept both forms.
           With DevicePara(ParaNames.PinState)
               .Name = "PinState"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = 1
               .Unit = ""
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 0 to 9999 in unit steps covers every four-digit code. The default is 3210.
           With DevicePara(ParaNames.PinCode)
               .Name = "PinCode"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 9999
               .VStep = 1
               .Convert = 1
               .Def = 3210
               .Unit = ""
               .Mode = "All"
               .Changed = False
               ' Saved starts at 0 while Def and Value are 3210, so Value and Saved disagree from
               ' the outset.
               .Saved = 0
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' First of several running counters that share Min 0, Max Int32.MaxValue - 1, step 1,
           ' Convert 60 and unit h, all with Def 0. Unlike the adjustable settings above, it has
           ' Form 1 and Factory False.
           With DevicePara(ParaNames.FilterTime)
               .Name = "FilterTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               ' Max sits one below Int32.MaxValue, so Max + 1 still fits in an Int32 without
               ' overflow.
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' Form 1 with Factory True. The alarm clock entries, FilterCycle, BlowerCycle and the
           ' three Bool flags at the end share this combination.
           With DevicePara(ParaNames.AlarmClockState)
               .Name = "AlarmClockState"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = True
           End With

           ' 0 to 23 in unit steps, default 7.
           With DevicePara(ParaNames.AlarmClockHour)
               .Name = "AlarmClockHour"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 23
               .VStep = 1
               .Convert = 1
               .Def = 7
               .Unit = "h"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = True
           End With

           ' 0 to 59 in unit steps, default 0.
           With DevicePara(ParaNames.AlarmClockMinute)
               .Name = "AlarmClockMinute"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 59
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = "min"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = True
           End With

           ' 0 to 30 in steps of 5 gives 7 values. The default 5 is the second of them.
           With DevicePara(ParaNames.AlarmClockSlumber)
               .Name = "AlarmClockSlumber"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 30
               .VStep = 5
               .Convert = 1
               .Def = 5
               .Unit = "min"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = True
           End With

           ' Lower bound 1 and upper bound 20, with default 10 in between.
           With DevicePara(ParaNames.HeatingStep)
               .Name = "HeatingStep"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 20
               .VStep = 1
               .Convert = 1
               .Def = 10
               .Unit = " "
               .Mode = "All"
               .Changed = False
               ' Saved is 5 while Def and Value are 10, so this entry also starts with Saved and
               ' Value unequal.
               .Saved = 5
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Form 0 with Factory False, a combination shared with BlowerState, IntroText and
           ' ExistingLanguage.
           With DevicePara(ParaNames.LCD)
               .Name = "LCD"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 100
               ' A step of 50 over 0 to 100 leaves exactly three values, 0, 50 and 100. The
               ' default is the top one.
               .VStep = 50
               .Convert = 1
               .Def = 100
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = False
           End With

           ' Two-valued with default 0. The literal Saved 0 equals Def, so Saved and Value match
           ' here.
           With DevicePara(ParaNames.BlowerState)
               .Name = "BlowerState"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 0
               .Value = CInt(.Def)
               .Form = 0
               .Factory = False
           End With

           ' 6000 to 60000 in steps of 3000 gives 54000 / 3000 = 18 steps, or 19 values. The
           ' default 15000 is 6000 + 3 * 3000. It uses Convert 60 and unit h like the counters.
           With DevicePara(ParaNames.FilterCycle)
               .Name = "FilterCycle"
               .DataTyp = DataTypes.Int
               .Min = 6000
               .Max = 60000
               .VStep = 3000
               .Convert = 60
               .Def = 15000
               .Unit = "h"
               ' First entry of the "Extern" group, which runs through TherapyTime. It is also the
               ' first entry whose Mode is not "All".
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = True
           End With

           ' Its limits and step are ten times those of FilterCycle. 60000 to 600000 in steps of
           ' 30000 gives 19 values, and the default 300000 is 60000 + 8 * 30000.
           With DevicePara(ParaNames.BlowerCycle)
               .Name = "BlowerCycle"
               .DataTyp = DataTypes.Int
               .Min = 60000
               .Max = 600000
               .VStep = 30000
               .Convert = 60
               .Def = 300000
               .Unit = "h"
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = True
           End With

           ' This block and the four after it, BlowerServiceTime, StandByTime, BlowerTime and
           ' TherapyTime, are identical apart from Name. Each is a counter like FilterTime, but in
           ' the "Extern" group.
           With DevicePara(ParaNames.StandByServiceTime)
               .Name = "StandByServiceTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           With DevicePara(ParaNames.BlowerServiceTime)
               .Name = "BlowerServiceTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' Same counter layout as the previous two. Only the Name differs.
           With DevicePara(ParaNames.StandByTime)
               .Name = "StandByTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           With DevicePara(ParaNames.BlowerTime)
               .Name = "BlowerTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' Last entry of the "Extern" group. The next block starts the "Intern" group.
           With DevicePara(ParaNames.TherapyTime)
               .Name = "TherapyTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Extern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' First Str entry and the first with Mode "Intern". Min 0 and Max 32 are stored in the
           ' same members as the numeric ranges.
           With DevicePara(ParaNames.SerialNumber)
               .Name = "SerialNumber"
               .DataTyp = DataTypes.Str
               .Min = 0
               .Max = 32
               .VStep = 1
               .Convert = 1
               ' Def, Saved and Value are assigned text directly instead of going through CInt,
               ' because the defaults here are strings.
               .Def = ""
               .Unit = " "
               .Mode = "Intern"
               .Changed = False
               .Saved = ""
               .Value = ""
               .Form = 1
               .Factory = False
           End With

           ' Same shape as SerialNumber, but with Mode "All" and Form 0.
           With DevicePara(ParaNames.IntroText)
               .Name = "IntroText"
               .DataTyp = DataTypes.Str
               .Min = 0
               .Max = 32
               .VStep = 1
               .Convert = 1
               .Def = ""
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = ""
               .Value = ""
               .Form = 0
               .Factory = False
           End With

           ' Max is Int32.MaxValue - 1 as on the counters, but Convert is 1 and the default is 3.
           With DevicePara(ParaNames.ExistingLanguage)
               .Name = "ExistingLanguage"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 1
               .Def = 3
               .Unit = ""
               .Mode = "All"
               .Changed = False
               ' Saved and Value are the literal 3 rather than CInt(.Def), which gives the same
               ' result since Def is 3.
               .Saved = 3
               .Value = 3
               .Form = 0
               .Factory = False
           End With

           ' Two-valued, default 0. The literal Saved 0 equals Def.
           With DevicePara(ParaNames.MenuType)
               .Name = "MenuType"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = ""
               .Mode = "All"
               .Changed = False
               .Saved = 0
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 1 to 3 in unit steps, with the default 2 in the middle.
           With DevicePara(ParaNames.FlexLevel)
               .Name = "FlexLevel"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 3
               .VStep = 1
               .Convert = 1
               .Def = 2
               .Unit = ""
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' One of three Display entries with Convert 10 and unit s. Range 0 to 254, default 20,
           ' with Saved set to the matching literal 20.
           With DevicePara(ParaNames.DisplayIntro)
               .Name = "DisplayIntro"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 10
               .Def = 20
               .Unit = "s"
               .Mode = "Intern"
               .Changed = False
               .Saved = 20
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' Same values as DisplayIntro. Only the Name differs.
           With DevicePara(ParaNames.DisplaySWVersion)
               .Name = "DisplaySWVersion"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 10
               .Def = 20
               .Unit = "s"
               .Mode = "Intern"
               .Changed = False
               .Saved = 20
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' Def and Value are 30, but Saved is 20.
           With DevicePara(ParaNames.DisplayTherapy)
               .Name = "DisplayTherapy"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 10
               .Def = 30
               .Unit = "s"
               .Mode = "Intern"
               .Changed = False
               ' Because Saved is 20 here against a Value of 30, this entry starts with the two
               ' unequal.
               .Saved = 20
               .Value = 30
               .Form = 1
               .Factory = False
           End With

           ' 0 to 254 with default 60. Unit is min and Convert is 1.
           With DevicePara(ParaNames.EEPROMStorage)
               .Name = "EEPROMStorage"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 1
               .Def = 60
               .Unit = "min"
               .Mode = "Intern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' Unlike the three Display entries above, Convert is 1 here, not 10. Unit is s and the
           ' default is 30.
           With DevicePara(ParaNames.DisplayParameter)
               .Name = "DisplayParameter"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 254
               .VStep = 1
               .Convert = 1
               .Def = 30
               .Unit = "s"
               .Mode = "Intern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' A cycle limit like FilterCycle and BlowerCycle, but in the "Intern" group and with
           ' Factory False.
           With DevicePara(ParaNames.StandByCycle)
               .Name = "StandByCycle"
               .DataTyp = DataTypes.Int
               .Min = 600000
               .Max = 6000000
               ' 600000 to 6000000 in steps of 30000 gives 5400000 / 30000 = 180 steps, or 181
               ' values. The default 1050000 is 600000 + 15 * 30000.
               .VStep = 30000
               .Convert = 60
               .Def = 1050000
               .Unit = "h"
               .Mode = "Intern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' This counter and BlowerRealTime below use the same layout as FilterTime, but in the
           ' "Intern" group.
           With DevicePara(ParaNames.StandByRealTime)
               .Name = "StandByRealTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Intern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           With DevicePara(ParaNames.BlowerRealTime)
               .Name = "BlowerRealTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = Int32.MaxValue - 1
               .VStep = 1
               .Convert = 60
               .Def = 0
               .Unit = "h"
               .Mode = "Intern"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 1
               .Factory = False
           End With

           ' First of seven date and time entries, all in the "All" group with Form 1. Each sets
           ' Def, Saved and Value to matching literals.
           With DevicePara(ParaNames.DateDay)
               .Name = "DateDay"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 31
               .VStep = 1
               .Convert = 1
               .Def = 1
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 1
               .Value = 1
               ' Factory is not assigned in this block or the next six, so each of those slots
               ' keeps whatever Factory value it held after the ReDim.
               .Form = 1
           End With

           ' 1 to 12 in unit steps. The limits here are independent of DateDay, so a day of 31 is
           ' accepted whatever the month.
           With DevicePara(ParaNames.DateMonth)
               .Name = "DateMonth"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 12
               .VStep = 1
               .Convert = 1
               .Def = 1
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 1
               .Value = 1
               .Form = 1
           End With

           ' Year range 0 to 9998, default 0.
           With DevicePara(ParaNames.DateYear)
               .Name = "DateYear"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 9998
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 0
               .Value = 0
               .Form = 1
           End With

           ' This block and the next two cover hour 0 to 23, minute 0 to 59 and second 0 to 59,
           ' each defaulting to 0.
           With DevicePara(ParaNames.TimeHour)
               .Name = "TimeHour"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 23
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 0
               .Value = 0
               .Form = 1
           End With

           With DevicePara(ParaNames.TimeMinute)
               .Name = "TimeMinute"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 59
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 0
               .Value = 0
               .Form = 1
           End With

           With DevicePara(ParaNames.TimeSecond)
               .Name = "TimeSecond"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 59
               .VStep = 1
               .Convert = 1
               .Def = 0
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 0
               .Value = 0
               .Form = 1
           End With

           ' 1 to 7 in unit steps, default 1.
           With DevicePara(ParaNames.WeekDay)
               .Name = "WeekDay"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 7
               .VStep = 1
               .Convert = 1
               .Def = 1
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 1
               .Value = 1
               .Form = 1
           End With

           ' Same limits as AutoPress, 100 to 400 in steps of 20. The default 300 is 100 + 10 *
           ' 20.
           With DevicePara(ParaNames.AutoPress2)
               .Name = "AutoPress2"
               .DataTyp = DataTypes.Int
               .Min = 100
               .Max = 400
               .VStep = 20
               .Convert = 100
               .Def = 300
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 500 to 2000 in steps of 50 gives 30 steps, or 31 values. The default 1000 is 500 + 10
           ' * 50.
           With DevicePara(ParaNames.PressureInsp)
               .Name = "PressureInsp"
               .DataTyp = DataTypes.Int
               .Min = 500
               .Max = 2000
               .VStep = 50
               .Convert = 100
               .Def = 1000
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Same limits as PressureInsp, with default 600 = 500 + 2 * 50. Nothing here ties its
           ' value to PressureInsp.
           With DevicePara(ParaNames.PressureExsp)
               .Name = "PressureExsp"
               .DataTyp = DataTypes.Int
               .Min = 500
               .Max = 2000
               .VStep = 50
               .Convert = 100
               .Def = 600
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Convert is 1000 here, the largest divisor in the table. 0 to 1000 in steps of 100
           ' gives 11 values, and the default 300 is the fourth.
           With DevicePara(ParaNames.SlopeInsp)
               .Name = "SlopeInsp"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1000
               .VStep = 100
               .Convert = 1000
               .Def = 300
               .Unit = "s"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Same values as SlopeInsp. Only the Name differs.
           With DevicePara(ParaNames.SlopeExsp)
               .Name = "SlopeExsp"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 1000
               .VStep = 100
               .Convert = 1000
               .Def = 300
               .Unit = "s"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 1 to 5 in unit steps, default 3. Saved and Value are set to the literal 3.
           With DevicePara(ParaNames.Trigger)
               .Name = "Trigger"
               .DataTyp = DataTypes.Int
               .Min = 1
               .Max = 5
               .VStep = 1
               .Convert = 1
               .Def = 3
               .Unit = " "
               .Mode = "All"
               .Changed = False
               .Saved = 3
               .Value = 3
               .Form = 0
               .Factory = True
           End With

           ' 5 to 30 in unit steps, unit bpm, default 12.
           With DevicePara(ParaNames.Frequency)
               .Name = "Frequency"
               .DataTyp = DataTypes.Int
               .Min = 5
               .Max = 30
               .VStep = 1
               .Convert = 1
               .Def = 12
               .Unit = "bpm"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 20 to 80 in unit steps, unit %, default 33.
           With DevicePara(ParaNames.InspirationPerCent)
               .Name = "InspirationPerCent"
               .DataTyp = DataTypes.Int
               .Min = 20
               .Max = 80
               .VStep = 1
               .Convert = 1
               .Def = 33
               .Unit = "%"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' 0 to 20 in unit steps, default 5.
           With DevicePara(ParaNames.DelayTime)
               .Name = "DelayTime"
               .DataTyp = DataTypes.Int
               .Min = 0
               .Max = 20
               .VStep = 1
               .Convert = 1
               .Def = 5
               .Unit = "s"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Shares the 400 to 1800 range and step of 50 with SoftPressBIPAP, but its default sits
           ' at the lower bound, 400.
           With DevicePara(ParaNames.SoftPressCPAP)
               .Name = "SoftPressCPAP"
               .DataTyp = DataTypes.Int
               .Min = 400
               .Max = 1800
               .VStep = 50
               .Convert = 100
               .Def = 400
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Same range and step, with default 600 = 400 + 4 * 50.
           With DevicePara(ParaNames.PressCPAP)
               .Name = "PressCPAP"
               .DataTyp = DataTypes.Int
               .Min = 400
               .Max = 1800
               .VStep = 50
               .Convert = 100
               .Def = 600
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' Identical values to PressCPAP. Only the Name differs.
           With DevicePara(ParaNames.PressFlex)
               .Name = "PressFlex"
               .DataTyp = DataTypes.Int
               .Min = 400
               .Max = 1800
               .VStep = 50
               .Convert = 100
               .Def = 600
               .Unit = "hPa"
               .Mode = "All"
               .Changed = False
               .Saved = CInt(.Def)
               .Value = CInt(.Def)
               .Form = 0
               .Factory = True
           End With

           ' First of three Bool entries that store False directly in Def, Saved and Value. Min 0,
           ' Max 1 and step 1 mirror the two-valued Int entries, and Form 1 with Factory True
           ' matches the alarm clock group.
           With DevicePara(ParaNames.MenuTypeChangeBlocked)
               .Name = "MenuTypeChangeBlocked"
               .DataTyp = DataTypes.Bool
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = False
               .Unit = ""
               .Mode = "All"
               .Changed = False
               .Saved = False
               .Value = False
               .Form = 1
               .Factory = True
           End With

           ' Same Bool layout as the previous entry. Only the Name differs.
           With DevicePara(ParaNames.SaveMenuPermanent)
               .Name = "SaveMenuPermanent"
               .DataTyp = DataTypes.Bool
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = False
               .Unit = ""
               .Mode = "All"
               .Changed = False
               .Saved = False
               .Value = False
               .Form = 1
               .Factory = True
           End With

           ' The last slot filled, with the same Bool layout again. Any ParaNames index up to
           ' ParameterCountHul that no block writes keeps its default element values.
           With DevicePara(ParaNames.SaveMenuTemporary)
               .Name = "SaveMenuTemporary"
               .DataTyp = DataTypes.Bool
               .Min = 0
               .Max = 1
               .VStep = 1
               .Convert = 1
               .Def = False
               .Unit = ""
               .Mode = "All"
               .Changed = False
               .Saved = False
               .Value = False
               .Form = 1
               .Factory = True
           End With
	End Sub
End Class
