' Draws the patient master-data page of a printout and provides a text splitter that breaks text
' into lines by measured width. printDocumentPatientData takes the PrintPageEventArgs of a page
' and draws a header and rules relative to m_ContentFrame. It fills four label columns with
' captions and patient values from prDeviceHandle and prFrmPatient and hands them to
' paintTextBlocks. It then wraps the free-text comment to the frame width, draws it line by line
' and finishes with writeDateAndSignature. Text width is measured either through Labels from
' createIndicationLabel placed in a FlowLayoutPanel or through getTextSize.
Imports System.Drawing.Printing

Partial Public Class Printer
    Partial Public Class Printsession
        ''' <summary>
        ''' Page area that every position on the page is computed from: X for left edges, Right for
        ''' rule ends and Bottom for the comment box height.
        ''' </summary>
        Private m_ContentFrame As Rectangle 'm_ Hungarian notation
        ''' <summary>
        ''' Supplies caption texts, looked up by number through PrintLng, MnuLng and PatLng.
        ''' </summary>
        Private m_FormMain As FrmMain

        ''' <summary>
        ''' Greedily packs splitter-separated pieces into lines whose measured width stays below
        ''' textSpan and returns them as an ArrayList of strings. Lines before the last keep their
        ''' trailing splitter; only the final line is trimmed.
        ''' </summary>
        Public Function getSplittedStrings(ByVal TextToDivided As String, ByVal splitter As String, ByVal textSpan As Single) As ArrayList
            Dim returnArr As New ArrayList
            Dim dumy As String = ""
            Dim lastFit As String = ""
            Dim returnArray As New ArrayList
            Dim flowLayout As New FlowLayoutPanel
            Try
                If Not TextToDivided Is Nothing Then
                    Dim splittedStrings As String()
                    ' CChar keeps only the first character of splitter, so a multi-character
                    ' splitter splits on its first character alone, while the full splitter string
                    ' is still appended back after each piece.
                    splittedStrings = TextToDivided.Split(CChar(splitter))
                    flowLayout = initializeFlowLayoutPanel(flowLayout)
                    flowLayout.FlowDirection = FlowDirection.LeftToRight

                    If splittedStrings.Length <> 0 Then
                        For Each str As String In splittedStrings
                            dumy += str & splitter
                            ' The panel's Width after adding a Label of the accumulated text (font
                            ' size 6) serves as the measured width of the candidate line.
                            flowLayout.Controls.Add(createIndicationLabel(dumy, 6.0F))
                            If flowLayout.Width < textSpan Then
                                lastFit = dumy
                            Else
                                ' Example: pieces "a", "b", "c" with "a b " too wide: "a " fits
                                ' and becomes lastFit, "a b " overflows, so "a " is emitted and
                                ' the next line restarts as "b ".
                                returnArray.Add(lastFit)
                                dumy = str & splitter
                                lastFit = dumy
                            End If
                            ' Removing the Label again leaves the panel empty before the next
                            ' piece, so each measurement covers only the current candidate line.
                            flowLayout.Controls.RemoveAt(flowLayout.Controls.Count - 1)
                        Next
                    End If
                    ' The leftover line is always added, even if empty, which is why the result
                    ' has at least one entry when the text is not Nothing.
                    dumy = dumy.TrimEnd(CChar(splitter))
                    returnArray.Add(dumy)
                End If
                returnArr = returnArray
            Catch ex As Exception
                ' returnArr is only replaced after the loop finishes, so an exception yields an
                ' empty list rather than a partial one.
                log.Error("error in StringSplitter Method ", ex)
            End Try
            Return returnArr
        End Function

        ''' <summary>
        ''' Die Patientenstammdaten werden von dieser Funktion auf den Ausdruck gezeichnet
        ''' </summary>
        ''' <param name="e">Bausteine die für den Ausdruck notwendig sind.</param>
        ''' <remarks></remarks>
        Private Sub printDocumentPatientData(ByVal e As PrintPageEventArgs)
            ' Any error is logged and rethrown, so writeDateAndSignature is skipped and the caller
            ' does not treat a partly drawn page as complete.
            Try
                log.DebugFormat(">begin print patient data")

                ' The header sits 15 units below the top of the frame. textStart then advances
                ' downward for each block drawn below it.
                Dim textStart As Single = m_ContentFrame.Y + 15

                'picture on print 
                e.Graphics.DrawImage(getImage(ImageCollection.PicPatient), CSng(m_ContentFrame.X), textStart, 25.0F, 25.0F)
                e.Graphics.DrawString(m_FormMain.PrintLng(15), FontBig, Brushes.Black, m_ContentFrame.X + 27, textStart + 2)
                ' The pen is shared, so its width is raised only for the header rule and lowered
                ' again right after; leaving it raised would thicken every later line.
                BlackPen.Width = BlackPen.Width + 1
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, textStart + 27, m_ContentFrame.Right, textStart + 27)
                BlackPen.Width = BlackPen.Width - 1

                textStart += 45
                e.Graphics.DrawString(m_FormMain.MnuLng(17), FontMiddle, Brushes.Black, m_ContentFrame.X, textStart)
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, textStart + 23, m_ContentFrame.Right, textStart + 23)
                textStart += 35

                ' Four columns form two caption/value pairs: tbLeft labels tbMiddle, and
                ' tbMiddleRight labels tbRight. The order of the Add calls defines the rows, so
                ' each column must get its entries in matching positions.
                Dim tbLeft As New FlowLayoutPanel
                tbLeft = initializeFlowLayoutPanel(tbLeft)

                Dim tbMiddle As New FlowLayoutPanel
                tbMiddle = initializeFlowLayoutPanel(tbMiddle)

                Dim tbMiddleRight As New FlowLayoutPanel
                tbMiddleRight = initializeFlowLayoutPanel(tbMiddleRight)

                Dim tbRight As New FlowLayoutPanel
                tbRight = initializeFlowLayoutPanel(tbRight)

                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(1), 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(2), 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(0), 9.0F))
                ' Empty labels are placeholder rows that keep the caption column level with the
                ' value column; inserting or removing one shifts every row below it.
                tbLeft.Controls.Add(Me.createIndicationLabel("", 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(8), 9.0F))
                ' This single caption spans two value rows, street and then zip with city, so the
                ' next two caption rows are empty.
                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PrintLng(16), 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel("", 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel("", 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(13), 9.0F))
                tbLeft.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(14), 9.0F))

                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.LastName).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.FirstName).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.ID).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel("", 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.Phone).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.Street).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.Zip).Saved + " " + prDeviceHandle.PatientPara(PatientNames.City).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel("", 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.Insurance).Saved, 9.0F))
                tbMiddle.Controls.Add(Me.createIndicationLabel(prDeviceHandle.PatientPara(PatientNames.Physician).Saved, 9.0F))

                tbMiddleRight.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(3), 9.0F))
                tbMiddleRight.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(4), 9.0F))
                tbMiddleRight.Controls.Add(Me.createIndicationLabel("", 9.0F))
                tbMiddleRight.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(9), 9.0F))
                tbMiddleRight.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(10), 9.0F))
                tbMiddleRight.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(11), 9.0F))
                tbMiddleRight.Controls.Add(Me.createIndicationLabel(m_FormMain.PatLng(12), 9.0F))

                Dim sex As String = ""
                ' Sex codes: 0 and any code other than 1 or 2 print as an empty row, 1 uses
                ' PatLng(16) and 2 uses PatLng(17).
                If Not prDeviceHandle.PatientPara(PatientNames.Sex).Saved = 0 Then
                    Select Case prDeviceHandle.PatientPara(PatientNames.Sex).Saved 'weiblich oder männlich
                        Case 1
                            sex = m_FormMain.PatLng(16)
                        Case 2
                            sex = m_FormMain.PatLng(17)
                    End Select
                End If
                tbRight.Controls.Add(Me.createIndicationLabel(sex, 9.0F))

                If prDeviceHandle.PatientPara(PatientNames.Birthday).Saved = 0 Then
                    tbRight.Controls.Add(Me.createIndicationLabel("", 9.0F))
                Else
                    ' Birthday is stored packed as year*65536 + month*256 + day. Integer division
                    ' by 65536 gives the year, bits 8–15 give the month and the low byte gives the
                    ' day.
                    Dim date2 As Object = DateSerial(prDeviceHandle.PatientPara(PatientNames.Birthday).Saved \ 65536, (prDeviceHandle.PatientPara(PatientNames.Birthday).Saved \ 256) And 255, prDeviceHandle.PatientPara(PatientNames.Birthday).Saved And 255)
                    tbRight.Controls.Add(Me.createIndicationLabel(date2, 9.0F))
                End If

                tbRight.Controls.Add(Me.createIndicationLabel("", 9.0F))

                '----------Gewicht wenn nicht standard predefined----------
                Dim sField As Object = ""
                ' Weight is shown only when a saved value exists, but the text comes from the
                ' patient form's weight box and unit label, not from the saved number.
                If Not prDeviceHandle.PatientPara(PatientNames.Weight).Saved = 0 Then
                    sField = prFrmPatient.TxtWeight.Text & " " & prFrmPatient.LblWeightUnit.Text
                End If
                tbRight.Controls.Add(Me.createIndicationLabel(sField, 9.0F))
                '----------------------------------------------------------

                '----------Größe wenn nicht standard predefined------------
                Dim hField As Object = ""
                ' With no saved height, only the unit label is printed in that row. Otherwise the
                ' form's height text is printed followed by the unit.
                If prDeviceHandle.PatientPara(PatientNames.Height).Saved = 0 Then
                    hField = prFrmPatient.LblHeightUnit.Text
                Else
                    hField = prFrmPatient.TxtHeight.Text & " " & prFrmPatient.LblHeightUnit.Text
                End If
                tbRight.Controls.Add(Me.createIndicationLabel(hField, 9.0F))
                '----------------------------------------------------------


                tbRight.Controls.Add(Me.createIndicationLabel(prFrmPatient.LblBMIValue.Text, 9.0F))

                '---------Blutdruck wenn nicht standard predefined---------
                Dim bloodP As Object = ""
                ' Blood pressure is left blank only when both values are zero. If only one is set,
                ' it prints as, for example, "120 / 0".
                If prDeviceHandle.PatientPara(PatientNames.BPsys).Saved = 0 And prDeviceHandle.PatientPara(PatientNames.BPdias).Saved = 0 Then
                    bloodP = ""
                Else
                    bloodP = CStr(prDeviceHandle.PatientPara(PatientNames.BPsys).Saved) & " / " & CStr(prDeviceHandle.PatientPara(PatientNames.BPdias).Saved)
                End If
                tbRight.Controls.Add(Me.createIndicationLabel(bloodP, 9.0F))
                '----------------------------------------------------------

                Me.paintTextBlocks(e, tbLeft, tbMiddle, tbMiddleRight, tbRight, CInt(textStart))

                ' The comment section is anchored to ContentFrameMiddleY, not to textStart, so its
                ' position does not depend on how tall the data columns turn out.
                e.Graphics.DrawString(m_FormMain.PatLng(15), Me.FontMiddle, Brushes.Black, m_ContentFrame.X, ContentFrameMiddleY - 150)
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, ContentFrameMiddleY - 127, m_ContentFrame.Right, ContentFrameMiddleY - 127)

                '--------------Kommentar-------------

                Dim txt As Object = prDeviceHandle.PatientPara(PatientNames.Comment).Saved
                ' The TextBox is never shown. It splits the comment into Lines and gives the wrap
                ' width in pixels.
                Dim tb As New TextBox
                tb.Multiline = True
                tb.AcceptsReturn = True
                tb.BorderStyle = BorderStyle.None

                Dim g As Graphics
                g = tb.CreateGraphics()
                ' Algebraically this reduces to m_ContentFrame.Bottom - ContentFrameMiddleY + 100.
                ' Only the width of the resulting size is used afterwards.
                Dim boxHeight As Object = (e.PageBounds.Height - (ContentFrameMiddleY - 100)) - (e.PageBounds.Height - m_ContentFrame.Bottom)
                ' Frame sizes are divided by 100 and multiplied by the DPI, treating them as
                ' hundredths of an inch. Example: width 650 at 96 DPI gives 6.5 * 96 = 624 pixels.
                tb.Size = New Size(g.DpiX * (m_ContentFrame.Width / 100), g.DpiY * (boxHeight / 100))
                tb.Text = txt

                'I took this declaration from the property tb.Lines
                Dim largeCommentList As String()
                largeCommentList = tb.Lines
                Dim smallCommentList As New ArrayList
                For Each completLine As String In largeCommentList
                    'Finds the string width
                    If ObdeRa.gui.ViewUtils.getTextSize(completLine, FontLittle).Width > tb.Size.Width Then
                        Dim singleString As New ArrayList
                        Dim smallerString As String = ""
                        For index As Integer = 0 To completLine.Length - 1
                            ' Each word keeps its following space, so rejoining the pieces
                            ' reproduces the original spacing without adding separators.
                            If completLine.Chars(index) <> " "c Then
                                smallerString += completLine.Chars(index)
                            Else
                                smallerString += " "
                                singleString.Add(smallerString)
                                smallerString = ""
                            End If
                        Next
                        If smallerString.Length > 0 Then
                            singleString.Add(smallerString)
                        End If
                        Dim assembledString As String = ""
                        For Each stringInList As String In singleString
                            ' Greedy wrap: a word that would push the line past the box width ends
                            ' the current line and starts the next one. A single word wider than
                            ' the box still stays on one line.
                            If ObdeRa.gui.ViewUtils.getTextSize(assembledString & stringInList, FontLittle).Width > tb.Size.Width Then
                                smallCommentList.Add(assembledString)
                                assembledString = stringInList
                            Else
                                assembledString = assembledString & stringInList
                            End If
                        Next
                        If assembledString.Length > 0 Then
                            smallCommentList.Add(assembledString)
                        End If
                    Else
                        smallCommentList.Add(completLine)
                    End If
                Next
                ' The graphics object and the TextBox are only needed for measuring, so they are
                ' released before drawing.
                g.Dispose()
                tb.Dispose()
                Dim u As Integer = 0
                For Each str As String In smallCommentList
                    ' Lines are spaced 13 units apart from ContentFrameMiddleY - 115. For example,
                    ' the third line (u = 2) is drawn at ContentFrameMiddleY - 89.
                    e.Graphics.DrawString(str, Me.FontLittle, Brushes.Black, m_ContentFrame.X, ContentFrameMiddleY - 115 + (u * 13))
                    u = u + 1
                Next
                writeDateAndSignature(e)
                log.DebugFormat("<end print patient data")
            Catch ex As Exception
                log.Error("error while print patient data ", ex)
                Throw
            End Try
        End Sub

    End Class
End Class
