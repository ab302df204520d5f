' Draws two labelled signature lines along the bottom of a printed page's content frame. It also
' provides helpers that find a picture by enum name among a panel's controls and fetch the
' averaged table from the current device's logs. Both helpers return Nothing when the lookup
' fails, so callers must check for it.
Imports System.Drawing.Printing
Imports System.Drawing

Imports ObdeRa.devicelog
Imports ObdeRa.guideTime
Imports TRENDCompositHandling


Partial Public Class Printer

#Region "Printsession, nested class"


    Partial Public Class Printsession
        Dim m_ImageCollection As Panel

        Public Sub writeDateAndSignature(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            'Unterschriftenfelder 
            Dim widthUnterschriften As Object = Convert.ToSingle(m_ContentFrame.X + 0.33 * m_ContentFrame.Width)

            'X-mal unterstreichen für Unterschrift
            e.Graphics.DrawString(m_FormMain.PrintLng(10), FontLittle, Drawing.Brushes.Black, m_ContentFrame.X, m_ContentFrame.Bottom - 37)
            e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, m_ContentFrame.Bottom - 21, widthUnterschriften, m_ContentFrame.Bottom - 21)
            e.Graphics.DrawString(m_FormMain.PrintLng(11), FontLittle, Drawing.Brushes.Black, widthUnterschriften + 10, m_ContentFrame.Bottom - 37)
            e.Graphics.DrawLine(BlackPen, widthUnterschriften + 10, m_ContentFrame.Bottom - 21, m_ContentFrame.Right, m_ContentFrame.Bottom - 21)

        End Sub

        ''' <summary>
        ''' returns an Image from the Image Collection stored on the main form's Panel
        ''' </summary>
        ''' <param name="ImageName">item of enum ImageCollection</param>
        Private Function getImage(ByVal ImageName As ImageCollection) As Drawing.Image
            Try
                ' The control is found by the enum member's name. If no such control exists,
                ' reading Image on Nothing throws, and the catch returns Nothing.
                Dim m_PictureBox As PictureBox = m_ImageCollection.Controls(ImageName.ToString)
                Return m_PictureBox.Image
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function getEDSdataTable() As Hashtable
            Try
                ' With no current device it returns Nothing without logging. Any exception is
                ' logged and also yields Nothing.
                If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    Return DeviceModel.getInstance.CurrentDevice.DeviceLogs.EDS_AverageTable
                End If
            Catch ex As Exception
                log.ErrorFormat("Error in method getEDSdataTable " & ex.ToString, ex.StackTrace)
            End Try
            Return Nothing

        End Function

    End Class

#End Region

End Class
