' Rebuilds the shared Device.DevicePara table and fills each single-level parameter entry with its
' name, data type, range and step, display factor, unit, visibility mode, menu form, factory flag
' and starting value. Entries are placed by their ParaNames index, so table order follows
' ParaNames, not the order of the blocks below. Every block sets Def, Saved and Value to the same
' value and Changed to 0, so nothing starts out pending. Only the Language entry reads outside
' state: its Factory flag comes from the current device's software version. Calling this again
' resets all values, so it must run before DevicePara is read.
Option Strict Off
Option Explicit On
Imports ObdeRa.Device

Partial Public Class ParaNameCollection
		''' <summary>
		''' Takes no arguments and returns nothing; its whole effect is the new Device.DevicePara
		''' array. ReDim builds a new array rather than clearing the old one, so code that kept a
		''' reference to the previous array still sees the old entries after this runs.
		''' </summary>
		Sub initializeMonoLevelParameter()
			
			' ReDim without Preserve allocates a fresh array with upper bound
			' ParameterCountMonolevel, which is ParameterCountMonolevel + 1 slots counted from 0,
			' and drops every earlier entry. Every ParaNames index used below must be at most that
			' bound, or the assignment throws IndexOutOfRangeException and the remaining blocks
			' are not run. A slot that no block below names keeps the element type's default.
			ReDim Device.DevicePara(ParaNames.ParameterCountMonolevel)

			'Name of Parameter
			Device.DevicePara(ParaNames.MaskTestTime).Name = "MaskTestTime"
			'Numeric format
			Device.DevicePara(ParaNames.MaskTestTime).DataTyp = DataTypes.Int
			'Minumum value for the control
			Device.DevicePara(ParaNames.MaskTestTime).Min = 0
			'Maximum value for the control
			Device.DevicePara(ParaNames.MaskTestTime).Max = 90
			'Minimum stepwidth
			Device.DevicePara(ParaNames.MaskTestTime).VStep = 5
			'Multiply Value with this width to show
			Device.DevicePara(ParaNames.MaskTestTime).Convert = 1
			'Default value
			Device.DevicePara(ParaNames.MaskTestTime).Def = 0
			'Unit of Name of Parameter
			Device.DevicePara(ParaNames.MaskTestTime).Unit = "s"
			'Parameter readable in this Mode ("All"/"Intern")
			Device.DevicePara(ParaNames.MaskTestTime).Mode = "All"
			'A Value that has been changed by user
			Device.DevicePara(ParaNames.MaskTestTime).Changed = 0
			'The saved value
			Device.DevicePara(ParaNames.MaskTestTime).Saved = 0
			'The actual value
			Device.DevicePara(ParaNames.MaskTestTime).Value = 0
			' All other ParameterNames: Form parameter (0=SetupMenu,1=BatteryMenu,2=BatteryMenu) .
			Device.DevicePara(ParaNames.MaskTestTime).Form = 0
			'parameter is a factoy parameter for setup menu
			Device.DevicePara(ParaNames.MaskTestTime).Factory = True
			
			' On/off entry over 0..1 with step 1, so it has exactly two positions. It starts at 1,
			' switched on. AutoState, AlarmClockState, BlowerState, HeatingState and
			' SoftStartState all start at 0 instead.
			Device.DevicePara(ParaNames.MaskAlarmState).Name = "MaskAlarmState"
			Device.DevicePara(ParaNames.MaskAlarmState).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.MaskAlarmState).Min = 0
			Device.DevicePara(ParaNames.MaskAlarmState).Max = 1
			Device.DevicePara(ParaNames.MaskAlarmState).VStep = 1
			Device.DevicePara(ParaNames.MaskAlarmState).Convert = 1
			Device.DevicePara(ParaNames.MaskAlarmState).Def = 1
			' Unit is a single space here and in most unitless Int entries. PinCode, MenuType and
			' the three Bool entries at the end use an empty Unit instead, so code that tests Unit
			' for blankness sees the two forms differently.
			Device.DevicePara(ParaNames.MaskAlarmState).Unit = " "
			Device.DevicePara(ParaNames.MaskAlarmState).Mode = "All"
			Device.DevicePara(ParaNames.MaskAlarmState).Changed = 0
			Device.DevicePara(ParaNames.MaskAlarmState).Saved = 1
			Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
			Device.DevicePara(ParaNames.MaskAlarmState).Form = 0
			Device.DevicePara(ParaNames.MaskAlarmState).Factory = True
			
			' Seconds from 5 to 60 in steps of 5. If the control steps from Min, that gives 12
			' positions: (60 - 5) / 5 + 1. The default 10 is one step above Min.
			Device.DevicePara(ParaNames.MaskAlarmTime).Name = "MaskAlarmTime"
			Device.DevicePara(ParaNames.MaskAlarmTime).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.MaskAlarmTime).Min = 5
			Device.DevicePara(ParaNames.MaskAlarmTime).Max = 60
			Device.DevicePara(ParaNames.MaskAlarmTime).VStep = 5
			Device.DevicePara(ParaNames.MaskAlarmTime).Convert = 1
			Device.DevicePara(ParaNames.MaskAlarmTime).Def = 10
			Device.DevicePara(ParaNames.MaskAlarmTime).Unit = "s"
			Device.DevicePara(ParaNames.MaskAlarmTime).Mode = "All"
			Device.DevicePara(ParaNames.MaskAlarmTime).Changed = 0
			Device.DevicePara(ParaNames.MaskAlarmTime).Saved = 10
			Device.DevicePara(ParaNames.MaskAlarmTime).Value = 10
			Device.DevicePara(ParaNames.MaskAlarmTime).Form = 0
			Device.DevicePara(ParaNames.MaskAlarmTime).Factory = True
			
			' First entry with Convert = 10, the display factor described at the top. Def, Saved
			' and Value all hold the raw 30, and this method applies no conversion itself. The raw
			' range 10..50 in steps of 5 gives 9 positions, and 30 is the fifth (10, 15, 20, 25,
			' 30).
			Device.DevicePara(ParaNames.MaskAlarmPress).Name = "MaskAlarmPress"
			Device.DevicePara(ParaNames.MaskAlarmPress).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.MaskAlarmPress).Min = 10
			Device.DevicePara(ParaNames.MaskAlarmPress).Max = 50
			Device.DevicePara(ParaNames.MaskAlarmPress).VStep = 5
			Device.DevicePara(ParaNames.MaskAlarmPress).Convert = 10
			Device.DevicePara(ParaNames.MaskAlarmPress).Def = 30
			Device.DevicePara(ParaNames.MaskAlarmPress).Unit = "hPa"
			Device.DevicePara(ParaNames.MaskAlarmPress).Mode = "All"
			Device.DevicePara(ParaNames.MaskAlarmPress).Changed = 0
			Device.DevicePara(ParaNames.MaskAlarmPress).Saved = 30
			Device.DevicePara(ParaNames.MaskAlarmPress).Value = 30
			Device.DevicePara(ParaNames.MaskAlarmPress).Form = 0
			Device.DevicePara(ParaNames.MaskAlarmPress).Factory = True
			
			' The entry named Mode is separate from the .Mode field that every block sets. That
			' field holds a visibility string such as "All", while this entry's Value holds a
			' number from 0 to 254. Max 254 keeps the value within one byte.
			Device.DevicePara(ParaNames.Mode).Name = "Mode"
			Device.DevicePara(ParaNames.Mode).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.Mode).Min = 0
			Device.DevicePara(ParaNames.Mode).Max = 254
			Device.DevicePara(ParaNames.Mode).VStep = 1
			Device.DevicePara(ParaNames.Mode).Convert = 1
			Device.DevicePara(ParaNames.Mode).Def = 0
			Device.DevicePara(ParaNames.Mode).Unit = " "
			' This is the visibility field of the Mode entry, not a reference to ParaNames.Mode.
			' The two share a name, so a search for "Mode" hits both.
			Device.DevicePara(ParaNames.Mode).Mode = "All"
			Device.DevicePara(ParaNames.Mode).Changed = 0
			Device.DevicePara(ParaNames.Mode).Saved = 0
			Device.DevicePara(ParaNames.Mode).Value = 0
			Device.DevicePara(ParaNames.Mode).Form = 0
			Device.DevicePara(ParaNames.Mode).Factory = True
			
			' Same 0..254 layout as the Mode entry. Its Factory flag is the only field in this
			' method that depends on run-time state rather than a literal.
			Device.DevicePara(ParaNames.Language).Name = "Language"
			Device.DevicePara(ParaNames.Language).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.Language).Min = 0
			Device.DevicePara(ParaNames.Language).Max = 254
			Device.DevicePara(ParaNames.Language).VStep = 1
			Device.DevicePara(ParaNames.Language).Convert = 1
			Device.DevicePara(ParaNames.Language).Def = 0
			Device.DevicePara(ParaNames.Language).Unit = " "
			Device.DevicePara(ParaNames.Language).Mode = "All"
			Device.DevicePara(ParaNames.Language).Changed = 0
			Device.DevicePara(ParaNames.Language).Saved = 0
			Device.DevicePara(ParaNames.Language).Value = 0
			Device.DevicePara(ParaNames.Language).Form = 0
            ' Not binds more loosely than <, so this reads Not (SoftwareVersion < 4.7F). A device
            ' reporting 4.7 or higher gets Factory = False, and anything lower gets True. For
            ' example, 4.8 gives False and 4.6 gives True. CurrentDevice must already be set when
            ' this runs; if it is Nothing, the member access throws and every entry after Language
            ' stays unfilled.
            If Not devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion < 4.7F Then
                Device.DevicePara(ParaNames.Language).Factory = False
            Else
                Device.DevicePara(ParaNames.Language).Factory = True
            End If

			' Another 0..1 entry with two positions, starting at 0, in the setup form (Form 0) and
			' marked as factory.
			Device.DevicePara(ParaNames.AutoState).Name = "AutoState"
			Device.DevicePara(ParaNames.AutoState).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.AutoState).Min = 0
			Device.DevicePara(ParaNames.AutoState).Max = 1
			Device.DevicePara(ParaNames.AutoState).VStep = 1
			Device.DevicePara(ParaNames.AutoState).Convert = 1
			Device.DevicePara(ParaNames.AutoState).Def = 0
			Device.DevicePara(ParaNames.AutoState).Unit = " "
			Device.DevicePara(ParaNames.AutoState).Mode = "All"
			Device.DevicePara(ParaNames.AutoState).Changed = 0
			Device.DevicePara(ParaNames.AutoState).Saved = 0
			Device.DevicePara(ParaNames.AutoState).Value = 0
			Device.DevicePara(ParaNames.AutoState).Form = 0
			Device.DevicePara(ParaNames.AutoState).Factory = True
            
            ' First text entry: DataTyp is Str while Min, Max, VStep and Convert keep numeric
            ' literals. As text, "0000" keeps all four characters, and Max 4 matches that length.
            ' Under Option Strict Off, any narrowing conversion these mixed string, numeric and
            ' Boolean assignments need is done implicitly at run time rather than rejected at
            ' compile time.
            Device.DevicePara(ParaNames.PinCode).Name = "PinCode"
            Device.DevicePara(ParaNames.PinCode).DataTyp = DataTypes.Str
            Device.DevicePara(ParaNames.PinCode).Min = 0
            Device.DevicePara(ParaNames.PinCode).Max = 4
            Device.DevicePara(ParaNames.PinCode).VStep = 1
            Device.DevicePara(ParaNames.PinCode).Convert = 1
            Device.DevicePara(ParaNames.PinCode).Def = "0000"
            Device.DevicePara(ParaNames.PinCode).Unit = ""
            Device.DevicePara(ParaNames.PinCode).Mode = "All"
            Device.DevicePara(ParaNames.PinCode).Changed = 0
            Device.DevicePara(ParaNames.PinCode).Saved = "0000"
            Device.DevicePara(ParaNames.PinCode).Value = "0000"
            Device.DevicePara(ParaNames.PinCode).Form = 0
            Device.DevicePara(ParaNames.PinCode).Factory = True
			
			' Running hour count with Form 1 and Factory False. StandByTime, BlowerTime,
			' TherapyTime and the two RealTime entries further down use the same layout.
			Device.DevicePara(ParaNames.FilterTime).Name = "FilterTime"
			Device.DevicePara(ParaNames.FilterTime).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.FilterTime).Min = 0
			' 2147483646 is one below Integer.MaxValue (2147483647). Adding a single step of 1 to
			' Max therefore still fits in a 32-bit Integer. The other hour counters below use the
			' same bound.
			Device.DevicePara(ParaNames.FilterTime).Max = 2147483646
			Device.DevicePara(ParaNames.FilterTime).VStep = 1
			Device.DevicePara(ParaNames.FilterTime).Convert = 1
			Device.DevicePara(ParaNames.FilterTime).Def = 0
			Device.DevicePara(ParaNames.FilterTime).Unit = "h"
			Device.DevicePara(ParaNames.FilterTime).Mode = "All"
			Device.DevicePara(ParaNames.FilterTime).Changed = 0
			Device.DevicePara(ParaNames.FilterTime).Saved = 0
			Device.DevicePara(ParaNames.FilterTime).Value = 0
			Device.DevicePara(ParaNames.FilterTime).Form = 1
			Device.DevicePara(ParaNames.FilterTime).Factory = False


			' Switch for the alarm clock group that follows. This entry and the hour, minute and
			' slumber entries all use Form 1 and Factory True, so they appear together in the same
			' form.
			Device.DevicePara(ParaNames.AlarmClockState).Name = "AlarmClockState"
			Device.DevicePara(ParaNames.AlarmClockState).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.AlarmClockState).Min = 0
			Device.DevicePara(ParaNames.AlarmClockState).Max = 1
			Device.DevicePara(ParaNames.AlarmClockState).VStep = 1
			Device.DevicePara(ParaNames.AlarmClockState).Convert = 1
			Device.DevicePara(ParaNames.AlarmClockState).Def = 0
			Device.DevicePara(ParaNames.AlarmClockState).Unit = " "
			Device.DevicePara(ParaNames.AlarmClockState).Mode = "All"
			Device.DevicePara(ParaNames.AlarmClockState).Changed = 0
			Device.DevicePara(ParaNames.AlarmClockState).Saved = 0
			Device.DevicePara(ParaNames.AlarmClockState).Value = 0
			Device.DevicePara(ParaNames.AlarmClockState).Form = 1
			Device.DevicePara(ParaNames.AlarmClockState).Factory = True


			' Hour of day 0..23 with default 7. Together with AlarmClockMinute's default 0, a
			' fresh table reads 07:00.
			Device.DevicePara(ParaNames.AlarmClockHour).Name = "AlarmClockHour"
			Device.DevicePara(ParaNames.AlarmClockHour).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.AlarmClockHour).Min = 0
			Device.DevicePara(ParaNames.AlarmClockHour).Max = 23
			Device.DevicePara(ParaNames.AlarmClockHour).VStep = 1
			Device.DevicePara(ParaNames.AlarmClockHour).Convert = 1
			Device.DevicePara(ParaNames.AlarmClockHour).Def = 7
			Device.DevicePara(ParaNames.AlarmClockHour).Unit = "h"
			Device.DevicePara(ParaNames.AlarmClockHour).Mode = "All"
			Device.DevicePara(ParaNames.AlarmClockHour).Changed = 0
			Device.DevicePara(ParaNames.AlarmClockHour).Saved = 7
			Device.DevicePara(ParaNames.AlarmClockHour).Value = 7
			Device.DevicePara(ParaNames.AlarmClockHour).Form = 1
			Device.DevicePara(ParaNames.AlarmClockHour).Factory = True

			' Minutes 0..59 in steps of 1, with unit "min". TimeMinute further down covers the
			' same range but keeps a blank unit.
			Device.DevicePara(ParaNames.AlarmClockMinute).Name = "AlarmClockMinute"
			Device.DevicePara(ParaNames.AlarmClockMinute).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.AlarmClockMinute).Min = 0
			Device.DevicePara(ParaNames.AlarmClockMinute).Max = 59
			Device.DevicePara(ParaNames.AlarmClockMinute).VStep = 1
			Device.DevicePara(ParaNames.AlarmClockMinute).Convert = 1
			Device.DevicePara(ParaNames.AlarmClockMinute).Def = 0
			Device.DevicePara(ParaNames.AlarmClockMinute).Unit = "min"
			Device.DevicePara(ParaNames.AlarmClockMinute).Mode = "All"
			Device.DevicePara(ParaNames.AlarmClockMinute).Changed = 0
			Device.DevicePara(ParaNames.AlarmClockMinute).Saved = 0
			Device.DevicePara(ParaNames.AlarmClockMinute).Value = 0
			Device.DevicePara(ParaNames.AlarmClockMinute).Form = 1
			Device.DevicePara(ParaNames.AlarmClockMinute).Factory = True

			' Minutes 0..30 in steps of 5 give 7 positions (0, 5, 10, ..., 30). The default 5 is
			' the first nonzero one.
			Device.DevicePara(ParaNames.AlarmClockSlumber).Name = "AlarmClockSlumber"
			Device.DevicePara(ParaNames.AlarmClockSlumber).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.AlarmClockSlumber).Min = 0
			Device.DevicePara(ParaNames.AlarmClockSlumber).Max = 30
			Device.DevicePara(ParaNames.AlarmClockSlumber).VStep = 5
			Device.DevicePara(ParaNames.AlarmClockSlumber).Convert = 1
			Device.DevicePara(ParaNames.AlarmClockSlumber).Def = 5
			Device.DevicePara(ParaNames.AlarmClockSlumber).Unit = "min"
			Device.DevicePara(ParaNames.AlarmClockSlumber).Mode = "All"
			Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = 0
			Device.DevicePara(ParaNames.AlarmClockSlumber).Saved = 5
			Device.DevicePara(ParaNames.AlarmClockSlumber).Value = 5
			Device.DevicePara(ParaNames.AlarmClockSlumber).Form = 1
			Device.DevicePara(ParaNames.AlarmClockSlumber).Factory = True

			' Levels 1..5 with default 5, the top of the range. Because Min is 1, the range offers
			' no zero level.
			Device.DevicePara(ParaNames.HeatingStep).Name = "HeatingStep"
			Device.DevicePara(ParaNames.HeatingStep).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.HeatingStep).Min = 1
			Device.DevicePara(ParaNames.HeatingStep).Max = 5
			Device.DevicePara(ParaNames.HeatingStep).VStep = 1
			Device.DevicePara(ParaNames.HeatingStep).Convert = 1
			Device.DevicePara(ParaNames.HeatingStep).Def = 5
			Device.DevicePara(ParaNames.HeatingStep).Unit = " "
			Device.DevicePara(ParaNames.HeatingStep).Mode = "All"
			Device.DevicePara(ParaNames.HeatingStep).Changed = 0
			Device.DevicePara(ParaNames.HeatingStep).Saved = 5
			Device.DevicePara(ParaNames.HeatingStep).Value = 5
			Device.DevicePara(ParaNames.HeatingStep).Form = 0
			Device.DevicePara(ParaNames.HeatingStep).Factory = True

			' A 0..1 entry that starts at 1, like MenuScroll and BlockTMode.
			Device.DevicePara(ParaNames.LCD).Name = "LCD"
			Device.DevicePara(ParaNames.LCD).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.LCD).Min = 0
			Device.DevicePara(ParaNames.LCD).Max = 1
			Device.DevicePara(ParaNames.LCD).VStep = 1
			Device.DevicePara(ParaNames.LCD).Convert = 1
			Device.DevicePara(ParaNames.LCD).Def = 1
			Device.DevicePara(ParaNames.LCD).Unit = " "
			Device.DevicePara(ParaNames.LCD).Mode = "All"
			Device.DevicePara(ParaNames.LCD).Changed = 0
			Device.DevicePara(ParaNames.LCD).Saved = 1
			Device.DevicePara(ParaNames.LCD).Value = 1
			Device.DevicePara(ParaNames.LCD).Form = 0
			Device.DevicePara(ParaNames.LCD).Factory = True

			' Two-position 0..1 entry with Factory False. It is the only 0..1 Int entry in this
			' method not marked as factory; the other 0..1 Int entries and the three Bool entries
			' at the end all set Factory True.
			Device.DevicePara(ParaNames.BlowerState).Name = "BlowerState"
			Device.DevicePara(ParaNames.BlowerState).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.BlowerState).Min = 0
			Device.DevicePara(ParaNames.BlowerState).Max = 1
			Device.DevicePara(ParaNames.BlowerState).VStep = 1
			Device.DevicePara(ParaNames.BlowerState).Convert = 1
			Device.DevicePara(ParaNames.BlowerState).Def = 0
			Device.DevicePara(ParaNames.BlowerState).Unit = " "
			Device.DevicePara(ParaNames.BlowerState).Mode = "All"
			Device.DevicePara(ParaNames.BlowerState).Changed = 0
			Device.DevicePara(ParaNames.BlowerState).Saved = 0
			Device.DevicePara(ParaNames.BlowerState).Value = 0
			Device.DevicePara(ParaNames.BlowerState).Form = 0
			Device.DevicePara(ParaNames.BlowerState).Factory = False

			' Interval in hours, 100..1000 in steps of 50, which gives 19 positions. The default
			' 250 is three steps above Min: (250 - 100) / 50.
			Device.DevicePara(ParaNames.FilterCycle).Name = "FilterCycle"
			Device.DevicePara(ParaNames.FilterCycle).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.FilterCycle).Min = 100
			Device.DevicePara(ParaNames.FilterCycle).Max = 1000
			Device.DevicePara(ParaNames.FilterCycle).VStep = 50
			Device.DevicePara(ParaNames.FilterCycle).Convert = 1
			Device.DevicePara(ParaNames.FilterCycle).Def = 250
            Device.DevicePara(ParaNames.FilterCycle).Unit = "h"
            ' "Extern" is a third visibility value besides the two named in the field comment at
            ' the top. FilterCycle, BlowerCycle, StandByTime, BlowerTime and TherapyTime use it.
            Device.DevicePara(ParaNames.FilterCycle).Mode = "Extern"
			Device.DevicePara(ParaNames.FilterCycle).Changed = 0
			Device.DevicePara(ParaNames.FilterCycle).Saved = 250
			Device.DevicePara(ParaNames.FilterCycle).Value = 250
			Device.DevicePara(ParaNames.FilterCycle).Form = 1
			Device.DevicePara(ParaNames.FilterCycle).Factory = True

			' 5000..65000 in steps of 500 gives 121 positions: 60000 / 500 + 1. The default sits
			' at Min. Mode, Form and Factory match FilterCycle.
			Device.DevicePara(ParaNames.BlowerCycle).Name = "BlowerCycle"
            Device.DevicePara(ParaNames.BlowerCycle).DataTyp = DataTypes.Int
            Device.DevicePara(ParaNames.BlowerCycle).Min = 5000
            Device.DevicePara(ParaNames.BlowerCycle).Max = 65000
			Device.DevicePara(ParaNames.BlowerCycle).VStep = 500
			Device.DevicePara(ParaNames.BlowerCycle).Convert = 1
            Device.DevicePara(ParaNames.BlowerCycle).Def = 5000
            Device.DevicePara(ParaNames.BlowerCycle).Unit = "h"
            Device.DevicePara(ParaNames.BlowerCycle).Mode = "Extern"
			Device.DevicePara(ParaNames.BlowerCycle).Changed = 0
            Device.DevicePara(ParaNames.BlowerCycle).Saved = 5000
            Device.DevicePara(ParaNames.BlowerCycle).Value = 5000
			Device.DevicePara(ParaNames.BlowerCycle).Form = 1
			Device.DevicePara(ParaNames.BlowerCycle).Factory = True

			' StandByTime, BlowerTime and TherapyTime match field for field in range, unit, mode,
			' Form and Factory. They differ only in Name and index, so a change meant for all
			' three has to be made in each block.
			Device.DevicePara(ParaNames.StandByTime).Name = "StandByTime"
			Device.DevicePara(ParaNames.StandByTime).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.StandByTime).Min = 0
			Device.DevicePara(ParaNames.StandByTime).Max = 2147483646
			Device.DevicePara(ParaNames.StandByTime).VStep = 1
			Device.DevicePara(ParaNames.StandByTime).Convert = 1
			Device.DevicePara(ParaNames.StandByTime).Def = 0
            Device.DevicePara(ParaNames.StandByTime).Unit = "h"
            Device.DevicePara(ParaNames.StandByTime).Mode = "Extern"
			Device.DevicePara(ParaNames.StandByTime).Changed = 0
			Device.DevicePara(ParaNames.StandByTime).Saved = 0
			Device.DevicePara(ParaNames.StandByTime).Value = 0
			Device.DevicePara(ParaNames.StandByTime).Form = 1
			Device.DevicePara(ParaNames.StandByTime).Factory = False

			' Same layout as StandByTime. BlowerRealTime further down is its "Intern" counterpart.
			Device.DevicePara(ParaNames.BlowerTime).Name = "BlowerTime"
			Device.DevicePara(ParaNames.BlowerTime).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.BlowerTime).Min = 0
			Device.DevicePara(ParaNames.BlowerTime).Max = 2147483646
			Device.DevicePara(ParaNames.BlowerTime).VStep = 1
			Device.DevicePara(ParaNames.BlowerTime).Convert = 1
			Device.DevicePara(ParaNames.BlowerTime).Def = 0
            Device.DevicePara(ParaNames.BlowerTime).Unit = "h"
            Device.DevicePara(ParaNames.BlowerTime).Mode = "Extern"
			Device.DevicePara(ParaNames.BlowerTime).Changed = 0
			Device.DevicePara(ParaNames.BlowerTime).Saved = 0
			Device.DevicePara(ParaNames.BlowerTime).Value = 0
			Device.DevicePara(ParaNames.BlowerTime).Form = 1
			Device.DevicePara(ParaNames.BlowerTime).Factory = False

			' Third of the Extern hour counters, with no RealTime counterpart among these entries.
			Device.DevicePara(ParaNames.TherapyTime).Name = "TherapyTime"
            Device.DevicePara(ParaNames.TherapyTime).DataTyp = DataTypes.Int
            Device.DevicePara(ParaNames.TherapyTime).Min = 0
            Device.DevicePara(ParaNames.TherapyTime).Max = 2147483646
            Device.DevicePara(ParaNames.TherapyTime).VStep = 1
            Device.DevicePara(ParaNames.TherapyTime).Convert = 1
            Device.DevicePara(ParaNames.TherapyTime).Def = 0
            Device.DevicePara(ParaNames.TherapyTime).Unit = "h"
            Device.DevicePara(ParaNames.TherapyTime).Mode = "Extern"
            Device.DevicePara(ParaNames.TherapyTime).Changed = 0
            Device.DevicePara(ParaNames.TherapyTime).Saved = 0
            Device.DevicePara(ParaNames.TherapyTime).Value = 0
            Device.DevicePara(ParaNames.TherapyTime).Form = 1
            Device.DevicePara(ParaNames.TherapyTime).Factory = False

            ' Text entry with Max 32 and Mode "Intern", so it falls outside the "All" visibility
            ' shared by most entries. It uses Form 1 and Factory False.
            Device.DevicePara(ParaNames.SerialNumber).Name = "SerialNumber"
            Device.DevicePara(ParaNames.SerialNumber).DataTyp = DataTypes.Str
            Device.DevicePara(ParaNames.SerialNumber).Min = 0
            Device.DevicePara(ParaNames.SerialNumber).Max = 32
            Device.DevicePara(ParaNames.SerialNumber).VStep = 1
            Device.DevicePara(ParaNames.SerialNumber).Convert = 1
            Device.DevicePara(ParaNames.SerialNumber).Def = ""
            Device.DevicePara(ParaNames.SerialNumber).Unit = " "
            Device.DevicePara(ParaNames.SerialNumber).Mode = "Intern"
            Device.DevicePara(ParaNames.SerialNumber).Changed = 0
            Device.DevicePara(ParaNames.SerialNumber).Saved = ""
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            Device.DevicePara(ParaNames.SerialNumber).Form = 1
            Device.DevicePara(ParaNames.SerialNumber).Factory = False

            ' Same string layout as SerialNumber, but with Mode "All" and Form 0. That places it
            ' with the setup-form entries, while SerialNumber sits with the Form 1 entries.
            Device.DevicePara(ParaNames.IntroText).Name = "IntroText"
            Device.DevicePara(ParaNames.IntroText).DataTyp = DataTypes.Str
            Device.DevicePara(ParaNames.IntroText).Min = 0
            Device.DevicePara(ParaNames.IntroText).Max = 32
            Device.DevicePara(ParaNames.IntroText).VStep = 1
            Device.DevicePara(ParaNames.IntroText).Convert = 1
            Device.DevicePara(ParaNames.IntroText).Def = ""
            Device.DevicePara(ParaNames.IntroText).Unit = " "
            Device.DevicePara(ParaNames.IntroText).Mode = "All"
            Device.DevicePara(ParaNames.IntroText).Changed = 0
            Device.DevicePara(ParaNames.IntroText).Saved = ""
            Device.DevicePara(ParaNames.IntroText).Value = ""
            Device.DevicePara(ParaNames.IntroText).Form = 0
            Device.DevicePara(ParaNames.IntroText).Factory = False

			' A 0..1 selector with default 0. MenuTypeChangeBlocked near the end is a separate
			' Bool entry, and nothing in this method ties the two together.
			Device.DevicePara(ParaNames.MenuType).Name = "MenuType"
			Device.DevicePara(ParaNames.MenuType).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.MenuType).Min = 0
			Device.DevicePara(ParaNames.MenuType).Max = 1
			Device.DevicePara(ParaNames.MenuType).VStep = 1
			Device.DevicePara(ParaNames.MenuType).Convert = 1
            Device.DevicePara(ParaNames.MenuType).Def = 0
            Device.DevicePara(ParaNames.MenuType).Unit = ""
			Device.DevicePara(ParaNames.MenuType).Mode = "All"
			Device.DevicePara(ParaNames.MenuType).Changed = 0
			Device.DevicePara(ParaNames.MenuType).Saved = 0
			Device.DevicePara(ParaNames.MenuType).Value = 0
			Device.DevicePara(ParaNames.MenuType).Form = 0
			Device.DevicePara(ParaNames.MenuType).Factory = True

			' 10000..65000 in steps of 500 gives 111 positions: 55000 / 500 + 1. The default 17500
			' is 15 steps above Min, so it lies on the step grid. Mode is "Intern" here, while
			' FilterCycle and BlowerCycle use "Extern".
			Device.DevicePara(ParaNames.StandByCycle).Name = "StandByCycle"
			Device.DevicePara(ParaNames.StandByCycle).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.StandByCycle).Min = 10000
			Device.DevicePara(ParaNames.StandByCycle).Max = 65000
			Device.DevicePara(ParaNames.StandByCycle).VStep = 500
			Device.DevicePara(ParaNames.StandByCycle).Convert = 1
            Device.DevicePara(ParaNames.StandByCycle).Def = 17500
            Device.DevicePara(ParaNames.StandByCycle).Unit = "h"
            Device.DevicePara(ParaNames.StandByCycle).Mode = "Intern"
			Device.DevicePara(ParaNames.StandByCycle).Changed = 0
            Device.DevicePara(ParaNames.StandByCycle).Saved = 17500
            Device.DevicePara(ParaNames.StandByCycle).Value = 17500
            Device.DevicePara(ParaNames.StandByCycle).Form = 1
            Device.DevicePara(ParaNames.StandByCycle).Factory = True

            ' Intern counterpart of StandByTime. Range, unit, Form and Factory are the same; only
            ' the Mode string differs.
            Device.DevicePara(ParaNames.StandByRealTime).Name = "StandByRealTime"
            Device.DevicePara(ParaNames.StandByRealTime).DataTyp = DataTypes.Int
            Device.DevicePara(ParaNames.StandByRealTime).Min = 0
            Device.DevicePara(ParaNames.StandByRealTime).Max = 2147483646
            Device.DevicePara(ParaNames.StandByRealTime).VStep = 1
            Device.DevicePara(ParaNames.StandByRealTime).Convert = 1
            Device.DevicePara(ParaNames.StandByRealTime).Def = 0
            Device.DevicePara(ParaNames.StandByRealTime).Unit = "h"
            Device.DevicePara(ParaNames.StandByRealTime).Mode = "Intern"
            Device.DevicePara(ParaNames.StandByRealTime).Changed = 0
            Device.DevicePara(ParaNames.StandByRealTime).Saved = 0
            Device.DevicePara(ParaNames.StandByRealTime).Value = 0
            Device.DevicePara(ParaNames.StandByRealTime).Form = 1
            Device.DevicePara(ParaNames.StandByRealTime).Factory = False

            ' Intern counterpart of BlowerTime, matching it field for field except Mode.
            Device.DevicePara(ParaNames.BlowerRealTime).Name = "BlowerRealTime"
            Device.DevicePara(ParaNames.BlowerRealTime).DataTyp = DataTypes.Int
            Device.DevicePara(ParaNames.BlowerRealTime).Min = 0
            Device.DevicePara(ParaNames.BlowerRealTime).Max = 2147483646
            Device.DevicePara(ParaNames.BlowerRealTime).VStep = 1
            Device.DevicePara(ParaNames.BlowerRealTime).Convert = 1
            Device.DevicePara(ParaNames.BlowerRealTime).Def = 0
            Device.DevicePara(ParaNames.BlowerRealTime).Unit = "h"
            Device.DevicePara(ParaNames.BlowerRealTime).Mode = "Intern"
            Device.DevicePara(ParaNames.BlowerRealTime).Changed = 0
            Device.DevicePara(ParaNames.BlowerRealTime).Saved = 0
            Device.DevicePara(ParaNames.BlowerRealTime).Value = 0
            Device.DevicePara(ParaNames.BlowerRealTime).Form = 1
            Device.DevicePara(ParaNames.BlowerRealTime).Factory = False

			' Pressure entry with Convert 10, like MaskAlarmPress. The raw range 30..180 in steps
			' of 5 gives 31 positions. The default 120 is 18 steps above Min: (120 - 30) / 5.
			Device.DevicePara(ParaNames.PressureInsp).Name = "PressureInsp"
			Device.DevicePara(ParaNames.PressureInsp).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.PressureInsp).Min = 30
			Device.DevicePara(ParaNames.PressureInsp).Max = 180
			Device.DevicePara(ParaNames.PressureInsp).VStep = 5
			Device.DevicePara(ParaNames.PressureInsp).Convert = 10
			Device.DevicePara(ParaNames.PressureInsp).Def = 120
			Device.DevicePara(ParaNames.PressureInsp).Unit = "hPa"
			Device.DevicePara(ParaNames.PressureInsp).Mode = "All"
			Device.DevicePara(ParaNames.PressureInsp).Changed = 0
			Device.DevicePara(ParaNames.PressureInsp).Saved = 120
			Device.DevicePara(ParaNames.PressureInsp).Value = 120
			Device.DevicePara(ParaNames.PressureInsp).Form = 0
			Device.DevicePara(ParaNames.PressureInsp).Factory = True

			' Bounds, step, factor, unit and default are identical to PressureInsp. Nothing in
			' this method enforces any ordering between the two values.
			Device.DevicePara(ParaNames.PressureExsp).Name = "PressureExsp"
			Device.DevicePara(ParaNames.PressureExsp).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.PressureExsp).Min = 30
			Device.DevicePara(ParaNames.PressureExsp).Max = 180
			Device.DevicePara(ParaNames.PressureExsp).VStep = 5
			Device.DevicePara(ParaNames.PressureExsp).Convert = 10
			Device.DevicePara(ParaNames.PressureExsp).Def = 120
			Device.DevicePara(ParaNames.PressureExsp).Unit = "hPa"
			Device.DevicePara(ParaNames.PressureExsp).Mode = "All"
			Device.DevicePara(ParaNames.PressureExsp).Changed = 0
			Device.DevicePara(ParaNames.PressureExsp).Saved = 120
			Device.DevicePara(ParaNames.PressureExsp).Value = 120
			Device.DevicePara(ParaNames.PressureExsp).Form = 0
			Device.DevicePara(ParaNames.PressureExsp).Factory = True

			' Convert 10 with unit "s". The raw range 1..15 in steps of 1 has 15 positions, and
			' the default 3 is two steps above Min.
			Device.DevicePara(ParaNames.SlopeInsp).Name = "SlopeInsp"
			Device.DevicePara(ParaNames.SlopeInsp).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.SlopeInsp).Min = 1
			Device.DevicePara(ParaNames.SlopeInsp).Max = 15
			Device.DevicePara(ParaNames.SlopeInsp).VStep = 1
			Device.DevicePara(ParaNames.SlopeInsp).Convert = 10
			Device.DevicePara(ParaNames.SlopeInsp).Def = 3
			Device.DevicePara(ParaNames.SlopeInsp).Unit = "s"
			Device.DevicePara(ParaNames.SlopeInsp).Mode = "All"
			Device.DevicePara(ParaNames.SlopeInsp).Changed = 0
			Device.DevicePara(ParaNames.SlopeInsp).Saved = 3
			Device.DevicePara(ParaNames.SlopeInsp).Value = 3
			Device.DevicePara(ParaNames.SlopeInsp).Form = 0
			Device.DevicePara(ParaNames.SlopeInsp).Factory = True

            ' Matches SlopeInsp except that Min is 0, so the raw range has 16 positions instead of
            ' 15. A raw 0 is accepted here but not for SlopeInsp.
            Device.DevicePara(ParaNames.SlopeExsp).Name = "SlopeExsp"
            Device.DevicePara(ParaNames.SlopeExsp).DataTyp = DataTypes.Int
            Device.DevicePara(ParaNames.SlopeExsp).Min = 0
            Device.DevicePara(ParaNames.SlopeExsp).Max = 15
            Device.DevicePara(ParaNames.SlopeExsp).VStep = 1
            Device.DevicePara(ParaNames.SlopeExsp).Convert = 10
            Device.DevicePara(ParaNames.SlopeExsp).Def = 3
            Device.DevicePara(ParaNames.SlopeExsp).Unit = "s"
            Device.DevicePara(ParaNames.SlopeExsp).Mode = "All"
            Device.DevicePara(ParaNames.SlopeExsp).Changed = 0
            Device.DevicePara(ParaNames.SlopeExsp).Saved = 3
            Device.DevicePara(ParaNames.SlopeExsp).Value = 3
            Device.DevicePara(ParaNames.SlopeExsp).Form = 0
            Device.DevicePara(ParaNames.SlopeExsp).Factory = True

			' A 0..1 entry that starts at 1, in Form 0 and marked as factory.
			Device.DevicePara(ParaNames.MenuScroll).Name = "MenuScroll"
			Device.DevicePara(ParaNames.MenuScroll).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.MenuScroll).Min = 0
			Device.DevicePara(ParaNames.MenuScroll).Max = 1
			Device.DevicePara(ParaNames.MenuScroll).VStep = 1
			Device.DevicePara(ParaNames.MenuScroll).Convert = 1
			Device.DevicePara(ParaNames.MenuScroll).Def = 1
			Device.DevicePara(ParaNames.MenuScroll).Unit = " "
			Device.DevicePara(ParaNames.MenuScroll).Mode = "All"
			Device.DevicePara(ParaNames.MenuScroll).Changed = 0
			Device.DevicePara(ParaNames.MenuScroll).Saved = 1
			Device.DevicePara(ParaNames.MenuScroll).Value = 1
			Device.DevicePara(ParaNames.MenuScroll).Form = 0
			Device.DevicePara(ParaNames.MenuScroll).Factory = True

			' A 0..1 entry that starts at 0, with the same Form, Mode and Factory settings as
			' MenuScroll.
			Device.DevicePara(ParaNames.DisplayAccuracy).Name = "DisplayAccuracy"
			Device.DevicePara(ParaNames.DisplayAccuracy).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.DisplayAccuracy).Min = 0
			Device.DevicePara(ParaNames.DisplayAccuracy).Max = 1
			Device.DevicePara(ParaNames.DisplayAccuracy).VStep = 1
			Device.DevicePara(ParaNames.DisplayAccuracy).Convert = 1
			Device.DevicePara(ParaNames.DisplayAccuracy).Def = 0
			Device.DevicePara(ParaNames.DisplayAccuracy).Unit = " "
			Device.DevicePara(ParaNames.DisplayAccuracy).Mode = "All"
			Device.DevicePara(ParaNames.DisplayAccuracy).Changed = 0
			Device.DevicePara(ParaNames.DisplayAccuracy).Saved = 0
			Device.DevicePara(ParaNames.DisplayAccuracy).Value = 0
			Device.DevicePara(ParaNames.DisplayAccuracy).Form = 0
			Device.DevicePara(ParaNames.DisplayAccuracy).Factory = True

			' Range 1..5 with the default 3 in the middle, so two steps are available on each
			' side. Factory is False, unlike the neighbouring Form 0 entries.
			Device.DevicePara(ParaNames.Trigger).Name = "Trigger"
			Device.DevicePara(ParaNames.Trigger).DataTyp = DataTypes.Str
			Device.DevicePara(ParaNames.Trigger).Min = 1
			Device.DevicePara(ParaNames.Trigger).Max = 5
			Device.DevicePara(ParaNames.Trigger).VStep = 1
			Device.DevicePara(ParaNames.Trigger).Convert = 1
			Device.DevicePara(ParaNames.Trigger).Def = 3
			Device.DevicePara(ParaNames.Trigger).Unit = " "
			Device.DevicePara(ParaNames.Trigger).Mode = "All"
			Device.DevicePara(ParaNames.Trigger).Changed = 0
			Device.DevicePara(ParaNames.Trigger).Saved = 3
			Device.DevicePara(ParaNames.Trigger).Value = 3
			Device.DevicePara(ParaNames.Trigger).Form = 0
			Device.DevicePara(ParaNames.Trigger).Factory = False

			' A 0..1 entry that starts at 0. Nothing in this method links it to HeatingStep or
			' HeatingState.
			Device.DevicePara(ParaNames.HeatingDisplay).Name = "HeatingDisplay"
			Device.DevicePara(ParaNames.HeatingDisplay).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.HeatingDisplay).Min = 0
			Device.DevicePara(ParaNames.HeatingDisplay).Max = 1
			Device.DevicePara(ParaNames.HeatingDisplay).VStep = 1
			Device.DevicePara(ParaNames.HeatingDisplay).Convert = 1
			Device.DevicePara(ParaNames.HeatingDisplay).Def = 0
			Device.DevicePara(ParaNames.HeatingDisplay).Unit = " "
			Device.DevicePara(ParaNames.HeatingDisplay).Mode = "All"
			Device.DevicePara(ParaNames.HeatingDisplay).Changed = 0
			Device.DevicePara(ParaNames.HeatingDisplay).Saved = 0
			Device.DevicePara(ParaNames.HeatingDisplay).Value = 0
			Device.DevicePara(ParaNames.HeatingDisplay).Form = 0
			Device.DevicePara(ParaNames.HeatingDisplay).Factory = True

			' Unit "bpm", 5..30 in steps of 1, which gives 26 positions. The default 10 is five
			' steps above Min.
			Device.DevicePara(ParaNames.Frequency).Name = "Frequency"
			Device.DevicePara(ParaNames.Frequency).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.Frequency).Min = 5
			Device.DevicePara(ParaNames.Frequency).Max = 30
			Device.DevicePara(ParaNames.Frequency).VStep = 1
			Device.DevicePara(ParaNames.Frequency).Convert = 1
			Device.DevicePara(ParaNames.Frequency).Def = 10
			Device.DevicePara(ParaNames.Frequency).Unit = "bpm"
			Device.DevicePara(ParaNames.Frequency).Mode = "All"
			Device.DevicePara(ParaNames.Frequency).Changed = 0
			Device.DevicePara(ParaNames.Frequency).Saved = 10
			Device.DevicePara(ParaNames.Frequency).Value = 10
			Device.DevicePara(ParaNames.Frequency).Form = 0
			Device.DevicePara(ParaNames.Frequency).Factory = True

			' Percent from 20 to 80 in steps of 1, which gives 61 positions, with default 30. No
			' field here is derived from Frequency or the pressure entries.
			Device.DevicePara(ParaNames.InspirationPerCent).Name = "InspirationPerCent"
			Device.DevicePara(ParaNames.InspirationPerCent).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.InspirationPerCent).Min = 20
			Device.DevicePara(ParaNames.InspirationPerCent).Max = 80
			Device.DevicePara(ParaNames.InspirationPerCent).VStep = 1
			Device.DevicePara(ParaNames.InspirationPerCent).Convert = 1
			Device.DevicePara(ParaNames.InspirationPerCent).Def = 30
			Device.DevicePara(ParaNames.InspirationPerCent).Unit = "%"
			Device.DevicePara(ParaNames.InspirationPerCent).Mode = "All"
			Device.DevicePara(ParaNames.InspirationPerCent).Changed = 0
			Device.DevicePara(ParaNames.InspirationPerCent).Saved = 30
			Device.DevicePara(ParaNames.InspirationPerCent).Value = 30
			Device.DevicePara(ParaNames.InspirationPerCent).Form = 0
			Device.DevicePara(ParaNames.InspirationPerCent).Factory = True

			' Seconds 0..20 in steps of 1, with default 5.
			Device.DevicePara(ParaNames.DelayTime).Name = "DelayTime"
			Device.DevicePara(ParaNames.DelayTime).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.DelayTime).Min = 0
			Device.DevicePara(ParaNames.DelayTime).Max = 20
			Device.DevicePara(ParaNames.DelayTime).VStep = 1
			Device.DevicePara(ParaNames.DelayTime).Convert = 1
			Device.DevicePara(ParaNames.DelayTime).Def = 5
			Device.DevicePara(ParaNames.DelayTime).Unit = "s"
			Device.DevicePara(ParaNames.DelayTime).Mode = "All"
			Device.DevicePara(ParaNames.DelayTime).Changed = 0
			Device.DevicePara(ParaNames.DelayTime).Saved = 5
			Device.DevicePara(ParaNames.DelayTime).Value = 5
			Device.DevicePara(ParaNames.DelayTime).Form = 0
			Device.DevicePara(ParaNames.DelayTime).Factory = True

			' A 0..1 entry that starts at 0. It is separate from HeatingStep and HeatingDisplay
			' above, and this method sets no dependency among the three.
			Device.DevicePara(ParaNames.HeatingState).Name = "HeatingState"
			Device.DevicePara(ParaNames.HeatingState).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.HeatingState).Min = 0
			Device.DevicePara(ParaNames.HeatingState).Max = 1
			Device.DevicePara(ParaNames.HeatingState).VStep = 1
			Device.DevicePara(ParaNames.HeatingState).Convert = 1
			Device.DevicePara(ParaNames.HeatingState).Def = 0
			Device.DevicePara(ParaNames.HeatingState).Unit = " "
			Device.DevicePara(ParaNames.HeatingState).Mode = "All"
			Device.DevicePara(ParaNames.HeatingState).Changed = 0
			Device.DevicePara(ParaNames.HeatingState).Saved = 0
			Device.DevicePara(ParaNames.HeatingState).Value = 0
			Device.DevicePara(ParaNames.HeatingState).Form = 0
			Device.DevicePara(ParaNames.HeatingState).Factory = True

			' Minutes 0..255 in steps of 1, with default 10. 255 is the full range of one unsigned
			' byte, one more than the Max used for Mode and Language.
			Device.DevicePara(ParaNames.BlockGate).Name = "BlockGate"
			Device.DevicePara(ParaNames.BlockGate).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.BlockGate).Min = 0
			Device.DevicePara(ParaNames.BlockGate).Max = 255
			Device.DevicePara(ParaNames.BlockGate).VStep = 1
			Device.DevicePara(ParaNames.BlockGate).Convert = 1
			Device.DevicePara(ParaNames.BlockGate).Def = 10
			Device.DevicePara(ParaNames.BlockGate).Unit = "min"
			Device.DevicePara(ParaNames.BlockGate).Mode = "All"
			Device.DevicePara(ParaNames.BlockGate).Changed = 0
			Device.DevicePara(ParaNames.BlockGate).Saved = 10
			Device.DevicePara(ParaNames.BlockGate).Value = 10
			Device.DevicePara(ParaNames.BlockGate).Form = 0
			Device.DevicePara(ParaNames.BlockGate).Factory = True

			' A 0..1 entry that starts at 1, like LCD and MenuScroll.
			Device.DevicePara(ParaNames.BlockTMode).Name = "BlockTMode"
			Device.DevicePara(ParaNames.BlockTMode).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.BlockTMode).Min = 0
			Device.DevicePara(ParaNames.BlockTMode).Max = 1
			Device.DevicePara(ParaNames.BlockTMode).VStep = 1
			Device.DevicePara(ParaNames.BlockTMode).Convert = 1
			Device.DevicePara(ParaNames.BlockTMode).Def = 1
			Device.DevicePara(ParaNames.BlockTMode).Unit = " "
			Device.DevicePara(ParaNames.BlockTMode).Mode = "All"
			Device.DevicePara(ParaNames.BlockTMode).Changed = 0
			Device.DevicePara(ParaNames.BlockTMode).Saved = 1
			Device.DevicePara(ParaNames.BlockTMode).Value = 1
			Device.DevicePara(ParaNames.BlockTMode).Form = 0
			Device.DevicePara(ParaNames.BlockTMode).Factory = True

			' Starts at 0. Nothing in this method changes it after this block.
			Device.DevicePara(ParaNames.IsBiLevel).Name = "IsBiLevel"
			Device.DevicePara(ParaNames.IsBiLevel).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.IsBiLevel).Min = 0
			Device.DevicePara(ParaNames.IsBiLevel).Max = 1
			Device.DevicePara(ParaNames.IsBiLevel).VStep = 1
			Device.DevicePara(ParaNames.IsBiLevel).Convert = 1
			Device.DevicePara(ParaNames.IsBiLevel).Def = 0
			Device.DevicePara(ParaNames.IsBiLevel).Unit = " "
			Device.DevicePara(ParaNames.IsBiLevel).Mode = "All"
			Device.DevicePara(ParaNames.IsBiLevel).Changed = 0
			Device.DevicePara(ParaNames.IsBiLevel).Saved = 0
			Device.DevicePara(ParaNames.IsBiLevel).Value = 0
			Device.DevicePara(ParaNames.IsBiLevel).Form = 0
			Device.DevicePara(ParaNames.IsBiLevel).Factory = True

			' 0..65535 spans the full unsigned 16-bit range. The default 242 is a plain number
			' here, with nothing in this method deriving it.
			Device.DevicePara(ParaNames.TxtOffset).Name = "TxtOffset"
			Device.DevicePara(ParaNames.TxtOffset).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.TxtOffset).Min = 0
			Device.DevicePara(ParaNames.TxtOffset).Max = 65535
			Device.DevicePara(ParaNames.TxtOffset).VStep = 1
			Device.DevicePara(ParaNames.TxtOffset).Convert = 1
			Device.DevicePara(ParaNames.TxtOffset).Def = 242
			Device.DevicePara(ParaNames.TxtOffset).Unit = " "
			Device.DevicePara(ParaNames.TxtOffset).Mode = "All"
			Device.DevicePara(ParaNames.TxtOffset).Changed = 0
			Device.DevicePara(ParaNames.TxtOffset).Saved = 242
			Device.DevicePara(ParaNames.TxtOffset).Value = 242
			Device.DevicePara(ParaNames.TxtOffset).Form = 0
			Device.DevicePara(ParaNames.TxtOffset).Factory = True
			
			' From here through WeekDay, every date and time entry uses Form 1 and Factory False.
			' Each starts at its Min: day 1, month 1, year 0, hour, minute and second 0, weekday
			' 1. Each range is checked on its own, so the fields are not validated against each
			' other.
			Device.DevicePara(ParaNames.DateDay).Name = "DateDay"
			Device.DevicePara(ParaNames.DateDay).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.DateDay).Min = 1
			Device.DevicePara(ParaNames.DateDay).Max = 31
			Device.DevicePara(ParaNames.DateDay).VStep = 1
			Device.DevicePara(ParaNames.DateDay).Convert = 1
			Device.DevicePara(ParaNames.DateDay).Def = 1
			Device.DevicePara(ParaNames.DateDay).Unit = " "
			Device.DevicePara(ParaNames.DateDay).Mode = "All"
			Device.DevicePara(ParaNames.DateDay).Changed = 0
			Device.DevicePara(ParaNames.DateDay).Saved = 1
			Device.DevicePara(ParaNames.DateDay).Value = 1
			Device.DevicePara(ParaNames.DateDay).Form = 1
			Device.DevicePara(ParaNames.DateDay).Factory = False

			' Month 1..12, starting at 1 like DateDay.
			Device.DevicePara(ParaNames.DateMonth).Name = "DateMonth"
			Device.DevicePara(ParaNames.DateMonth).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.DateMonth).Min = 1
			Device.DevicePara(ParaNames.DateMonth).Max = 12
			Device.DevicePara(ParaNames.DateMonth).VStep = 1
			Device.DevicePara(ParaNames.DateMonth).Convert = 1
			Device.DevicePara(ParaNames.DateMonth).Def = 1
			Device.DevicePara(ParaNames.DateMonth).Unit = " "
			Device.DevicePara(ParaNames.DateMonth).Mode = "All"
			Device.DevicePara(ParaNames.DateMonth).Changed = 0
			Device.DevicePara(ParaNames.DateMonth).Saved = 1
			Device.DevicePara(ParaNames.DateMonth).Value = 1
			Device.DevicePara(ParaNames.DateMonth).Form = 1
			Device.DevicePara(ParaNames.DateMonth).Factory = False

			' Year 0..9998 with default 0. The bound is a literal, not derived from any other
			' field.
			Device.DevicePara(ParaNames.DateYear).Name = "DateYear"
			Device.DevicePara(ParaNames.DateYear).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.DateYear).Min = 0
			Device.DevicePara(ParaNames.DateYear).Max = 9998
			Device.DevicePara(ParaNames.DateYear).VStep = 1
			Device.DevicePara(ParaNames.DateYear).Convert = 1
			Device.DevicePara(ParaNames.DateYear).Def = 0
			Device.DevicePara(ParaNames.DateYear).Unit = " "
			Device.DevicePara(ParaNames.DateYear).Mode = "All"
			Device.DevicePara(ParaNames.DateYear).Changed = 0
			Device.DevicePara(ParaNames.DateYear).Saved = 0
			Device.DevicePara(ParaNames.DateYear).Value = 0
			Device.DevicePara(ParaNames.DateYear).Form = 1
			Device.DevicePara(ParaNames.DateYear).Factory = False

			' Same 0..23 range as AlarmClockHour, but with a blank unit, Form 1 and Factory False.
			Device.DevicePara(ParaNames.TimeHour).Name = "TimeHour"
			Device.DevicePara(ParaNames.TimeHour).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.TimeHour).Min = 0
			Device.DevicePara(ParaNames.TimeHour).Max = 23
			Device.DevicePara(ParaNames.TimeHour).VStep = 1
			Device.DevicePara(ParaNames.TimeHour).Convert = 1
			Device.DevicePara(ParaNames.TimeHour).Def = 0
			Device.DevicePara(ParaNames.TimeHour).Unit = " "
			Device.DevicePara(ParaNames.TimeHour).Mode = "All"
			Device.DevicePara(ParaNames.TimeHour).Changed = 0
			Device.DevicePara(ParaNames.TimeHour).Saved = 0
			Device.DevicePara(ParaNames.TimeHour).Value = 0
			Device.DevicePara(ParaNames.TimeHour).Form = 1
			Device.DevicePara(ParaNames.TimeHour).Factory = False

			' Same 0..59 range as AlarmClockMinute, with a blank unit instead of "min".
			Device.DevicePara(ParaNames.TimeMinute).Name = "TimeMinute"
			Device.DevicePara(ParaNames.TimeMinute).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.TimeMinute).Min = 0
			Device.DevicePara(ParaNames.TimeMinute).Max = 59
			Device.DevicePara(ParaNames.TimeMinute).VStep = 1
			Device.DevicePara(ParaNames.TimeMinute).Convert = 1
			Device.DevicePara(ParaNames.TimeMinute).Def = 0
			Device.DevicePara(ParaNames.TimeMinute).Unit = " "
			Device.DevicePara(ParaNames.TimeMinute).Mode = "All"
			Device.DevicePara(ParaNames.TimeMinute).Changed = 0
			Device.DevicePara(ParaNames.TimeMinute).Saved = 0
			Device.DevicePara(ParaNames.TimeMinute).Value = 0
			Device.DevicePara(ParaNames.TimeMinute).Form = 1
			Device.DevicePara(ParaNames.TimeMinute).Factory = False

			' Seconds 0..59. It completes the hour-minute-second group that starts at TimeHour.
			Device.DevicePara(ParaNames.TimeSecond).Name = "TimeSecond"
			Device.DevicePara(ParaNames.TimeSecond).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.TimeSecond).Min = 0
			Device.DevicePara(ParaNames.TimeSecond).Max = 59
			Device.DevicePara(ParaNames.TimeSecond).VStep = 1
			Device.DevicePara(ParaNames.TimeSecond).Convert = 1
			Device.DevicePara(ParaNames.TimeSecond).Def = 0
			Device.DevicePara(ParaNames.TimeSecond).Unit = " "
			Device.DevicePara(ParaNames.TimeSecond).Mode = "All"
			Device.DevicePara(ParaNames.TimeSecond).Changed = 0
			Device.DevicePara(ParaNames.TimeSecond).Saved = 0
			Device.DevicePara(ParaNames.TimeSecond).Value = 0
			Device.DevicePara(ParaNames.TimeSecond).Form = 1
			Device.DevicePara(ParaNames.TimeSecond).Factory = False

			' Day of week 1..7 with default 1. Min is 1, so 0 lies outside the range.
			Device.DevicePara(ParaNames.WeekDay).Name = "WeekDay"
			Device.DevicePara(ParaNames.WeekDay).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.WeekDay).Min = 1
			Device.DevicePara(ParaNames.WeekDay).Max = 7
			Device.DevicePara(ParaNames.WeekDay).VStep = 1
			Device.DevicePara(ParaNames.WeekDay).Convert = 1
			Device.DevicePara(ParaNames.WeekDay).Def = 1
			Device.DevicePara(ParaNames.WeekDay).Unit = " "
			Device.DevicePara(ParaNames.WeekDay).Mode = "All"
			Device.DevicePara(ParaNames.WeekDay).Changed = 0
			Device.DevicePara(ParaNames.WeekDay).Saved = 1
			Device.DevicePara(ParaNames.WeekDay).Value = 1
			Device.DevicePara(ParaNames.WeekDay).Form = 1
			Device.DevicePara(ParaNames.WeekDay).Factory = False

			' Minutes 0..60 in steps of 1, which gives 61 positions, with default 0.
			Device.DevicePara(ParaNames.SoftStartTime).Name = "SoftStartTime"
			Device.DevicePara(ParaNames.SoftStartTime).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.SoftStartTime).Min = 0
			Device.DevicePara(ParaNames.SoftStartTime).Max = 60
			Device.DevicePara(ParaNames.SoftStartTime).VStep = 1
			Device.DevicePara(ParaNames.SoftStartTime).Convert = 1
			Device.DevicePara(ParaNames.SoftStartTime).Def = 0
			Device.DevicePara(ParaNames.SoftStartTime).Unit = "min"
			Device.DevicePara(ParaNames.SoftStartTime).Mode = "All"
			Device.DevicePara(ParaNames.SoftStartTime).Changed = 0
			Device.DevicePara(ParaNames.SoftStartTime).Saved = 0
			Device.DevicePara(ParaNames.SoftStartTime).Value = 0
			Device.DevicePara(ParaNames.SoftStartTime).Form = 0
			Device.DevicePara(ParaNames.SoftStartTime).Factory = True

			' A 0..1 entry that starts at 0, paired by name with SoftStartTime. Both start at 0.
			Device.DevicePara(ParaNames.SoftStartState).Name = "SoftStartState"
			Device.DevicePara(ParaNames.SoftStartState).DataTyp = DataTypes.Int
			Device.DevicePara(ParaNames.SoftStartState).Min = 0
			Device.DevicePara(ParaNames.SoftStartState).Max = 1
			Device.DevicePara(ParaNames.SoftStartState).VStep = 1
			Device.DevicePara(ParaNames.SoftStartState).Convert = 1
			Device.DevicePara(ParaNames.SoftStartState).Def = 0
			Device.DevicePara(ParaNames.SoftStartState).Unit = " "
			Device.DevicePara(ParaNames.SoftStartState).Mode = "All"
			Device.DevicePara(ParaNames.SoftStartState).Changed = 0
			Device.DevicePara(ParaNames.SoftStartState).Saved = 0
			Device.DevicePara(ParaNames.SoftStartState).Value = 0
			Device.DevicePara(ParaNames.SoftStartState).Form = 0
			Device.DevicePara(ParaNames.SoftStartState).Factory = True


            ' First of three Bool entries. Def, Saved and Value take False, while Min and Max stay
            ' the numbers 0 and 1 and Changed stays the numeric 0 used everywhere else. All three
            ' use Form 1, Mode "All" and Factory True.
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Name = "MenuTypeChangeBlocked"
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).DataTyp = DataTypes.Bool
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Min = 0
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Max = 1
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).VStep = 1
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Convert = 1
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Def = False
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Unit = ""
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Mode = "All"
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Changed = 0
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Saved = False
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Value = False
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Form = 1
            Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Factory = True

            ' Same Bool layout as MenuTypeChangeBlocked. It starts False.
            Device.DevicePara(ParaNames.SaveMenuPermanent).Name = "SaveMenuPermanent"
            Device.DevicePara(ParaNames.SaveMenuPermanent).DataTyp = DataTypes.Bool
            Device.DevicePara(ParaNames.SaveMenuPermanent).Min = 0
            Device.DevicePara(ParaNames.SaveMenuPermanent).Max = 1
            Device.DevicePara(ParaNames.SaveMenuPermanent).VStep = 1
            Device.DevicePara(ParaNames.SaveMenuPermanent).Convert = 1
            Device.DevicePara(ParaNames.SaveMenuPermanent).Def = False
            Device.DevicePara(ParaNames.SaveMenuPermanent).Unit = ""
            Device.DevicePara(ParaNames.SaveMenuPermanent).Mode = "All"
            Device.DevicePara(ParaNames.SaveMenuPermanent).Changed = 0
            Device.DevicePara(ParaNames.SaveMenuPermanent).Saved = False
            Device.DevicePara(ParaNames.SaveMenuPermanent).Value = False
            Device.DevicePara(ParaNames.SaveMenuPermanent).Form = 1
            Device.DevicePara(ParaNames.SaveMenuPermanent).Factory = True

            ' Same Bool layout as the two before it. Permanent and Temporary both start False, so
            ' neither is set in a freshly built table.
            Device.DevicePara(ParaNames.SaveMenuTemporary).Name = "SaveMenuTemporary"
            Device.DevicePara(ParaNames.SaveMenuTemporary).DataTyp = DataTypes.Bool
            Device.DevicePara(ParaNames.SaveMenuTemporary).Min = 0
            Device.DevicePara(ParaNames.SaveMenuTemporary).Max = 1
            Device.DevicePara(ParaNames.SaveMenuTemporary).VStep = 1
            Device.DevicePara(ParaNames.SaveMenuTemporary).Convert = 1
            Device.DevicePara(ParaNames.SaveMenuTemporary).Def = False
            Device.DevicePara(ParaNames.SaveMenuTemporary).Unit = ""
            Device.DevicePara(ParaNames.SaveMenuTemporary).Mode = "All"
            Device.DevicePara(ParaNames.SaveMenuTemporary).Changed = 0
            Device.DevicePara(ParaNames.SaveMenuTemporary).Saved = False
            Device.DevicePara(ParaNames.SaveMenuTemporary).Value = False
            Device.DevicePara(ParaNames.SaveMenuTemporary).Form = 1
            Device.DevicePara(ParaNames.SaveMenuTemporary).Factory = True


		End Sub
End Class
