Imports System.Text
Imports ObdeRa.Deklarationen.ParaNames
Imports Tools

Partial Public Class ParaNameCollection

   ''' <summary>
   ''' Rebuilds the whole parameter table from scratch. Each entry gets its name, data type, limits,
   ''' step, unit divisor, default, saved and current value, visibility mode, Form and factory flag.
   ''' Anything already in Device.DevicePara is lost, so run this before any value is read from or
   ''' written to a device, not after. Entries are addressed by the index constants imported from
   ''' ParaNames, not by position. That makes the order of the blocks free, but two blocks must
   ''' never use the same constant, because the later one silently overwrites the earlier one.
   ''' </summary>
   Public Sub initializeAutoParameter()
      ' ReDim without Preserve throws away the whole array, including any values read from a
      ' device earlier, and allocates indexes 0 to ParameterCountAuto, which is ParameterCountAuto
      ' + 1 slots. Every ParaNames index used below must be at most ParameterCountAuto, or its
      ' first assignment throws IndexOutOfRangeException. A slot no block below fills keeps the
      ' default of the element type.
      ReDim Device.DevicePara(ParameterCountAuto)


      ' The Name string here is spelled exactly like the index constant StartPress, but Name and
      ' index are separate keys. Further down, some entries store a Name that differs from their
      ' constant. Code that looks entries up by Name must therefore use the stored string, and
      ' code that uses the index must use the constant.
      Device.DevicePara(StartPress).Name = "StartPress"
      ' DataTypes.Int marks Def, Saved and Value as whole numbers on the same stored scale as Min
      ' and Max. That scale is the one before any division by Convert, so 600 here, not 6.
      Device.DevicePara(StartPress).DataTyp = Device.DataTypes.Int
      ' Min and Max are on the stored scale. A range check against them must use the stored
      ' number, 400 here, and not the displayed 4 hPa. Mixing the two scales would reject every
      ' valid setting.
      Device.DevicePara(StartPress).Min = 400
      ' Max 1800 lies on the grid itself: (1800 - 400) / 50 = 28 with no remainder, so the last
      ' step lands exactly on Max. A new Max for a stepped entry should keep (Max - Min) Mod VStep
      ' = 0, or the top value cannot be reached by stepping.
      Device.DevicePara(StartPress).Max = 1800
      ' Allowed values run from Min in steps of VStep: 400, 450 and so on up to 1800, which is
      ' (1800 - 400) / 50 + 1 = 29 settings. Def, Saved and Value all sit on this grid. A new
      ' default must satisfy (Def - Min) Mod VStep = 0.
      Device.DevicePara(StartPress).VStep = 50
      ' Convert 100 turns the stored number into hPa. The range 400 to 1800 is 4 to 18 hPa, the
      ' step of 50 is 0.5 hPa, and the default 600 is 6 hPa.
      Device.DevicePara(StartPress).Convert = 100
      ' 600 lies on the grid, since (600 - 400) / 50 = 4. The default is therefore the fifth
      ' selectable setting counting from Min, which is 4 hPa plus four steps of 0.5 hPa.
      Device.DevicePara(StartPress).Def = 600
      ' Unit is a plain label string, set apart from Convert. Editing the text does not change
      ' Min, Max, Def, Saved, Value or the scaling number in Convert.
      Device.DevicePara(StartPress).Unit = "hPa"
      ' This table uses exactly three Mode strings: "All", "Extern" and "Intern". Reuse one of
      ' these spellings for a new entry.
      Device.DevicePara(StartPress).Mode = "All"
      ' Every entry starts with Changed set to 0 right after the table is built.
      Device.DevicePara(StartPress).Changed = 0
      ' Saved and Value are both given the same 600 as Def. Right after this method returns, the
      ' default, saved and current value of this entry therefore agree.
      Device.DevicePara(StartPress).Saved = 600
      Device.DevicePara(StartPress).Value = 600
      ' Form is 0 for this pressure entry. The counters, cycles, clock and display timers further
      ' down mostly use 1. This method assigns no Form value other than 0 or 1.
      Device.DevicePara(StartPress).Form = 0
      ' Factory is True here, as it is for every entry in this table whose Unit is "hPa".
      Device.DevicePara(StartPress).Factory = True

      ' MinPress has exactly the same limits, step, scaling, Unit, Mode, Form and Factory as
      ' StartPress; only Name and the default differ. A change to the shared 4 to 18 hPa range
      ' therefore has to be repeated in each of these blocks by hand, because nothing links them.
      Device.DevicePara(MinPress).Name = "MinPress"
      Device.DevicePara(MinPress).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MinPress).Min = 400
      Device.DevicePara(MinPress).Max = 1800
      Device.DevicePara(MinPress).VStep = 50
      Device.DevicePara(MinPress).Convert = 100
      ' Def 400 equals Min, so the default is the lowest grid point, 4 hPa. Saved and Value start
      ' there too.
      Device.DevicePara(MinPress).Def = 400
      Device.DevicePara(MinPress).Unit = "hPa"
      Device.DevicePara(MinPress).Mode = "All"
      Device.DevicePara(MinPress).Changed = 0
      Device.DevicePara(MinPress).Saved = 400
      Device.DevicePara(MinPress).Value = 400
      Device.DevicePara(MinPress).Form = 0
      Device.DevicePara(MinPress).Factory = True

      ' MaxPress again uses the StartPress limits and the 50-unit grid. Its default of 1000 sits
      ' (1000 - 400) / 50 = 12 steps above Min.
      Device.DevicePara(MaxPress).Name = "MaxPress"
      Device.DevicePara(MaxPress).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MaxPress).Min = 400
      Device.DevicePara(MaxPress).Max = 1800
      Device.DevicePara(MaxPress).VStep = 50
      Device.DevicePara(MaxPress).Convert = 100
      ' StartPress, MinPress and MaxPress share the 4 to 18 hPa range. Their defaults are 6, 4 and
      ' 10 hPa. The limits here do not tie the three values to each other.
      Device.DevicePara(MaxPress).Def = 1000
      Device.DevicePara(MaxPress).Unit = "hPa"
      Device.DevicePara(MaxPress).Mode = "All"
      Device.DevicePara(MaxPress).Changed = 0
      Device.DevicePara(MaxPress).Saved = 1000
      Device.DevicePara(MaxPress).Value = 1000
      Device.DevicePara(MaxPress).Form = 0
      Device.DevicePara(MaxPress).Factory = True

      ' The APAP soft pressure shares the 400 to 1800 grid with the three pressures above. It
      ' starts at the floor, 400, rather than at 600 like StartPress.
      Device.DevicePara(SoftPressAPAP).Name = "SoftPressAPAP"
      Device.DevicePara(SoftPressAPAP).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SoftPressAPAP).Min = 400
      Device.DevicePara(SoftPressAPAP).Max = 1800
      Device.DevicePara(SoftPressAPAP).VStep = 50
      Device.DevicePara(SoftPressAPAP).Convert = 100
      Device.DevicePara(SoftPressAPAP).Def = 400
      Device.DevicePara(SoftPressAPAP).Unit = "hPa"
      Device.DevicePara(SoftPressAPAP).Mode = "All"
      Device.DevicePara(SoftPressAPAP).Changed = 0
      Device.DevicePara(SoftPressAPAP).Saved = 400
      Device.DevicePara(SoftPressAPAP).Value = 400
      Device.DevicePara(SoftPressAPAP).Form = 0
      Device.DevicePara(SoftPressAPAP).Factory = True

      ' The CPAP soft pressure copies the APAP one: same limits, grid, scaling and default of 400.
      ' Each has its own index and slot, so changing one block leaves the other untouched.
      Device.DevicePara(SoftPressCPAP).Name = "SoftPressCPAP"
      Device.DevicePara(SoftPressCPAP).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SoftPressCPAP).Min = 400
      Device.DevicePara(SoftPressCPAP).Max = 1800
      Device.DevicePara(SoftPressCPAP).VStep = 50
      Device.DevicePara(SoftPressCPAP).Convert = 100
      Device.DevicePara(SoftPressCPAP).Def = 400
      Device.DevicePara(SoftPressCPAP).Unit = "hPa"
      Device.DevicePara(SoftPressCPAP).Mode = "All"
      Device.DevicePara(SoftPressCPAP).Changed = 0
      Device.DevicePara(SoftPressCPAP).Saved = 400
      Device.DevicePara(SoftPressCPAP).Value = 400
      Device.DevicePara(SoftPressCPAP).Form = 0
      Device.DevicePara(SoftPressCPAP).Factory = True

      ' PressCPAP uses the same 400 to 1800 grid with its 29 settings. It also defaults to the
      ' lowest of them, 400, which is 4 hPa.
      Device.DevicePara(PressCPAP).Name = "PressCPAP"
      Device.DevicePara(PressCPAP).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PressCPAP).Min = 400
      Device.DevicePara(PressCPAP).Max = 1800
      Device.DevicePara(PressCPAP).VStep = 50
      Device.DevicePara(PressCPAP).Convert = 100
      Device.DevicePara(PressCPAP).Def = 400
      Device.DevicePara(PressCPAP).Unit = "hPa"
      Device.DevicePara(PressCPAP).Mode = "All"
      Device.DevicePara(PressCPAP).Changed = 0
      Device.DevicePara(PressCPAP).Saved = 400
      Device.DevicePara(PressCPAP).Value = 400
      Device.DevicePara(PressCPAP).Form = 0
      Device.DevicePara(PressCPAP).Factory = True

      ' PressStep is a plain level number with VStep 1 and Convert 1. The stored value and the
      ' shown value are the same number, so a stored 3 is shown as 3.
      Device.DevicePara(PressStep).Name = "PressStep"
      Device.DevicePara(PressStep).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PressStep).Min = 1
      ' Five levels, 1 to 5, with no unit conversion. The default is 3.
      Device.DevicePara(PressStep).Max = 5
      Device.DevicePara(PressStep).VStep = 1
      Device.DevicePara(PressStep).Convert = 1
      Device.DevicePara(PressStep).Def = 3
      ' Unit is a single space here but an empty string on several other entries. Code that tests
      ' for "no unit" by comparing with "" treats " " as a unit. Keep the existing spelling of
      ' each entry unless every such comparison is checked.
      Device.DevicePara(PressStep).Unit = " "
      Device.DevicePara(PressStep).Mode = "All"
      Device.DevicePara(PressStep).Changed = 0
      Device.DevicePara(PressStep).Saved = 3
      Device.DevicePara(PressStep).Value = 3
      Device.DevicePara(PressStep).Form = 0
      Device.DevicePara(PressStep).Factory = True

      ' SoftStartTime with Min 0, Max 60 and VStep 1 gives 61 settings, 0 included. Because
      ' Convert is 1, a stored 15 is shown as 15 min.
      Device.DevicePara(SoftStartTime).Name = "SoftStartTime"
      Device.DevicePara(SoftStartTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SoftStartTime).Min = 0
      ' 0 to 60 min in whole minutes. 0 is the default.
      Device.DevicePara(SoftStartTime).Max = 60
      Device.DevicePara(SoftStartTime).VStep = 1
      Device.DevicePara(SoftStartTime).Convert = 1
      Device.DevicePara(SoftStartTime).Def = 0
      Device.DevicePara(SoftStartTime).Unit = "min"
      Device.DevicePara(SoftStartTime).Mode = "All"
      Device.DevicePara(SoftStartTime).Changed = 0
      Device.DevicePara(SoftStartTime).Saved = 0
      Device.DevicePara(SoftStartTime).Value = 0
      Device.DevicePara(SoftStartTime).Form = 0
      Device.DevicePara(SoftStartTime).Factory = True

      Device.DevicePara(MaskTestTime).Name = "MaskTestTime"
      Device.DevicePara(MaskTestTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MaskTestTime).Min = 0
      ' Max 90 lies on the 5-unit grid itself, since (90 - 0) / 5 = 18 steps from Min.
      Device.DevicePara(MaskTestTime).Max = 90
      ' A step of 5 across 0 to 90 s gives 19 settings, with 0 as the default.
      Device.DevicePara(MaskTestTime).VStep = 5
      Device.DevicePara(MaskTestTime).Convert = 1
      Device.DevicePara(MaskTestTime).Def = 0
      Device.DevicePara(MaskTestTime).Unit = "s"
      Device.DevicePara(MaskTestTime).Mode = "All"
      Device.DevicePara(MaskTestTime).Changed = 0
      Device.DevicePara(MaskTestTime).Saved = 0
      Device.DevicePara(MaskTestTime).Value = 0
      Device.DevicePara(MaskTestTime).Form = 0
      Device.DevicePara(MaskTestTime).Factory = True

      ' MaskAlarmState is an on or off setting typed Int with the range 0 to 1, not Bool. Its Def,
      ' Saved and Value are therefore the numbers 0 or 1. The Bool entries further down hold False
      ' instead, so the two kinds cannot be compared directly.
      Device.DevicePara(MaskAlarmState).Name = "MaskAlarmState"
      Device.DevicePara(MaskAlarmState).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MaskAlarmState).Min = 0
      Device.DevicePara(MaskAlarmState).Max = 1
      Device.DevicePara(MaskAlarmState).VStep = 1
      Device.DevicePara(MaskAlarmState).Convert = 1
      ' Def 1 is the upper of the two allowed values, so this entry starts at 1. Saved and Value
      ' repeat that 1.
      Device.DevicePara(MaskAlarmState).Def = 1
      Device.DevicePara(MaskAlarmState).Unit = " "
      Device.DevicePara(MaskAlarmState).Mode = "All"
      Device.DevicePara(MaskAlarmState).Changed = 0
      Device.DevicePara(MaskAlarmState).Saved = 1
      Device.DevicePara(MaskAlarmState).Value = 1
      Device.DevicePara(MaskAlarmState).Form = 0
      Device.DevicePara(MaskAlarmState).Factory = True

      Device.DevicePara(MaskAlarmTime).Name = "MaskAlarmTime"
      Device.DevicePara(MaskAlarmTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MaskAlarmTime).Min = 0
      ' 0 to 60 in steps of 5 gives 60 / 5 + 1 = 13 settings.
      Device.DevicePara(MaskAlarmTime).Max = 60
      ' A step of 5 across 0 to 60 s. The default 10 s is two steps above Min.
      Device.DevicePara(MaskAlarmTime).VStep = 5
      Device.DevicePara(MaskAlarmTime).Convert = 1
      Device.DevicePara(MaskAlarmTime).Def = 10
      Device.DevicePara(MaskAlarmTime).Unit = "s"
      Device.DevicePara(MaskAlarmTime).Mode = "All"
      Device.DevicePara(MaskAlarmTime).Changed = 0
      Device.DevicePara(MaskAlarmTime).Saved = 10
      Device.DevicePara(MaskAlarmTime).Value = 10
      Device.DevicePara(MaskAlarmTime).Form = 0
      Device.DevicePara(MaskAlarmTime).Factory = True

      Device.DevicePara(MaskAlarmPress).Name = "MaskAlarmPress"
      Device.DevicePara(MaskAlarmPress).DataTyp = Device.DataTypes.Int
      ' 100 to 400 is 1 to 4 hPa in 0.5 hPa steps. The default 300 is 3 hPa.
      Device.DevicePara(MaskAlarmPress).Min = 100
      Device.DevicePara(MaskAlarmPress).Max = 400
      ' There are (400 - 100) / 50 + 1 = 7 settings. The default of 300 lies (300 - 100) / 50 = 4
      ' steps above Min.
      Device.DevicePara(MaskAlarmPress).VStep = 50
      Device.DevicePara(MaskAlarmPress).Convert = 100
      Device.DevicePara(MaskAlarmPress).Def = 300
      Device.DevicePara(MaskAlarmPress).Unit = "hPa"
      Device.DevicePara(MaskAlarmPress).Mode = "All"
      Device.DevicePara(MaskAlarmPress).Changed = 0
      Device.DevicePara(MaskAlarmPress).Saved = 300
      Device.DevicePara(MaskAlarmPress).Value = 300
      Device.DevicePara(MaskAlarmPress).Form = 0
      Device.DevicePara(MaskAlarmPress).Factory = True

      ' Inside the parentheses, Mode is the ParaNames index constant. The .Mode after them is the
      ' visibility field of the entry. Renaming either one must keep the two apart.
      Device.DevicePara(Mode).Name = "Mode"
      Device.DevicePara(Mode).DataTyp = Device.DataTypes.Int
      Device.DevicePara(Mode).Min = 0
      ' Max 254 with VStep 1 allows the 255 values 0 to 254. The default 1 is the second of them.
      Device.DevicePara(Mode).Max = 254
      Device.DevicePara(Mode).VStep = 1
      Device.DevicePara(Mode).Convert = 1
      Device.DevicePara(Mode).Def = 1
      Device.DevicePara(Mode).Unit = " "
      Device.DevicePara(Mode).Mode = "All"
      Device.DevicePara(Mode).Changed = 0
      Device.DevicePara(Mode).Saved = 1
      Device.DevicePara(Mode).Value = 1
      Device.DevicePara(Mode).Form = 0
      Device.DevicePara(Mode).Factory = True

      ' Language has the same shape as Mode: Int, 0 to 254, step 1, Convert 1, default 1, Form 0
      ' and Factory True. The two differ only in index and Name.
      Device.DevicePara(Language).Name = "Language"
      Device.DevicePara(Language).DataTyp = Device.DataTypes.Int
      Device.DevicePara(Language).Min = 0
      Device.DevicePara(Language).Max = 254
      Device.DevicePara(Language).VStep = 1
      Device.DevicePara(Language).Convert = 1
      Device.DevicePara(Language).Def = 1
      Device.DevicePara(Language).Unit = " "
      Device.DevicePara(Language).Mode = "All"
      Device.DevicePara(Language).Changed = 0
      Device.DevicePara(Language).Saved = 1
      Device.DevicePara(Language).Value = 1
      Device.DevicePara(Language).Form = 0
      Device.DevicePara(Language).Factory = True

      ' AutoState is a two-value Int switch, 0 or 1, starting at 0. It is separate from AutoActive
      ' further down, which has its own index and slot.
      Device.DevicePara(AutoState).Name = "AutoState"
      Device.DevicePara(AutoState).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AutoState).Min = 0
      Device.DevicePara(AutoState).Max = 1
      Device.DevicePara(AutoState).VStep = 1
      Device.DevicePara(AutoState).Convert = 1
      Device.DevicePara(AutoState).Def = 0
      Device.DevicePara(AutoState).Unit = " "
      Device.DevicePara(AutoState).Mode = "All"
      Device.DevicePara(AutoState).Changed = 0
      Device.DevicePara(AutoState).Saved = 0
      Device.DevicePara(AutoState).Value = 0
      Device.DevicePara(AutoState).Form = 0
      Device.DevicePara(AutoState).Factory = True

      Device.DevicePara(AutoPress).Name = "AutoPress"
      Device.DevicePara(AutoPress).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AutoPress).Min = 100
      ' Max 400 lies on the 20-unit grid because (400 - 100) / 20 = 15 with no remainder.
      Device.DevicePara(AutoPress).Max = 400
      ' The step is 20, not the 50 used by the therapy pressures. 100 to 400 becomes 1 to 4 hPa in
      ' 0.2 hPa steps, which is 16 settings, and the default 200 is 2 hPa.
      Device.DevicePara(AutoPress).VStep = 20
      Device.DevicePara(AutoPress).Convert = 100
      ' The default of 200 lies (200 - 100) / 20 = 5 steps above Min 100.
      Device.DevicePara(AutoPress).Def = 200
      Device.DevicePara(AutoPress).Unit = "hPa"
      Device.DevicePara(AutoPress).Mode = "All"
      Device.DevicePara(AutoPress).Changed = 0
      Device.DevicePara(AutoPress).Saved = 200
      Device.DevicePara(AutoPress).Value = 200
      Device.DevicePara(AutoPress).Form = 0
      Device.DevicePara(AutoPress).Factory = True

      Device.DevicePara(AutoTime).Name = "AutoTime"
      Device.DevicePara(AutoTime).DataTyp = Device.DataTypes.Int
      ' 1 to 10 s. Min is 1, so 0 cannot be selected.
      Device.DevicePara(AutoTime).Min = 1
      Device.DevicePara(AutoTime).Max = 10
      Device.DevicePara(AutoTime).VStep = 1
      Device.DevicePara(AutoTime).Convert = 1
      ' The default of 5 is the fifth of the ten settings from 1 to 10.
      Device.DevicePara(AutoTime).Def = 5
      Device.DevicePara(AutoTime).Unit = "s"
      Device.DevicePara(AutoTime).Mode = "All"
      Device.DevicePara(AutoTime).Changed = 0
      Device.DevicePara(AutoTime).Saved = 5
      Device.DevicePara(AutoTime).Value = 5
      Device.DevicePara(AutoTime).Form = 0
      Device.DevicePara(AutoTime).Factory = True

      ' PinState is a 0 or 1 Int switch that starts at 1. Its Unit is the empty string rather than
      ' the single space used by PressStep and MaskAlarmState.
      Device.DevicePara(PinState).Name = "PinState"
      Device.DevicePara(PinState).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PinState).Min = 0
      Device.DevicePara(PinState).Max = 1
      Device.DevicePara(PinState).VStep = 1
      Device.DevicePara(PinState).Convert = 1
      Device.DevicePara(PinState).Def = 1
      Device.DevicePara(PinState).Unit = ""
      Device.DevicePara(PinState).Mode = "All"
      Device.DevicePara(PinState).Changed = 0
      Device.DevicePara(PinState).Saved = 1
      Device.DevicePara(PinState).Value = 1
      Device.DevicePara(PinState).Form = 0
      Device.DevicePara(PinState).Factory = True

      ' PinCode is stored as a plain Int, so leading zeros are not kept: a value written as 0042
      ' is held as 42.
      Device.DevicePara(PinCode).Name = "PinCode"
      Device.DevicePara(PinCode).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PinCode).Min = 0
      ' 0 to 9999 allows up to four decimal digits, with a default of 0. Factory True means a
      ' factory reset returns it to Def.
      Device.DevicePara(PinCode).Max = 9999
      Device.DevicePara(PinCode).VStep = 1
      Device.DevicePara(PinCode).Convert = 1
      ' Def, Saved and Value are all 0 here, the lowest value in range.
      Device.DevicePara(PinCode).Def = 0
      Device.DevicePara(PinCode).Unit = ""
      Device.DevicePara(PinCode).Mode = "All"
      Device.DevicePara(PinCode).Changed = 0
      Device.DevicePara(PinCode).Saved = 0
      Device.DevicePara(PinCode).Value = 0
      Device.DevicePara(PinCode).Form = 0
      Device.DevicePara(PinCode).Factory = True

      Device.DevicePara(FilterTime).Name = "FilterTime"
      Device.DevicePara(FilterTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(FilterTime).Min = 0
      ' 2147483646 is one below Int32.MaxValue (2147483647). With Convert 60 the largest count
      ' equals 35791394 h, since 2147483646 / 60 = 35791394.1.
      Device.DevicePara(FilterTime).Max = 2147483646
      Device.DevicePara(FilterTime).VStep = 1
      ' Convert is the divisor from the stored number to the displayed Unit. Here the count is
      ' divided by 60 to give hours, so a stored 120 shows as 2 h and 90 shows as 1.5 h.
      Device.DevicePara(FilterTime).Convert = 60
      ' With Def 0 and Min 0, the counter starts at the bottom of its range. Saved and Value start
      ' at 0 as well.
      Device.DevicePara(FilterTime).Def = 0
      Device.DevicePara(FilterTime).Unit = "h"
      Device.DevicePara(FilterTime).Mode = "All"
      Device.DevicePara(FilterTime).Changed = 0
      Device.DevicePara(FilterTime).Saved = 0
      Device.DevicePara(FilterTime).Value = 0
      ' Form is 1 here, as on most counters and clock entries below. The therapy settings above
      ' use 0.
      Device.DevicePara(FilterTime).Form = 1
      ' Factory False leaves the running-hour counter out of a factory reset, so its count is not
      ' returned to Def.
      Device.DevicePara(FilterTime).Factory = False

      ' AlarmClockState is a 0 or 1 Int switch that starts at 0. Like each AlarmClock entry in
      ' this table, it has Form 1.
      Device.DevicePara(AlarmClockState).Name = "AlarmClockState"
      Device.DevicePara(AlarmClockState).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmClockState).Min = 0
      Device.DevicePara(AlarmClockState).Max = 1
      Device.DevicePara(AlarmClockState).VStep = 1
      Device.DevicePara(AlarmClockState).Convert = 1
      Device.DevicePara(AlarmClockState).Def = 0
      Device.DevicePara(AlarmClockState).Unit = " "
      Device.DevicePara(AlarmClockState).Mode = "All"
      Device.DevicePara(AlarmClockState).Changed = 0
      Device.DevicePara(AlarmClockState).Saved = 0
      Device.DevicePara(AlarmClockState).Value = 0
      Device.DevicePara(AlarmClockState).Form = 1
      Device.DevicePara(AlarmClockState).Factory = True

      Device.DevicePara(AlarmClockHour).Name = "AlarmClockHour"
      Device.DevicePara(AlarmClockHour).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmClockHour).Min = 0
      ' 0 to 23 is an hour of a 24-hour clock. The default is 7.
      Device.DevicePara(AlarmClockHour).Max = 23
      Device.DevicePara(AlarmClockHour).VStep = 1
      Device.DevicePara(AlarmClockHour).Convert = 1
      Device.DevicePara(AlarmClockHour).Def = 7
      ' Unit "h" here labels an hour of the day with Convert 1. The counters also labeled "h" use
      ' Convert 60, so the same unit text does not mean the same scaling. Always read Convert
      ' together with Unit.
      Device.DevicePara(AlarmClockHour).Unit = "h"
      Device.DevicePara(AlarmClockHour).Mode = "All"
      Device.DevicePara(AlarmClockHour).Changed = 0
      Device.DevicePara(AlarmClockHour).Saved = 7
      Device.DevicePara(AlarmClockHour).Value = 7
      Device.DevicePara(AlarmClockHour).Form = 1
      Device.DevicePara(AlarmClockHour).Factory = True

      ' 0 to 59 in whole steps gives 60 settings, starting at 0.
      Device.DevicePara(AlarmClockMinute).Name = "AlarmClockMinute"
      Device.DevicePara(AlarmClockMinute).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmClockMinute).Min = 0
      Device.DevicePara(AlarmClockMinute).Max = 59
      Device.DevicePara(AlarmClockMinute).VStep = 1
      Device.DevicePara(AlarmClockMinute).Convert = 1
      Device.DevicePara(AlarmClockMinute).Def = 0
      Device.DevicePara(AlarmClockMinute).Unit = "min"
      Device.DevicePara(AlarmClockMinute).Mode = "All"
      Device.DevicePara(AlarmClockMinute).Changed = 0
      Device.DevicePara(AlarmClockMinute).Saved = 0
      Device.DevicePara(AlarmClockMinute).Value = 0
      Device.DevicePara(AlarmClockMinute).Form = 1
      Device.DevicePara(AlarmClockMinute).Factory = True

      Device.DevicePara(AlarmClockSlumber).Name = "AlarmClockSlumber"
      Device.DevicePara(AlarmClockSlumber).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmClockSlumber).Min = 0
      Device.DevicePara(AlarmClockSlumber).Max = 30
      ' A step of 5 across 0 to 30 min gives 7 settings. The default is 5 min.
      Device.DevicePara(AlarmClockSlumber).VStep = 5
      Device.DevicePara(AlarmClockSlumber).Convert = 1
      Device.DevicePara(AlarmClockSlumber).Def = 5
      Device.DevicePara(AlarmClockSlumber).Unit = "min"
      Device.DevicePara(AlarmClockSlumber).Mode = "All"
      Device.DevicePara(AlarmClockSlumber).Changed = 0
      Device.DevicePara(AlarmClockSlumber).Saved = 5
      Device.DevicePara(AlarmClockSlumber).Value = 5
      Device.DevicePara(AlarmClockSlumber).Form = 1
      Device.DevicePara(AlarmClockSlumber).Factory = True

      ' HeatingStep and PressStep share the range 1 to 5 with step 1. Their defaults differ: 5
      ' here against 3 for PressStep.
      Device.DevicePara(HeatingStep).Name = "HeatingStep"
      Device.DevicePara(HeatingStep).DataTyp = Device.DataTypes.Int
      ' Five levels, 1 to 5, with the default at the top level, 5.
      Device.DevicePara(HeatingStep).Min = 1
      Device.DevicePara(HeatingStep).Max = 5
      Device.DevicePara(HeatingStep).VStep = 1
      Device.DevicePara(HeatingStep).Convert = 1
      Device.DevicePara(HeatingStep).Def = 5
      Device.DevicePara(HeatingStep).Unit = " "
      Device.DevicePara(HeatingStep).Mode = "All"
      Device.DevicePara(HeatingStep).Changed = 0
      Device.DevicePara(HeatingStep).Saved = 5
      Device.DevicePara(HeatingStep).Value = 5
      Device.DevicePara(HeatingStep).Form = 0
      Device.DevicePara(HeatingStep).Factory = True

      ' LCD has the range 0 to 100 with Convert 1 and a Unit of one space. The default is the top
      ' value, 100, and Saved and Value start there too.
      Device.DevicePara(LCD).Name = "LCD"
      Device.DevicePara(LCD).DataTyp = Device.DataTypes.Int
      Device.DevicePara(LCD).Min = 0
      Device.DevicePara(LCD).Max = 100
      ' With a step of 50 across 0 to 100, only 0, 50 and 100 can be selected.
      Device.DevicePara(LCD).VStep = 50
      Device.DevicePara(LCD).Convert = 1
      Device.DevicePara(LCD).Def = 100
      Device.DevicePara(LCD).Unit = " "
      Device.DevicePara(LCD).Mode = "All"
      Device.DevicePara(LCD).Changed = 0
      Device.DevicePara(LCD).Saved = 100
      Device.DevicePara(LCD).Value = 100
      Device.DevicePara(LCD).Form = 0
      Device.DevicePara(LCD).Factory = True

      ' BlowerState is a 0 or 1 Int starting at 0. Unlike the two-value switches above it, such as
      ' MaskAlarmState, AutoState, PinState and AlarmClockState, it has Factory False.
      Device.DevicePara(BlowerState).Name = "BlowerState"
      Device.DevicePara(BlowerState).DataTyp = Device.DataTypes.Int
      Device.DevicePara(BlowerState).Min = 0
      Device.DevicePara(BlowerState).Max = 1
      Device.DevicePara(BlowerState).VStep = 1
      Device.DevicePara(BlowerState).Convert = 1
      Device.DevicePara(BlowerState).Def = 0
      Device.DevicePara(BlowerState).Unit = " "
      Device.DevicePara(BlowerState).Mode = "All"
      Device.DevicePara(BlowerState).Changed = 0
      Device.DevicePara(BlowerState).Saved = 0
      Device.DevicePara(BlowerState).Value = 0
      Device.DevicePara(BlowerState).Form = 0
      Device.DevicePara(BlowerState).Factory = False

      Device.DevicePara(FilterCycle).Name = "FilterCycle"
      Device.DevicePara(FilterCycle).DataTyp = Device.DataTypes.Int
      Device.DevicePara(FilterCycle).Min = 6000
      Device.DevicePara(FilterCycle).Max = 60000
      ' A step of 3000 across 6000 to 60000 gives (60000 - 6000) / 3000 + 1 = 19 settings.
      Device.DevicePara(FilterCycle).VStep = 3000
      ' Stored in the same unit as the other Convert 60 counters. 6000 to 60000 becomes 100 to
      ' 1000 h, the step of 3000 is 50 h, and the default 15000 is 250 h. 15000 lies on the grid
      ' because (15000 - 6000) / 3000 = 3.
      Device.DevicePara(FilterCycle).Convert = 60
      Device.DevicePara(FilterCycle).Def = 15000
      Device.DevicePara(FilterCycle).Unit = "h"
      ' FilterCycle is the first entry with Mode "Extern". The seven Extern entries of this table
      ' run without a break from here to TherapyTime.
      Device.DevicePara(FilterCycle).Mode = "Extern"
      Device.DevicePara(FilterCycle).Changed = 0
      Device.DevicePara(FilterCycle).Saved = 15000
      Device.DevicePara(FilterCycle).Value = 15000
      Device.DevicePara(FilterCycle).Form = 1
      Device.DevicePara(FilterCycle).Factory = True

      Device.DevicePara(BlowerCycle).Name = "BlowerCycle"
      Device.DevicePara(BlowerCycle).DataTyp = Device.DataTypes.Int
      Device.DevicePara(BlowerCycle).Min = 60000
      Device.DevicePara(BlowerCycle).Max = 600000
      ' (600000 - 60000) / 30000 + 1 = 19 settings. That is the same count as FilterCycle, with
      ' values ten times larger.
      Device.DevicePara(BlowerCycle).VStep = 30000
      ' 60000 to 600000 divided by 60 gives 1000 to 10000 h in steps of 500 h. The default 300000
      ' is 5000 h, eight steps above Min: (300000 - 60000) / 30000 = 8.
      Device.DevicePara(BlowerCycle).Convert = 60
      Device.DevicePara(BlowerCycle).Def = 300000
      Device.DevicePara(BlowerCycle).Unit = "h"
      Device.DevicePara(BlowerCycle).Mode = "Extern"
      Device.DevicePara(BlowerCycle).Changed = 0
      Device.DevicePara(BlowerCycle).Saved = 300000
      Device.DevicePara(BlowerCycle).Value = 300000
      Device.DevicePara(BlowerCycle).Form = 1
      Device.DevicePara(BlowerCycle).Factory = True

      ' StandByServiceTime repeats the FilterTime counter limits and scaling and starts at 0. Its
      ' Mode is "Extern" where FilterTime has "All".
      Device.DevicePara(StandByServiceTime).Name = "StandByServiceTime"
      Device.DevicePara(StandByServiceTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(StandByServiceTime).Min = 0
      Device.DevicePara(StandByServiceTime).Max = 2147483646
      Device.DevicePara(StandByServiceTime).VStep = 1
      Device.DevicePara(StandByServiceTime).Convert = 60
      Device.DevicePara(StandByServiceTime).Def = 0
      Device.DevicePara(StandByServiceTime).Unit = "h"
      Device.DevicePara(StandByServiceTime).Mode = "Extern"
      Device.DevicePara(StandByServiceTime).Changed = 0
      Device.DevicePara(StandByServiceTime).Saved = 0
      Device.DevicePara(StandByServiceTime).Value = 0
      Device.DevicePara(StandByServiceTime).Form = 1
      ' The service and running-time counters all use Convert 60, the shared counter Max, mode
      ' "Extern" and Factory False.
      Device.DevicePara(StandByServiceTime).Factory = False

      ' BlowerServiceTime matches StandByServiceTime field for field, apart from the index and
      ' Name.
      Device.DevicePara(BlowerServiceTime).Name = "BlowerServiceTime"
      Device.DevicePara(BlowerServiceTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(BlowerServiceTime).Min = 0
      Device.DevicePara(BlowerServiceTime).Max = 2147483646
      Device.DevicePara(BlowerServiceTime).VStep = 1
      Device.DevicePara(BlowerServiceTime).Convert = 60
      Device.DevicePara(BlowerServiceTime).Def = 0
      Device.DevicePara(BlowerServiceTime).Unit = "h"
      Device.DevicePara(BlowerServiceTime).Mode = "Extern"
      Device.DevicePara(BlowerServiceTime).Changed = 0
      Device.DevicePara(BlowerServiceTime).Saved = 0
      Device.DevicePara(BlowerServiceTime).Value = 0
      Device.DevicePara(BlowerServiceTime).Form = 1
      Device.DevicePara(BlowerServiceTime).Factory = False

      ' StandByTime again copies the service counter layout: 0 to 2147483646, VStep 1, Convert 60,
      ' Unit "h", Extern, Form 1 and Factory False.
      Device.DevicePara(StandByTime).Name = "StandByTime"
      Device.DevicePara(StandByTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(StandByTime).Min = 0
      Device.DevicePara(StandByTime).Max = 2147483646
      Device.DevicePara(StandByTime).VStep = 1
      Device.DevicePara(StandByTime).Convert = 60
      Device.DevicePara(StandByTime).Def = 0
      Device.DevicePara(StandByTime).Unit = "h"
      Device.DevicePara(StandByTime).Mode = "Extern"
      Device.DevicePara(StandByTime).Changed = 0
      Device.DevicePara(StandByTime).Saved = 0
      Device.DevicePara(StandByTime).Value = 0
      Device.DevicePara(StandByTime).Form = 1
      Device.DevicePara(StandByTime).Factory = False

      ' BlowerTime is one more copy of the same counter layout, with only the index and Name
      ' changed.
      Device.DevicePara(BlowerTime).Name = "BlowerTime"
      Device.DevicePara(BlowerTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(BlowerTime).Min = 0
      Device.DevicePara(BlowerTime).Max = 2147483646
      Device.DevicePara(BlowerTime).VStep = 1
      Device.DevicePara(BlowerTime).Convert = 60
      Device.DevicePara(BlowerTime).Def = 0
      Device.DevicePara(BlowerTime).Unit = "h"
      Device.DevicePara(BlowerTime).Mode = "Extern"
      Device.DevicePara(BlowerTime).Changed = 0
      Device.DevicePara(BlowerTime).Saved = 0
      Device.DevicePara(BlowerTime).Value = 0
      Device.DevicePara(BlowerTime).Form = 1
      Device.DevicePara(BlowerTime).Factory = False

      ' TherapyTime closes the run of Extern counters. The entries after it use "Intern" or "All".
      Device.DevicePara(TherapyTime).Name = "TherapyTime"
      Device.DevicePara(TherapyTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(TherapyTime).Min = 0
      Device.DevicePara(TherapyTime).Max = 2147483646
      Device.DevicePara(TherapyTime).VStep = 1
      Device.DevicePara(TherapyTime).Convert = 60
      Device.DevicePara(TherapyTime).Def = 0
      Device.DevicePara(TherapyTime).Unit = "h"
      Device.DevicePara(TherapyTime).Mode = "Extern"
      Device.DevicePara(TherapyTime).Changed = 0
      Device.DevicePara(TherapyTime).Saved = 0
      Device.DevicePara(TherapyTime).Value = 0
      Device.DevicePara(TherapyTime).Form = 1
      Device.DevicePara(TherapyTime).Factory = False

      ' SerialNumber and IntroText are the only entries in this table typed Str.
      Device.DevicePara(SerialNumber).Name = "SerialNumber"
      ' For Str entries, Def, Saved and Value hold strings, while Min, Max, VStep and Convert stay
      ' numeric. The same fields therefore carry numbers, strings or Booleans depending on
      ' DataTyp. Check DataTyp before comparing Value with Min or Max, or before doing arithmetic
      ' with Convert.
      Device.DevicePara(SerialNumber).DataTyp = Device.DataTypes.Str
      Device.DevicePara(SerialNumber).Min = 0
      Device.DevicePara(SerialNumber).Max = 32
      Device.DevicePara(SerialNumber).VStep = 1
      Device.DevicePara(SerialNumber).Convert = 1
      Device.DevicePara(SerialNumber).Def = ""
      Device.DevicePara(SerialNumber).Unit = " "
      ' Only the "Intern" mode sees the serial number. Its default is an empty string, and Factory
      ' False keeps it out of a factory reset.
      Device.DevicePara(SerialNumber).Mode = "Intern"
      Device.DevicePara(SerialNumber).Changed = 0
      Device.DevicePara(SerialNumber).Saved = ""
      Device.DevicePara(SerialNumber).Value = ""
      Device.DevicePara(SerialNumber).Form = 1
      Device.DevicePara(SerialNumber).Factory = False

      ' IntroText has the same Str layout as SerialNumber. Its Mode is "All" and its Form is 0,
      ' where SerialNumber has "Intern" and 1.
      Device.DevicePara(IntroText).Name = "IntroText"
      Device.DevicePara(IntroText).DataTyp = Device.DataTypes.Str
      Device.DevicePara(IntroText).Min = 0
      Device.DevicePara(IntroText).Max = 32
      Device.DevicePara(IntroText).VStep = 1
      Device.DevicePara(IntroText).Convert = 1
      Device.DevicePara(IntroText).Def = ""
      Device.DevicePara(IntroText).Unit = " "
      Device.DevicePara(IntroText).Mode = "All"
      Device.DevicePara(IntroText).Changed = 0
      Device.DevicePara(IntroText).Saved = ""
      Device.DevicePara(IntroText).Value = ""
      Device.DevicePara(IntroText).Form = 0
      Device.DevicePara(IntroText).Factory = False

      Device.DevicePara(ExistingLanguage).Name = "ExistingLanguage"
      Device.DevicePara(ExistingLanguage).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ExistingLanguage).Min = 0
      ' Uses the same Max as the counters, with a default of 3. Factory False keeps it out of a
      ' factory reset.
      Device.DevicePara(ExistingLanguage).Max = 2147483646
      Device.DevicePara(ExistingLanguage).VStep = 1
      Device.DevicePara(ExistingLanguage).Convert = 1
      ' With Def 3 and Convert 1, the stored and shown value are both 3.
      Device.DevicePara(ExistingLanguage).Def = 3
      Device.DevicePara(ExistingLanguage).Unit = ""
      Device.DevicePara(ExistingLanguage).Mode = "All"
      Device.DevicePara(ExistingLanguage).Changed = 0
      Device.DevicePara(ExistingLanguage).Saved = 3
      Device.DevicePara(ExistingLanguage).Value = 3
      Device.DevicePara(ExistingLanguage).Form = 0
      Device.DevicePara(ExistingLanguage).Factory = False

      ' MenuType is a 0 or 1 Int that starts at 0. The entry MenuTypeChangeBlocked further down is
      ' typed Bool, so its Value is False rather than a number.
      Device.DevicePara(MenuType).Name = "MenuType"
      Device.DevicePara(MenuType).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MenuType).Min = 0
      Device.DevicePara(MenuType).Max = 1
      Device.DevicePara(MenuType).VStep = 1
      Device.DevicePara(MenuType).Convert = 1
      Device.DevicePara(MenuType).Def = 0
      Device.DevicePara(MenuType).Unit = ""
      Device.DevicePara(MenuType).Mode = "All"
      Device.DevicePara(MenuType).Changed = 0
      Device.DevicePara(MenuType).Saved = 0
      Device.DevicePara(MenuType).Value = 0
      Device.DevicePara(MenuType).Form = 0
      Device.DevicePara(MenuType).Factory = True

      ' FlexLevel, ITrigger and ETrigger share the same shape: Int, 1 to 3, step 1, Convert 1 and
      ' default 2.
      Device.DevicePara(FlexLevel).Name = "FlexLevel"
      Device.DevicePara(FlexLevel).DataTyp = Device.DataTypes.Int
      ' Three levels, 1 to 3, with the default in the middle at 2.
      Device.DevicePara(FlexLevel).Min = 1
      Device.DevicePara(FlexLevel).Max = 3
      Device.DevicePara(FlexLevel).VStep = 1
      Device.DevicePara(FlexLevel).Convert = 1
      Device.DevicePara(FlexLevel).Def = 2
      Device.DevicePara(FlexLevel).Unit = ""
      Device.DevicePara(FlexLevel).Mode = "All"
      Device.DevicePara(FlexLevel).Changed = 0
      Device.DevicePara(FlexLevel).Saved = 2
      Device.DevicePara(FlexLevel).Value = 2
      Device.DevicePara(FlexLevel).Form = 0
      Device.DevicePara(FlexLevel).Factory = True


      ' In this table, every entry with Mode "Intern" has Form 1 and Factory False. DisplayIntro
      ' follows that pattern, and its limits 0 to 254 give 255 stored values.
      Device.DevicePara(DisplayIntro).Name = "DisplayIntro"
      Device.DevicePara(DisplayIntro).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DisplayIntro).Min = 0
      Device.DevicePara(DisplayIntro).Max = 254
      Device.DevicePara(DisplayIntro).VStep = 1
      ' Convert 10 gives tenths of a second. 0 to 254 shows as 0 to 25.4 s, and the default 20
      ' shows as 2.0 s.
      Device.DevicePara(DisplayIntro).Convert = 10
      Device.DevicePara(DisplayIntro).Def = 20
      Device.DevicePara(DisplayIntro).Unit = "s"
      Device.DevicePara(DisplayIntro).Mode = "Intern"
      Device.DevicePara(DisplayIntro).Changed = 0
      Device.DevicePara(DisplayIntro).Saved = 20
      Device.DevicePara(DisplayIntro).Value = 20
      Device.DevicePara(DisplayIntro).Form = 1
      Device.DevicePara(DisplayIntro).Factory = False

      ' DisplaySWVersion matches DisplayIntro field for field, apart from the index and Name.
      Device.DevicePara(DisplaySWVersion).Name = "DisplaySWVersion"
      Device.DevicePara(DisplaySWVersion).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DisplaySWVersion).Min = 0
      Device.DevicePara(DisplaySWVersion).Max = 254
      Device.DevicePara(DisplaySWVersion).VStep = 1
      ' Same scaling as DisplayIntro: the stored 20 is 2.0 s, and the Max of 254 is 25.4 s.
      Device.DevicePara(DisplaySWVersion).Convert = 10
      Device.DevicePara(DisplaySWVersion).Def = 20
      Device.DevicePara(DisplaySWVersion).Unit = "s"
      Device.DevicePara(DisplaySWVersion).Mode = "Intern"
      Device.DevicePara(DisplaySWVersion).Changed = 0
      Device.DevicePara(DisplaySWVersion).Saved = 20
      Device.DevicePara(DisplaySWVersion).Value = 20
      Device.DevicePara(DisplaySWVersion).Form = 1
      Device.DevicePara(DisplaySWVersion).Factory = False

      Device.DevicePara(DisplayTherapy).Name = "DisplayTherapy"
      Device.DevicePara(DisplayTherapy).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DisplayTherapy).Min = 0
      Device.DevicePara(DisplayTherapy).Max = 254
      Device.DevicePara(DisplayTherapy).VStep = 1
      ' Same tenth-of-a-second scaling as the other display timers, with a default of 2.0 s.
      Device.DevicePara(DisplayTherapy).Convert = 10
      Device.DevicePara(DisplayTherapy).Def = 20
      Device.DevicePara(DisplayTherapy).Unit = "s"
      Device.DevicePara(DisplayTherapy).Mode = "Intern"
      Device.DevicePara(DisplayTherapy).Changed = 0
      Device.DevicePara(DisplayTherapy).Saved = 20
      Device.DevicePara(DisplayTherapy).Value = 20
      Device.DevicePara(DisplayTherapy).Form = 1
      Device.DevicePara(DisplayTherapy).Factory = False

      ' EEPROMStorage shares Max 254 and Mode "Intern" with the display timers. It counts whole
      ' minutes with Convert 1 instead of tenths of a second with Convert 10, so its 254 means 254
      ' min, not 25.4.
      Device.DevicePara(EEPROMStorage).Name = "EEPROMStorage"
      Device.DevicePara(EEPROMStorage).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EEPROMStorage).Min = 0
      Device.DevicePara(EEPROMStorage).Max = 254
      Device.DevicePara(EEPROMStorage).VStep = 1
      ' Convert 1 keeps the stored number in minutes. The default 60 is shown as 60 min.
      Device.DevicePara(EEPROMStorage).Convert = 1
      Device.DevicePara(EEPROMStorage).Def = 60
      Device.DevicePara(EEPROMStorage).Unit = "min"
      Device.DevicePara(EEPROMStorage).Mode = "Intern"
      Device.DevicePara(EEPROMStorage).Changed = 0
      Device.DevicePara(EEPROMStorage).Saved = 60
      Device.DevicePara(EEPROMStorage).Value = 60
      Device.DevicePara(EEPROMStorage).Form = 1
      Device.DevicePara(EEPROMStorage).Factory = False

      Device.DevicePara(DisplayParameter).Name = "DisplayParameter"
      Device.DevicePara(DisplayParameter).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DisplayParameter).Min = 0
      Device.DevicePara(DisplayParameter).Max = 254
      Device.DevicePara(DisplayParameter).VStep = 1
      ' Unlike the display timers above, Convert is 1 here, so the default 30 means 30 s, not 3.0
      ' s.
      Device.DevicePara(DisplayParameter).Convert = 1
      Device.DevicePara(DisplayParameter).Def = 30
      Device.DevicePara(DisplayParameter).Unit = "s"
      Device.DevicePara(DisplayParameter).Mode = "Intern"
      Device.DevicePara(DisplayParameter).Changed = 0
      Device.DevicePara(DisplayParameter).Saved = 30
      Device.DevicePara(DisplayParameter).Value = 30
      Device.DevicePara(DisplayParameter).Form = 1
      Device.DevicePara(DisplayParameter).Factory = False

      ' (6000000 - 600000) / 30000 + 1 = 181 settings. That is far more than the 19 of
      ' BlowerCycle, which uses the same 30000 step.
      Device.DevicePara(StandByCycle).Name = "StandByCycle"
      Device.DevicePara(StandByCycle).DataTyp = Device.DataTypes.Int
      Device.DevicePara(StandByCycle).Min = 600000
      Device.DevicePara(StandByCycle).Max = 6000000
      Device.DevicePara(StandByCycle).VStep = 30000
      ' 600000 to 6000000 divided by 60 gives 10000 to 100000 h in steps of 500 h. The default
      ' 1050000 is 17500 h, fifteen steps above Min: (1050000 - 600000) / 30000 = 15.
      Device.DevicePara(StandByCycle).Convert = 60
      Device.DevicePara(StandByCycle).Def = 1050000
      Device.DevicePara(StandByCycle).Unit = "h"
      Device.DevicePara(StandByCycle).Mode = "Intern"
      Device.DevicePara(StandByCycle).Changed = 0
      Device.DevicePara(StandByCycle).Saved = 1050000
      Device.DevicePara(StandByCycle).Value = 1050000
      Device.DevicePara(StandByCycle).Form = 1
      Device.DevicePara(StandByCycle).Factory = False

      ' StandByRealTime has the counter limits 0 to 2147483646 with Convert 60 and Unit "h", like
      ' the Extern counters. Its Mode is "Intern".
      Device.DevicePara(StandByRealTime).Name = "StandByRealTime"
      Device.DevicePara(StandByRealTime).Min = 0
      Device.DevicePara(StandByRealTime).Max = 2147483646
      Device.DevicePara(StandByRealTime).VStep = 1
      Device.DevicePara(StandByRealTime).Convert = 60
      Device.DevicePara(StandByRealTime).Def = 0
      Device.DevicePara(StandByRealTime).Unit = "h"
      Device.DevicePara(StandByRealTime).Mode = "Intern"
      Device.DevicePara(StandByRealTime).Changed = 0
      Device.DevicePara(StandByRealTime).Saved = 0
      Device.DevicePara(StandByRealTime).Value = 0
      Device.DevicePara(StandByRealTime).Form = 1
      Device.DevicePara(StandByRealTime).Factory = False

      ' BlowerRealTime has the same limits, scaling, Mode, Form and Factory as StandByRealTime.
      Device.DevicePara(BlowerRealTime).Name = "BlowerRealTime"
      Device.DevicePara(BlowerRealTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(BlowerRealTime).Min = 0
      Device.DevicePara(BlowerRealTime).Max = 2147483646
      Device.DevicePara(BlowerRealTime).VStep = 1
      Device.DevicePara(BlowerRealTime).Convert = 60
      Device.DevicePara(BlowerRealTime).Def = 0
      Device.DevicePara(BlowerRealTime).Unit = "h"
      Device.DevicePara(BlowerRealTime).Mode = "Intern"
      Device.DevicePara(BlowerRealTime).Changed = 0
      Device.DevicePara(BlowerRealTime).Saved = 0
      Device.DevicePara(BlowerRealTime).Value = 0
      Device.DevicePara(BlowerRealTime).Form = 1
      Device.DevicePara(BlowerRealTime).Factory = False

      ' DateDay allows 1 to 31 whatever month DateMonth holds. These fields keep no link between
      ' the two, so a day beyond the length of the month still passes Min and Max.
      Device.DevicePara(DateDay).Name = "DateDay"
      Device.DevicePara(DateDay).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DateDay).Min = 1
      Device.DevicePara(DateDay).Max = 31
      Device.DevicePara(DateDay).VStep = 1
      Device.DevicePara(DateDay).Convert = 1
      Device.DevicePara(DateDay).Def = 1
      Device.DevicePara(DateDay).Unit = " "
      Device.DevicePara(DateDay).Mode = "All"
      Device.DevicePara(DateDay).Changed = 0
      Device.DevicePara(DateDay).Saved = 1
      Device.DevicePara(DateDay).Value = 1
      Device.DevicePara(DateDay).Form = 1

      ' DateMonth allows 12 settings, 1 to 12, starting at 1.
      Device.DevicePara(DateMonth).Name = "DateMonth"
      Device.DevicePara(DateMonth).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DateMonth).Min = 1
      Device.DevicePara(DateMonth).Max = 12
      Device.DevicePara(DateMonth).VStep = 1
      Device.DevicePara(DateMonth).Convert = 1
      Device.DevicePara(DateMonth).Def = 1
      Device.DevicePara(DateMonth).Unit = " "
      Device.DevicePara(DateMonth).Mode = "All"
      Device.DevicePara(DateMonth).Changed = 0
      Device.DevicePara(DateMonth).Saved = 1
      Device.DevicePara(DateMonth).Value = 1
      Device.DevicePara(DateMonth).Form = 1

      Device.DevicePara(DateYear).Name = "DateYear"
      Device.DevicePara(DateYear).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DateYear).Min = 0
      ' 0 to 9998 with a default of 0. Convert 1 means the year is stored as the number shown.
      Device.DevicePara(DateYear).Max = 9998
      Device.DevicePara(DateYear).VStep = 1
      Device.DevicePara(DateYear).Convert = 1
      Device.DevicePara(DateYear).Def = 0
      Device.DevicePara(DateYear).Unit = " "
      Device.DevicePara(DateYear).Mode = "All"
      Device.DevicePara(DateYear).Changed = 0
      Device.DevicePara(DateYear).Saved = 0
      Device.DevicePara(DateYear).Value = 0
      Device.DevicePara(DateYear).Form = 1

      ' TimeHour has the range 0 to 23 with a single-space Unit. AlarmClockHour uses the same
      ' range with Unit "h".
      Device.DevicePara(TimeHour).Name = "TimeHour"
      Device.DevicePara(TimeHour).DataTyp = Device.DataTypes.Int
      Device.DevicePara(TimeHour).Min = 0
      Device.DevicePara(TimeHour).Max = 23
      Device.DevicePara(TimeHour).VStep = 1
      Device.DevicePara(TimeHour).Convert = 1
      Device.DevicePara(TimeHour).Def = 0
      Device.DevicePara(TimeHour).Unit = " "
      Device.DevicePara(TimeHour).Mode = "All"
      Device.DevicePara(TimeHour).Changed = 0
      Device.DevicePara(TimeHour).Saved = 0
      Device.DevicePara(TimeHour).Value = 0
      Device.DevicePara(TimeHour).Form = 1

      ' TimeMinute allows 60 settings, 0 to 59, starting at 0.
      Device.DevicePara(TimeMinute).Name = "TimeMinute"
      Device.DevicePara(TimeMinute).DataTyp = Device.DataTypes.Int
      Device.DevicePara(TimeMinute).Min = 0
      Device.DevicePara(TimeMinute).Max = 59
      Device.DevicePara(TimeMinute).VStep = 1
      Device.DevicePara(TimeMinute).Convert = 1
      Device.DevicePara(TimeMinute).Def = 0
      Device.DevicePara(TimeMinute).Unit = " "
      Device.DevicePara(TimeMinute).Mode = "All"
      Device.DevicePara(TimeMinute).Changed = 0
      Device.DevicePara(TimeMinute).Saved = 0
      Device.DevicePara(TimeMinute).Value = 0
      Device.DevicePara(TimeMinute).Form = 1

      ' TimeSecond has the same range and step as TimeMinute, 0 to 59, starting at 0.
      Device.DevicePara(TimeSecond).Name = "TimeSecond"
      Device.DevicePara(TimeSecond).DataTyp = Device.DataTypes.Int
      Device.DevicePara(TimeSecond).Min = 0
      Device.DevicePara(TimeSecond).Max = 59
      Device.DevicePara(TimeSecond).VStep = 1
      Device.DevicePara(TimeSecond).Convert = 1
      Device.DevicePara(TimeSecond).Def = 0
      Device.DevicePara(TimeSecond).Unit = " "
      Device.DevicePara(TimeSecond).Mode = "All"
      Device.DevicePara(TimeSecond).Changed = 0
      Device.DevicePara(TimeSecond).Saved = 0
      Device.DevicePara(TimeSecond).Value = 0
      Device.DevicePara(TimeSecond).Form = 1

      ' WeekDay allows seven settings, 1 to 7, starting at 1.
      Device.DevicePara(WeekDay).Name = "WeekDay"
      Device.DevicePara(WeekDay).DataTyp = Device.DataTypes.Int
      Device.DevicePara(WeekDay).Min = 1
      Device.DevicePara(WeekDay).Max = 7
      Device.DevicePara(WeekDay).VStep = 1
      Device.DevicePara(WeekDay).Convert = 1
      Device.DevicePara(WeekDay).Def = 1
      Device.DevicePara(WeekDay).Unit = " "
      Device.DevicePara(WeekDay).Mode = "All"
      Device.DevicePara(WeekDay).Changed = 0
      Device.DevicePara(WeekDay).Saved = 1
      Device.DevicePara(WeekDay).Value = 1
      Device.DevicePara(WeekDay).Form = 1

      Device.DevicePara(PressFlex).Name = "PressFlex"
      Device.DevicePara(PressFlex).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PressFlex).Min = 400
      ' The range ends at 2000, which is 20 hPa, above the 18 hPa top of the CPAP and APAP
      ' pressures. Keep each mode's limits separate when editing.
      Device.DevicePara(PressFlex).Max = 2000
      Device.DevicePara(PressFlex).VStep = 50
      Device.DevicePara(PressFlex).Convert = 100
      ' The default of 600 lies (600 - 400) / 50 = 4 steps above Min, the same default as
      ' StartPress. With the higher Max of 2000, however, the grid has 33 settings instead of 29.
      Device.DevicePara(PressFlex).Def = 600
      Device.DevicePara(PressFlex).Unit = "hPa"
      Device.DevicePara(PressFlex).Mode = "All"
      Device.DevicePara(PressFlex).Changed = 0
      Device.DevicePara(PressFlex).Saved = 600
      Device.DevicePara(PressFlex).Value = 600
      Device.DevicePara(PressFlex).Form = 0
      Device.DevicePara(PressFlex).Factory = True
      ' SoftPressFlex follows PressFlex without a blank line, but it is a separate entry with its
      ' own index. It shares the 400 to 2000 grid and starts at the floor, 400.
      Device.DevicePara(SoftPressFlex).Name = "SoftPressFlex"
      Device.DevicePara(SoftPressFlex).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SoftPressFlex).Min = 400
      Device.DevicePara(SoftPressFlex).Max = 2000
      Device.DevicePara(SoftPressFlex).VStep = 50
      Device.DevicePara(SoftPressFlex).Convert = 100
      Device.DevicePara(SoftPressFlex).Def = 400
      Device.DevicePara(SoftPressFlex).Unit = "hPa"
      Device.DevicePara(SoftPressFlex).Mode = "All"
      Device.DevicePara(SoftPressFlex).Changed = 0
      Device.DevicePara(SoftPressFlex).Saved = 400
      Device.DevicePara(SoftPressFlex).Value = 400
      Device.DevicePara(SoftPressFlex).Form = 0
      Device.DevicePara(SoftPressFlex).Factory = True

      ' AutoPress2 copies the AutoPress limits, step, scaling, Unit, Mode, Form and Factory. Only
      ' the index, Name and default differ.
      Device.DevicePara(AutoPress2).Name = "AutoPress2"
      Device.DevicePara(AutoPress2).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AutoPress2).Min = 100
      Device.DevicePara(AutoPress2).Max = 400
      ' Same 0.2 hPa grid as AutoPress. The default 300 is 3 hPa, five steps above Min.
      Device.DevicePara(AutoPress2).VStep = 20
      Device.DevicePara(AutoPress2).Convert = 100
      ' With VStep 20, the default of 300 lies (300 - 100) / 20 = 10 steps above Min 100.
      Device.DevicePara(AutoPress2).Def = 300
      Device.DevicePara(AutoPress2).Unit = "hPa"
      Device.DevicePara(AutoPress2).Mode = "All"
      Device.DevicePara(AutoPress2).Changed = 0
      Device.DevicePara(AutoPress2).Saved = 300
      Device.DevicePara(AutoPress2).Value = 300
      Device.DevicePara(AutoPress2).Form = 0
      Device.DevicePara(AutoPress2).Factory = True

      ' PressureUnit has three settings, 0, 1 and 2, starting at 0. They are stored and shown
      ' unchanged because Convert is 1.
      Device.DevicePara(PressureUnit).Name = "PressureUnit"
      Device.DevicePara(PressureUnit).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PressureUnit).Min = 0
      Device.DevicePara(PressureUnit).Max = 2
      Device.DevicePara(PressureUnit).VStep = 1
      Device.DevicePara(PressureUnit).Convert = 1
      Device.DevicePara(PressureUnit).Def = 0
      Device.DevicePara(PressureUnit).Unit = ""
      Device.DevicePara(PressureUnit).Mode = "All"
      Device.DevicePara(PressureUnit).Changed = 0
      Device.DevicePara(PressureUnit).Saved = 0
      Device.DevicePara(PressureUnit).Value = 0
      Device.DevicePara(PressureUnit).Form = 0
      Device.DevicePara(PressureUnit).Factory = True

      ' The stored Name "I-Trigger" has a hyphen, while the index constant is ITrigger. A lookup
      ' by Name must use the hyphenated string.
      Device.DevicePara(ITrigger).Name = "I-Trigger"
      Device.DevicePara(ITrigger).DataTyp = Device.DataTypes.Int
      ' ITrigger and ETrigger both run from 1 to 3, with the default 2 in the middle.
      Device.DevicePara(ITrigger).Min = 1
      Device.DevicePara(ITrigger).Max = 3
      Device.DevicePara(ITrigger).VStep = 1
      Device.DevicePara(ITrigger).Convert = 1
      Device.DevicePara(ITrigger).Def = 2
      Device.DevicePara(ITrigger).Unit = ""
      Device.DevicePara(ITrigger).Mode = "All"
      Device.DevicePara(ITrigger).Changed = 0
      Device.DevicePara(ITrigger).Saved = 2
      Device.DevicePara(ITrigger).Value = 2
      Device.DevicePara(ITrigger).Form = 0
      Device.DevicePara(ITrigger).Factory = True

      ' As with I-Trigger, the stored Name "E-Trigger" differs from the index constant ETrigger. A
      ' search by Name must match the hyphenated form.
      Device.DevicePara(ETrigger).Name = "E-Trigger"
      Device.DevicePara(ETrigger).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ETrigger).Min = 1
      Device.DevicePara(ETrigger).Max = 3
      Device.DevicePara(ETrigger).VStep = 1
      Device.DevicePara(ETrigger).Convert = 1
      Device.DevicePara(ETrigger).Def = 2
      Device.DevicePara(ETrigger).Unit = ""
      Device.DevicePara(ETrigger).Mode = "All"
      Device.DevicePara(ETrigger).Changed = 0
      Device.DevicePara(ETrigger).Saved = 2
      Device.DevicePara(ETrigger).Value = 2
      Device.DevicePara(ETrigger).Form = 0
      Device.DevicePara(ETrigger).Factory = True

      ' Trigger is a 0 or 1 Int that starts at 1. It is a separate entry from the two hyphenated
      ' triggers above.
      Device.DevicePara(Trigger).Name = "Trigger"
      Device.DevicePara(Trigger).DataTyp = Device.DataTypes.Int
      Device.DevicePara(Trigger).Min = 0
      Device.DevicePara(Trigger).Max = 1
      Device.DevicePara(Trigger).VStep = 1
      Device.DevicePara(Trigger).Convert = 1
      Device.DevicePara(Trigger).Def = 1
      Device.DevicePara(Trigger).Unit = ""
      Device.DevicePara(Trigger).Mode = "All"
      Device.DevicePara(Trigger).Changed = 0
      Device.DevicePara(Trigger).Saved = 1
      Device.DevicePara(Trigger).Value = 1
      Device.DevicePara(Trigger).Form = 0
      Device.DevicePara(Trigger).Factory = True

      Device.DevicePara(PressureInsp).Name = "PressureInsp"
      Device.DevicePara(PressureInsp).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PressureInsp).Min = 400
      ' 400 to 2000 is 4 to 20 hPa, and the default 1000 is 10 hPa. The inspiratory and expiratory
      ' pressures have separate limits; their ordering is not part of these fields.
      Device.DevicePara(PressureInsp).Max = 2000
      ' 400 to 2000 in steps of 50 gives (2000 - 400) / 50 + 1 = 33 settings. The default of 1000
      ' is 12 steps above Min.
      Device.DevicePara(PressureInsp).VStep = 50
      Device.DevicePara(PressureInsp).Convert = 100
      Device.DevicePara(PressureInsp).Def = 1000
      Device.DevicePara(PressureInsp).Unit = "hPa"
      Device.DevicePara(PressureInsp).Mode = "All"
      Device.DevicePara(PressureInsp).Changed = 0
      Device.DevicePara(PressureInsp).Saved = 1000
      Device.DevicePara(PressureInsp).Value = 1000
      Device.DevicePara(PressureInsp).Form = 0
      Device.DevicePara(PressureInsp).Factory = True

      Device.DevicePara(PressureExsp).Name = "PressureExsp"
      Device.DevicePara(PressureExsp).DataTyp = Device.DataTypes.Int
      Device.DevicePara(PressureExsp).Min = 400
      Device.DevicePara(PressureExsp).Max = 2000
      Device.DevicePara(PressureExsp).VStep = 50
      Device.DevicePara(PressureExsp).Convert = 100
      ' The default 600 is 6 hPa, on the same 4 to 20 hPa range as PressureInsp.
      Device.DevicePara(PressureExsp).Def = 600
      Device.DevicePara(PressureExsp).Unit = "hPa"
      Device.DevicePara(PressureExsp).Mode = "All"
      Device.DevicePara(PressureExsp).Changed = 0
      Device.DevicePara(PressureExsp).Saved = 600
      Device.DevicePara(PressureExsp).Value = 600
      Device.DevicePara(PressureExsp).Form = 0
      Device.DevicePara(PressureExsp).Factory = True

      ' SoftPressBIPAP uses the same 400 to 2000 grid as the two pressures above, with the default
      ' at the floor, 400.
      Device.DevicePara(SoftPressBIPAP).Name = "SoftPressBIPAP"
      Device.DevicePara(SoftPressBIPAP).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SoftPressBIPAP).Min = 400
      Device.DevicePara(SoftPressBIPAP).Max = 2000
      Device.DevicePara(SoftPressBIPAP).VStep = 50
      Device.DevicePara(SoftPressBIPAP).Convert = 100
      Device.DevicePara(SoftPressBIPAP).Def = 400
      Device.DevicePara(SoftPressBIPAP).Unit = "hPa"
      Device.DevicePara(SoftPressBIPAP).Mode = "All"
      Device.DevicePara(SoftPressBIPAP).Changed = 0
      Device.DevicePara(SoftPressBIPAP).Saved = 400
      Device.DevicePara(SoftPressBIPAP).Value = 400
      Device.DevicePara(SoftPressBIPAP).Form = 0
      Device.DevicePara(SoftPressBIPAP).Factory = True

      Device.DevicePara(SlopeInsp).Name = "SlopeInsp"
      Device.DevicePara(SlopeInsp).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SlopeInsp).Min = 0
      Device.DevicePara(SlopeInsp).Max = 1000
      ' 0 to 1000 in steps of 100 gives 11 settings. The default of 300 is three steps above Min.
      Device.DevicePara(SlopeInsp).VStep = 100
      ' Convert 1000 gives milliseconds shown as seconds. 0 to 1000 is 0 to 1.0 s in 0.1 s steps,
      ' and the default 300 is 0.3 s.
      Device.DevicePara(SlopeInsp).Convert = 1000
      Device.DevicePara(SlopeInsp).Def = 300
      Device.DevicePara(SlopeInsp).Unit = "s"
      Device.DevicePara(SlopeInsp).Mode = "All"
      Device.DevicePara(SlopeInsp).Changed = 0
      Device.DevicePara(SlopeInsp).Saved = 300
      Device.DevicePara(SlopeInsp).Value = 300
      Device.DevicePara(SlopeInsp).Form = 0
      Device.DevicePara(SlopeInsp).Factory = True

      Device.DevicePara(SlopeExsp).Name = "SlopeExsp"
      Device.DevicePara(SlopeExsp).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SlopeExsp).Min = 0
      Device.DevicePara(SlopeExsp).Max = 1000
      Device.DevicePara(SlopeExsp).VStep = 100
      ' Same millisecond scaling as SlopeInsp: 0 to 1.0 s in 0.1 s steps, default 0.3 s.
      Device.DevicePara(SlopeExsp).Convert = 1000
      Device.DevicePara(SlopeExsp).Def = 300
      Device.DevicePara(SlopeExsp).Unit = "s"
      Device.DevicePara(SlopeExsp).Mode = "All"
      Device.DevicePara(SlopeExsp).Changed = 0
      Device.DevicePara(SlopeExsp).Saved = 300
      Device.DevicePara(SlopeExsp).Value = 300
      Device.DevicePara(SlopeExsp).Form = 0
      Device.DevicePara(SlopeExsp).Factory = True

      Device.DevicePara(Frequency).Name = "Frequency"
      Device.DevicePara(Frequency).DataTyp = Device.DataTypes.Int
      Device.DevicePara(Frequency).Min = 5
      ' 5 to 30 bpm in whole steps, with a default of 12.
      Device.DevicePara(Frequency).Max = 30
      ' 5 to 30 in steps of 1 gives 26 settings.
      Device.DevicePara(Frequency).VStep = 1
      Device.DevicePara(Frequency).Convert = 1
      Device.DevicePara(Frequency).Def = 12
      Device.DevicePara(Frequency).Unit = "bpm"
      Device.DevicePara(Frequency).Mode = "All"
      Device.DevicePara(Frequency).Changed = 0
      Device.DevicePara(Frequency).Saved = 12
      Device.DevicePara(Frequency).Value = 12
      Device.DevicePara(Frequency).Form = 0
      Device.DevicePara(Frequency).Factory = True

      ' InspirationPerCent allows 80 - 20 + 1 = 61 settings. Convert 1 keeps the stored number
      ' equal to the percent shown.
      Device.DevicePara(InspirationPerCent).Name = "InspirationPerCent"
      Device.DevicePara(InspirationPerCent).DataTyp = Device.DataTypes.Int
      Device.DevicePara(InspirationPerCent).Min = 20
      ' 20 to 80 % in whole percent, with a default of 33.
      Device.DevicePara(InspirationPerCent).Max = 80
      Device.DevicePara(InspirationPerCent).VStep = 1
      Device.DevicePara(InspirationPerCent).Convert = 1
      Device.DevicePara(InspirationPerCent).Def = 33
      Device.DevicePara(InspirationPerCent).Unit = "%"
      Device.DevicePara(InspirationPerCent).Mode = "All"
      Device.DevicePara(InspirationPerCent).Changed = 0
      Device.DevicePara(InspirationPerCent).Saved = 33
      Device.DevicePara(InspirationPerCent).Value = 33
      Device.DevicePara(InspirationPerCent).Form = 0
      Device.DevicePara(InspirationPerCent).Factory = True

      Device.DevicePara(DelayTime).Name = "DelayTime"
      Device.DevicePara(DelayTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(DelayTime).Min = 0
      ' 0 to 20 s in whole seconds, with a default of 5 s.
      Device.DevicePara(DelayTime).Max = 20
      ' 0 to 20 in whole steps gives 21 settings.
      Device.DevicePara(DelayTime).VStep = 1
      Device.DevicePara(DelayTime).Convert = 1
      Device.DevicePara(DelayTime).Def = 5
      Device.DevicePara(DelayTime).Unit = "s"
      Device.DevicePara(DelayTime).Mode = "All"
      Device.DevicePara(DelayTime).Changed = 0
      Device.DevicePara(DelayTime).Saved = 5
      Device.DevicePara(DelayTime).Value = 5
      Device.DevicePara(DelayTime).Form = 0
      Device.DevicePara(DelayTime).Factory = True

      ' RampAtPressureChange stores 0 or 25 and shows them unchanged, since Convert is 1 and the
      ' Unit is empty.
      Device.DevicePara(RampAtPressureChange).Name = "RampAtPressureChange"
      Device.DevicePara(RampAtPressureChange).DataTyp = Device.DataTypes.Int
      Device.DevicePara(RampAtPressureChange).Min = 0
      Device.DevicePara(RampAtPressureChange).Max = 25
      ' VStep equals Max, so only 0 and 25 can be selected, and the default sits on the upper one.
      Device.DevicePara(RampAtPressureChange).VStep = 25
      Device.DevicePara(RampAtPressureChange).Convert = 1
      Device.DevicePara(RampAtPressureChange).Def = 25
      Device.DevicePara(RampAtPressureChange).Unit = ""
      Device.DevicePara(RampAtPressureChange).Mode = "All"
      Device.DevicePara(RampAtPressureChange).Changed = 0
      Device.DevicePara(RampAtPressureChange).Saved = 25
      Device.DevicePara(RampAtPressureChange).Value = 25
      Device.DevicePara(RampAtPressureChange).Form = 0
      Device.DevicePara(RampAtPressureChange).Factory = True

      ' AlarmClock is a separate entry from AlarmClockState above. Each has its own index, and
      ' both are 0 or 1 Int values with Form 1.
      Device.DevicePara(AlarmClock).Name = "AlarmClock"
      Device.DevicePara(AlarmClock).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmClock).Min = 0
      Device.DevicePara(AlarmClock).Max = 1
      Device.DevicePara(AlarmClock).VStep = 1
      Device.DevicePara(AlarmClock).Convert = 1
      Device.DevicePara(AlarmClock).Def = 0
      Device.DevicePara(AlarmClock).Unit = ""
      Device.DevicePara(AlarmClock).Mode = "All"
      Device.DevicePara(AlarmClock).Changed = 0
      Device.DevicePara(AlarmClock).Saved = 1
      Device.DevicePara(AlarmClock).Value = 0
      Device.DevicePara(AlarmClock).Form = 1
      Device.DevicePara(AlarmClock).Factory = True

      ' AutoActive is a 0 or 1 Int that starts at 0, held in its own slot apart from AutoState.
      Device.DevicePara(AutoActive).Name = "AutoActive"
      Device.DevicePara(AutoActive).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AutoActive).Min = 0
      Device.DevicePara(AutoActive).Max = 1
      Device.DevicePara(AutoActive).VStep = 1
      Device.DevicePara(AutoActive).Convert = 1
      Device.DevicePara(AutoActive).Def = 0
      Device.DevicePara(AutoActive).Unit = ""
      Device.DevicePara(AutoActive).Mode = "All"
      Device.DevicePara(AutoActive).Changed = 0
      Device.DevicePara(AutoActive).Saved = 0
      Device.DevicePara(AutoActive).Value = 0
      Device.DevicePara(AutoActive).Form = 0
      Device.DevicePara(AutoActive).Factory = True

      Device.DevicePara(MenuTypeChangeBlocked).Name = "MenuTypeChangeBlocked"
      ' For Bool entries, Def, Saved and Value are the Boolean False, not the number 0. Min and
      ' Max still give the numeric range 0 to 1, so a reader that treats Value as a number must
      ' convert it first.
      Device.DevicePara(MenuTypeChangeBlocked).DataTyp = Device.DataTypes.Bool
      Device.DevicePara(MenuTypeChangeBlocked).Min = 0
      Device.DevicePara(MenuTypeChangeBlocked).Max = 1
      Device.DevicePara(MenuTypeChangeBlocked).VStep = 1
      Device.DevicePara(MenuTypeChangeBlocked).Convert = 1
      Device.DevicePara(MenuTypeChangeBlocked).Def = False
      Device.DevicePara(MenuTypeChangeBlocked).Unit = ""
      Device.DevicePara(MenuTypeChangeBlocked).Mode = "All"
      Device.DevicePara(MenuTypeChangeBlocked).Changed = 0
      Device.DevicePara(MenuTypeChangeBlocked).Saved = False
      Device.DevicePara(MenuTypeChangeBlocked).Value = False
      Device.DevicePara(MenuTypeChangeBlocked).Form = 1
      Device.DevicePara(MenuTypeChangeBlocked).Factory = True

      ' SaveMenuPermanent and SaveMenuTemporary are typed Bool like MenuTypeChangeBlocked. All
      ' three have Form 1, Factory True, and False in Def, Saved and Value.
      Device.DevicePara(SaveMenuPermanent).Name = "SaveMenuPermanent"
      Device.DevicePara(SaveMenuPermanent).DataTyp = Device.DataTypes.Bool
      Device.DevicePara(SaveMenuPermanent).Min = 0
      Device.DevicePara(SaveMenuPermanent).Max = 1
      Device.DevicePara(SaveMenuPermanent).VStep = 1
      Device.DevicePara(SaveMenuPermanent).Convert = 1
      Device.DevicePara(SaveMenuPermanent).Def = False
      Device.DevicePara(SaveMenuPermanent).Unit = ""
      Device.DevicePara(SaveMenuPermanent).Mode = "All"
      Device.DevicePara(SaveMenuPermanent).Changed = 0
      Device.DevicePara(SaveMenuPermanent).Saved = False
      Device.DevicePara(SaveMenuPermanent).Value = False
      Device.DevicePara(SaveMenuPermanent).Form = 1
      Device.DevicePara(SaveMenuPermanent).Factory = True

      Device.DevicePara(SaveMenuTemporary).Name = "SaveMenuTemporary"
      Device.DevicePara(SaveMenuTemporary).DataTyp = Device.DataTypes.Bool
      Device.DevicePara(SaveMenuTemporary).Min = 0
      Device.DevicePara(SaveMenuTemporary).Max = 1
      Device.DevicePara(SaveMenuTemporary).VStep = 1
      Device.DevicePara(SaveMenuTemporary).Convert = 1
      Device.DevicePara(SaveMenuTemporary).Def = False
      Device.DevicePara(SaveMenuTemporary).Unit = ""
      Device.DevicePara(SaveMenuTemporary).Mode = "All"
      Device.DevicePara(SaveMenuTemporary).Changed = 0
      Device.DevicePara(SaveMenuTemporary).Saved = False
      Device.DevicePara(SaveMenuTemporary).Value = False
      Device.DevicePara(SaveMenuTemporary).Form = 1
      Device.DevicePara(SaveMenuTemporary).Factory = True

      ' MaskType is a 0 or 1 Int starting at 0, stored as a number rather than a Boolean.
      Device.DevicePara(MaskType).Name = "MaskType"
      Device.DevicePara(MaskType).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MaskType).Min = 0
      Device.DevicePara(MaskType).Max = 1
      Device.DevicePara(MaskType).VStep = 1
      Device.DevicePara(MaskType).Convert = 1
      Device.DevicePara(MaskType).Def = 0
      Device.DevicePara(MaskType).Unit = ""
      Device.DevicePara(MaskType).Mode = "All"
      Device.DevicePara(MaskType).Changed = 0
      Device.DevicePara(MaskType).Saved = 0
      Device.DevicePara(MaskType).Value = 0
      Device.DevicePara(MaskType).Form = 0
      Device.DevicePara(MaskType).Factory = True

      ' The index constant is AZV but the stored Name is "AZM". Keep both exactly as written,
      ' because code that finds entries by Name sees only "AZM".
      Device.DevicePara(AZV).Name = "AZM"
      Device.DevicePara(AZV).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AZV).Min = 0
      Device.DevicePara(AZV).Max = 1
      Device.DevicePara(AZV).VStep = 1
      Device.DevicePara(AZV).Convert = 1
      Device.DevicePara(AZV).Def = 0
      Device.DevicePara(AZV).Unit = ""
      Device.DevicePara(AZV).Mode = "All"
      Device.DevicePara(AZV).Changed = 0
      Device.DevicePara(AZV).Saved = 0
      Device.DevicePara(AZV).Value = 0
      Device.DevicePara(AZV).Form = 0
      Device.DevicePara(AZV).Factory = True

      ' EDS is a 0 or 1 Int whose Def is 1.
      Device.DevicePara(EDS).Name = "EDS"
      Device.DevicePara(EDS).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EDS).Min = 0
      Device.DevicePara(EDS).Max = 1
      Device.DevicePara(EDS).VStep = 1
      Device.DevicePara(EDS).Convert = 1
      Device.DevicePara(EDS).Def = 1
      Device.DevicePara(EDS).Unit = ""
      Device.DevicePara(EDS).Mode = "All"
      Device.DevicePara(EDS).Changed = 0
      Device.DevicePara(EDS).Saved = 0
      Device.DevicePara(EDS).Value = 1
      Device.DevicePara(EDS).Form = 0
      Device.DevicePara(EDS).Factory = True

      Device.DevicePara(InspirationPerTime).Name = "InspirationPerTime"
      Device.DevicePara(InspirationPerTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(InspirationPerTime).Min = 4
      Device.DevicePara(InspirationPerTime).Max = 80
      ' 4 to 80 in steps of 1 gives 77 settings.
      Device.DevicePara(InspirationPerTime).VStep = 1
      ' Convert 10 gives tenths of a second. 4 to 80 shows as 0.4 to 8.0 s in 0.1 s steps, and the
      ' default 20 is 2.0 s.
      Device.DevicePara(InspirationPerTime).Convert = 10
      Device.DevicePara(InspirationPerTime).Def = 20
      Device.DevicePara(InspirationPerTime).Unit = "s"
      Device.DevicePara(InspirationPerTime).Mode = "All"
      Device.DevicePara(InspirationPerTime).Changed = 0
      Device.DevicePara(InspirationPerTime).Saved = 20
      Device.DevicePara(InspirationPerTime).Value = 20
      Device.DevicePara(InspirationPerTime).Form = 0
      Device.DevicePara(InspirationPerTime).Factory = True

      ' SafetyFrequency is a 0 or 1 Int starting at 0, with Form 0 and Factory True.
      Device.DevicePara(SafetyFrequency).Name = "SafetyFrequency"
      Device.DevicePara(SafetyFrequency).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SafetyFrequency).Min = 0
      Device.DevicePara(SafetyFrequency).Max = 1
      Device.DevicePara(SafetyFrequency).VStep = 1
      Device.DevicePara(SafetyFrequency).Convert = 1
      Device.DevicePara(SafetyFrequency).Def = 0
      Device.DevicePara(SafetyFrequency).Unit = ""
      Device.DevicePara(SafetyFrequency).Mode = "All"
      Device.DevicePara(SafetyFrequency).Changed = 0
      Device.DevicePara(SafetyFrequency).Saved = 0
      Device.DevicePara(SafetyFrequency).Value = 0
      Device.DevicePara(SafetyFrequency).Form = 0
      Device.DevicePara(SafetyFrequency).Factory = True

      ' TargetVolume runs from 0 to 14 in whole steps with Convert 1. Its 15 stored values are
      ' shown unchanged, labeled "ml".
      Device.DevicePara(TargetVolume).Name = "TargetVolume"
      Device.DevicePara(TargetVolume).DataTyp = Device.DataTypes.Int
      Device.DevicePara(TargetVolume).Min = 0
      Device.DevicePara(TargetVolume).Max = 14
      Device.DevicePara(TargetVolume).VStep = 1
      Device.DevicePara(TargetVolume).Convert = 1
      Device.DevicePara(TargetVolume).Def = 0
      Device.DevicePara(TargetVolume).Unit = "ml"
      Device.DevicePara(TargetVolume).Mode = "All"
      Device.DevicePara(TargetVolume).Changed = 0
      Device.DevicePara(TargetVolume).Saved = 0
      Device.DevicePara(TargetVolume).Value = 0
      Device.DevicePara(TargetVolume).Form = 0
      Device.DevicePara(TargetVolume).Factory = True

      Device.DevicePara(AdditionalPressure).Name = "AdditionalPressure"
      Device.DevicePara(AdditionalPressure).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AdditionalPressure).Min = 2
      Device.DevicePara(AdditionalPressure).Max = 20
      Device.DevicePara(AdditionalPressure).VStep = 1
      ' Convert 2 gives half-hPa units. 2 to 20 shows as 1 to 10 hPa in 0.5 hPa steps, and the
      ' default 10 is 5 hPa.
      Device.DevicePara(AdditionalPressure).Convert = 2
      ' A stored 3 shows as 3 / 2 = 1.5 hPa, and Max 20 shows as 10 hPa.
      Device.DevicePara(AdditionalPressure).Def = 10
      Device.DevicePara(AdditionalPressure).Unit = "hPa"
      Device.DevicePara(AdditionalPressure).Mode = "All"
      Device.DevicePara(AdditionalPressure).Changed = 0
      Device.DevicePara(AdditionalPressure).Saved = 10
      Device.DevicePara(AdditionalPressure).Value = 10
      Device.DevicePara(AdditionalPressure).Form = 0
      Device.DevicePara(AdditionalPressure).Factory = True

      ' AlarmAirOutlet is a 0 or 1 Int starting at 0.
      Device.DevicePara(AlarmAirOutlet).Name = "AlarmAirOutlet"
      Device.DevicePara(AlarmAirOutlet).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmAirOutlet).Min = 0
      Device.DevicePara(AlarmAirOutlet).Max = 1
      Device.DevicePara(AlarmAirOutlet).VStep = 1
      Device.DevicePara(AlarmAirOutlet).Convert = 1
      Device.DevicePara(AlarmAirOutlet).Def = 0
      Device.DevicePara(AlarmAirOutlet).Unit = ""
      Device.DevicePara(AlarmAirOutlet).Mode = "All"
      Device.DevicePara(AlarmAirOutlet).Changed = 0
      Device.DevicePara(AlarmAirOutlet).Saved = 0
      Device.DevicePara(AlarmAirOutlet).Value = 0
      Device.DevicePara(AlarmAirOutlet).Form = 0
      Device.DevicePara(AlarmAirOutlet).Factory = True

      ' 0 to 17 with Convert 1 and Unit "l" gives 18 values, starting at 0.
      Device.DevicePara(AlarmLowMinuteVolume).Name = "AlarmLowMinuteVolume"
      Device.DevicePara(AlarmLowMinuteVolume).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmLowMinuteVolume).Min = 0
      Device.DevicePara(AlarmLowMinuteVolume).Max = 17
      Device.DevicePara(AlarmLowMinuteVolume).VStep = 1
      Device.DevicePara(AlarmLowMinuteVolume).Convert = 1
      Device.DevicePara(AlarmLowMinuteVolume).Def = 0
      Device.DevicePara(AlarmLowMinuteVolume).Unit = "l"
      Device.DevicePara(AlarmLowMinuteVolume).Mode = "All"
      Device.DevicePara(AlarmLowMinuteVolume).Changed = 0
      Device.DevicePara(AlarmLowMinuteVolume).Saved = 0
      Device.DevicePara(AlarmLowMinuteVolume).Value = 0
      Device.DevicePara(AlarmLowMinuteVolume).Form = 0
      Device.DevicePara(AlarmLowMinuteVolume).Factory = True

      ' 0 to 26 with Unit "s" gives 27 values, starting at 0.
      Device.DevicePara(AlarmApnea).Name = "AlarmApnea"
      Device.DevicePara(AlarmApnea).DataTyp = Device.DataTypes.Int
      Device.DevicePara(AlarmApnea).Min = 0
      Device.DevicePara(AlarmApnea).Max = 26
      Device.DevicePara(AlarmApnea).VStep = 1
      Device.DevicePara(AlarmApnea).Convert = 1
      Device.DevicePara(AlarmApnea).Def = 0
      Device.DevicePara(AlarmApnea).Unit = "s"
      Device.DevicePara(AlarmApnea).Mode = "All"
      Device.DevicePara(AlarmApnea).Changed = 0
      Device.DevicePara(AlarmApnea).Saved = 0
      Device.DevicePara(AlarmApnea).Value = 0
      Device.DevicePara(AlarmApnea).Form = 0
      Device.DevicePara(AlarmApnea).Factory = True

      Device.DevicePara(MinimumInspirationTime).Name = "MinimumInspirationTime"
      Device.DevicePara(MinimumInspirationTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MinimumInspirationTime).Min = 0
      Device.DevicePara(MinimumInspirationTime).Max = 4000
      Device.DevicePara(MinimumInspirationTime).VStep = 100
      ' Milliseconds shown as seconds. 0 to 4000 is 0 to 4.0 s in 0.1 s steps, which gives 41
      ' settings.
      Device.DevicePara(MinimumInspirationTime).Convert = 1000
      ' Def 0 is the bottom of the range, so this time starts at 0 s.
      Device.DevicePara(MinimumInspirationTime).Def = 0
      Device.DevicePara(MinimumInspirationTime).Unit = "s"
      Device.DevicePara(MinimumInspirationTime).Mode = "All"
      Device.DevicePara(MinimumInspirationTime).Changed = 0
      Device.DevicePara(MinimumInspirationTime).Saved = 0
      Device.DevicePara(MinimumInspirationTime).Value = 0
      Device.DevicePara(MinimumInspirationTime).Form = 0
      Device.DevicePara(MinimumInspirationTime).Factory = True

      Device.DevicePara(MaximumInspirationTime).Name = "MaximumInspirationTime"
      Device.DevicePara(MaximumInspirationTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(MaximumInspirationTime).Min = 0
      Device.DevicePara(MaximumInspirationTime).Max = 4000
      Device.DevicePara(MaximumInspirationTime).VStep = 100
      ' Same scaling and grid as MinimumInspirationTime: 0 to 4.0 s in 0.1 s steps, default 0.
      Device.DevicePara(MaximumInspirationTime).Convert = 1000
      Device.DevicePara(MaximumInspirationTime).Def = 0
      Device.DevicePara(MaximumInspirationTime).Unit = "s"
      Device.DevicePara(MaximumInspirationTime).Mode = "All"
      Device.DevicePara(MaximumInspirationTime).Changed = 0
      Device.DevicePara(MaximumInspirationTime).Saved = 0
      Device.DevicePara(MaximumInspirationTime).Value = 0
      Device.DevicePara(MaximumInspirationTime).Form = 0
      Device.DevicePara(MaximumInspirationTime).Factory = True

      Device.DevicePara(EEPROMSaveType).Name = "EEPROMSaveType"
      Device.DevicePara(EEPROMSaveType).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EEPROMSaveType).Min = 0
      ' Max is 255, the full byte range, unlike the 254 used by several other entries. Factory
      ' False keeps this value out of a factory reset.
      Device.DevicePara(EEPROMSaveType).Max = 255
      ' 0 to 255 in steps of 1 gives 256 values.
      Device.DevicePara(EEPROMSaveType).VStep = 1
      Device.DevicePara(EEPROMSaveType).Convert = 1
      Device.DevicePara(EEPROMSaveType).Def = 0
      Device.DevicePara(EEPROMSaveType).Unit = ""
      Device.DevicePara(EEPROMSaveType).Mode = "All"
      Device.DevicePara(EEPROMSaveType).Changed = 0
      Device.DevicePara(EEPROMSaveType).Saved = 0
      Device.DevicePara(EEPROMSaveType).Value = 0
      Device.DevicePara(EEPROMSaveType).Form = 0
      Device.DevicePara(EEPROMSaveType).Factory = False

      ' IFlex runs from 0 to 3, four settings, with Def 2.
      Device.DevicePara(IFlex).Name = "IFlex"
      Device.DevicePara(IFlex).DataTyp = Device.DataTypes.Int
      Device.DevicePara(IFlex).Min = 0
      Device.DevicePara(IFlex).Max = 3
      Device.DevicePara(IFlex).VStep = 1
      Device.DevicePara(IFlex).Convert = 1
      Device.DevicePara(IFlex).Def = 2
      Device.DevicePara(IFlex).Unit = ""
      Device.DevicePara(IFlex).Mode = "All"
      Device.DevicePara(IFlex).Changed = 0
      Device.DevicePara(IFlex).Saved = 0
      Device.DevicePara(IFlex).Value = 2
      Device.DevicePara(IFlex).Form = 0
      Device.DevicePara(IFlex).Factory = True

      ' EFlex has the same limits, step and Def as IFlex.
      Device.DevicePara(EFlex).Name = "EFlex"
      Device.DevicePara(EFlex).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EFlex).Min = 0
      Device.DevicePara(EFlex).Max = 3
      Device.DevicePara(EFlex).VStep = 1
      Device.DevicePara(EFlex).Convert = 1
      Device.DevicePara(EFlex).Def = 2
      Device.DevicePara(EFlex).Unit = ""
      Device.DevicePara(EFlex).Mode = "All"
      Device.DevicePara(EFlex).Changed = 0
      Device.DevicePara(EFlex).Saved = 0
      Device.DevicePara(EFlex).Value = 2
      Device.DevicePara(EFlex).Form = 0
      Device.DevicePara(EFlex).Factory = True

      Device.DevicePara(SalesVersion).Name = "SalesVersion"
      Device.DevicePara(SalesVersion).DataTyp = Device.DataTypes.Int
      Device.DevicePara(SalesVersion).Min = 1000
      ' 1000 to 999999 with a default of 1000. Factory False keeps this value out of a factory
      ' reset.
      Device.DevicePara(SalesVersion).Max = 999999
      ' With step 1, the range 1000 to 999999 holds 999999 - 1000 + 1 = 999000 values.
      Device.DevicePara(SalesVersion).VStep = 1
      Device.DevicePara(SalesVersion).Convert = 1
      Device.DevicePara(SalesVersion).Def = 1000
      Device.DevicePara(SalesVersion).Unit = ""
      Device.DevicePara(SalesVersion).Mode = "All"
      Device.DevicePara(SalesVersion).Changed = 0
      Device.DevicePara(SalesVersion).Saved = 1000
      Device.DevicePara(SalesVersion).Value = 1000
      Device.DevicePara(SalesVersion).Form = 0
      Device.DevicePara(SalesVersion).Factory = False

      Device.DevicePara(IMaxFlexPressure).Name = "IMaxFlexPressure"
      Device.DevicePara(IMaxFlexPressure).DataTyp = Device.DataTypes.Int
      Device.DevicePara(IMaxFlexPressure).Min = 100
      Device.DevicePara(IMaxFlexPressure).Max = 400
      ' A step of 100 with Convert 100 allows whole hPa only: 1, 2, 3 or 4 hPa, with a default of
      ' 3 hPa.
      Device.DevicePara(IMaxFlexPressure).VStep = 100
      Device.DevicePara(IMaxFlexPressure).Convert = 100
      Device.DevicePara(IMaxFlexPressure).Def = 300
      Device.DevicePara(IMaxFlexPressure).Unit = "hPa"
      Device.DevicePara(IMaxFlexPressure).Mode = "All"
      Device.DevicePara(IMaxFlexPressure).Changed = 0
      Device.DevicePara(IMaxFlexPressure).Saved = 300
      Device.DevicePara(IMaxFlexPressure).Value = 300
      Device.DevicePara(IMaxFlexPressure).Form = 0
      Device.DevicePara(IMaxFlexPressure).Factory = True

      Device.DevicePara(IFlexResistance).Name = "IFlexResistance"
      Device.DevicePara(IFlexResistance).DataTyp = Device.DataTypes.Int
      Device.DevicePara(IFlexResistance).Min = 0
      Device.DevicePara(IFlexResistance).Max = 300
      ' Whole steps of 1 hPa s/l from 0 to 3, with a default of 2.
      Device.DevicePara(IFlexResistance).VStep = 100
      Device.DevicePara(IFlexResistance).Convert = 100
      Device.DevicePara(IFlexResistance).Def = 200
      ' Unit "hPa s/l" is a compound label. As with hPa, the stored 200 divided by Convert 100
      ' shows as 2.
      Device.DevicePara(IFlexResistance).Unit = "hPa s/l"
      Device.DevicePara(IFlexResistance).Mode = "All"
      Device.DevicePara(IFlexResistance).Changed = 0
      Device.DevicePara(IFlexResistance).Saved = 200
      Device.DevicePara(IFlexResistance).Value = 200
      Device.DevicePara(IFlexResistance).Form = 0
      Device.DevicePara(IFlexResistance).Factory = True

      Device.DevicePara(IFlexProfile).Name = "IFlexProfile"
      Device.DevicePara(IFlexProfile).DataTyp = Device.DataTypes.Int
      Device.DevicePara(IFlexProfile).Min = 0
      Device.DevicePara(IFlexProfile).Max = 100
      ' A step of 10 across 0 to 100 % gives 11 settings. The default is 70 %.
      Device.DevicePara(IFlexProfile).VStep = 10
      Device.DevicePara(IFlexProfile).Convert = 1
      Device.DevicePara(IFlexProfile).Def = 70
      Device.DevicePara(IFlexProfile).Unit = "%"
      Device.DevicePara(IFlexProfile).Mode = "All"
      Device.DevicePara(IFlexProfile).Changed = 0
      Device.DevicePara(IFlexProfile).Saved = 0
      Device.DevicePara(IFlexProfile).Value = 70
      Device.DevicePara(IFlexProfile).Form = 0
      ' Factory is False here, while IMaxFlexPressure and IFlexResistance above have True.
      Device.DevicePara(IFlexProfile).Factory = False

      Device.DevicePara(EMaxFlexPressure).Name = "EMaxFlexPressure"
      Device.DevicePara(EMaxFlexPressure).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EMaxFlexPressure).Min = 100
      Device.DevicePara(EMaxFlexPressure).Max = 400
      ' Same as IMaxFlexPressure: whole hPa from 1 to 4, default 3 hPa.
      Device.DevicePara(EMaxFlexPressure).VStep = 100
      Device.DevicePara(EMaxFlexPressure).Convert = 100
      Device.DevicePara(EMaxFlexPressure).Def = 300
      Device.DevicePara(EMaxFlexPressure).Unit = "hPa"
      Device.DevicePara(EMaxFlexPressure).Mode = "All"
      Device.DevicePara(EMaxFlexPressure).Changed = 0
      Device.DevicePara(EMaxFlexPressure).Saved = 300
      Device.DevicePara(EMaxFlexPressure).Value = 300
      Device.DevicePara(EMaxFlexPressure).Form = 0
      Device.DevicePara(EMaxFlexPressure).Factory = True

      Device.DevicePara(EFlexResistance).Name = "EFlexResistance"
      Device.DevicePara(EFlexResistance).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EFlexResistance).Min = 0
      Device.DevicePara(EFlexResistance).Max = 300
      ' Same grid as IFlexResistance: 0 to 3 hPa s/l in whole steps, default 2.
      Device.DevicePara(EFlexResistance).VStep = 100
      Device.DevicePara(EFlexResistance).Convert = 100
      Device.DevicePara(EFlexResistance).Def = 200
      Device.DevicePara(EFlexResistance).Unit = "hPa s/l"
      Device.DevicePara(EFlexResistance).Mode = "All"
      Device.DevicePara(EFlexResistance).Changed = 0
      Device.DevicePara(EFlexResistance).Saved = 200
      Device.DevicePara(EFlexResistance).Value = 200
      Device.DevicePara(EFlexResistance).Form = 0
      Device.DevicePara(EFlexResistance).Factory = True

      Device.DevicePara(EFlexProfile).Name = "EFlexProfile"
      Device.DevicePara(EFlexProfile).DataTyp = Device.DataTypes.Int
      Device.DevicePara(EFlexProfile).Min = 0
      Device.DevicePara(EFlexProfile).Max = 100
      ' Same 10 % grid as IFlexProfile, with a default of 40 %.
      Device.DevicePara(EFlexProfile).VStep = 10
      Device.DevicePara(EFlexProfile).Convert = 1
      Device.DevicePara(EFlexProfile).Def = 40
      Device.DevicePara(EFlexProfile).Unit = "%"
      Device.DevicePara(EFlexProfile).Mode = "All"
      Device.DevicePara(EFlexProfile).Changed = 0
      Device.DevicePara(EFlexProfile).Saved = 0
      Device.DevicePara(EFlexProfile).Value = 40
      Device.DevicePara(EFlexProfile).Form = 0
      Device.DevicePara(EFlexProfile).Factory = False

      ' ShowBackRespiration is a 0 or 1 Int starting at 0, with Factory True.
      Device.DevicePara(ShowBackRespiration).Name = "ShowBackRespiration"
      Device.DevicePara(ShowBackRespiration).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ShowBackRespiration).Min = 0
      Device.DevicePara(ShowBackRespiration).Max = 1
      Device.DevicePara(ShowBackRespiration).VStep = 1
      Device.DevicePara(ShowBackRespiration).Convert = 1
      Device.DevicePara(ShowBackRespiration).Def = 0
      Device.DevicePara(ShowBackRespiration).Unit = ""
      Device.DevicePara(ShowBackRespiration).Mode = "All"
      Device.DevicePara(ShowBackRespiration).Changed = 0
      Device.DevicePara(ShowBackRespiration).Saved = 0
      Device.DevicePara(ShowBackRespiration).Value = 0
      Device.DevicePara(ShowBackRespiration).Form = 0
      Device.DevicePara(ShowBackRespiration).Factory = True


      ' IntroDeviceNameTimeout is the last Intern entry of the table. Its limits, scaling,
      ' default, Form and Factory match DisplayIntro.
      Device.DevicePara(IntroDeviceNameTimeout).Name = "IntroDeviceNameTimeout"
      Device.DevicePara(IntroDeviceNameTimeout).DataTyp = Device.DataTypes.Int
      Device.DevicePara(IntroDeviceNameTimeout).Min = 0
      Device.DevicePara(IntroDeviceNameTimeout).Max = 254
      Device.DevicePara(IntroDeviceNameTimeout).VStep = 1
      ' Tenths of a second again: the default 20 is 2.0 s, and the Max of 254 is 25.4 s.
      Device.DevicePara(IntroDeviceNameTimeout).Convert = 10
      Device.DevicePara(IntroDeviceNameTimeout).Def = 20
      Device.DevicePara(IntroDeviceNameTimeout).Unit = "s"
      Device.DevicePara(IntroDeviceNameTimeout).Mode = "Intern"
      Device.DevicePara(IntroDeviceNameTimeout).Changed = 0
      Device.DevicePara(IntroDeviceNameTimeout).Saved = 20
      Device.DevicePara(IntroDeviceNameTimeout).Value = 20
      Device.DevicePara(IntroDeviceNameTimeout).Form = 1
      Device.DevicePara(IntroDeviceNameTimeout).Factory = False


      ' The stored Name "UsageBacteriaFilter" puts the words in a different order from the index
      ' constant BacteriaFilterUsage. A search by Name must use the stored string.
      Device.DevicePara(BacteriaFilterUsage).Name = "UsageBacteriaFilter"
      ' BacteriaFilterUsage is a 0 or 1 Int starting at 0, with Form 1 and Factory True.
      Device.DevicePara(BacteriaFilterUsage).DataTyp = Device.DataTypes.Int
      Device.DevicePara(BacteriaFilterUsage).Min = 0
      Device.DevicePara(BacteriaFilterUsage).Max = 1
      Device.DevicePara(BacteriaFilterUsage).VStep = 1
      Device.DevicePara(BacteriaFilterUsage).Convert = 1
      Device.DevicePara(BacteriaFilterUsage).Def = 0
      Device.DevicePara(BacteriaFilterUsage).Unit = ""
      Device.DevicePara(BacteriaFilterUsage).Mode = "All"
      Device.DevicePara(BacteriaFilterUsage).Changed = 0
      Device.DevicePara(BacteriaFilterUsage).Saved = 0
      Device.DevicePara(BacteriaFilterUsage).Value = 0
      Device.DevicePara(BacteriaFilterUsage).Form = 1
      Device.DevicePara(BacteriaFilterUsage).Factory = True

      ' ResistanceOscillation is the last block. The method returns nothing, so callers see its
      ' results only through Device.DevicePara.
      Device.DevicePara(ResistanceOscillation).Name = "ResistanceOscillation"
      Device.DevicePara(ResistanceOscillation).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ResistanceOscillation).Min = 0
      Device.DevicePara(ResistanceOscillation).Max = 1
      Device.DevicePara(ResistanceOscillation).VStep = 1
      Device.DevicePara(ResistanceOscillation).Convert = 1
      Device.DevicePara(ResistanceOscillation).Def = 1
      Device.DevicePara(ResistanceOscillation).Unit = ""
      Device.DevicePara(ResistanceOscillation).Mode = "All"
      Device.DevicePara(ResistanceOscillation).Changed = 0
      Device.DevicePara(ResistanceOscillation).Saved = 0
      Device.DevicePara(ResistanceOscillation).Value = 1
      Device.DevicePara(ResistanceOscillation).Form = 1
      Device.DevicePara(ResistanceOscillation).Factory = True

   End Sub


End Class
