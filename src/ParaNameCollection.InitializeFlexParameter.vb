' Builds the full table of parameter descriptors for the Flex variant in the shared
' Device.DevicePara array, with one slot for each Deklarationen.ParaNames member the method names.
' The single method first reallocates the array with ParameterCountFlex as its upper bound. It
' then fills each named slot with a name, data type, allowed range, step, Convert factor, unit
' text, Mode group, Form number and, for most entries, a Factory flag. Every block starts Changed
' at 0 and sets Saved and Value equal to Def, so stored, current and default values agree right
' after the call. Because the array is replaced rather than extended, this method must run before
' any code reads parameter values, and running it again discards whatever those slots held.
Partial Public Class ParaNameCollection

#Region "Flex Parameter"

    ''' <summary>
    ''' Takes no arguments and returns nothing; its whole effect is on Device.DevicePara. Each block
    ''' addresses its slot through a ParaNames member, so the order of the blocks does not change
    ''' the result unless two members share an index, in which case the block that runs later
    ''' overwrites the earlier one. A member whose value exceeds ParameterCountFlex throws
    ''' IndexOutOfRangeException at its first assignment, leaving the blocks before it filled and
    ''' the blocks after it never run.
    ''' </summary>
    Public Sub initializeFlexParameter()

        ' ReDim without Preserve allocates a new array and drops the old one, so this must stay
        ' the first statement: moving it below any block would erase that block's work. VB array
        ' bounds are inclusive, so the array gets ParameterCountFlex + 1 slots, indices 0 through
        ' ParameterCountFlex; if ParameterCountFlex were 50, slots 0 to 50 would exist. Slots that
        ' no block below assigns keep the default state the new array gives them.
        ReDim Device.DevicePara(Deklarationen.ParaNames.ParameterCountFlex)
        'Therapieparameter_Flex

        'Reference StartPress 
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Name = "StartPress"
        ' StartPress, MinPress, MaxPress and SoftPressAPAP are the only four entries given Form 2
        ' in this method, and all four share the same range, step and Convert, so they differ from
        ' each other only in name and default.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Min = 400
        ' The range 400 to 1800 with a step of 50 allows (1800 − 400) / 50 = 28 steps, that is 29
        ' legal values counting both ends.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Max = 1800
        ' VStep is the increment that defines the grid of legal values between Min and Max; every
        ' default set in this method lies on its own entry's grid, as the worked examples in the
        ' later blocks show.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).VStep = 50
        ' Convert is 100 on every entry whose Unit is hPa in this method, including
        ' MaskAlarmPress, AutoPress and AutoPress2; keeping that pairing makes a new pressure
        ' entry match its neighbours.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Convert = 100
        ' Def 600 sits on the grid at 400 + 4 × 50, four steps above the floor.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Def = 600
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Mode = "All"
        ' Changed starts at 0 in every block of this method, and Saved and Value repeat Def, so
        ' stored, current and default agree on a fresh table; a block that set Saved or Value to
        ' something other than Def would start out differing from its own default.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Saved = 600
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Value = 600
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Form = 2
        ' Factory is True for the user-facing therapy, alarm and menu settings and False for the
        ' running counters, the identity text and the display timings further down, so that flag
        ' splits the table into two groups independent of Mode.
        Device.DevicePara(Deklarationen.ParaNames.StartPress).Factory = True

        'Reference Minimum Pressure
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Name = "MinPress"
        ' MinPress defaults to its own lower bound, 400, while MaxPress defaults to 1000 and
        ' StartPress to 600, so the three defaults satisfy 400 ≤ 600 ≤ 1000; nothing in this
        ' method checks that ordering, it holds only because of the literals chosen.
        Device.DevicePara(Deklarationen.ParaNames.MinPress).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.MinPress).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Convert = 100
        ' Because Def equals Min, a default MinPress can only be moved upward; the next grid value
        ' is 450.
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Def = 400
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Saved = 400
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Value = 400
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Form = 2
        Device.DevicePara(Deklarationen.ParaNames.MinPress).Factory = True

        'Reference Max Endpressure
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Name = "MaxPress"
        ' MaxPress shares the 400 to 1800 range with MinPress, so the limits alone allow a
        ' MaxPress below MinPress; any rule relating the two has to live in the code that edits
        ' the values.
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Convert = 100
        ' Def 1000 lies on the grid at 400 + 12 × 50, twelve steps above the floor and sixteen
        ' below the ceiling of 1800.
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Def = 1000
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Saved = 1000
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Value = 1000
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Form = 2
        Device.DevicePara(Deklarationen.ParaNames.MaxPress).Factory = True

        'Reference SoftPressAPAP
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Name = "SoftPressAPAP"
        ' SoftPressAPAP keeps Form 2 like the three pressures above, whereas SoftPressCPAP below
        ' has identical numbers but Form 0; apart from the name, Form is the only field that
        ' separates the APAP and CPAP soft-pressure entries.
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Convert = 100
        ' Def 400 equals Min, so the soft pressure starts at the bottom of the shared pressure
        ' range.
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Def = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Saved = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Value = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Form = 2
        Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Factory = True

        'Reference SoftPressCPAP
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Name = "SoftPressCPAP"
        ' Same Min, Max, VStep, Convert, Def and Unit as SoftPressAPAP; only the name and Form 0
        ' differ, so a change to the soft-pressure range has to be made in both blocks, and in
        ' SoftPressFlex near the end, to keep them aligned.
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Def = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Saved = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Factory = True

        'Reference PressCPAP
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Name = "PressCPAP"
        ' PressCPAP defaults to 400, the floor of its range, so the next grid value up is 450; its
        ' numbers otherwise match the APAP pressure entries.
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Def = 400
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Saved = 400
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value = 400
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Factory = True

        'Reference PressStep
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Name = "PressStep"
        ' PressStep is a plain level from 1 to 5 with step 1, giving five legal values; Def 3 is
        ' the middle one.
        Device.DevicePara(Deklarationen.ParaNames.PressStep).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Max = 5
        Device.DevicePara(Deklarationen.ParaNames.PressStep).VStep = 1
        ' Convert is 1 here, as on every entry that is not a pressure, an hour-based counter or
        ' one of three display timings.
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Def = 3
        ' Unit is a single space for several unitless entries such as this one, while others
        ' further down use an empty Unit, so comparing Unit text does not group all unitless
        ' entries together.
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Saved = 3
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Value = 3
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.PressStep).Factory = True


        'Reference SoftPressStartTime
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Name = "SoftStartTime"
        ' Unlike the pressure entries, Min is 0 here, so the default of 0 is also the lowest legal
        ' value; 0 to 60 in steps of 1 gives 61 values, with Unit min.
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Max = 60
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Unit = "min"
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Factory = True

        'Reference MaskTestTime
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Name = "MaskTestTime"
        ' 0 to 90 in steps of 5 gives 90 / 5 = 18 steps, that is 19 legal values (0, 5, 10 … 90);
        ' Def 0 is the floor.
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Max = 90
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).VStep = 5
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Factory = True

        'Reference MaskAlarmState
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Name = "MaskAlarmState"
        ' A two-valued Int rather than a Bool: Min 0, Max 1, step 1, defaulting to 1. The three
        ' Bool entries at the end use the Bool data type with False defaults instead, so code
        ' reading these switches has to handle both representations.
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Def = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Saved = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Factory = True

        'Reference MaskAlarmTime
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Name = "MaskAlarmTime"
        ' 0 to 60 in steps of 5 gives 12 steps, 13 values; Def 10 is the third of them, 0 + 2 × 5.
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Max = 60
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).VStep = 5
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Def = 10
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Saved = 10
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Value = 10
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Factory = True

        'Reference MaskAlarmPress
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Name = "MaskAlarmPress"
        ' MaskAlarmPress uses a lower band than the therapy pressures: 100 to 400 in steps of 50
        ' gives (400 − 100) / 50 = 6 steps, 7 values. Its Max of 400 equals the Min of the therapy
        ' pressures, and Def 300 is 100 + 4 × 50.
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min = 100
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Max = 400
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Def = 300
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Saved = 300
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = 300
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Factory = True

        'Reference Mode
        Device.DevicePara(Deklarationen.ParaNames.Mode).Name = "Mode"
        ' The slot named Mode also carries its own Mode field set to All; the two share a name but
        ' are unrelated. Its range is 0 to 254 in steps of 1 with Def 2.
        Device.DevicePara(Deklarationen.ParaNames.Mode).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.Mode).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.Mode).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.Mode).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.Mode).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.Mode).Def = 2
        Device.DevicePara(Deklarationen.ParaNames.Mode).Unit = " "
        ' Each entry's Mode field holds one of three strings: All, Extern or Intern. Extern
        ' appears on the cycle and time counters from FilterCycle to TherapyTime, Intern on
        ' SerialNumber and on the run from DisplayIntro to BlowerRealTime, and All everywhere
        ' else, including FilterTime.
        Device.DevicePara(Deklarationen.ParaNames.Mode).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.Mode).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.Mode).Saved = 2
        Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 2
        Device.DevicePara(Deklarationen.ParaNames.Mode).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.Mode).Factory = True


        'Reference Language
        Device.DevicePara(Deklarationen.ParaNames.Language).Name = "Language"
        ' Language and ExistingLanguage are separate slots with different limits and defaults: 0
        ' to 254 with default 1 here, 0 to 2147483646 with default 3 further down; nothing in this
        ' method relates one to the other.
        Device.DevicePara(Deklarationen.ParaNames.Language).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.Language).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.Language).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.Language).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.Language).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.Language).Def = 1
        Device.DevicePara(Deklarationen.ParaNames.Language).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.Language).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.Language).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.Language).Saved = 1
        Device.DevicePara(Deklarationen.ParaNames.Language).Value = 1
        Device.DevicePara(Deklarationen.ParaNames.Language).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.Language).Factory = True


        'Reference AutoChange
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Name = "AutoState"
        ' AutoState is a 0/1 switch defaulting to 0. AutoPress and AutoTime follow with their own
        ' ranges, and AutoPress2 near the end repeats AutoPress's range with a higher default.
        Device.DevicePara(Deklarationen.ParaNames.AutoState).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.AutoState).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoState).Factory = True

        'Reference AutoP
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Name = "AutoPress"
        ' 100 to 400 in steps of 20 gives (400 − 100) / 20 = 15 steps, 16 values. Def 200 is 100 +
        ' 5 × 20, the sixth grid value.
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min = 100
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Max = 400
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep = 20
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Def = 200
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Saved = 200
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value = 200
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoPress).Factory = True

        'Reference AutoT
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Name = "AutoTime"
        ' AutoTime runs from 1 to 10 seconds in steps of 1, so 0 is not a legal value here; Def 5
        ' sits in the middle.
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Max = 10
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Def = 5
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Saved = 5
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value = 5
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoTime).Factory = True

        'Reference Pinstate
        Device.DevicePara(Deklarationen.ParaNames.PinState).Name = "PinState"
        ' PinState is another 0/1 switch stored as Int, defaulting to 1; its Unit is empty rather
        ' than the single space used by MaskAlarmState and similar entries.
        Device.DevicePara(Deklarationen.ParaNames.PinState).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.PinState).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.PinState).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.PinState).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.PinState).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.PinState).Def = 1
        Device.DevicePara(Deklarationen.ParaNames.PinState).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.PinState).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.PinState).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.PinState).Saved = 1
        Device.DevicePara(Deklarationen.ParaNames.PinState).Value = 1
        Device.DevicePara(Deklarationen.ParaNames.PinState).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.PinState).Factory = True

        'Reference Pincode
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Name = "PinCode"
        ' PinCode accepts 0 to 9999 in steps of 1, which is 10000 values, the span of four decimal
        ' digits. Def, Saved and Value all start at 0.
        Device.DevicePara(Deklarationen.ParaNames.PinCode).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Max = 9999
        Device.DevicePara(Deklarationen.ParaNames.PinCode).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Factory = True

        'Reference FilterTime
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Name = "FilterTime"
        ' FilterTime is the first open-ended counter: it starts at 0, counts in steps of 1 and
        ' carries Convert 60 with Unit h. Unlike the similar counters further down it keeps Mode
        ' All, and it is marked Factory False.
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Min = 0
        ' 2147483646 is one less than Integer.MaxValue (2147483647), so Max + 1 still fits in a
        ' 32-bit Integer; the same ceiling recurs on every open-ended counter below and on
        ' ExistingLanguage.
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).VStep = 1
        ' Convert 60 goes with Unit h on the counters, but AlarmClockHour further down has Unit h
        ' with Convert 1, so the Unit text alone does not decide the Convert factor.
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = 0
        ' Form 1 here while the therapy entries above use 0 or 2; the Form number is set per entry
        ' and does not follow Mode, since FilterTime keeps Mode All.
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.FilterTime).Factory = False


        'Reference Alarm Clock
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Name = "AlarmClockState"
        ' Opens the alarm-clock group of state, hour, minute and slumber, all four with Form 1,
        ' Mode All and Factory True. The state is a 0/1 Int defaulting to 0.
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Factory = True

        ' AlarmClockHour spans 0 to 23 with default 7; combined with AlarmClockMinute's default of
        ' 0 the stored alarm time starts at 7:00.
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Name = "AlarmClockHour"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Max = 23
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Def = 7
        ' Unit is h with Convert 1, unlike the hour counters that pair h with Convert 60.
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Saved = 7
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Value = 7
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Factory = True

        'Reference Minute
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Name = "AlarmClockMinute"
        ' 0 to 59 in steps of 1, the full minute range; Def 0.
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Max = 59
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Unit = "min"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Factory = True

        'Reference Slumber
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Name = "AlarmClockSlumber"
        ' 0 to 30 in steps of 5 gives 30 / 5 = 6 steps, 7 values (0, 5 … 30); Def 5 is the first
        ' step above 0.
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Max = 30
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).VStep = 5
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Def = 5
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Unit = "min"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Saved = 5
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Value = 5
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Factory = True

        'Reference HeatingStep
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Name = "HeatingStep"
        ' HeatingStep has the same 1 to 5 range as PressStep, but Def 5 equals Max here, so a
        ' default HeatingStep can only be moved down.
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Max = 5
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Def = 5
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Saved = 5
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Value = 5
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Factory = True

        'Reference LCD-Contrast
        Device.DevicePara(Deklarationen.ParaNames.LCD).Name = "LCD"
        ' 0 to 100 with a step of 50 leaves only three grid values: 0, 50 and 100. Def 100 equals
        ' Max.
        Device.DevicePara(Deklarationen.ParaNames.LCD).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.LCD).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.LCD).Max = 100
        Device.DevicePara(Deklarationen.ParaNames.LCD).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.LCD).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.LCD).Def = 100
        Device.DevicePara(Deklarationen.ParaNames.LCD).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.LCD).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.LCD).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.LCD).Saved = 100
        Device.DevicePara(Deklarationen.ParaNames.LCD).Value = 100
        Device.DevicePara(Deklarationen.ParaNames.LCD).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.LCD).Factory = True

        'Reference BlowerState
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Name = "BlowerState"
        ' BlowerState is a 0/1 Int defaulting to 0 and, unlike the other on/off switches, is
        ' marked Factory False.
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerState).Factory = False


        ' FilterCycle starts the Extern group. All its numbers are multiples of 60, matching
        ' Convert 60: 6000 = 100 × 60, 3000 = 50 × 60, 15000 = 250 × 60. The range gives (60000 −
        ' 6000) / 3000 = 18 steps, 19 values, and Def 15000 is 6000 + 3 × 3000.
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Name = "FilterCycle"
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Min = 6000
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Max = 60000
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).VStep = 3000
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Def = 15000
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Saved = 15000
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = 15000
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Factory = True

        ' Every limit of BlowerCycle is exactly ten times FilterCycle's: Min 60000, Max 600000,
        ' step 30000, again 18 steps and 19 values. Def 300000 is 60000 + 8 × 30000, which is 20
        ' times FilterCycle's default rather than 10.
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Name = "BlowerCycle"
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Min = 60000
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Max = 600000
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).VStep = 30000
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Def = 300000
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Saved = 300000
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = 300000
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Factory = True

        ' First of five Extern counters with one shape: Min 0, Max 2147483646, step 1, Convert 60,
        ' Unit h, Def 0, Form 1, Factory False. Only Name and slot differ among
        ' StandByServiceTime, BlowerServiceTime, StandByTime, BlowerTime and TherapyTime.
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Name = "StandByServiceTime"
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Factory = False

        ' Numbers identical to StandByServiceTime; since nothing in this method loops over the
        ' counters, a shared change to their limits has to be repeated in each block by hand.
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Name = "BlowerServiceTime"
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Factory = False

        ' StandByTime is its own slot, separate from StandByServiceTime and from StandByRealTime
        ' further down, though all three share the same limits and defaults apart from Mode.
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Name = "StandByTime"
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByTime).Factory = False

        ' Same counter shape as the blocks around it; BlowerRealTime further down repeats these
        ' numbers under Mode Intern.
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Name = "BlowerTime"
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Factory = False

        ' Last of the five Extern counters, with the same limits, step, Convert and zero default
        ' as the four before it.
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Name = "TherapyTime"
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Mode = "Extern"
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Factory = False

        ' SerialNumber switches DataTyp to Str, so Def, Saved and Value receive strings here while
        ' other blocks put integers or Booleans into the same fields. Min 0 and Max 32 are still
        ' set as numbers, Mode is Intern and Factory is False.
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Name = "SerialNumber"
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).DataTyp = Device.DataTypes.Str
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Max = 32
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Def = ""
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Saved = ""
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = ""
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Factory = False

        ' IntroText has the same Str shape as SerialNumber, differing in Mode All instead of
        ' Intern and Form 0 instead of 1; both start with Def, Saved and Value equal.
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Name = "IntroText"
        Device.DevicePara(Deklarationen.ParaNames.IntroText).DataTyp = Device.DataTypes.Str
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Max = 32
        Device.DevicePara(Deklarationen.ParaNames.IntroText).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Def = ""
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Saved = ""
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Value = ""
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.IntroText).Factory = False

        ' ExistingLanguage uses the open-ended ceiling of the counters but Convert 1 and no unit,
        ' with Def 3; it is Factory False unlike the Language slot.
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Name = "ExistingLanguage"
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Def = 3
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Saved = 3
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = 3
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Factory = False

        'Reference MenuType
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Name = "MenuType"
        ' MenuType is a 0/1 Int defaulting to 0. MenuTypeChangeBlocked at the end is a separate
        ' Bool slot, and this method ties no value of one to the other.
        Device.DevicePara(Deklarationen.ParaNames.MenuType).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuType).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuType).Factory = True

        'Reference FlexLevel
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Name = "FlexLevel"
        ' FlexLevel runs from 1 to 3 in steps of 1, three legal values, with Def 2 in the middle.
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Max = 3
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Def = 2
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Saved = 2
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Value = 2
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Factory = True

        'Displaydetails

        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Name = "DisplayIntro"
        ' First of three display timings with identical numbers: 0 to 254 in steps of 1, Convert
        ' 10, Unit s, Def 20, Mode Intern, Form 1, Factory False. DisplayIntro, DisplaySWVersion
        ' and DisplayTherapy differ only in name and slot.
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Convert = 10
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Def = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Saved = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Value = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Factory = False

        ' Same numbers as DisplayIntro, including Convert 10 and default 20.
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Name = "DisplaySWVersion"
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Convert = 10
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Def = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Saved = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Value = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Factory = False

        ' Same numbers as DisplayIntro and DisplaySWVersion; a change to one of these three
        ' timings is not propagated to the others.
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Name = "DisplayTherapy"
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Convert = 10
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Def = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Saved = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Value = 20
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Factory = False

        ' EEPROMStorage shares the 0 to 254 range of the display entries but uses Convert 1 and
        ' Unit min, with Def 60.
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Name = "EEPROMStorage"
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Def = 60
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Unit = "min"
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Saved = 60
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Value = 60
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Factory = False

        ' DisplayParameter has Unit s like the three display timings above but Convert 1 instead
        ' of 10 and Def 30 instead of 20, so the three-way match does not extend to this entry.
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Name = "DisplayParameter"
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Max = 254
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Def = 30
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Unit = "s"
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Saved = 30
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Value = 30
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Factory = False

        ' StandByCycle uses the same 30000 step as BlowerCycle but ten times its Min: 600000 to
        ' 6000000 gives (6000000 − 600000) / 30000 = 180 steps. Def 1050000 is 600000 + 15 × 30000
        ' and equals 17500 × 60. Unlike FilterCycle and BlowerCycle it is Mode Intern and Factory
        ' False.
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Name = "StandByCycle"
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Min = 600000
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Max = 6000000
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).VStep = 30000
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Def = 1050000
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Saved = 1050000
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = 1050000
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Factory = False

        ' StandByRealTime has the open-ended counter shape of the Extern time entries above but
        ' Mode Intern, so it is grouped apart from StandByTime even though the numbers match.
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Name = "StandByRealTime"
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Factory = False

        ' Same shape as StandByRealTime, again under Mode Intern and Factory False.
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Name = "BlowerRealTime"
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Max = 2147483646
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Convert = 60
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Unit = "h"
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Mode = "Intern"
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Factory = False

        ' Opens the date and time group, all with Mode All and Form 1. DateDay allows 1 to 31
        ' regardless of DateMonth, since these limits are fixed per entry and do not depend on
        ' another slot's value.
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Name = "DateDay"
        Device.DevicePara(Deklarationen.ParaNames.DateDay).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Max = 31
        Device.DevicePara(Deklarationen.ParaNames.DateDay).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Def = 1
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Saved = 1
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Value = 1
        Device.DevicePara(Deklarationen.ParaNames.DateDay).Form = 1

        ' 1 to 12 in steps of 1 with Def 1; together with DateDay and DateYear the default date
        ' reads day 1, month 1, year 0.
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Name = "DateMonth"
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Max = 12
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Def = 1
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Saved = 1
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Value = 1
        Device.DevicePara(Deklarationen.ParaNames.DateMonth).Form = 1

        ' DateYear runs from 0 to 9998 with Def 0 at the floor, so the default year sits at the
        ' bottom of its range.
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Name = "DateYear"
        Device.DevicePara(Deklarationen.ParaNames.DateYear).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Max = 9998
        Device.DevicePara(Deklarationen.ParaNames.DateYear).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.DateYear).Form = 1

        ' TimeHour spans 0 to 23 like AlarmClockHour, but its Unit is a single space rather than h
        ' and its default is 0 rather than 7.
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Name = "TimeHour"
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Max = 23
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeHour).Form = 1

        ' Full minute range 0 to 59 with default 0.
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Name = "TimeMinute"
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Max = 59
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Form = 1

        ' Full second range 0 to 59 with default 0; with TimeHour and TimeMinute the default clock
        ' reads 0:00:00.
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Name = "TimeSecond"
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Max = 59
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Def = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Saved = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Value = 0
        Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Form = 1

        ' WeekDay runs from 1 to 7 with default 1. It is a separate slot, so its default is not
        ' derived from the default date fields above.
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Name = "WeekDay"
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Min = 1
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Max = 7
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Def = 1
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Unit = " "
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Saved = 1
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Value = 1
        Device.DevicePara(Deklarationen.ParaNames.WeekDay).Form = 1

        ' PressFlex has the same numbers as StartPress, 400 to 1800 in steps of 50 with Def 600,
        ' but Form 0 instead of 2.
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Name = "PressFlex"
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Def = 600
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Saved = 600
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Value = 600
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.PressFlex).Factory = True

        'Reference SoftPressFlex
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Name = "SoftPressFlex"
        ' SoftPressFlex repeats SoftPressCPAP exactly apart from the name, including Form 0 and
        ' default 400.
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Min = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Max = 1800
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).VStep = 50
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Def = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Saved = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Value = 400
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Factory = True

        'Reference AutoP2
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Name = "AutoPress2"
        ' AutoPress2 repeats AutoPress's range of 100 to 400 in steps of 20, but Def 300 is 100 +
        ' 10 × 20, the eleventh grid value, instead of 200.
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).DataTyp = Device.DataTypes.Int
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min = 100
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Max = 400
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep = 20
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Convert = 100
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Def = 300
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Unit = "hPa"
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Saved = 300
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value = 300
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Form = 0
        Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Factory = True

        'Reference MenuTypeChangeBlocked
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Name = "MenuTypeChangeBlocked"
        ' The first of three Bool entries: Def, Saved and Value are False, while Min and Max are
        ' still set as the numbers 0 and 1. All three have Form 1 and Factory True.
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).DataTyp = Device.DataTypes.Bool
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Def = False
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Saved = False
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Value = False
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.MenuTypeChangeBlocked).Factory = True

        'Reference SaveMenuPermanent
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Name = "SaveMenuPermanent"
        ' SaveMenuPermanent and SaveMenuTemporary are separate Bool slots that both start False;
        ' this method enforces no relation between them.
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).DataTyp = Device.DataTypes.Bool
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Def = False
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Saved = False
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Value = False
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuPermanent).Factory = True

        'Reference SaveMenuTemporary
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Name = "SaveMenuTemporary"
        ' Last block of the method; any new parameter needs its own block here and a ParaNames
        ' member no greater than ParameterCountFlex, or the assignment at its index throws.
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).DataTyp = Device.DataTypes.Bool
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Min = 0
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Max = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).VStep = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Convert = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Def = False
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Unit = ""
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Mode = "All"
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Changed = 0
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Saved = False
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Value = False
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Form = 1
        Device.DevicePara(Deklarationen.ParaNames.SaveMenuTemporary).Factory = True

    End Sub

#End Region

End Class
