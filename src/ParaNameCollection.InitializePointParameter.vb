Imports System.Text
Imports ObdeRa.Device

Partial Public Class ParaNameCollection

#Region "Initialize Parameter Objects"


    ''' <summary>
    ''' Fills the whole parameter table with its limits and start values. Every entry is addressed
    ''' by its ParaNames member, not by position, so the blocks can be reordered freely. Each block
    ''' sets the same fourteen fields, and no entry depends on another.
    ''' </summary>
    Public Sub initializePointParameter()

        ' ReDim without Preserve throws away the previous array, so calling this again resets
        ' every Value, Saved and Changed to the start values below. The upper bound is
        ' ParameterCountPoint, so the array has ParameterCountPoint + 1 slots, and every ParaNames
        ' index used here must not exceed it.
        ReDim Device.DevicePara(ParaNames.ParameterCountPoint)

        '####### IPAP Parameter

        '### StartPress
        DevicePara(ParaNames.StartPress).Name = "StartPress"
        ' The fields are written straight after ReDim, with no New for the element. That only
        ' works if the element type is a value type; a reference-type element would still be
        ' Nothing here.
        DevicePara(ParaNames.StartPress).DataTyp = Device.DataTypes.Int
        ' Min, Max, Def, Saved and Value are all raw integers. Here 400 <= 600 <= 2000 holds, and
        ' every numeric entry in this table keeps its start value inside its own Min..Max.
        DevicePara(ParaNames.StartPress).Min = 400
        ' Max lies exactly on the step grid, since 400 + 32 * 50 = 2000. Every stepped entry in
        ' this table has Max - Min divisible by VStep, so the top setting is reached in whole
        ' steps from Min.
        DevicePara(ParaNames.StartPress).Max = 2000
        ' (2000 - 400) / 50 = 32 steps, so the range holds 33 settings. Def 600 lies on that grid
        ' (400 + 4 * 50).
        DevicePara(ParaNames.StartPress).VStep = 50
        ' Min, Max, VStep and Def are raw numbers. Read as raw divided by Convert, 400..2000 in
        ' steps of 50 is 4 to 20 hPa in 0.5 hPa steps, and Def 600 is 6 hPa.
        DevicePara(ParaNames.StartPress).Convert = 100
        ' The three pressure defaults are ordered MinPress 4 <= StartPress 6 <= MaxPress 10 hPa.
        ' All three share the same 400..2000 range, so this table does not enforce that order.
        DevicePara(ParaNames.StartPress).Def = 600
        ' Unit is display text; this method scales nothing by it. Some unitless entries use a
        ' single space and others an empty string, so a test for one spelling will not match the
        ' other.
        DevicePara(ParaNames.StartPress).Unit = "hPa"
        ' "All" is the most common Mode. The seven entries from FilterCycle through TherapyTime
        ' use "Extern". SerialNumber, the Display entries, EEPROMStorage, StandByCycle and the two
        ' RealTime counters use "Intern".
        DevicePara(ParaNames.StartPress).Mode = "All"
        ' Changed starts at 0 in every entry of this table.
        DevicePara(ParaNames.StartPress).Changed = 0
        ' Saved starts equal to Def. This holds in every block, so right after this method each
        ' entry's saved copy matches its default.
        DevicePara(ParaNames.StartPress).Saved = 600
        ' Value also starts equal to Def. Saved and Value therefore agree in every entry once this
        ' method returns, whatever they held before the ReDim.
        DevicePara(ParaNames.StartPress).Value = 600
        ' Form = 2 is used only by StartPress, MinPress, MaxPress and SoftPressAPAP; every other
        ' entry uses 0 or 1.
        DevicePara(ParaNames.StartPress).Form = 2
        ' A fresh element of a value-type array already holds False, so this line keeps the
        ' previous state. Writing it anyway lets each block list all fourteen fields in the same
        ' order.
        DevicePara(ParaNames.StartPress).Factory = False

        '### MinPress
        DevicePara(ParaNames.MinPress).Name = "MinPress"
        ' Int is the data type of every entry except the two Str entries, SerialNumber and
        ' IntroText, and the three Bool entries, MenuTypeChangeBlocked, SaveMenuPermanent and
        ' SaveMenuTemporary.
        DevicePara(ParaNames.MinPress).DataTyp = Device.DataTypes.Int
        ' Same limits as MaxPress. Nothing here keeps MinPress at or below MaxPress when either is
        ' edited.
        DevicePara(ParaNames.MinPress).Min = 400
        ' Max 2000 is 20 hPa when read as raw / 100, the same ceiling as every pressure entry that
        ' starts at 400.
        DevicePara(ParaNames.MinPress).Max = 2000
        ' With step 50 the allowed raw values are 400, 450, 500 and so on, up to 2000.
        DevicePara(ParaNames.MinPress).VStep = 50
        DevicePara(ParaNames.MinPress).Convert = 100
        ' Def 400 is the range floor, grid index 0, which is 4 hPa. MinPress therefore starts at
        ' its lowest setting.
        DevicePara(ParaNames.MinPress).Def = 400
        DevicePara(ParaNames.MinPress).Unit = "hPa"
        DevicePara(ParaNames.MinPress).Mode = "All"
        DevicePara(ParaNames.MinPress).Changed = 0
        ' Saved 400 matches Def and Value, so MinPress begins at the bottom of its range in all
        ' three fields.
        DevicePara(ParaNames.MinPress).Saved = 400
        DevicePara(ParaNames.MinPress).Value = 400
        ' This is the second of the four Form 2 entries, which stand next to each other at the
        ' start of the table.
        DevicePara(ParaNames.MinPress).Form = 2
        DevicePara(ParaNames.MinPress).Factory = False

        '### MaxPress
        DevicePara(ParaNames.MaxPress).Name = "MaxPress"
        ' The block has the same type and limits as MinPress and StartPress; only the default
        ' differs.
        DevicePara(ParaNames.MaxPress).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.MaxPress).Min = 400
        DevicePara(ParaNames.MaxPress).Max = 2000
        DevicePara(ParaNames.MaxPress).VStep = 50
        DevicePara(ParaNames.MaxPress).Convert = 100
        ' Def 1000 is 10 hPa, grid index (1000 - 400) / 50 = 12. That is 200 raw above
        ' StartPress's 600 at index 4, and 600 above MinPress's 400 at index 0.
        DevicePara(ParaNames.MaxPress).Def = 1000
        DevicePara(ParaNames.MaxPress).Unit = "hPa"
        DevicePara(ParaNames.MaxPress).Mode = "All"
        DevicePara(ParaNames.MaxPress).Changed = 0
        ' Saved 1000 equals Def, so MaxPress also starts at its default of 10 hPa.
        DevicePara(ParaNames.MaxPress).Saved = 1000
        DevicePara(ParaNames.MaxPress).Value = 1000
        ' Form 2 again, matching StartPress and MinPress.
        DevicePara(ParaNames.MaxPress).Form = 2
        DevicePara(ParaNames.MaxPress).Factory = False

        '### SoftPressAPAP
        DevicePara(ParaNames.SoftPressAPAP).Name = "SoftPressAPAP"
        ' SoftPressAPAP repeats the shape of the three IPAP pressures: Int, 400..2000, step 50,
        ' Convert 100.
        DevicePara(ParaNames.SoftPressAPAP).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.SoftPressAPAP).Min = 400
        DevicePara(ParaNames.SoftPressAPAP).Max = 2000
        DevicePara(ParaNames.SoftPressAPAP).VStep = 50
        DevicePara(ParaNames.SoftPressAPAP).Convert = 100
        ' Def 400 is the range floor and equals MinPress's default, 4 hPa read as raw / 100.
        DevicePara(ParaNames.SoftPressAPAP).Def = 400
        DevicePara(ParaNames.SoftPressAPAP).Unit = "hPa"
        DevicePara(ParaNames.SoftPressAPAP).Mode = "All"
        DevicePara(ParaNames.SoftPressAPAP).Changed = 0
        DevicePara(ParaNames.SoftPressAPAP).Saved = 400
        DevicePara(ParaNames.SoftPressAPAP).Value = 400
        ' Form 2 here is the last use of that value in the table; every later entry uses 0 or 1.
        DevicePara(ParaNames.SoftPressAPAP).Form = 2
        DevicePara(ParaNames.SoftPressAPAP).Factory = False

        '### SoftPressCPAP
        DevicePara(ParaNames.SoftPressCPAP).Name = "SoftPressCPAP"
        ' Type, limits, step and scaling are identical to SoftPressAPAP.
        DevicePara(ParaNames.SoftPressCPAP).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.SoftPressCPAP).Min = 400
        DevicePara(ParaNames.SoftPressCPAP).Max = 2000
        DevicePara(ParaNames.SoftPressCPAP).VStep = 50
        DevicePara(ParaNames.SoftPressCPAP).Convert = 100
        ' Def 400 is the lowest setting, 4 hPa, the same start value as SoftPressAPAP.
        DevicePara(ParaNames.SoftPressCPAP).Def = 400
        DevicePara(ParaNames.SoftPressCPAP).Unit = "hPa"
        DevicePara(ParaNames.SoftPressCPAP).Mode = "All"
        DevicePara(ParaNames.SoftPressCPAP).Changed = 0
        DevicePara(ParaNames.SoftPressCPAP).Saved = 400
        DevicePara(ParaNames.SoftPressCPAP).Value = 400
        ' Unlike SoftPressAPAP, this entry uses Form 0 and is flagged Factory, although both share
        ' the same pressure limits and default.
        DevicePara(ParaNames.SoftPressCPAP).Form = 0
        ' Factory is True here, while the four Form 2 pressures above all set it False.
        DevicePara(ParaNames.SoftPressCPAP).Factory = True

        '### PressCPAP
        DevicePara(ParaNames.PressCPAP).Name = "PressCPAP"
        ' PressCPAP shares the 400..2000 raw range and step 50 with the pressures above.
        DevicePara(ParaNames.PressCPAP).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.PressCPAP).Min = 400
        DevicePara(ParaNames.PressCPAP).Max = 2000
        DevicePara(ParaNames.PressCPAP).VStep = 50
        DevicePara(ParaNames.PressCPAP).Convert = 100
        ' Def 600 is grid index (600 - 400) / 50 = 4, 6 hPa read as raw / 100. StartPress,
        ' PressFlex and PressureExsp start at the same value.
        DevicePara(ParaNames.PressCPAP).Def = 600
        DevicePara(ParaNames.PressCPAP).Unit = "hPa"
        DevicePara(ParaNames.PressCPAP).Mode = "All"
        DevicePara(ParaNames.PressCPAP).Changed = 0
        DevicePara(ParaNames.PressCPAP).Saved = 600
        DevicePara(ParaNames.PressCPAP).Value = 600
        ' Form 0 with Factory True, the same pair that SoftPressCPAP sets.
        DevicePara(ParaNames.PressCPAP).Form = 0
        DevicePara(ParaNames.PressCPAP).Factory = True

        '### PressStep
        DevicePara(ParaNames.PressStep).Name = "PressStep"
        DevicePara(ParaNames.PressStep).DataTyp = Device.DataTypes.Int
        ' A dimensionless 1..5 scale (Convert 1, blank unit), starting in the middle at 3.
        DevicePara(ParaNames.PressStep).Min = 1
        DevicePara(ParaNames.PressStep).Max = 5
        ' With VStep 1 and Convert 1 the settings are exactly the integers 1, 2, 3, 4 and 5.
        DevicePara(ParaNames.PressStep).VStep = 1
        DevicePara(ParaNames.PressStep).Convert = 1
        ' Def 3 is (1 + 5) / 2.
        DevicePara(ParaNames.PressStep).Def = 3
        ' A single space as unit, where PinState and others use an empty string.
        DevicePara(ParaNames.PressStep).Unit = " "
        DevicePara(ParaNames.PressStep).Mode = "All"
        DevicePara(ParaNames.PressStep).Changed = 0
        DevicePara(ParaNames.PressStep).Saved = 3
        DevicePara(ParaNames.PressStep).Value = 3
        DevicePara(ParaNames.PressStep).Form = 0
        ' Factory is False, as it also is for HeatingStep, the other 1..5 scale.
        DevicePara(ParaNames.PressStep).Factory = False

        '### SoftStartTime
        DevicePara(ParaNames.SoftStartTime).Name = "SoftStartTime"
        DevicePara(ParaNames.SoftStartTime).DataTyp = Device.DataTypes.Int
        ' Min 0 makes zero a valid setting. AutoTime, by contrast, starts at 1.
        DevicePara(ParaNames.SoftStartTime).Min = 0
        ' Max 30 is reached from 0 in three steps of 10.
        DevicePara(ParaNames.SoftStartTime).Max = 30
        ' With step 10 the only settings are 0, 10, 20 and 30 min. The default 0 is the lowest
        ' setting.
        DevicePara(ParaNames.SoftStartTime).VStep = 10
        DevicePara(ParaNames.SoftStartTime).Convert = 1
        ' Def 0 is grid index 0; Saved and Value match it below.
        DevicePara(ParaNames.SoftStartTime).Def = 0
        DevicePara(ParaNames.SoftStartTime).Unit = "min"
        DevicePara(ParaNames.SoftStartTime).Mode = "All"
        DevicePara(ParaNames.SoftStartTime).Changed = 0
        DevicePara(ParaNames.SoftStartTime).Saved = 0
        DevicePara(ParaNames.SoftStartTime).Value = 0
        DevicePara(ParaNames.SoftStartTime).Form = 0
        ' Factory True, like the other soft-start and mask entries that follow.
        DevicePara(ParaNames.SoftStartTime).Factory = True

        '### MaskTestTime
        DevicePara(ParaNames.MaskTestTime).Name = "MaskTestTime"
        DevicePara(ParaNames.MaskTestTime).DataTyp = Device.DataTypes.Int
        ' Min 0 makes zero a valid setting, and Def 0 below starts the entry there.
        DevicePara(ParaNames.MaskTestTime).Min = 0
        ' Max 90 is 18 steps of 5 from 0.
        DevicePara(ParaNames.MaskTestTime).Max = 90
        ' 0..90 s in 5 s steps gives 19 settings.
        DevicePara(ParaNames.MaskTestTime).VStep = 5
        DevicePara(ParaNames.MaskTestTime).Convert = 1
        ' Def 0 is index 0 of the 19 settings.
        DevicePara(ParaNames.MaskTestTime).Def = 0
        DevicePara(ParaNames.MaskTestTime).Unit = "s"
        DevicePara(ParaNames.MaskTestTime).Mode = "All"
        DevicePara(ParaNames.MaskTestTime).Changed = 0
        DevicePara(ParaNames.MaskTestTime).Saved = 0
        DevicePara(ParaNames.MaskTestTime).Value = 0
        DevicePara(ParaNames.MaskTestTime).Form = 0
        DevicePara(ParaNames.MaskTestTime).Factory = True

        '### MaskAlarmState
        DevicePara(ParaNames.MaskAlarmState).Name = "MaskAlarmState"
        DevicePara(ParaNames.MaskAlarmState).DataTyp = Device.DataTypes.Int
        ' The range 0..1 with step 1 gives exactly two settings.
        DevicePara(ParaNames.MaskAlarmState).Min = 0
        ' A 0/1 switch that starts at 1.
        DevicePara(ParaNames.MaskAlarmState).Max = 1
        DevicePara(ParaNames.MaskAlarmState).VStep = 1
        DevicePara(ParaNames.MaskAlarmState).Convert = 1
        ' Def 1 is the upper of the two settings; Saved and Value follow it.
        DevicePara(ParaNames.MaskAlarmState).Def = 1
        DevicePara(ParaNames.MaskAlarmState).Unit = " "
        DevicePara(ParaNames.MaskAlarmState).Mode = "All"
        DevicePara(ParaNames.MaskAlarmState).Changed = 0
        DevicePara(ParaNames.MaskAlarmState).Saved = 1
        DevicePara(ParaNames.MaskAlarmState).Value = 1
        DevicePara(ParaNames.MaskAlarmState).Form = 0
        DevicePara(ParaNames.MaskAlarmState).Factory = True

        '### MaskAlarmTime
        DevicePara(ParaNames.MaskAlarmTime).Name = "MaskAlarmTime"
        DevicePara(ParaNames.MaskAlarmTime).DataTyp = Device.DataTypes.Int
        ' Min 0 makes zero a valid setting.
        DevicePara(ParaNames.MaskAlarmTime).Min = 0
        ' Max 60 is 12 steps of 5 from 0, so the range holds 13 settings.
        DevicePara(ParaNames.MaskAlarmTime).Max = 60
        DevicePara(ParaNames.MaskAlarmTime).VStep = 5
        DevicePara(ParaNames.MaskAlarmTime).Convert = 1
        ' 0..60 s in 5 s steps. The default 10 s is two steps above the minimum.
        DevicePara(ParaNames.MaskAlarmTime).Def = 10
        DevicePara(ParaNames.MaskAlarmTime).Unit = "s"
        DevicePara(ParaNames.MaskAlarmTime).Mode = "All"
        DevicePara(ParaNames.MaskAlarmTime).Changed = 0
        ' Saved and Value start at 10 to match Def.
        DevicePara(ParaNames.MaskAlarmTime).Saved = 10
        DevicePara(ParaNames.MaskAlarmTime).Value = 10
        DevicePara(ParaNames.MaskAlarmTime).Form = 0
        DevicePara(ParaNames.MaskAlarmTime).Factory = True

        '### MaskAlarmPress
        DevicePara(ParaNames.MaskAlarmPress).Name = "MaskAlarmPress"
        DevicePara(ParaNames.MaskAlarmPress).DataTyp = Device.DataTypes.Int
        ' Min 100 is 1 hPa read as raw / 100. The range 100..400 ends where the therapy pressures
        ' begin, at 400.
        DevicePara(ParaNames.MaskAlarmPress).Min = 100
        ' Max 400 is (400 - 100) / 50 = 6 steps above Min, so there are 7 settings.
        DevicePara(ParaNames.MaskAlarmPress).Max = 400
        DevicePara(ParaNames.MaskAlarmPress).VStep = 50
        ' Raw 100..400 with Convert 100 is 1 to 4 hPa in 0.5 hPa steps. Def 300 is 3 hPa.
        DevicePara(ParaNames.MaskAlarmPress).Convert = 100
        ' Def 300 is grid index (300 - 100) / 50 = 4.
        DevicePara(ParaNames.MaskAlarmPress).Def = 300
        DevicePara(ParaNames.MaskAlarmPress).Unit = "hPa"
        DevicePara(ParaNames.MaskAlarmPress).Mode = "All"
        DevicePara(ParaNames.MaskAlarmPress).Changed = 0
        DevicePara(ParaNames.MaskAlarmPress).Saved = 300
        DevicePara(ParaNames.MaskAlarmPress).Value = 300
        DevicePara(ParaNames.MaskAlarmPress).Form = 0
        DevicePara(ParaNames.MaskAlarmPress).Factory = True

        '### Mode
        DevicePara(ParaNames.Mode).Name = "Mode"
        DevicePara(ParaNames.Mode).DataTyp = Device.DataTypes.Int
        ' Min 0 with Max 254 and step 1 gives 255 settings.
        DevicePara(ParaNames.Mode).Min = 0
        ' 254 is one below Byte.MaxValue (255). Mode, Language and the display and storage entries
        ' further down share this limit.
        DevicePara(ParaNames.Mode).Max = 254
        DevicePara(ParaNames.Mode).VStep = 1
        DevicePara(ParaNames.Mode).Convert = 1
        ' Def 0 is the lowest setting.
        DevicePara(ParaNames.Mode).Def = 0
        DevicePara(ParaNames.Mode).Unit = " "
        ' The entry named Mode has a Mode field of its own. The field holds the text "All", while
        ' the entry's number lives in Def, Saved and Value.
        DevicePara(ParaNames.Mode).Mode = "All"
        DevicePara(ParaNames.Mode).Changed = 0
        DevicePara(ParaNames.Mode).Saved = 0
        DevicePara(ParaNames.Mode).Value = 0
        DevicePara(ParaNames.Mode).Form = 0
        DevicePara(ParaNames.Mode).Factory = True

        '### Language
        DevicePara(ParaNames.Language).Name = "Language"
        DevicePara(ParaNames.Language).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.Language).Min = 0
        ' The same 0..254 range as the Mode entry, in whole steps.
        DevicePara(ParaNames.Language).Max = 254
        DevicePara(ParaNames.Language).VStep = 1
        DevicePara(ParaNames.Language).Convert = 1
        ' Def 1, not 0. Saved and Value start at 1 as well.
        DevicePara(ParaNames.Language).Def = 1
        DevicePara(ParaNames.Language).Unit = " "
        DevicePara(ParaNames.Language).Mode = "All"
        DevicePara(ParaNames.Language).Changed = 0
        DevicePara(ParaNames.Language).Saved = 1
        DevicePara(ParaNames.Language).Value = 1
        DevicePara(ParaNames.Language).Form = 0
        DevicePara(ParaNames.Language).Factory = True

        '### AutoState
        DevicePara(ParaNames.AutoState).Name = "AutoState"
        DevicePara(ParaNames.AutoState).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.AutoState).Min = 0
        ' Max 2 gives the three settings 0, 1 and 2. PressureUnit uses the same range.
        DevicePara(ParaNames.AutoState).Max = 2
        DevicePara(ParaNames.AutoState).VStep = 1
        DevicePara(ParaNames.AutoState).Convert = 1
        DevicePara(ParaNames.AutoState).Def = 0
        DevicePara(ParaNames.AutoState).Unit = " "
        DevicePara(ParaNames.AutoState).Mode = "All"
        DevicePara(ParaNames.AutoState).Changed = 0
        DevicePara(ParaNames.AutoState).Saved = 0
        DevicePara(ParaNames.AutoState).Value = 0
        DevicePara(ParaNames.AutoState).Form = 0
        DevicePara(ParaNames.AutoState).Factory = True

        '### AutoPress
        DevicePara(ParaNames.AutoPress).Name = "AutoPress"
        DevicePara(ParaNames.AutoPress).DataTyp = Device.DataTypes.Int
        ' Min 100 is 1 hPa read as raw / 100. The range 100..400 matches MaskAlarmPress, but the
        ' step differs.
        DevicePara(ParaNames.AutoPress).Min = 100
        ' Max 400 is (400 - 100) / 20 = 15 steps above Min, so the range holds 16 settings.
        DevicePara(ParaNames.AutoPress).Max = 400
        ' Step 20 with Convert 100 gives 0.2 hPa steps over 1 to 4 hPa. Def 200 is 2 hPa, five
        ' steps above the minimum.
        DevicePara(ParaNames.AutoPress).VStep = 20
        DevicePara(ParaNames.AutoPress).Convert = 100
        ' Def 200 gives Saved and Value their start of 200.
        DevicePara(ParaNames.AutoPress).Def = 200
        DevicePara(ParaNames.AutoPress).Unit = "hPa"
        DevicePara(ParaNames.AutoPress).Mode = "All"
        DevicePara(ParaNames.AutoPress).Changed = 0
        DevicePara(ParaNames.AutoPress).Saved = 200
        DevicePara(ParaNames.AutoPress).Value = 200
        DevicePara(ParaNames.AutoPress).Form = 0
        DevicePara(ParaNames.AutoPress).Factory = True

        '### AutoTime
        DevicePara(ParaNames.AutoTime).Name = "AutoTime"
        DevicePara(ParaNames.AutoTime).DataTyp = Device.DataTypes.Int
        ' 1..10 s in whole seconds; the range starts at 1, not 0.
        DevicePara(ParaNames.AutoTime).Min = 1
        ' Max 10 gives ten settings, 1 through 10.
        DevicePara(ParaNames.AutoTime).Max = 10
        DevicePara(ParaNames.AutoTime).VStep = 1
        DevicePara(ParaNames.AutoTime).Convert = 1
        ' Def 5 is grid index (5 - 1) / 1 = 4.
        DevicePara(ParaNames.AutoTime).Def = 5
        DevicePara(ParaNames.AutoTime).Unit = "s"
        DevicePara(ParaNames.AutoTime).Mode = "All"
        DevicePara(ParaNames.AutoTime).Changed = 0
        DevicePara(ParaNames.AutoTime).Saved = 5
        DevicePara(ParaNames.AutoTime).Value = 5
        DevicePara(ParaNames.AutoTime).Form = 0
        DevicePara(ParaNames.AutoTime).Factory = True

        '### PinState
        DevicePara(ParaNames.PinState).Name = "PinState"
        DevicePara(ParaNames.PinState).DataTyp = Device.DataTypes.Int
        ' Same 0..1 switch shape as MaskAlarmState and BlowerState.
        DevicePara(ParaNames.PinState).Min = 0
        DevicePara(ParaNames.PinState).Max = 1
        DevicePara(ParaNames.PinState).VStep = 1
        DevicePara(ParaNames.PinState).Convert = 1
        ' Def 1 is the upper setting, as in MaskAlarmState.
        DevicePara(ParaNames.PinState).Def = 1
        ' An empty string as unit, not the single space used by MaskAlarmState.
        DevicePara(ParaNames.PinState).Unit = ""
        DevicePara(ParaNames.PinState).Mode = "All"
        DevicePara(ParaNames.PinState).Changed = 0
        DevicePara(ParaNames.PinState).Saved = 1
        DevicePara(ParaNames.PinState).Value = 1
        DevicePara(ParaNames.PinState).Form = 0
        DevicePara(ParaNames.PinState).Factory = True

        '### PinCode
        DevicePara(ParaNames.PinCode).Name = "PinCode"
        DevicePara(ParaNames.PinCode).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.PinCode).Min = 0
        ' 0..9999 covers up to four decimal digits.
        DevicePara(ParaNames.PinCode).Max = 9999
        ' With step 1 every integer from 0 to 9999 is allowed, 10000 settings in all.
        DevicePara(ParaNames.PinCode).VStep = 1
        DevicePara(ParaNames.PinCode).Convert = 1
        ' Def 0 is the lowest setting; Saved and Value match it.
        DevicePara(ParaNames.PinCode).Def = 0
        DevicePara(ParaNames.PinCode).Unit = ""
        DevicePara(ParaNames.PinCode).Mode = "All"
        DevicePara(ParaNames.PinCode).Changed = 0
        DevicePara(ParaNames.PinCode).Saved = 0
        DevicePara(ParaNames.PinCode).Value = 0
        DevicePara(ParaNames.PinCode).Form = 0
        DevicePara(ParaNames.PinCode).Factory = True


        '### FilterTime
        DevicePara(ParaNames.FilterTime).Name = "FilterTime"
        DevicePara(ParaNames.FilterTime).DataTyp = Device.DataTypes.Int
        ' Min 0 with Def 0 below, so the counter starts at the bottom of its range.
        DevicePara(ParaNames.FilterTime).Min = 0
        ' 2147483646 is one below Integer.MaxValue (2147483647). Every counter with this Max stays
        ' inside the Int32 range.
        DevicePara(ParaNames.FilterTime).Max = 2147483646
        ' Step 1 lets the raw count take any integer value up to Max.
        DevicePara(ParaNames.FilterTime).VStep = 1
        ' Convert 60 with unit h means 60 raw units per displayed hour. The Max above therefore
        ' shows as about 35791394 h.
        DevicePara(ParaNames.FilterTime).Convert = 60
        ' Def, Saved and Value all start at 0.
        DevicePara(ParaNames.FilterTime).Def = 0
        DevicePara(ParaNames.FilterTime).Unit = "h"
        DevicePara(ParaNames.FilterTime).Mode = "All"
        DevicePara(ParaNames.FilterTime).Changed = 0
        DevicePara(ParaNames.FilterTime).Saved = 0
        DevicePara(ParaNames.FilterTime).Value = 0
        ' Form 1 from here on marks the counters, clock, service and display entries; the therapy
        ' settings above use 0 or 2.
        DevicePara(ParaNames.FilterTime).Form = 1
        ' Factory False, the same as every hour counter in the table.
        DevicePara(ParaNames.FilterTime).Factory = False

        '### AlarmClockState
        DevicePara(ParaNames.AlarmClockState).Name = "AlarmClockState"
        DevicePara(ParaNames.AlarmClockState).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.AlarmClockState).Min = 0
        ' Another two-setting 0..1 switch.
        DevicePara(ParaNames.AlarmClockState).Max = 1
        DevicePara(ParaNames.AlarmClockState).VStep = 1
        DevicePara(ParaNames.AlarmClockState).Convert = 1
        ' Def 0 is the lower setting, the reverse of MaskAlarmState.
        DevicePara(ParaNames.AlarmClockState).Def = 0
        DevicePara(ParaNames.AlarmClockState).Unit = " "
        DevicePara(ParaNames.AlarmClockState).Mode = "All"
        DevicePara(ParaNames.AlarmClockState).Changed = 0
        DevicePara(ParaNames.AlarmClockState).Saved = 0
        DevicePara(ParaNames.AlarmClockState).Value = 0
        DevicePara(ParaNames.AlarmClockState).Form = 1
        DevicePara(ParaNames.AlarmClockState).Factory = True

        '### AlarmClockHour
        DevicePara(ParaNames.AlarmClockHour).Name = "AlarmClockHour"
        DevicePara(ParaNames.AlarmClockHour).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.AlarmClockHour).Min = 0
        ' Max 23 with Min 0 gives the 24 hour values 0 to 23.
        DevicePara(ParaNames.AlarmClockHour).Max = 23
        DevicePara(ParaNames.AlarmClockHour).VStep = 1
        DevicePara(ParaNames.AlarmClockHour).Convert = 1
        ' With AlarmClockMinute at 0, the default alarm time is 07:00. The 0..23 range matches
        ' TimeHour.
        DevicePara(ParaNames.AlarmClockHour).Def = 7
        ' Unit "h" with Convert 1, so the value is shown as the hour itself, with no scaling.
        DevicePara(ParaNames.AlarmClockHour).Unit = "h"
        DevicePara(ParaNames.AlarmClockHour).Mode = "All"
        DevicePara(ParaNames.AlarmClockHour).Changed = 0
        DevicePara(ParaNames.AlarmClockHour).Saved = 7
        DevicePara(ParaNames.AlarmClockHour).Value = 7
        DevicePara(ParaNames.AlarmClockHour).Form = 1
        DevicePara(ParaNames.AlarmClockHour).Factory = True

        '### AlarmClockMinute
        DevicePara(ParaNames.AlarmClockMinute).Name = "AlarmClockMinute"
        DevicePara(ParaNames.AlarmClockMinute).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.AlarmClockMinute).Min = 0
        ' Max 59 with Min 0 gives 60 minute values.
        DevicePara(ParaNames.AlarmClockMinute).Max = 59
        DevicePara(ParaNames.AlarmClockMinute).VStep = 1
        DevicePara(ParaNames.AlarmClockMinute).Convert = 1
        ' Def 0 is the start for this field, paired with AlarmClockHour's 7.
        DevicePara(ParaNames.AlarmClockMinute).Def = 0
        DevicePara(ParaNames.AlarmClockMinute).Unit = "min"
        DevicePara(ParaNames.AlarmClockMinute).Mode = "All"
        DevicePara(ParaNames.AlarmClockMinute).Changed = 0
        DevicePara(ParaNames.AlarmClockMinute).Saved = 0
        DevicePara(ParaNames.AlarmClockMinute).Value = 0
        DevicePara(ParaNames.AlarmClockMinute).Form = 1
        DevicePara(ParaNames.AlarmClockMinute).Factory = True

        '### AlarmClockSlumber
        DevicePara(ParaNames.AlarmClockSlumber).Name = "AlarmClockSlumber"
        DevicePara(ParaNames.AlarmClockSlumber).DataTyp = Device.DataTypes.Int
        ' Min 0 makes zero a valid setting.
        DevicePara(ParaNames.AlarmClockSlumber).Min = 0
        ' Max 30 is six steps of 5 from 0, so there are seven settings.
        DevicePara(ParaNames.AlarmClockSlumber).Max = 30
        ' 0..30 min in 5 min steps. Def 5 is the smallest non-zero setting.
        DevicePara(ParaNames.AlarmClockSlumber).VStep = 5
        DevicePara(ParaNames.AlarmClockSlumber).Convert = 1
        DevicePara(ParaNames.AlarmClockSlumber).Def = 5
        DevicePara(ParaNames.AlarmClockSlumber).Unit = "min"
        DevicePara(ParaNames.AlarmClockSlumber).Mode = "All"
        DevicePara(ParaNames.AlarmClockSlumber).Changed = 0
        DevicePara(ParaNames.AlarmClockSlumber).Saved = 5
        DevicePara(ParaNames.AlarmClockSlumber).Value = 5
        DevicePara(ParaNames.AlarmClockSlumber).Form = 1
        DevicePara(ParaNames.AlarmClockSlumber).Factory = True

        '### HeatingStep
        DevicePara(ParaNames.HeatingStep).Name = "HeatingStep"
        DevicePara(ParaNames.HeatingStep).DataTyp = Device.DataTypes.Int
        ' Min 1, so zero is not a valid setting for this scale.
        DevicePara(ParaNames.HeatingStep).Min = 1
        ' Max 5 gives five settings, 1 to 5.
        DevicePara(ParaNames.HeatingStep).Max = 5
        DevicePara(ParaNames.HeatingStep).VStep = 1
        DevicePara(ParaNames.HeatingStep).Convert = 1
        ' Same 1..5 scale as PressStep, but this one starts at the top of its range.
        DevicePara(ParaNames.HeatingStep).Def = 5
        DevicePara(ParaNames.HeatingStep).Unit = " "
        DevicePara(ParaNames.HeatingStep).Mode = "All"
        DevicePara(ParaNames.HeatingStep).Changed = 0
        DevicePara(ParaNames.HeatingStep).Saved = 5
        DevicePara(ParaNames.HeatingStep).Value = 5
        DevicePara(ParaNames.HeatingStep).Form = 0
        DevicePara(ParaNames.HeatingStep).Factory = False

        '### LCD
        DevicePara(ParaNames.LCD).Name = "LCD"
        DevicePara(ParaNames.LCD).DataTyp = Device.DataTypes.Int
        ' Min 0 and Max 100 with unit "%".
        DevicePara(ParaNames.LCD).Min = 0
        DevicePara(ParaNames.LCD).Max = 100
        ' 0..100 % in 5 % steps gives 21 settings. Value starts at 50, the midpoint.
        DevicePara(ParaNames.LCD).VStep = 5
        DevicePara(ParaNames.LCD).Convert = 1
        ' Def 50 is grid index 50 / 5 = 10, the middle of the 0..20 index range.
        DevicePara(ParaNames.LCD).Def = 50
        DevicePara(ParaNames.LCD).Unit = "%"
        DevicePara(ParaNames.LCD).Mode = "All"
        DevicePara(ParaNames.LCD).Changed = 0
        DevicePara(ParaNames.LCD).Saved = 50
        DevicePara(ParaNames.LCD).Value = 50
        DevicePara(ParaNames.LCD).Form = 0
        DevicePara(ParaNames.LCD).Factory = True

        'BlowerState
        DevicePara(ParaNames.BlowerState).Name = "BlowerState"
        ' A 0/1 switch that starts at 0.
        DevicePara(ParaNames.BlowerState).DataTyp = Device.DataTypes.Int
        ' A two-setting switch: Min 0, Max 1.
        DevicePara(ParaNames.BlowerState).Min = 0
        DevicePara(ParaNames.BlowerState).Max = 1
        DevicePara(ParaNames.BlowerState).VStep = 1
        DevicePara(ParaNames.BlowerState).Convert = 1
        ' Def 0 is the lower setting.
        DevicePara(ParaNames.BlowerState).Def = 0
        DevicePara(ParaNames.BlowerState).Unit = " "
        DevicePara(ParaNames.BlowerState).Mode = "All"
        DevicePara(ParaNames.BlowerState).Changed = 0
        DevicePara(ParaNames.BlowerState).Saved = 0
        DevicePara(ParaNames.BlowerState).Value = 0
        DevicePara(ParaNames.BlowerState).Form = 0
        ' Factory False, unlike the other 0..1 switches above, which set it True.
        DevicePara(ParaNames.BlowerState).Factory = False

        'FilterCycle
        DevicePara(ParaNames.FilterCycle).Name = "FilterCycle"
        DevicePara(ParaNames.FilterCycle).DataTyp = Device.DataTypes.Int
        ' Read as raw / 60: Min 6000 is 100 h, Max 60000 is 1000 h and VStep 3000 is 50 h. That is
        ' (60000 - 6000) / 3000 = 18 steps.
        DevicePara(ParaNames.FilterCycle).Min = 6000
        ' Max 60000 is 10 times Min.
        DevicePara(ParaNames.FilterCycle).Max = 60000
        ' With step 3000 the allowed values run 6000, 9000, 12000 and so on, up to 60000, 19
        ' values in all.
        DevicePara(ParaNames.FilterCycle).VStep = 3000
        DevicePara(ParaNames.FilterCycle).Convert = 60
        ' 15000 / 60 = 250 h. It lies on the step grid at 6000 + 3 * 3000.
        DevicePara(ParaNames.FilterCycle).Def = 15000
        DevicePara(ParaNames.FilterCycle).Unit = "h"
        ' This is the first "Extern" entry. Mode takes only the strings "All", "Extern" and
        ' "Intern" in this table, so keep the exact spelling when adding entries.
        DevicePara(ParaNames.FilterCycle).Mode = "Extern"
        DevicePara(ParaNames.FilterCycle).Changed = 0
        DevicePara(ParaNames.FilterCycle).Saved = 15000
        DevicePara(ParaNames.FilterCycle).Value = 15000
        DevicePara(ParaNames.FilterCycle).Form = 1
        ' Factory True, while the hour counters that follow in the Extern group set it False.
        DevicePara(ParaNames.FilterCycle).Factory = True

        'BlowerCycle
        DevicePara(ParaNames.BlowerCycle).Name = "BlowerCycle"
        DevicePara(ParaNames.BlowerCycle).DataTyp = Device.DataTypes.Int
        ' Read as raw / 60: 60000 is 1000 h, 600000 is 10000 h and the 30000 step is 500 h. That
        ' is 18 steps in all.
        DevicePara(ParaNames.BlowerCycle).Min = 60000
        ' Max 600000 equals StandByCycle's Min further down.
        DevicePara(ParaNames.BlowerCycle).Max = 600000
        ' With step 30000 there are 19 values from 60000 to 600000.
        DevicePara(ParaNames.BlowerCycle).VStep = 30000
        DevicePara(ParaNames.BlowerCycle).Convert = 60
        ' 300000 / 60 = 5000 h. It lies on the grid at 60000 + 8 * 30000.
        DevicePara(ParaNames.BlowerCycle).Def = 300000
        DevicePara(ParaNames.BlowerCycle).Unit = "h"
        DevicePara(ParaNames.BlowerCycle).Mode = "Extern"
        DevicePara(ParaNames.BlowerCycle).Changed = 0
        DevicePara(ParaNames.BlowerCycle).Saved = 300000
        DevicePara(ParaNames.BlowerCycle).Value = 300000
        DevicePara(ParaNames.BlowerCycle).Form = 1
        DevicePara(ParaNames.BlowerCycle).Factory = True

        '### StandByServiceTime
        DevicePara(ParaNames.StandByServiceTime).Name = "StandByServiceTime"
        ' The service and run-time counters (StandByServiceTime, BlowerServiceTime, StandByTime,
        ' BlowerTime, TherapyTime) share the same shape. Each has range 0..2147483646, step 1,
        ' Convert 60 and unit h, and starts at 0.
        DevicePara(ParaNames.StandByServiceTime).DataTyp = Device.DataTypes.Int
        ' Min 0 with Def 0, so the counter starts empty.
        DevicePara(ParaNames.StandByServiceTime).Min = 0
        DevicePara(ParaNames.StandByServiceTime).Max = 2147483646
        DevicePara(ParaNames.StandByServiceTime).VStep = 1
        DevicePara(ParaNames.StandByServiceTime).Convert = 60
        DevicePara(ParaNames.StandByServiceTime).Def = 0
        DevicePara(ParaNames.StandByServiceTime).Unit = "h"
        ' The third of the seven Extern entries.
        DevicePara(ParaNames.StandByServiceTime).Mode = "Extern"
        DevicePara(ParaNames.StandByServiceTime).Changed = 0
        DevicePara(ParaNames.StandByServiceTime).Saved = 0
        DevicePara(ParaNames.StandByServiceTime).Value = 0
        DevicePara(ParaNames.StandByServiceTime).Form = 1
        ' Factory False, the same as FilterTime and the other run-time counters.
        DevicePara(ParaNames.StandByServiceTime).Factory = False

        '### BlowerServiceTime
        DevicePara(ParaNames.BlowerServiceTime).Name = "BlowerServiceTime"
        DevicePara(ParaNames.BlowerServiceTime).DataTyp = Device.DataTypes.Int
        ' A step of 1 raw unit is 1/60 h, so these counters resolve a single minute if raw / 60
        ' gives hours.
        DevicePara(ParaNames.BlowerServiceTime).Min = 0
        ' The same upper limit as FilterTime and the other counters, 2147483646.
        DevicePara(ParaNames.BlowerServiceTime).Max = 2147483646
        DevicePara(ParaNames.BlowerServiceTime).VStep = 1
        DevicePara(ParaNames.BlowerServiceTime).Convert = 60
        DevicePara(ParaNames.BlowerServiceTime).Def = 0
        DevicePara(ParaNames.BlowerServiceTime).Unit = "h"
        ' The fourth Extern entry.
        DevicePara(ParaNames.BlowerServiceTime).Mode = "Extern"
        DevicePara(ParaNames.BlowerServiceTime).Changed = 0
        DevicePara(ParaNames.BlowerServiceTime).Saved = 0
        DevicePara(ParaNames.BlowerServiceTime).Value = 0
        DevicePara(ParaNames.BlowerServiceTime).Form = 1
        DevicePara(ParaNames.BlowerServiceTime).Factory = False

        'StandByTime
        DevicePara(ParaNames.StandByTime).Name = "StandByTime"
        DevicePara(ParaNames.StandByTime).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.StandByTime).Min = 0
        ' Starting from Max - 1 = 2147483645, one step of 1 reaches Max. One more step would give
        ' 2147483647, which is still a valid Int32.
        DevicePara(ParaNames.StandByTime).Max = 2147483646
        DevicePara(ParaNames.StandByTime).VStep = 1
        DevicePara(ParaNames.StandByTime).Convert = 60
        DevicePara(ParaNames.StandByTime).Def = 0
        DevicePara(ParaNames.StandByTime).Unit = "h"
        ' The fifth Extern entry.
        DevicePara(ParaNames.StandByTime).Mode = "Extern"
        DevicePara(ParaNames.StandByTime).Changed = 0
        DevicePara(ParaNames.StandByTime).Saved = 0
        DevicePara(ParaNames.StandByTime).Value = 0
        DevicePara(ParaNames.StandByTime).Form = 1
        DevicePara(ParaNames.StandByTime).Factory = False

        'BlowerTime
        DevicePara(ParaNames.BlowerTime).Name = "BlowerTime"
        DevicePara(ParaNames.BlowerTime).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.BlowerTime).Min = 0
        ' The same limit as the other counters; divided by Convert 60 it shows as about 35791394
        ' h.
        DevicePara(ParaNames.BlowerTime).Max = 2147483646
        DevicePara(ParaNames.BlowerTime).VStep = 1
        DevicePara(ParaNames.BlowerTime).Convert = 60
        DevicePara(ParaNames.BlowerTime).Def = 0
        DevicePara(ParaNames.BlowerTime).Unit = "h"
        ' The sixth Extern entry.
        DevicePara(ParaNames.BlowerTime).Mode = "Extern"
        DevicePara(ParaNames.BlowerTime).Changed = 0
        DevicePara(ParaNames.BlowerTime).Saved = 0
        DevicePara(ParaNames.BlowerTime).Value = 0
        DevicePara(ParaNames.BlowerTime).Form = 1
        DevicePara(ParaNames.BlowerTime).Factory = False


        '### TherapyTime
        DevicePara(ParaNames.TherapyTime).Name = "TherapyTime"
        ' Same counter layout as the other hour counters; only the name and its Extern mode
        ' position differ.
        DevicePara(ParaNames.TherapyTime).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.TherapyTime).Min = 0
        DevicePara(ParaNames.TherapyTime).Max = 2147483646
        DevicePara(ParaNames.TherapyTime).VStep = 1
        DevicePara(ParaNames.TherapyTime).Convert = 60
        DevicePara(ParaNames.TherapyTime).Def = 0
        DevicePara(ParaNames.TherapyTime).Unit = "h"
        ' The seventh and last Extern entry; the next block, SerialNumber, switches to "Intern".
        DevicePara(ParaNames.TherapyTime).Mode = "Extern"
        DevicePara(ParaNames.TherapyTime).Changed = 0
        DevicePara(ParaNames.TherapyTime).Saved = 0
        DevicePara(ParaNames.TherapyTime).Value = 0
        DevicePara(ParaNames.TherapyTime).Form = 1
        DevicePara(ParaNames.TherapyTime).Factory = False


        '### SerialNumber
        DevicePara(ParaNames.SerialNumber).Name = "SerialNumber"
        ' This is the first Str entry. Def, Saved and Value hold text here, while Min and Max stay
        ' 0 and 32. The meaning of those limits for text depends on the code that branches on
        ' DataTyp.
        DevicePara(ParaNames.SerialNumber).DataTyp = Device.DataTypes.Str
        DevicePara(ParaNames.SerialNumber).Min = 0
        ' For this Str entry Max 32 is a plain number. This method neither compares the empty
        ' start text with it nor checks it.
        DevicePara(ParaNames.SerialNumber).Max = 32
        DevicePara(ParaNames.SerialNumber).VStep = 1
        DevicePara(ParaNames.SerialNumber).Convert = 1
        ' All three value fields start as empty text.
        DevicePara(ParaNames.SerialNumber).Def = ""
        DevicePara(ParaNames.SerialNumber).Unit = " "
        ' "Intern" mode here, while IntroText below uses "All".
        DevicePara(ParaNames.SerialNumber).Mode = "Intern"
        DevicePara(ParaNames.SerialNumber).Changed = 0
        DevicePara(ParaNames.SerialNumber).Saved = ""
        DevicePara(ParaNames.SerialNumber).Value = ""
        ' Form 1, while IntroText below uses Form 0.
        DevicePara(ParaNames.SerialNumber).Form = 1
        DevicePara(ParaNames.SerialNumber).Factory = False

        '### IntroText
        DevicePara(ParaNames.IntroText).Name = "IntroText"
        ' Same Str layout as SerialNumber, with limits 0..32 and empty text as the start value.
        DevicePara(ParaNames.IntroText).DataTyp = Device.DataTypes.Str
        DevicePara(ParaNames.IntroText).Min = 0
        ' The same 0..32 limits as SerialNumber.
        DevicePara(ParaNames.IntroText).Max = 32
        DevicePara(ParaNames.IntroText).VStep = 1
        DevicePara(ParaNames.IntroText).Convert = 1
        DevicePara(ParaNames.IntroText).Def = ""
        DevicePara(ParaNames.IntroText).Unit = " "
        ' Mode "All" here, while SerialNumber uses "Intern".
        DevicePara(ParaNames.IntroText).Mode = "All"
        DevicePara(ParaNames.IntroText).Changed = 0
        DevicePara(ParaNames.IntroText).Saved = ""
        DevicePara(ParaNames.IntroText).Value = ""
        DevicePara(ParaNames.IntroText).Form = 0
        DevicePara(ParaNames.IntroText).Factory = False

        '### ExistingLanguage
        DevicePara(ParaNames.ExistingLanguage).Name = "ExistingLanguage"
        DevicePara(ParaNames.ExistingLanguage).DataTyp = Device.DataTypes.Int
        ' Same Max as the hour counters, one below Integer.MaxValue.
        DevicePara(ParaNames.ExistingLanguage).Min = 0
        DevicePara(ParaNames.ExistingLanguage).Max = 2147483646   ' = 4294967295 ,not allowed for Entry
        DevicePara(ParaNames.ExistingLanguage).VStep = 1
        DevicePara(ParaNames.ExistingLanguage).Convert = 1
        ' Def 3, so Saved and Value also start at 3.
        DevicePara(ParaNames.ExistingLanguage).Def = 3
        DevicePara(ParaNames.ExistingLanguage).Unit = ""
        DevicePara(ParaNames.ExistingLanguage).Mode = "All"
        DevicePara(ParaNames.ExistingLanguage).Changed = 0
        DevicePara(ParaNames.ExistingLanguage).Saved = 3
        DevicePara(ParaNames.ExistingLanguage).Value = 3
        DevicePara(ParaNames.ExistingLanguage).Form = 0
        DevicePara(ParaNames.ExistingLanguage).Factory = False


        '### MenuType
        DevicePara(ParaNames.MenuType).Name = "MenuType"
        DevicePara(ParaNames.MenuType).DataTyp = Device.DataTypes.Int
        ' A 0/1 choice that starts at 0. MenuTypeChangeBlocked further down is a separate Bool
        ' entry.
        DevicePara(ParaNames.MenuType).Min = 0
        ' Max 1 gives the settings 0 and 1.
        DevicePara(ParaNames.MenuType).Max = 1
        DevicePara(ParaNames.MenuType).VStep = 1
        DevicePara(ParaNames.MenuType).Convert = 1
        DevicePara(ParaNames.MenuType).Def = 0
        DevicePara(ParaNames.MenuType).Unit = ""
        DevicePara(ParaNames.MenuType).Mode = "All"
        DevicePara(ParaNames.MenuType).Changed = 0
        DevicePara(ParaNames.MenuType).Saved = 0
        DevicePara(ParaNames.MenuType).Value = 0
        DevicePara(ParaNames.MenuType).Form = 0
        ' Factory True, while FlexLevel below sets it False.
        DevicePara(ParaNames.MenuType).Factory = True

        '### FlexLevel
        DevicePara(ParaNames.FlexLevel).Name = "FlexLevel"
        DevicePara(ParaNames.FlexLevel).DataTyp = Device.DataTypes.Int
        ' Min 1, so zero is not a valid setting.
        DevicePara(ParaNames.FlexLevel).Min = 1
        ' 1..3 starting in the middle at 2. ITrigger and ETrigger use the same scale.
        DevicePara(ParaNames.FlexLevel).Max = 3
        DevicePara(ParaNames.FlexLevel).VStep = 1
        DevicePara(ParaNames.FlexLevel).Convert = 1
        ' Def 2 is grid index (2 - 1) / 1 = 1.
        DevicePara(ParaNames.FlexLevel).Def = 2
        DevicePara(ParaNames.FlexLevel).Unit = ""
        DevicePara(ParaNames.FlexLevel).Mode = "All"
        DevicePara(ParaNames.FlexLevel).Changed = 0
        DevicePara(ParaNames.FlexLevel).Saved = 2
        DevicePara(ParaNames.FlexLevel).Value = 2
        DevicePara(ParaNames.FlexLevel).Form = 0
        DevicePara(ParaNames.FlexLevel).Factory = False

        'DisplayIntro
        DevicePara(ParaNames.DisplayIntro).Name = "DisplayIntro"
        DevicePara(ParaNames.DisplayIntro).DataTyp = Device.DataTypes.Int
        ' Min 0 makes zero a valid setting; read as raw / 10 it shows as 0 s.
        DevicePara(ParaNames.DisplayIntro).Min = 0
        DevicePara(ParaNames.DisplayIntro).Max = 254
        DevicePara(ParaNames.DisplayIntro).VStep = 1
        ' Convert 10 with unit s: Def 20 shows as 2 s, and Max 254 as 25.4 s, in 0.1 s steps.
        ' DisplaySWVersion and DisplayTherapy use the same scaling.
        DevicePara(ParaNames.DisplayIntro).Convert = 10
        DevicePara(ParaNames.DisplayIntro).Def = 20
        DevicePara(ParaNames.DisplayIntro).Unit = "s"
        ' "Intern" mode, shared by the next four entries and by StandByCycle and the two RealTime
        ' counters.
        DevicePara(ParaNames.DisplayIntro).Mode = "Intern"
        DevicePara(ParaNames.DisplayIntro).Changed = 0
        DevicePara(ParaNames.DisplayIntro).Saved = 20
        DevicePara(ParaNames.DisplayIntro).Value = 20
        DevicePara(ParaNames.DisplayIntro).Form = 1
        ' Factory False across this run of Intern display entries.
        DevicePara(ParaNames.DisplayIntro).Factory = False

        'DisplaySWVersion
        DevicePara(ParaNames.DisplaySWVersion).Name = "DisplaySWVersion"
        DevicePara(ParaNames.DisplaySWVersion).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.DisplaySWVersion).Min = 0
        ' Max 254 read as raw / 10 is 25.4 s.
        DevicePara(ParaNames.DisplaySWVersion).Max = 254
        DevicePara(ParaNames.DisplaySWVersion).VStep = 1
        DevicePara(ParaNames.DisplaySWVersion).Convert = 10
        ' Def 20 read as raw / 10 is 2 s, the same as DisplayIntro.
        DevicePara(ParaNames.DisplaySWVersion).Def = 20
        DevicePara(ParaNames.DisplaySWVersion).Unit = "s"
        DevicePara(ParaNames.DisplaySWVersion).Mode = "Intern"
        DevicePara(ParaNames.DisplaySWVersion).Changed = 0
        DevicePara(ParaNames.DisplaySWVersion).Saved = 20
        DevicePara(ParaNames.DisplaySWVersion).Value = 20
        DevicePara(ParaNames.DisplaySWVersion).Form = 1
        DevicePara(ParaNames.DisplaySWVersion).Factory = False

        'DisplayTherapy
        DevicePara(ParaNames.DisplayTherapy).Name = "DisplayTherapy"
        DevicePara(ParaNames.DisplayTherapy).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.DisplayTherapy).Min = 0
        DevicePara(ParaNames.DisplayTherapy).Max = 254
        DevicePara(ParaNames.DisplayTherapy).VStep = 1
        DevicePara(ParaNames.DisplayTherapy).Convert = 10
        ' Def 20 matches DisplayIntro and DisplaySWVersion.
        DevicePara(ParaNames.DisplayTherapy).Def = 20
        DevicePara(ParaNames.DisplayTherapy).Unit = "s"
        DevicePara(ParaNames.DisplayTherapy).Mode = "Intern"
        DevicePara(ParaNames.DisplayTherapy).Changed = 0
        DevicePara(ParaNames.DisplayTherapy).Saved = 20
        DevicePara(ParaNames.DisplayTherapy).Value = 20
        DevicePara(ParaNames.DisplayTherapy).Form = 1
        DevicePara(ParaNames.DisplayTherapy).Factory = False

        'EEPROMStorage
        DevicePara(ParaNames.EEPROMStorage).Name = "EEPROMStorage"
        DevicePara(ParaNames.EEPROMStorage).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.EEPROMStorage).Min = 0
        ' Max 254 with Convert 1 is 254 min, which is 4 h 14 min.
        DevicePara(ParaNames.EEPROMStorage).Max = 254
        DevicePara(ParaNames.EEPROMStorage).VStep = 1
        ' Convert 1, unlike the Convert 10 display entries just above.
        DevicePara(ParaNames.EEPROMStorage).Convert = 1
        ' Convert 1, so 60 is 60 min directly.
        DevicePara(ParaNames.EEPROMStorage).Def = 60
        DevicePara(ParaNames.EEPROMStorage).Unit = "min"
        DevicePara(ParaNames.EEPROMStorage).Mode = "Intern"
        DevicePara(ParaNames.EEPROMStorage).Changed = 0
        DevicePara(ParaNames.EEPROMStorage).Saved = 60
        DevicePara(ParaNames.EEPROMStorage).Value = 60
        DevicePara(ParaNames.EEPROMStorage).Form = 1
        DevicePara(ParaNames.EEPROMStorage).Factory = False

        'DisplayParameter
        DevicePara(ParaNames.DisplayParameter).Name = "DisplayParameter"
        DevicePara(ParaNames.DisplayParameter).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.DisplayParameter).Min = 0
        DevicePara(ParaNames.DisplayParameter).Max = 254
        DevicePara(ParaNames.DisplayParameter).VStep = 1
        ' Unlike the three Display entries above, Convert is 1, so Def 30 means 30 s, not 3 s.
        DevicePara(ParaNames.DisplayParameter).Convert = 1
        ' Def 30 with Convert 1 and unit "s" is 30 s.
        DevicePara(ParaNames.DisplayParameter).Def = 30
        DevicePara(ParaNames.DisplayParameter).Unit = "s"
        DevicePara(ParaNames.DisplayParameter).Mode = "Intern"
        DevicePara(ParaNames.DisplayParameter).Changed = 0
        DevicePara(ParaNames.DisplayParameter).Saved = 30
        DevicePara(ParaNames.DisplayParameter).Value = 30
        DevicePara(ParaNames.DisplayParameter).Form = 1
        DevicePara(ParaNames.DisplayParameter).Factory = False

        'StandByCycle
        DevicePara(ParaNames.StandByCycle).Name = "StandByCycle"
        DevicePara(ParaNames.StandByCycle).DataTyp = Device.DataTypes.Int
        ' Read as raw / 60: 600000 is 10000 h and 6000000 is 100000 h. The 30000 step is 500 h,
        ' giving 180 steps.
        DevicePara(ParaNames.StandByCycle).Min = 600000
        ' Max 6000000 is 10 times Min.
        DevicePara(ParaNames.StandByCycle).Max = 6000000
        ' The same 30000 raw step as BlowerCycle, which is 500 h read as raw / 60.
        DevicePara(ParaNames.StandByCycle).VStep = 30000
        DevicePara(ParaNames.StandByCycle).Convert = 60
        ' 1050000 / 60 = 17500 h. It lies on the grid at 600000 + 15 * 30000.
        DevicePara(ParaNames.StandByCycle).Def = 1050000
        DevicePara(ParaNames.StandByCycle).Unit = "h"
        ' "Intern" mode, while FilterCycle and BlowerCycle use "Extern".
        DevicePara(ParaNames.StandByCycle).Mode = "Intern"
        DevicePara(ParaNames.StandByCycle).Changed = 0
        DevicePara(ParaNames.StandByCycle).Saved = 1050000 'not applicable setting: 4294967295
        DevicePara(ParaNames.StandByCycle).Value = 1050000
        DevicePara(ParaNames.StandByCycle).Form = 1
        DevicePara(ParaNames.StandByCycle).Factory = False

        '### StandByRealTime
        DevicePara(ParaNames.StandByRealTime).Name = "StandByRealTime"
        ' Same counter layout as the Extern hour counters, but with Intern mode.
        DevicePara(ParaNames.StandByRealTime).DataTyp = Device.DataTypes.Int
        ' Min 0 with Def 0, so the counter starts empty.
        DevicePara(ParaNames.StandByRealTime).Min = 0
        DevicePara(ParaNames.StandByRealTime).Max = 2147483646
        DevicePara(ParaNames.StandByRealTime).VStep = 1
        DevicePara(ParaNames.StandByRealTime).Convert = 60
        DevicePara(ParaNames.StandByRealTime).Def = 0
        DevicePara(ParaNames.StandByRealTime).Unit = "h"
        ' "Intern" mode; the matching StandByTime counter uses "Extern".
        DevicePara(ParaNames.StandByRealTime).Mode = "Intern"
        DevicePara(ParaNames.StandByRealTime).Changed = 0
        DevicePara(ParaNames.StandByRealTime).Saved = 0
        DevicePara(ParaNames.StandByRealTime).Value = 0
        DevicePara(ParaNames.StandByRealTime).Form = 1
        DevicePara(ParaNames.StandByRealTime).Factory = False

        'BlowerRealTime
        DevicePara(ParaNames.BlowerRealTime).Name = "BlowerRealTime"
        DevicePara(ParaNames.BlowerRealTime).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.BlowerRealTime).Min = 0
        DevicePara(ParaNames.BlowerRealTime).Max = 2147483646
        DevicePara(ParaNames.BlowerRealTime).VStep = 1
        DevicePara(ParaNames.BlowerRealTime).Convert = 60
        DevicePara(ParaNames.BlowerRealTime).Def = 0
        DevicePara(ParaNames.BlowerRealTime).Unit = "h"
        ' "Intern" mode like StandByRealTime, while BlowerTime uses "Extern".
        DevicePara(ParaNames.BlowerRealTime).Mode = "Intern"
        DevicePara(ParaNames.BlowerRealTime).Changed = 0
        DevicePara(ParaNames.BlowerRealTime).Saved = 0
        DevicePara(ParaNames.BlowerRealTime).Value = 0
        DevicePara(ParaNames.BlowerRealTime).Form = 1
        DevicePara(ParaNames.BlowerRealTime).Factory = False

        '### DateDay
        DevicePara(ParaNames.DateDay).Name = "DateDay"
        DevicePara(ParaNames.DateDay).DataTyp = Device.DataTypes.Int
        ' 1..31 regardless of month; this table sets no per-month limit.
        DevicePara(ParaNames.DateDay).Min = 1
        ' Max 31 gives 31 day values.
        DevicePara(ParaNames.DateDay).Max = 31
        DevicePara(ParaNames.DateDay).VStep = 1
        DevicePara(ParaNames.DateDay).Convert = 1
        ' Def 1 is the first day; Saved and Value match it.
        DevicePara(ParaNames.DateDay).Def = 1
        DevicePara(ParaNames.DateDay).Unit = " "
        DevicePara(ParaNames.DateDay).Mode = "All"
        DevicePara(ParaNames.DateDay).Changed = 0
        DevicePara(ParaNames.DateDay).Saved = 1
        DevicePara(ParaNames.DateDay).Value = 1
        DevicePara(ParaNames.DateDay).Form = 1
        DevicePara(ParaNames.DateDay).Factory = False

        '### DateMonth
        DevicePara(ParaNames.DateMonth).Name = "DateMonth"
        DevicePara(ParaNames.DateMonth).DataTyp = Device.DataTypes.Int
        ' 1..12, starting at 1.
        DevicePara(ParaNames.DateMonth).Min = 1
        ' Max 12 with step 1 gives 12 month values.
        DevicePara(ParaNames.DateMonth).Max = 12
        DevicePara(ParaNames.DateMonth).VStep = 1
        DevicePara(ParaNames.DateMonth).Convert = 1
        DevicePara(ParaNames.DateMonth).Def = 1
        DevicePara(ParaNames.DateMonth).Unit = " "
        DevicePara(ParaNames.DateMonth).Mode = "All"
        DevicePara(ParaNames.DateMonth).Changed = 0
        DevicePara(ParaNames.DateMonth).Saved = 1
        DevicePara(ParaNames.DateMonth).Value = 1
        DevicePara(ParaNames.DateMonth).Form = 1
        DevicePara(ParaNames.DateMonth).Factory = False

        '### DateYear
        DevicePara(ParaNames.DateYear).Name = "DateYear"
        DevicePara(ParaNames.DateYear).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.DateYear).Min = 0
        ' 9998 is one below 9999. Def 0 is the lowest allowed year value.
        DevicePara(ParaNames.DateYear).Max = 9998
        DevicePara(ParaNames.DateYear).VStep = 1
        DevicePara(ParaNames.DateYear).Convert = 1
        ' Def 0 sits at Min. Saved and Value are 0 too.
        DevicePara(ParaNames.DateYear).Def = 0
        DevicePara(ParaNames.DateYear).Unit = " "
        DevicePara(ParaNames.DateYear).Mode = "All"
        DevicePara(ParaNames.DateYear).Changed = 0
        DevicePara(ParaNames.DateYear).Saved = 0
        DevicePara(ParaNames.DateYear).Value = 0
        DevicePara(ParaNames.DateYear).Form = 1
        DevicePara(ParaNames.DateYear).Factory = False

        '### TimeHour
        DevicePara(ParaNames.TimeHour).Name = "TimeHour"
        DevicePara(ParaNames.TimeHour).DataTyp = Device.DataTypes.Int
        ' Min 0 with Def 0 below.
        DevicePara(ParaNames.TimeHour).Min = 0
        DevicePara(ParaNames.TimeHour).Max = 23 '24 set to 23 to avoid the error in invoke entry command
        DevicePara(ParaNames.TimeHour).VStep = 1
        DevicePara(ParaNames.TimeHour).Convert = 1
        ' Def 0, so the time fields TimeHour, TimeMinute and TimeSecond all start at 0.
        DevicePara(ParaNames.TimeHour).Def = 0
        DevicePara(ParaNames.TimeHour).Unit = " "
        DevicePara(ParaNames.TimeHour).Mode = "All"
        DevicePara(ParaNames.TimeHour).Changed = 0
        DevicePara(ParaNames.TimeHour).Saved = 0
        DevicePara(ParaNames.TimeHour).Value = 0
        DevicePara(ParaNames.TimeHour).Form = 1
        DevicePara(ParaNames.TimeHour).Factory = False

        '### TimeMinute
        DevicePara(ParaNames.TimeMinute).Name = "TimeMinute"
        DevicePara(ParaNames.TimeMinute).DataTyp = Device.DataTypes.Int
        ' 0..59 with step 1. TimeSecond uses the same range.
        DevicePara(ParaNames.TimeMinute).Min = 0
        ' Max 59 gives 60 values, 0 to 59.
        DevicePara(ParaNames.TimeMinute).Max = 59
        DevicePara(ParaNames.TimeMinute).VStep = 1
        DevicePara(ParaNames.TimeMinute).Convert = 1
        DevicePara(ParaNames.TimeMinute).Def = 0
        DevicePara(ParaNames.TimeMinute).Unit = " "
        DevicePara(ParaNames.TimeMinute).Mode = "All"
        DevicePara(ParaNames.TimeMinute).Changed = 0
        DevicePara(ParaNames.TimeMinute).Saved = 0
        DevicePara(ParaNames.TimeMinute).Value = 0
        DevicePara(ParaNames.TimeMinute).Form = 1
        DevicePara(ParaNames.TimeMinute).Factory = False

        '### TimeSecond
        DevicePara(ParaNames.TimeSecond).Name = "TimeSecond"
        DevicePara(ParaNames.TimeSecond).DataTyp = Device.DataTypes.Int
        DevicePara(ParaNames.TimeSecond).Min = 0
        ' Max 59, the same range as TimeMinute.
        DevicePara(ParaNames.TimeSecond).Max = 59
        DevicePara(ParaNames.TimeSecond).VStep = 1
        DevicePara(ParaNames.TimeSecond).Convert = 1
        DevicePara(ParaNames.TimeSecond).Def = 0
        DevicePara(ParaNames.TimeSecond).Unit = " "
        DevicePara(ParaNames.TimeSecond).Mode = "All"
        DevicePara(ParaNames.TimeSecond).Changed = 0
        DevicePara(ParaNames.TimeSecond).Saved = 0
        DevicePara(ParaNames.TimeSecond).Value = 0
        DevicePara(ParaNames.TimeSecond).Form = 1
        DevicePara(ParaNames.TimeSecond).Factory = False

        '### WeekDay
        DevicePara(ParaNames.WeekDay).Name = "WeekDay"
        DevicePara(ParaNames.WeekDay).DataTyp = Device.DataTypes.Int
        ' 1..7, starting at 1.
        DevicePara(ParaNames.WeekDay).Min = 1
        ' Max 7 gives seven values, 1 to 7.
        DevicePara(ParaNames.WeekDay).Max = 7
        DevicePara(ParaNames.WeekDay).VStep = 1
        DevicePara(ParaNames.WeekDay).Convert = 1
        ' Def 1 is the first of the seven values.
        DevicePara(ParaNames.WeekDay).Def = 1
        DevicePara(ParaNames.WeekDay).Unit = " "
        DevicePara(ParaNames.WeekDay).Mode = "All"
        DevicePara(ParaNames.WeekDay).Changed = 0
        DevicePara(ParaNames.WeekDay).Saved = 1
        DevicePara(ParaNames.WeekDay).Value = 1
        DevicePara(ParaNames.WeekDay).Form = 1
        DevicePara(ParaNames.WeekDay).Factory = False

        '#### APAP-Plus Parameter

        '### PressFlex
        DevicePara(ParaNames.PressFlex).Name = "PressFlex"
        DevicePara(ParaNames.PressFlex).DataTyp = Device.DataTypes.Int
        ' Same pressure limits and scaling as the IPAP pressures: 4 to 20 hPa in 0.5 hPa steps,
        ' with default 6 hPa.
        DevicePara(ParaNames.PressFlex).Min = 400
        ' Max 2000 is 20 hPa, the same ceiling as the IPAP pressures.
        DevicePara(ParaNames.PressFlex).Max = 2000
        DevicePara(ParaNames.PressFlex).VStep = 50
        DevicePara(ParaNames.PressFlex).Convert = 100
        ' Def 600 is grid index 4, the same start as StartPress.
        DevicePara(ParaNames.PressFlex).Def = 600
        DevicePara(ParaNames.PressFlex).Unit = "hPa"
        DevicePara(ParaNames.PressFlex).Mode = "All"
        DevicePara(ParaNames.PressFlex).Changed = 0
        DevicePara(ParaNames.PressFlex).Saved = 600
        DevicePara(ParaNames.PressFlex).Value = 600
        DevicePara(ParaNames.PressFlex).Form = 0
        ' Factory False, like the IPAP pressures.
        DevicePara(ParaNames.PressFlex).Factory = False

        '### SoftPressFlex
        DevicePara(ParaNames.SoftPressFlex).Name = "SoftPressFlex"
        DevicePara(ParaNames.SoftPressFlex).DataTyp = Device.DataTypes.Int
        ' Same limits as the other soft-start pressures. Def 400 is the lowest setting, 4 hPa.
        DevicePara(ParaNames.SoftPressFlex).Min = 400
        ' The same 400..2000 range as SoftPressAPAP and SoftPressCPAP.
        DevicePara(ParaNames.SoftPressFlex).Max = 2000
        DevicePara(ParaNames.SoftPressFlex).VStep = 50
        DevicePara(ParaNames.SoftPressFlex).Convert = 100
        ' Def 400, so SoftPressFlex starts at the range floor.
        DevicePara(ParaNames.SoftPressFlex).Def = 400
        DevicePara(ParaNames.SoftPressFlex).Unit = "hPa"
        DevicePara(ParaNames.SoftPressFlex).Mode = "All"
        DevicePara(ParaNames.SoftPressFlex).Changed = 0
        DevicePara(ParaNames.SoftPressFlex).Saved = 400
        DevicePara(ParaNames.SoftPressFlex).Value = 400
        DevicePara(ParaNames.SoftPressFlex).Form = 0
        ' Factory False, while SoftPressCPAP and SoftPressBIPAP set True.
        DevicePara(ParaNames.SoftPressFlex).Factory = False

        '### AutoPress2
        DevicePara(ParaNames.AutoPress2).Name = "AutoPress2"
        DevicePara(ParaNames.AutoPress2).DataTyp = Device.DataTypes.Int
        ' Same limits as AutoPress, but with default 300, which is 3 hPa instead of 2 hPa.
        DevicePara(ParaNames.AutoPress2).Min = 100
        ' Max 400 is 15 steps of 20 above Min 100.
        DevicePara(ParaNames.AutoPress2).Max = 400
        DevicePara(ParaNames.AutoPress2).VStep = 20
        DevicePara(ParaNames.AutoPress2).Convert = 100
        ' Def 300 is grid index (300 - 100) / 20 = 10.
        DevicePara(ParaNames.AutoPress2).Def = 300
        DevicePara(ParaNames.AutoPress2).Unit = "hPa"
        DevicePara(ParaNames.AutoPress2).Mode = "All"
        DevicePara(ParaNames.AutoPress2).Changed = 0
        DevicePara(ParaNames.AutoPress2).Saved = 300
        DevicePara(ParaNames.AutoPress2).Value = 300
        DevicePara(ParaNames.AutoPress2).Form = 0
        ' Factory True, the same as AutoPress.
        DevicePara(ParaNames.AutoPress2).Factory = True

        '#### BIPAP-Plus Parameter

        '### PressureUnit
        DevicePara(ParaNames.PressureUnit).Name = "PressureUnit"
        DevicePara(ParaNames.PressureUnit).DataTyp = Device.DataTypes.Int
        ' Min 0, so the three choices are 0, 1 and 2.
        DevicePara(ParaNames.PressureUnit).Min = 0
        ' Three choices, 0..2, starting at 0.
        DevicePara(ParaNames.PressureUnit).Max = 2
        DevicePara(ParaNames.PressureUnit).VStep = 1
        DevicePara(ParaNames.PressureUnit).Convert = 1
        ' Def 0 is the first choice; Saved and Value match it.
        DevicePara(ParaNames.PressureUnit).Def = 0
        DevicePara(ParaNames.PressureUnit).Unit = ""
        DevicePara(ParaNames.PressureUnit).Mode = "All"
        DevicePara(ParaNames.PressureUnit).Changed = 0
        DevicePara(ParaNames.PressureUnit).Saved = 0
        DevicePara(ParaNames.PressureUnit).Value = 0
        DevicePara(ParaNames.PressureUnit).Form = 0
        DevicePara(ParaNames.PressureUnit).Factory = True

        '### MenuTypeChangeBlocked
        DevicePara(ParaNames.MenuTypeChangeBlocked).Name = "MenuTypeChangeBlocked"
        ' This is the first Bool entry. Min and Max stay numeric 0 and 1, while Def, Saved and
        ' Value hold False. Readers of this table therefore see numbers, strings and Booleans in
        ' the same fields and must go by DataTyp.
        DevicePara(ParaNames.MenuTypeChangeBlocked).DataTyp = Device.DataTypes.Bool
        ' Min 0 and Max 1 keep the numeric 0..1 shape, but the value fields below hold Booleans.
        DevicePara(ParaNames.MenuTypeChangeBlocked).Min = 0
        DevicePara(ParaNames.MenuTypeChangeBlocked).Max = 1
        DevicePara(ParaNames.MenuTypeChangeBlocked).VStep = 1
        DevicePara(ParaNames.MenuTypeChangeBlocked).Convert = 1
        ' All three value fields of the Bool entries start as False.
        DevicePara(ParaNames.MenuTypeChangeBlocked).Def = False
        DevicePara(ParaNames.MenuTypeChangeBlocked).Unit = ""
        DevicePara(ParaNames.MenuTypeChangeBlocked).Mode = "All"
        DevicePara(ParaNames.MenuTypeChangeBlocked).Changed = 0
        DevicePara(ParaNames.MenuTypeChangeBlocked).Saved = False
        DevicePara(ParaNames.MenuTypeChangeBlocked).Value = False
        ' Form 1 and Factory True, the same pair the other two Bool entries set.
        DevicePara(ParaNames.MenuTypeChangeBlocked).Form = 1
        DevicePara(ParaNames.MenuTypeChangeBlocked).Factory = True

        '### SaveMenuPermanent
        DevicePara(ParaNames.SaveMenuPermanent).Name = "SaveMenuPermanent"
        ' Same Bool layout as MenuTypeChangeBlocked.
        DevicePara(ParaNames.SaveMenuPermanent).DataTyp = Device.DataTypes.Bool
        ' The same numeric limits 0..1 as MenuTypeChangeBlocked.
        DevicePara(ParaNames.SaveMenuPermanent).Min = 0
        DevicePara(ParaNames.SaveMenuPermanent).Max = 1
        DevicePara(ParaNames.SaveMenuPermanent).VStep = 1
        DevicePara(ParaNames.SaveMenuPermanent).Convert = 1
        ' Def, Saved and Value all False.
        DevicePara(ParaNames.SaveMenuPermanent).Def = False
        DevicePara(ParaNames.SaveMenuPermanent).Unit = ""
        DevicePara(ParaNames.SaveMenuPermanent).Mode = "All"
        DevicePara(ParaNames.SaveMenuPermanent).Changed = 0
        DevicePara(ParaNames.SaveMenuPermanent).Saved = False
        DevicePara(ParaNames.SaveMenuPermanent).Value = False
        DevicePara(ParaNames.SaveMenuPermanent).Form = 1
        DevicePara(ParaNames.SaveMenuPermanent).Factory = True

        '### SaveMenuTemporary
        DevicePara(ParaNames.SaveMenuTemporary).Name = "SaveMenuTemporary"
        DevicePara(ParaNames.SaveMenuTemporary).DataTyp = Device.DataTypes.Bool
        ' The third Bool entry with the same layout: limits 0..1, value fields False.
        DevicePara(ParaNames.SaveMenuTemporary).Min = 0
        DevicePara(ParaNames.SaveMenuTemporary).Max = 1
        DevicePara(ParaNames.SaveMenuTemporary).VStep = 1
        DevicePara(ParaNames.SaveMenuTemporary).Convert = 1
        ' Def False, with Saved and Value matching below.
        DevicePara(ParaNames.SaveMenuTemporary).Def = False
        DevicePara(ParaNames.SaveMenuTemporary).Unit = ""
        DevicePara(ParaNames.SaveMenuTemporary).Mode = "All"
        DevicePara(ParaNames.SaveMenuTemporary).Changed = 0
        DevicePara(ParaNames.SaveMenuTemporary).Saved = False
        DevicePara(ParaNames.SaveMenuTemporary).Value = False
        DevicePara(ParaNames.SaveMenuTemporary).Form = 1
        DevicePara(ParaNames.SaveMenuTemporary).Factory = True

        '### ITrigger
        DevicePara(ParaNames.ITrigger).Name = "I-Trigger"
        ' Name holds "I-Trigger" with a hyphen, unlike the ParaNames member ITrigger. Any lookup
        ' by Name must use the hyphenated spelling; the same applies to "E-Trigger".
        DevicePara(ParaNames.ITrigger).DataTyp = Device.DataTypes.Int
        ' Min 1 and Max 3 match FlexLevel's scale.
        DevicePara(ParaNames.ITrigger).Min = 1
        DevicePara(ParaNames.ITrigger).Max = 3
        DevicePara(ParaNames.ITrigger).VStep = 1
        DevicePara(ParaNames.ITrigger).Convert = 1
        ' Def 2 is the middle of 1..3.
        DevicePara(ParaNames.ITrigger).Def = 2
        DevicePara(ParaNames.ITrigger).Unit = ""
        DevicePara(ParaNames.ITrigger).Mode = "All"
        DevicePara(ParaNames.ITrigger).Changed = 0
        DevicePara(ParaNames.ITrigger).Saved = 2
        DevicePara(ParaNames.ITrigger).Value = 2
        DevicePara(ParaNames.ITrigger).Form = 0
        DevicePara(ParaNames.ITrigger).Factory = True

        '### ETrigger
        DevicePara(ParaNames.ETrigger).Name = "E-Trigger"
        DevicePara(ParaNames.ETrigger).DataTyp = Device.DataTypes.Int
        ' The same 1..3 scale as ITrigger.
        DevicePara(ParaNames.ETrigger).Min = 1
        DevicePara(ParaNames.ETrigger).Max = 3
        DevicePara(ParaNames.ETrigger).VStep = 1
        DevicePara(ParaNames.ETrigger).Convert = 1
        ' Def 2 matches ITrigger and FlexLevel.
        DevicePara(ParaNames.ETrigger).Def = 2
        DevicePara(ParaNames.ETrigger).Unit = ""
        DevicePara(ParaNames.ETrigger).Mode = "All"
        DevicePara(ParaNames.ETrigger).Changed = 0
        DevicePara(ParaNames.ETrigger).Saved = 2
        DevicePara(ParaNames.ETrigger).Value = 2
        DevicePara(ParaNames.ETrigger).Form = 0
        DevicePara(ParaNames.ETrigger).Factory = True

        '### PressureInsp
        DevicePara(ParaNames.PressureInsp).Name = "PressureInsp"
        DevicePara(ParaNames.PressureInsp).DataTyp = Device.DataTypes.Int
        ' PressureInsp and PressureExsp share 400..2000, so this table does not keep inspiration
        ' above expiration.
        DevicePara(ParaNames.PressureInsp).Min = 400
        ' Max 2000 is 20 hPa read as raw / 100.
        DevicePara(ParaNames.PressureInsp).Max = 2000
        ' Step 50, so 1000 is grid index (1000 - 400) / 50 = 12.
        DevicePara(ParaNames.PressureInsp).VStep = 50
        DevicePara(ParaNames.PressureInsp).Convert = 100
        ' The default inspiration pressure is 1000, which is 10 hPa, and the default expiration
        ' pressure is 600, which is 6 hPa. That is a difference of 4 hPa.
        DevicePara(ParaNames.PressureInsp).Def = 1000
        DevicePara(ParaNames.PressureInsp).Unit = "hPa"
        DevicePara(ParaNames.PressureInsp).Mode = "All"
        DevicePara(ParaNames.PressureInsp).Changed = 0
        DevicePara(ParaNames.PressureInsp).Saved = 1000
        DevicePara(ParaNames.PressureInsp).Value = 1000
        DevicePara(ParaNames.PressureInsp).Form = 0
        DevicePara(ParaNames.PressureInsp).Factory = True

        '### PressureExsp
        DevicePara(ParaNames.PressureExsp).Name = "PressureExsp"
        DevicePara(ParaNames.PressureExsp).DataTyp = Device.DataTypes.Int
        ' The same floor of 400 as PressureInsp.
        DevicePara(ParaNames.PressureExsp).Min = 400
        DevicePara(ParaNames.PressureExsp).Max = 2000
        DevicePara(ParaNames.PressureExsp).VStep = 50
        DevicePara(ParaNames.PressureExsp).Convert = 100
        ' Def 600 is grid index 4. PressureInsp's default is 8 steps higher.
        DevicePara(ParaNames.PressureExsp).Def = 600
        DevicePara(ParaNames.PressureExsp).Unit = "hPa"
        DevicePara(ParaNames.PressureExsp).Mode = "All"
        DevicePara(ParaNames.PressureExsp).Changed = 0
        DevicePara(ParaNames.PressureExsp).Saved = 600
        DevicePara(ParaNames.PressureExsp).Value = 600
        DevicePara(ParaNames.PressureExsp).Form = 0
        DevicePara(ParaNames.PressureExsp).Factory = True

        '### SoftPressBIPAP
        DevicePara(ParaNames.SoftPressBIPAP).Name = "SoftPressBIPAP"
        DevicePara(ParaNames.SoftPressBIPAP).DataTyp = Device.DataTypes.Int
        ' Same limits as the other soft-start pressures, starting at the lowest setting of 4 hPa.
        DevicePara(ParaNames.SoftPressBIPAP).Min = 400
        ' Max 2000, the same as SoftPressAPAP, SoftPressCPAP and SoftPressFlex.
        DevicePara(ParaNames.SoftPressBIPAP).Max = 2000
        DevicePara(ParaNames.SoftPressBIPAP).VStep = 50
        DevicePara(ParaNames.SoftPressBIPAP).Convert = 100
        ' Def 400 equals the range floor, grid index 0.
        DevicePara(ParaNames.SoftPressBIPAP).Def = 400
        DevicePara(ParaNames.SoftPressBIPAP).Unit = "hPa"
        DevicePara(ParaNames.SoftPressBIPAP).Mode = "All"
        DevicePara(ParaNames.SoftPressBIPAP).Changed = 0
        DevicePara(ParaNames.SoftPressBIPAP).Saved = 400
        DevicePara(ParaNames.SoftPressBIPAP).Value = 400
        DevicePara(ParaNames.SoftPressBIPAP).Form = 0
        ' Factory True, the same as SoftPressCPAP.
        DevicePara(ParaNames.SoftPressBIPAP).Factory = True

        '### SlopeInsp
        DevicePara(ParaNames.SlopeInsp).Name = "SlopeInsp"
        DevicePara(ParaNames.SlopeInsp).DataTyp = Device.DataTypes.Int
        ' Min 0 makes zero a valid setting; read as raw / 1000 it is 0 s.
        DevicePara(ParaNames.SlopeInsp).Min = 0
        ' Max 1000 is 10 steps of 100 from 0, so there are 11 settings.
        DevicePara(ParaNames.SlopeInsp).Max = 1000
        DevicePara(ParaNames.SlopeInsp).VStep = 100
        ' Convert 1000 with unit s: 0..1000 in steps of 100 is 0 to 1 s in 0.1 s steps, and Def
        ' 300 is 0.3 s.
        DevicePara(ParaNames.SlopeInsp).Convert = 1000
        ' Def 300 is grid index 300 / 100 = 3.
        DevicePara(ParaNames.SlopeInsp).Def = 300
        DevicePara(ParaNames.SlopeInsp).Unit = "s"
        DevicePara(ParaNames.SlopeInsp).Mode = "All"
        DevicePara(ParaNames.SlopeInsp).Changed = 0
        DevicePara(ParaNames.SlopeInsp).Saved = 300
        DevicePara(ParaNames.SlopeInsp).Value = 300
        DevicePara(ParaNames.SlopeInsp).Form = 0
        DevicePara(ParaNames.SlopeInsp).Factory = True

        '### SlopeExsp
        DevicePara(ParaNames.SlopeExsp).Name = "SlopeExsp"
        DevicePara(ParaNames.SlopeExsp).DataTyp = Device.DataTypes.Int
        ' Min 0 and Max 1000 match SlopeInsp.
        DevicePara(ParaNames.SlopeExsp).Min = 0
        DevicePara(ParaNames.SlopeExsp).Max = 1000
        ' Step 100, so the allowed raw values are 0, 100 and so on, up to 1000.
        DevicePara(ParaNames.SlopeExsp).VStep = 100
        ' Same scaling as SlopeInsp: Def 300 is 0.3 s.
        DevicePara(ParaNames.SlopeExsp).Convert = 1000
        DevicePara(ParaNames.SlopeExsp).Def = 300
        DevicePara(ParaNames.SlopeExsp).Unit = "s"
        DevicePara(ParaNames.SlopeExsp).Mode = "All"
        DevicePara(ParaNames.SlopeExsp).Changed = 0
        DevicePara(ParaNames.SlopeExsp).Saved = 300
        DevicePara(ParaNames.SlopeExsp).Value = 300
        DevicePara(ParaNames.SlopeExsp).Form = 0
        ' Factory True; this is the last entry written, and no later step changes the table.
        DevicePara(ParaNames.SlopeExsp).Factory = True


    End Sub
#End Region

End Class
