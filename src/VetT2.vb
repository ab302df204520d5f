' Sets up a VetT2 device by building its views, choosing a default view, and giving it a starting
' font, brush and file state.
Imports CalreTor.Deklarationen
Imports FormatLibrary
Imports Tools

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Convert
Imports System.String
Imports System.Globalization.CultureInfo

Imports System.ComponentModel

Imports System.Net.Sockets
Imports System.Threading.Thread
Imports CalreTor.VetRegler
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Resources


Partial Public Class VetT2
  Inherits Device

    Public BeginMaskSoft As Boolean
    Public NightDays(,) As Object
    Public PnlPressureBar As PnlArray
    Public PnlPressureBack As PnlArray
    Public PnlADU As PnlArray
    Public IndexIcon() As Integer
    Public ImageLocation() As Rectangle
    Public ImageSelection() As Integer
    Public IsParaChangedInRTM As Boolean
    Public NightDaysUsage(,) As Object
    ''' <summary>
    ''' One logger is shared by all instances, named after the declaring type, which reflection
    ''' resolves to VetT2.
    ''' </summary>
    Protected Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Views are created before the default view index is set, and the main form then shows view 1.
    ''' The device starts with no file opened and with patient-data saving switched on.
    ''' </summary>
    Public Sub New()
      CreateViews()
      DefViewIndex()
      PRFrmMain.CurrentSelectedView = 1
      Fonts = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
      Brush = New SolidBrush(Color.Black)
      PatDataSave = True
      FileOpened = False
    End Sub

    ''' <summary>
    ''' Only runs the base implementation and never assigns a result, so callers always get Nothing
    ''' back.
    ''' </summary>
    Public Overrides Function CreateViews() As Object
      MyBase.CreateViews()
    End Function

  End Class
