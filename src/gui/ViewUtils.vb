' Shared Windows Forms helpers that tie controls to the parameters of the current device handle,
' prDeviceHandle. Parameter combo boxes are filled from value/name lists and preselected through
' getParameterValueIndex, and check boxes follow a 0/1 value. colorControl marks edited but
' unsaved values red, and allowNumbers with getValidationText checks typed digits against the
' parameter's maximum. Most of these helpers return without effect while prDeviceHandle is
' Nothing. The rest measure text, snapshot controls, pick scale steps, load the embedded icon and
' name the pressure unit.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.Tools

Namespace gui

    Public NotInheritable Class ViewUtils

        ''' <summary>
        ''' Only shared members are used; the private constructor keeps the class from being
        ''' instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' One log4net logger for the class, named after its declaring type.
        ''' </summary>
        Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' Colors a control by whether parameter index has an edit not yet written to the device:
        ''' red while Value differs from Saved, black otherwise. A Nothing control or a missing
        ''' device handle leaves the color unchanged.
        ''' </summary>
        Public Shared Sub colorControl(ByVal control As System.Windows.Forms.Control, ByVal index As Integer)
            If control Is Nothing Then
                Exit Sub
            End If

            If prDeviceHandle Is Nothing Then
                Exit Sub
            End If

            Try
                If prDeviceHandle.DevicePara(index).Value <> prDeviceHandle.DevicePara(index).Saved Then
                    'Änderung wurde noch nicht gepeichert (gedownloaded)
                    control.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    control.ForeColor = System.Drawing.Color.Black
                End If

            Catch ex As Exception
                ' Any exception while reading or comparing the parameter falls back to black
                ' instead of reaching the caller.
                control.ForeColor = System.Drawing.Color.Black
            End Try
        End Sub

        ''' <summary>
        ''' Enables or disables the panel and switches its background between the panel color and
        ''' the general background color, both converted from OLE values.
        ''' </summary>
        Public Shared Sub enableParameterPanel(ByVal parameterPanel As System.Windows.Forms.Panel, ByVal enable As Boolean)
            If (enable) Then
                parameterPanel.Enabled = True
                parameterPanel.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            Else
                parameterPanel.Enabled = False
                parameterPanel.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If
        End Sub

        ''' <summary>
        ''' Binds a ready-made list to a ComboBox and selects the entry for the parameter's current
        ''' value. The list entries must expose DisplayValue and Value properties.
        ''' </summary>
        Public Shared Sub initParameterControl(ByVal control As System.Windows.Forms.Control, ByVal parameter As Device.Parameter, ByVal list As System.Collections.IList)
            If control Is Nothing Then
                Exit Sub
            End If

            If prDeviceHandle Is Nothing Then
                Exit Sub
            End If

            Try
                ' DirectCast throws for a control that is not a ComboBox. The empty Catch swallows
                ' that, and any failure during binding, so such a control is left unchanged.
                Dim numPara As System.Windows.Forms.ComboBox = DirectCast(control, System.Windows.Forms.ComboBox)

                If Not numPara Is Nothing Then
                    With numPara
                        ' DataSource is assigned first because getParameterValueIndex reads it
                        ' back; a result of -1 clears the selection. Tag keeps the parameter name
                        ' for code that later reads the control.
                        .DataSource = list
                        .DisplayMember = "DisplayValue"
                        .ValueMember = "Value"
                        .SelectedIndex = getParameterValueIndex(.DataSource, parameter)
                        .Tag = parameter.Name
                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Initializes a ComboBox or CheckBox from a parameter. The type test is exact, so a
        ''' control derived from either class, or any other control, is left untouched.
        ''' </summary>
        Public Shared Sub initParameterControl(ByVal control As System.Windows.Forms.Control, ByVal parameter As Device.Parameter, Optional ByVal withAddConvert As Boolean = False)
            If control Is Nothing Then
                Exit Sub
            End If

            If prDeviceHandle Is Nothing Then
                Exit Sub
            End If

            If control.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                Dim numPara As System.Windows.Forms.ComboBox = DirectCast(control, System.Windows.Forms.ComboBox)

                With numPara
                    ' The values come from the parameter itself, with withAddConvert passed on to
                    ' getAvailableValues. Selection follows the same -1 rule as the list overload.
                    .DataSource = parameter.getAvailableValues(withAddConvert)
                    .DisplayMember = "DisplayValue"
                    .ValueMember = "Value"
                    .SelectedIndex = getParameterValueIndex(.DataSource, parameter)
                    .Tag = parameter.Name
                End With
            End If

            If control.GetType Is GetType(System.Windows.Forms.CheckBox) Then
                Dim numpara As System.Windows.Forms.CheckBox = DirectCast(control, System.Windows.Forms.CheckBox)

                With numpara
                    ' Only a value of exactly 1 checks the box; 0 or any other value unchecks it.
                    ' The caption comes from the device language table, entry 18 for checked and
                    ' 19 for unchecked.
                    If parameter.Value = 1 Then
                        .Checked = True
                        .Text = PRFrmMain.DeviceLng(18)
                    Else
                        .Checked = False
                        .Text = PRFrmMain.DeviceLng(19)
                    End If
                    .Tag = parameter.Name
                    .BackColor = PRFrmMain.BackColor
                End With
            End If
        End Sub

        ''' <summary>
        ''' Fills the language combo box of a device with the given languages (entries shown by
        ''' their text) and selects the device's current language, the entry whose text is the name
        ''' of DevicePara(Language) in the language table PRFrmMain.LngLng. No entry is selected
        ''' when none matches.
        ''' </summary>
        Public Shared Sub initializeLanguageCombo(ByVal combo As System.Windows.Forms.ComboBox, ByVal languages As System.Collections.IList)
            combo.Items.Clear()
            If languages IsNot Nothing Then
                For Each language As Object In languages
                    combo.Items.Add(language)
                Next
            End If

            ' The combo is refilled even without a device handle. Only the preselection needs the
            ' handle, and the Clear above has already removed any old selection.
            If prDeviceHandle Is Nothing Then
                Exit Sub
            End If

            Dim currentLanguage As String = common.ResourceTools.getResourceString(PRFrmMain.LngLng, CInt(prDeviceHandle.DevicePara(ParaNames.Language).Value))
            combo.SelectedIndex = combo.FindStringExact(currentLanguage)
        End Sub

        ''' <summary>
        ''' Gibt den Index des aktuellen Paremeterwertes aus einer ValueNameList zurück.
        ''' Wird z.B. zum vorbelegen der Comboboxe gebraucht.
        ''' </summary>
        ''' <param name="list">Die ValueNameList</param>
        ''' <param name="parameter">Der Parameter dessen Index gesucht wird</param>
        ''' <returns>
        ''' Index oder bei Fehler -1
        ''' </returns>
        Public Shared Function getParameterValueIndex(ByVal list As System.Collections.IList, ByVal parameter As Device.Parameter) As Integer
            Dim ret As Integer = -1
            Dim entryIndex As Integer = 0
            Dim parameterValue As Integer

            If Not list Is Nothing Then
                Try
                    ' Linear search where the first match wins: for list values 0, 5 and 10 and a
                    ' parameter value of 10, the result is 2. With duplicate values the lower
                    ' index is returned, and an empty list gives -1.
                    For Each entry As Value_NameEntry In list
                        ' The parameter value is converted to Integer again for every entry. A
                        ' Nothing value throws here, and so does an entry that is not a
                        ' Value_NameEntry; both land in the Catch and leave -1.
                        Dim t As System.Type = parameter.Value.GetType()
                        If t.IsEnum Then
                            parameterValue = CType(parameter.Value, Integer)
                        Else
                            parameterValue = CType(parameter.Value, Integer)
                        End If
                        If entry.Value = parameterValue Then 'vorsicht, vorher parameter.Value
                            'Index gefunden, raus aus der Schleife
                            ret = entryIndex
                            Exit For
                        End If
                        entryIndex += 1

                    Next
                Catch exp As Exception
                    ' Errors are reported only when Debugvar is set; otherwise the caller just
                    ' gets -1.
                    If Debugvar Then
                        ErrorMessage("error while get parameter value index " & exp.Message, "ViewUtils")
                    End If
                End Try
            End If
            getParameterValueIndex = ret
        End Function

        ''' <summary>
        ''' Gibt die Größe des augegbenen Control zurück.
        ''' </summary>
        Public Shared Function getLabelSize(ByVal control As System.Windows.Forms.Control) As System.Drawing.Size
            ' MeasureString returns a SizeF, and ToSize truncates the fractions, so a width of
            ' 41.8 becomes 41. The Using block disposes the Graphics even when measuring fails.
            Using g As System.Drawing.Graphics = control.CreateGraphics()
                getLabelSize = g.MeasureString(control.Text, control.Font).ToSize()
            End Using
        End Function

        ''' <summary>
        ''' Measures any text in the control's font. Nothing for text or control yields 0 by 0,
        ''' whitespace at either end is trimmed before measuring, and the Finally block disposes the
        ''' Graphics on every path.
        ''' </summary>
        Public Shared Function getLabelSize(ByVal control As System.Windows.Forms.Control, ByVal text As String) As System.Drawing.Size
            Dim g As System.Drawing.Graphics = Nothing
            Dim size As New System.Drawing.Size(0, 0)
            Dim sizef As System.Drawing.SizeF

            If text Is Nothing Then
                Return size
            End If

            If control Is Nothing Then
                Return size
            End If

            Try
                g = control.CreateGraphics()
                sizef = g.MeasureString(text.Trim, control.Font)
                size = sizef.ToSize()
            Finally
                If Not IsNothing(g) Then
                    g.Dispose()
                End If
            End Try
            Return size
        End Function

        ''' <summary>
        ''' Gibt den Inhalt des Controls als Bild zurück.
        ''' </summary>
        ''' <param name="curControl">Das control, dessen Inhalt als Bild zurückgegeben werden soll.</param>
        Public Shared Function getImageFromControl(ByVal curControl As System.Windows.Forms.Control) As System.Drawing.Image
            ' The bitmap takes the control's full size, while drawing uses DisplayRectangle as the
            ' target bounds. The caller owns the returned image and should dispose it.
            Dim curImage As New System.Drawing.Bitmap(curControl.Width, curControl.Height)
            curControl.DrawToBitmap(curImage, curControl.DisplayRectangle) 'call the DrawToBitmap method to draw the control to our image
            Return curImage
        End Function

        ''' <summary>
        ''' Builds the text the box would hold after the typed character, so a key can be checked
        ''' before it is accepted. The character is inserted at the caret or replaces the selection.
        ''' For "123" with the caret after 1, sign 9 gives "1923"; with "2" selected it gives "193".
        ''' </summary>
        Public Shared Function getValidationText(ByVal textCtrl As System.Windows.Forms.TextBox, ByVal sign As Char) As String
            getValidationText = ""

            With textCtrl
                If .Text.Length = 0 Then
                    getValidationText = sign
                Else
                    If .SelectionLength = 0 Then
                        If .SelectionStart = 0 Then
                            getValidationText = CStr(sign) & .Text
                        Else
                            If .SelectionStart = .Text.Length Then
                                getValidationText = .Text & CStr(sign)
                            Else
                                getValidationText = .Text.Substring(0, .SelectionStart) & CStr(sign) & .Text.Substring(.SelectionStart)
                            End If
                        End If
                    Else
                        getValidationText = .Text.Substring(0, .SelectionStart) & CStr(sign) & .Text.Substring(.SelectionStart + .SelectionLength)
                    End If
                End If
            End With
        End Function

        ''' <summary>
        ''' Prüft ob es sich bei der übergebenen Taste um ein Zeichen für eine Zahl handelt und gibt das Übergabeflag für den KeyPress zurück (true = Zahl ist nicht zulässig).
        ''' </summary>
        ''' <param name="keyArguments">Die letzte Eingabe.</param>
        ''' <param name="textCtrl">Das zu prüfende Textfeld.</param>
        ''' <param name="parameterIndex">Der Index des Paremeters, zu dem die Eingabe erfolgt.</param>
        Public Shared Sub allowNumbers(ByRef keyArguments As System.Windows.Forms.KeyPressEventArgs, ByVal textCtrl As System.Windows.Forms.TextBox, ByVal parameterIndex As Integer)
            Dim val As String

            ' With no device handle, Handled is left as it arrived, so the keystroke is processed
            ' normally.
            If prDeviceHandle Is Nothing Then
                Exit Sub
            End If

            ' A digit is accepted only if the whole resulting text passes isValueBelowMax for this
            ' parameter; setting Handled to True discards the keystroke.
            If Char.IsNumber(keyArguments.KeyChar) Then
                val = getValidationText(textCtrl, keyArguments.KeyChar)
                If prDeviceHandle.isValueBelowMax(val, parameterIndex) Then
                    keyArguments.Handled = False
                Else
                    keyArguments.Handled = True
                End If
                Exit Sub
            Else
                ' Letters, punctuation, whitespace and symbols are rejected. Anything else, such
                ' as Backspace, which is a control character, passes through.
                If Char.IsLetter(keyArguments.KeyChar) Or Char.IsPunctuation(keyArguments.KeyChar) _
                    Or Char.IsWhiteSpace(keyArguments.KeyChar) Or Char.IsSymbol(keyArguments.KeyChar) Then
                    keyArguments.Handled = True
                    Return
                End If

                keyArguments.Handled = False
            End If
        End Sub
        ''' <summary>
        ''' Schaltet das übergebene Control an oder aus.
        ''' </summary>
        ''' <param name="control">Das zu schaltende Control.</param>
        ''' <param name="enable">Zustand.</param>
        Public Shared Sub enableControl(ByRef control As System.Windows.Forms.Control, ByVal enable As Boolean)
            ' Null-safe shortcut for setting Enabled.
            If control Is Nothing Then
                Exit Sub
            End If

            control.Enabled = enable
        End Sub

        ''' <summary>
        ''' Sucht einen ordentlichen Skalierungswert (ohne Komma) und gibt diesen sowie die Anzahl der Skalenwerte zurück.
        ''' </summary>
        ''' <returns>StepSize bei Fehler wird der Wert range zurückgegeben</returns>
        ''' <param name="range">Der Wertebereich der skaliert werden soll.</param>
        ''' <param name="count">Die gewünschte Anzahl der angezeigten Werte.</param>
        Public Shared Function getNextOrdinaryValueStepSize(ByVal range As Single, ByVal count As Integer) As Integer
            ' Searches downward from count for the largest divisor that splits range into whole
            ' steps. For range 100 and count 8, the remainders for 8, 7 and 6 are nonzero and 5
            ' divides evenly, so the step is 20. If no count fits, the result stays the rounded
            ' range.
            Dim StepSize As Integer = CInt(range)

            ' A zero or negative count skips the search and returns the range itself as one step.
            If count <= 0 Then
                Return StepSize
            End If

            While count > 0
                ' IEEERemainder is exactly zero only when range is a whole multiple of count, so
                ' the division below loses no fraction.
                If System.Math.IEEERemainder(range, count) = 0 Then
                    StepSize = CType(range / count, Integer)
                    Exit While
                End If

                count -= 1 'value--
            End While

            Return StepSize
        End Function

        Public Shared Function GetEmbeddedIcon() As System.Drawing.Icon
            Try
                ' Loads the icon from the named manifest resource of the executing assembly. On
                ' failure the error is logged, and since nothing is returned after the Catch, the
                ' caller receives Nothing.
                Return New Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("ObdeRa.TRENDset.ico"))
            Catch exp As Exception
                log.Error("error, while tried to get an embedded icon")
            End Try

        End Function

