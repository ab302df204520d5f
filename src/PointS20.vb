' Builds a PointS20 level on MonoLevel: the constructor creates views, parameter and patient
' structures and the view index, then selects view 1 and sets the text font, brush, save flags and
' wait timings.
Imports System.IO.Ports

Partial Public Class PointS20
    Inherits MonoLevel

#Region "Decl"

    Public NightDays(,) As Object
    Public IsParaChangedInRTM As Boolean

#End Region

    Public Sub New()
        MyBase.new()
        CreateViews()
        DefStructPara()
        DefStructPatient()
        DefViewIndex()
        'Aktuelle View setzen nach Reload
        PRFrmMain.CurrentSelectedView = 1

        'Formatierte Textausgabe
        Fonts = New System.Drawing.Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Brush = New SolidBrush(Color.Black)

        PatDataSave = True
        FileOpened = False
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Adds nothing to the base view creation and returns Nothing.
    ''' </summary>
    Public Overrides Function CreateViews()
        MyBase.CreateViews()
        Return Nothing
    End Function

End Class
