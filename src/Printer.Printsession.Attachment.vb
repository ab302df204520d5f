' Draws the attachments section of a printed page, inside the nested Printsession class.
' printAttachment first draws a localized heading and its underline at the given print cursor. It
' then copies the selected documents from m_DocumentSelection and drops the four kinds that are
' not listed as attachments. Each remaining document becomes a dash-prefixed localized label. The
' labels are split by position into two FlowLayoutPanels, which are passed with two more panels to
' paintTextBlocks.
#Region "Imports"

Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Collections.Generic
Imports log4net.Repository.Hierarchy
Imports log4net
Imports ObdeRa.Printer.Printsession
Imports System.Windows.Forms
Imports System.Collections

#End Region

Partial Public Class Printer

#Region "Attributes"
#End Region

#Region "Methods"

    Partial Public Class Printsession
#Region "Attributes"

        ''' <summary>
        ''' Holds the Document values chosen for printing; printAttachment only reads it through a
        ''' shallow Clone, so its own removals never change this selection.
        ''' </summary>
        Private m_DocumentSelection As ArrayList

#End Region

#Region "Print Methods"

        ''' <summary>
        ''' The method builds the String for the corresponding selected attachments for the 
        ''' further printing.
        ''' </summary>
        Private Sub printAttachment(ByVal e As PrintPageEventArgs, ByVal PrintCursorY As Single)

            Try

                'Initializing 


                Dim FlowLayoutPanel1 As New FlowLayoutPanel
                ' Each panel is replaced by whatever initializeFlowLayoutPanel returns, so the
                ' configured instance is the one used below.
                FlowLayoutPanel1 = initializeFlowLayoutPanel(FlowLayoutPanel1)

                Dim FlowLayoutPanel2 As New FlowLayoutPanel
                FlowLayoutPanel2 = initializeFlowLayoutPanel(FlowLayoutPanel2)

                Dim FlowLayoutPanel3 As New FlowLayoutPanel
                FlowLayoutPanel3 = initializeFlowLayoutPanel(FlowLayoutPanel3)

                Dim FlowLayoutPanel4 As New FlowLayoutPanel
                FlowLayoutPanel4 = initializeFlowLayoutPanel(FlowLayoutPanel4)

                ' The heading text is the localized string 12 of PrintLng, drawn at the left edge
                ' of the content frame; the underline sits 23 units below the cursor.
                e.Graphics.DrawString(m_FormMain.PrintLng(12), FontMiddle, Brushes.Black, m_ContentFrame.X, PrintCursorY)
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, PrintCursorY + 23, m_ContentFrame.Right, PrintCursorY + 23)
                ' Moves the cursor 35 units past the heading so the label blocks start below the
                ' underline.
                PrintCursorY += 35

                Dim i As Integer = 0
                Dim s As String = ""

                Dim listOfSelectedDocuments2 As New ArrayList
                ' A copy is needed because the Remove calls below must not alter the shared
                ' selection.
                listOfSelectedDocuments2 = DirectCast(m_DocumentSelection.Clone(), ArrayList)
                ' ArrayList.Remove deletes only the first matching entry and does nothing when the
                ' value is absent.
                listOfSelectedDocuments2.Remove(Document.Patientdata)
                listOfSelectedDocuments2.Remove(Document.DeviceSettings)
                listOfSelectedDocuments2.Remove(Document.TimesNCounters)
                listOfSelectedDocuments2.Remove(Document.Evaluation)

                For Each doc As Document In listOfSelectedDocuments2
                    Select Case doc
                        Case Document.Diagnosis
                            s = "- " & m_FormMain.PrintLng(7)
                        Case Document.EMG_Data
                            s = "- " & m_FormMain.PrintLng(8)
                        Case Document.Prescription_Protocol
                            s = "- " & m_FormMain.MnuLng(19)
                        Case Document.Documenation
                            s = "- " & m_FormMain.MnuLng(40)
                        Case Document.Measurements
                            s = "- " & m_FormMain.StatLng(21)
                        Case Document.SpEP
                            s = "- " & m_FormMain.StatLng(29)
                        Case Document.StartleAc
                            s = "- " & m_FormMain.StatLng(23)
                        Case Document.Masseter
                            s = "- " & m_FormMain.StatLng(24)
                        Case Document.Sternocleidomastoideus
                            s = "- " & m_FormMain.StatLng(25)
                        ' Jaw_opener and ESR2 print the same label.
                        Case Document.Jaw_opener, Document.ESR2
                            s = "- " & m_FormMain.StatLng(26)
                        Case Document.Blink_Reflex
                            s = "- " & m_FormMain.StatLng(27)
                        Case Document.Grasp_Reflex
                            s = "- " & m_FormMain.StatLng(28)
                        Case Document.Overview_all
                            s = "- " & m_FormMain.StatLng(73)
                        Case Document.Overview_1
                            s = "- " & m_FormMain.StatLng(74)
                        Case Document.Overview_2
                            s = "- " & m_FormMain.StatLng(75)
                        Case Document.Overview_3
                            s = "- " & m_FormMain.StatLng(76)
                        Case Document.Overview_4
                            s = "- " & m_FormMain.StatLng(77)
                        Case Document.Overview_Muscle_Guard
                            s = "- " & m_FormMain.StatLng(78)
                    End Select
                    ' Count / 2 is floating-point division, so the first column takes the extra
                    ' item on odd counts. With 5 documents the limit is 2.5: indices 0, 1 and 2 go
                    ' to panel 1, and 3 and 4 go to panel 2.
                    If i < listOfSelectedDocuments2.Count / 2 Then
                        FlowLayoutPanel1.Controls.Add(createIndicationLabel(s, 9))
                    Else
                        FlowLayoutPanel2.Controls.Add(createIndicationLabel(s, 9))
                    End If
                    i = i + 1
                Next

                ' Panels are passed in the order 1, 3, 2, 4; this method adds labels only to
                ' panels 1 and 2.
                paintTextBlocks(e, FlowLayoutPanel1, FlowLayoutPanel3, FlowLayoutPanel2, FlowLayoutPanel4, CInt(PrintCursorY))

            Catch ex As Exception
                ' Any exception is logged and swallowed, so a failure here leaves the section
                ' partly drawn while the rest of the page continues.
                log.ErrorFormat("Error in method printAttachment " & ex.ToString, ex.StackTrace)
            End Try
        End Sub

#End Region

    End Class


#End Region

End Class

#Region "public variables"

#End Region

#Region "Enum - Paper Formats"

#End Region

#Region "Class - Papersize Classes"

#End Region