#Region "Ausgelagerte Geschichten"

        ''' <summary>
        ''' Measures text by letting an auto-sizing Label lay itself out with the given font inside
        ''' a new Panel, then reading back the label's size; no existing control is needed.
        ''' </summary>
        Public Shared Function getTextSize(ByVal Text As String, ByVal font As System.Drawing.Font) As System.Drawing.Size

            Dim lbl As System.Windows.Forms.Label
            Dim pnl As System.Windows.Forms.Panel

            pnl = New System.Windows.Forms.Panel
            lbl = New System.Windows.Forms.Label

            lbl.AutoSize = True

            lbl.Font = font
            lbl.Text = Text

            pnl.Controls.Add(lbl)

            getTextSize = lbl.Size

        End Function

        Public Shared Function changeToAmericanDecimalSeparator(ByVal EuropeanDecimalNumber As String) As String

            ' Swaps every comma for a dot, so "12,5" becomes "12.5"; no other characters are
            ' changed.
            changeToAmericanDecimalSeparator = EuropeanDecimalNumber.Replace(",", ".")

        End Function

        Public Shared Function getUnitString(ByVal PressureUnitValue As Integer) As String
            ' Starts from hPa, so both unlisted values and an exception leave that unit.
            getUnitString = "hPa"

            Try
                Select Case PressureUnitValue
                    Case 1
                        getUnitString = "mbar"
                    Case 2
                        ' Value 2 gives cmH2O only when the current device's ID equals one of the
                        ' listed AcceptedDevices IDs; any other device, or no device, gets cm.
                        If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                            If DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2AUTOCPAP.ID Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2CPAP.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.PRUEFENPOINT2.ID Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALAUTOCPAP.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALCPAP.ID Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST20.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALS20.ID Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST20.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST25.ID Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2S20.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST25.ID Then
                                getUnitString = "cmH2O"
                            Else
                                getUnitString = "cm"
                            End If
                        Else
                            getUnitString = "cm"
                        End If
                    Case Else
                        getUnitString = "hPa"
                End Select
            Catch ex As Exception
                ' The exception text is logged, and the method returns whatever unit was set
                ' before the failure.
                log.ErrorFormat("error in method getUnitString " & ex.ToString, ex.StackTrace)
            End Try

        End Function

#End Region

    End Class
End Namespace
