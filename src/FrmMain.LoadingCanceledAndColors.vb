' Holds a read-once cancellation flag and a routine that assigns the form's color values. After
' the flag is set, it reports True to one reader and then resets itself, so a caller that polls it
' sees each cancellation once. DefineColors stores each named color as an Integer from RGB and
' fills ColorField indices 4 to 20 with a fixed 17-color palette chosen by steps of a 0 to 23
' loop.
Partial Public Class FrmMain
    Inherits Form

#Region "Properties"

    ''' <summary>
    ''' Reading has a side effect: a True result clears the stored flag, so two reads after one
    ''' cancel give True and then False.
    ''' </summary>
    Public Property LoadingCanceledByUser() As Boolean
        Get
            If m_LoadingCanceledByUser Then
                m_LoadingCanceledByUser = False
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            ' While InvokeRequired is true, meaning the set comes from a thread other than the
            ' form's, the value is dropped and the flag keeps its previous state.
            If Me.InvokeRequired Then
            Else
                m_LoadingCanceledByUser = value
            End If
        End Set
    End Property

#End Region

#Region "Define-Methods"

    Public Sub DefineColors()
        ' Grows ColorField to indices 0 to 20 and keeps the existing entries; the loop below
        ' writes up to exactly index 20 and does not touch indices 0 to 3.
        ReDim Preserve ColorField(20)

        ' ToOle gives the same blue-green-red Integer layout that RGB returns, so the background
        ' has the same form as the values below.
        COLOR_BACKGROUND = ColorTranslator.ToOle(PRFrmMain.BackColor)
        COLOR_DIAGRAMM = RGB(170, 170, 160)

        COLOR_DARK_RED = RGB(100, 5, 5)
        COLOR_RED = RGB(255, 0, 0)
        COLOR_COMPANY = RGB(150, 0, 0)
        COLOR_PANEL = RGB(255, 255, 255)
        COLOR_DEVICEUSAGE = RGB(140, 140, 140)
        COLOR_NIGHTLINES_BG = RGB(180, 180, 170)
        COLOR_NIGHTLINES = RGB(100, 100, 100)

        COLOR_FONT = RGB(113, 111, 108)

        COLOR_GREEN = RGB(0, 150, 0)
        COLOR_YELLOW = RGB(255, 255, 0)

        COLOR_PRESSURE = RGB(0, 140, 130)
        COLOR_LINE_GREY = RGB(130, 130, 130)

        COLOR_ADJUSTMENT = RGB(150, 150, 150)
        COLOR_MODUS = RGB(120, 120, 120)
        COLOR_LEAKAGE = RGB(90, 90, 90)
        COLOR_TMODUS = RGB(70, 70, 70)

        COLOR_FLOW = RGB(10, 80, 20)
        COLOR_ZAPN = RGB(0, 140, 190)
        COLOR_OAPN = RGB(20, 70, 160)
        COLOR_GAPN = RGB(80, 80, 140)
        COLOR_HAPN = RGB(60, 30, 200)
        COLOR_RES = RGB(0, 0, 100)

        COLOR_SNORING = RGB(110, 50, 150)

        COLOR_BALKEN = RGB(150, 0, 0)

        ' Index of the next palette slot; it starts at 4 and advances once after every matched
        ' step except step 23.
        Dim intColorCount As Long = 4
        Dim lngI As Long
        Dim lngZ As Long

        ' Only 17 of the 24 steps match a case; the rest fall through to Case Else and leave the
        ' slot index unchanged.
        For lngI = 0 To 23

            Select Case lngI
                Case 1, 2
                    lngZ = (lngI - 1) * 85
                    ' RGB treats arguments above 255 as 255, so step 1 gives (255, 0, 255) and
                    ' step 2, with lngZ 85, gives (171, 0, 255).
                    ColorField(intColorCount) = RGB(256 - lngZ, 0, 256)
                    intColorCount = intColorCount + 1
                Case 4
                    ColorField(intColorCount) = RGB(0, 0, 150)
                    intColorCount = intColorCount + 1
                Case 5
                    ColorField(intColorCount) = RGB(0, 74, 224)
                    intColorCount = intColorCount + 1
                Case 6
                    lngZ = (lngI - 4) * 85
                    ' Step 6 gives lngZ 170, so the color is (0, 170, 255).
                    ColorField(intColorCount) = RGB(0, lngZ, 256)
                    intColorCount = intColorCount + 1
                Case 7
                    ColorField(intColorCount) = RGB(0, 256, 256)
                    intColorCount = intColorCount + 1
                Case 8
                    lngZ = (lngI - 8) * 90
                    ColorField(intColorCount) = RGB(0, 195, 160)
                    intColorCount = intColorCount + 1
                Case 9
                    ColorField(intColorCount) = RGB(0, 100, 16)
                    intColorCount = intColorCount + 1
                Case 12
                    ColorField(intColorCount) = RGB(0, 180, 0)
                    intColorCount = intColorCount + 1
                Case 13
                    ColorField(intColorCount) = RGB(120, 256, 0)
                    intColorCount = intColorCount + 1
                Case 16, 17, 18, 20
                    lngZ = (lngI - 16) * 64
                    ' For steps 16, 17, 18 and 20, lngZ is 0, 64, 128 and 256, giving green values
                    ' of 255, 192, 128 and 0.
                    ColorField(intColorCount) = RGB(256, 256 - lngZ, 0)
                    intColorCount = intColorCount + 1
                Case 21
                    ColorField(intColorCount) = RGB(150, 18, 5)
                    intColorCount = intColorCount + 1
                Case 22
                    ColorField(intColorCount) = RGB(90, 10, 10)
                    intColorCount = intColorCount + 1
                ' Writes the last slot, index 20, and does not advance the index, which here would
                ' only point past the array's upper bound.
                Case 23
                    ColorField(intColorCount) = RGB(64, 0, 64)
                Case Else

            End Select
        Next

    End Sub


#End Region

End Class
