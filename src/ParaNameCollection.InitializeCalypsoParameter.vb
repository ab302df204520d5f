' Builds the descriptor table for the Calypso parameter set by resizing the shared
' Device.DevicePara array and filling one element per ParaNames index with its name, data type,
' limits, step size, conversion factor, default, unit, mode string, flags and starting values. The
' method reads only ParaNames constants and writes only to Device.DevicePara, so lookups by those
' indices see these descriptors only after it has run. Running it again rebuilds the array and
' throws away any values held before.
Imports System.Text
Imports System.Linq


Partial Public Class ParaNameCollection

   ''' <summary>
   ''' Sets up sixteen entries, each written field by field in the same fourteen-field pattern.
   ''' Every entry ends up with Saved and Value equal to Def and Changed at 0, so a freshly built
   ''' table holds only defaults. Indices in the array that no block below touches keep the element
   ''' type's default contents.
   ''' </summary>
   Public Sub initializeCalypsoParameter()
      ' ReDim without Preserve discards the old array, so earlier Value and Saved contents are
      ' lost. In Visual Basic the bound is the upper index, so the array has ParameterCountCalypso
      ' + 1 slots. Every ParaNames index used below must be at most that bound, or the assignment
      ' throws IndexOutOfRangeException.
      ReDim Device.DevicePara(ParaNames.ParameterCountCalypso)

      'description of the parameters
      Device.DevicePara(ParaNames.AutoState).Name = "AutoState"
      Device.DevicePara(ParaNames.AutoState).DataTyp = Device.DataTypes.Int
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
      ' Factory is True for six of the sixteen entries: AutoState, PinCode, PressureInsp,
      ' PressureExsp, SoftStartTime and SoftStartState. All other entries set it to False.
      Device.DevicePara(ParaNames.AutoState).Factory = True

      Device.DevicePara(ParaNames.PinCode).Name = "PinCode"
      ' A string entry, so Def, Saved and Value below hold text rather than numbers, and readers
      ' of these fields must go by DataTyp.
      Device.DevicePara(ParaNames.PinCode).DataTyp = Device.DataTypes.Str
      Device.DevicePara(ParaNames.PinCode).Min = 0
      ' Max 4 equals the length of the four-character default "0000" that is set for Def, Saved
      ' and Value.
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

      Device.DevicePara(ParaNames.FilterTime).Name = "FilterTime"
      Device.DevicePara(ParaNames.FilterTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ParaNames.FilterTime).Min = 0
      ' 2147483646 is Int32.MaxValue minus one, so Max + VStep (2147483647) still fits in an
      ' Int32. The same limit is used by the other hour counters below.
      Device.DevicePara(ParaNames.FilterTime).Max = 2147483646
      Device.DevicePara(ParaNames.FilterTime).VStep = 1
      Device.DevicePara(ParaNames.FilterTime).Convert = 1
      Device.DevicePara(ParaNames.FilterTime).Def = 0
      Device.DevicePara(ParaNames.FilterTime).Unit = "h"
      Device.DevicePara(ParaNames.FilterTime).Mode = "All"
      Device.DevicePara(ParaNames.FilterTime).Changed = 0
      Device.DevicePara(ParaNames.FilterTime).Saved = 0
      Device.DevicePara(ParaNames.FilterTime).Value = 0
      ' Form is 1 for seven entries: the five hour counters, the two real-time counters and
      ' SerialNumber. It is 0 for the rest.
      Device.DevicePara(ParaNames.FilterTime).Form = 1
      Device.DevicePara(ParaNames.FilterTime).Factory = False

      Device.DevicePara(ParaNames.BlowerState).Name = "BlowerState"
      Device.DevicePara(ParaNames.BlowerState).DataTyp = Device.DataTypes.Int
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

      Device.DevicePara(ParaNames.StandByTime).Name = "StandByTime"
      Device.DevicePara(ParaNames.StandByTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ParaNames.StandByTime).Min = 0
      Device.DevicePara(ParaNames.StandByTime).Max = 2147483646
      Device.DevicePara(ParaNames.StandByTime).VStep = 1
      Device.DevicePara(ParaNames.StandByTime).Convert = 1
      Device.DevicePara(ParaNames.StandByTime).Def = 0
      Device.DevicePara(ParaNames.StandByTime).Unit = "h"
      ' Mode strings in this table take three values: "All", "Extern" and "Intern". This entry and
      ' the two after it are the "Extern" ones.
      Device.DevicePara(ParaNames.StandByTime).Mode = "Extern"
      Device.DevicePara(ParaNames.StandByTime).Changed = 0
      Device.DevicePara(ParaNames.StandByTime).Saved = 0
      Device.DevicePara(ParaNames.StandByTime).Value = 0
      Device.DevicePara(ParaNames.StandByTime).Form = 1
      Device.DevicePara(ParaNames.StandByTime).Factory = False

      Device.DevicePara(ParaNames.BlowerTime).Name = "BlowerTime"
      Device.DevicePara(ParaNames.BlowerTime).DataTyp = Device.DataTypes.Int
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

      Device.DevicePara(ParaNames.TherapyTime).Name = "TherapyTime"
      Device.DevicePara(ParaNames.TherapyTime).DataTyp = Device.DataTypes.Int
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

      Device.DevicePara(ParaNames.SerialNumber).Name = "SerialNumber"
      Device.DevicePara(ParaNames.SerialNumber).DataTyp = Device.DataTypes.Str
      Device.DevicePara(ParaNames.SerialNumber).Min = 0
      ' For this string entry Max 32 sits beside an empty default, so the empty string is the
      ' starting value for Def, Saved and Value.
      Device.DevicePara(ParaNames.SerialNumber).Max = 32
      Device.DevicePara(ParaNames.SerialNumber).VStep = 1
      Device.DevicePara(ParaNames.SerialNumber).Convert = 1
      ' Visual Basic member names are not case-sensitive, so "def" here sets the same Def field as
      ' every other block.
      Device.DevicePara(ParaNames.SerialNumber).def = ""
      Device.DevicePara(ParaNames.SerialNumber).Unit = " "
      ' SerialNumber is one of three "Intern" entries, together with StandByRealTime and
      ' BlowerRealTime.
      Device.DevicePara(ParaNames.SerialNumber).Mode = "Intern"
      Device.DevicePara(ParaNames.SerialNumber).Changed = 0
      Device.DevicePara(ParaNames.SerialNumber).Saved = ""
      Device.DevicePara(ParaNames.SerialNumber).Value = ""
      Device.DevicePara(ParaNames.SerialNumber).Form = 1
      Device.DevicePara(ParaNames.SerialNumber).Factory = False

      ' Same limits as SerialNumber (string, Max 32, empty default), but with Mode "All" and Form
      ' 0.
      Device.DevicePara(ParaNames.IntroText).Name = "IntroText"
      Device.DevicePara(ParaNames.IntroText).DataTyp = Device.DataTypes.Str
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

      ' Both real-time counters copy the limits of the hour counters above (0 to 2147483646, step
      ' 1, unit "h"), differing from them only by Mode "Intern".
      Device.DevicePara(ParaNames.StandByRealTime).Name = "StandByRealTime"
      Device.DevicePara(ParaNames.StandByRealTime).DataTyp = Device.DataTypes.Int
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

      Device.DevicePara(ParaNames.BlowerRealTime).Name = "BlowerRealTime"
      Device.DevicePara(ParaNames.BlowerRealTime).DataTyp = Device.DataTypes.Int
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

      ' The two pressure entries are the only ones with Convert other than 1. With Min 40, Max 180
      ' and VStep 5 there are (180 - 40) / 5 + 1 = 29 allowed raw values.
      Device.DevicePara(ParaNames.PressureInsp).Name = "PressureInsp"
      Device.DevicePara(ParaNames.PressureInsp).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ParaNames.PressureInsp).Min = 40
      Device.DevicePara(ParaNames.PressureInsp).Max = 180
      Device.DevicePara(ParaNames.PressureInsp).VStep = 5
      Device.DevicePara(ParaNames.PressureInsp).Convert = 10
      ' The default of 120 lies on the step grid: (120 - 40) / 5 = 16 steps above Min. Saved and
      ' Value are set to the same 120.
      Device.DevicePara(ParaNames.PressureInsp).Def = 120
      Device.DevicePara(ParaNames.PressureInsp).Unit = "hPa"
      Device.DevicePara(ParaNames.PressureInsp).Mode = "All"
      Device.DevicePara(ParaNames.PressureInsp).Changed = 0
      Device.DevicePara(ParaNames.PressureInsp).Saved = 120
      Device.DevicePara(ParaNames.PressureInsp).Value = 120
      Device.DevicePara(ParaNames.PressureInsp).Form = 0
      Device.DevicePara(ParaNames.PressureInsp).Factory = True

      ' Mirrors PressureInsp exactly except for Name, so the two entries start with the same
      ' range, step, conversion factor and default.
      Device.DevicePara(ParaNames.PressureExsp).Name = "PressureExsp"
      Device.DevicePara(ParaNames.PressureExsp).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ParaNames.PressureExsp).Min = 40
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

      Device.DevicePara(ParaNames.SoftStartTime).Name = "SoftStartTime"
      Device.DevicePara(ParaNames.SoftStartTime).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ParaNames.SoftStartTime).Min = 0
      Device.DevicePara(ParaNames.SoftStartTime).Max = 30
      ' With VStep 10 between Min 0 and Max 30 the grid is 0, 10, 20, 30, four values. The default
      ' of 0 is the lowest of them.
      Device.DevicePara(ParaNames.SoftStartTime).VStep = 10
      Device.DevicePara(ParaNames.SoftStartTime).Convert = 1
      Device.DevicePara(ParaNames.SoftStartTime).Def = 0
      Device.DevicePara(ParaNames.SoftStartTime).Unit = "min"
      Device.DevicePara(ParaNames.SoftStartTime).Mode = "All"
      Device.DevicePara(ParaNames.SoftStartTime).Changed = 0
      Device.DevicePara(ParaNames.SoftStartTime).Saved = 0
      Device.DevicePara(ParaNames.SoftStartTime).Value = 0
      Device.DevicePara(ParaNames.SoftStartTime).Form = 0
      Device.DevicePara(ParaNames.SoftStartTime).Factory = True

      ' Another 0/1 entry with Factory True, set up the same way as AutoState.
      Device.DevicePara(ParaNames.SoftStartState).Name = "SoftStartState"
      Device.DevicePara(ParaNames.SoftStartState).DataTyp = Device.DataTypes.Int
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

      ' The parameter named Mode is separate from the Mode field on each descriptor. The line that
      ' sets .Mode = "All" in this block writes the descriptor's field, not this parameter's
      ' value.
      Device.DevicePara(ParaNames.Mode).Name = "Mode"
      Device.DevicePara(ParaNames.Mode).DataTyp = Device.DataTypes.Int
      Device.DevicePara(ParaNames.Mode).Min = 0
      ' Range 0 to 254 with step 1 gives 255 allowed values. This is the only integer entry whose
      ' default and starting value (1) is not the Min or a pressure value.
      Device.DevicePara(ParaNames.Mode).Max = 254
      Device.DevicePara(ParaNames.Mode).VStep = 1
      Device.DevicePara(ParaNames.Mode).Convert = 1
      Device.DevicePara(ParaNames.Mode).Def = 1
      Device.DevicePara(ParaNames.Mode).Unit = " "
      Device.DevicePara(ParaNames.Mode).Mode = "All"
      Device.DevicePara(ParaNames.Mode).Changed = 0
      Device.DevicePara(ParaNames.Mode).Saved = 1
      Device.DevicePara(ParaNames.Mode).Value = 1
      Device.DevicePara(ParaNames.Mode).Form = 0
      ' Mode is the last entry filled, and it is not flagged Factory, unlike the six entries
      ' listed earlier.
      Device.DevicePara(ParaNames.Mode).Factory = False
   End Sub
End Class
