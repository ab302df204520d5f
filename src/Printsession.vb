' Declares the data types the printing code shares, with no behaviour of their own. PressureEntry
' holds two brushes and a start and end value. The enums name images, device parameters,
' statistics and printable documents. Apart from the Document aliases, each member takes its value
' from its declaration order, starting at 0. In Document, every name after ADU_test reuses an
' earlier value, so several names can stand for one document.
Partial Public Class Printer

    Partial Public Class Printsession

        ''' <summary>
        ''' A plain holder whose properties store and return values without checks. Nothing here
        ''' requires Start to be less than or equal to Ende.
        ''' </summary>
        Public Class PressureEntry
            ''' <summary>
            ''' The entry only keeps a reference to each brush and never disposes it, so whoever
            ''' created the brush must release it.
            ''' </summary>
            Private m_sbrush As System.Drawing.SolidBrush
            Private m_hbrush As System.Drawing.Drawing2D.HatchBrush
            Private m_Color As System.Drawing.Color
            ''' <summary>
            ''' Start and Ende have no unit attached here. Callers must agree on what the two
            ''' doubles measure.
            ''' </summary>
            Private m_StartStamp As Double
            Private m_EndStamp As Double

            Public Property sbrush() As System.Drawing.SolidBrush
                Get
                    Return m_sbrush
                End Get
                Set(ByVal Value As System.Drawing.SolidBrush)
                    m_sbrush = Value
                End Set
            End Property


            Public Property hbrush() As System.Drawing.Drawing2D.HatchBrush
                Get
                    Return m_hbrush
                End Get
                Set(ByVal Value As System.Drawing.Drawing2D.HatchBrush)
                    m_hbrush = Value
                End Set
            End Property

            Public Property Start() As Double
                Get
                    Return m_StartStamp
                End Get
                Set(ByVal Value As Double)
                    m_StartStamp = Value
                End Set
            End Property

            Public Property Ende() As Double
                Get
                    Return m_EndStamp
                End Get
                Set(ByVal Value As Double)
                    m_EndStamp = Value
                End Set
            End Property


        End Class



        ''' <summary>
        ''' Values run from 0 in declaration order (ImagePrintTrendSet = 0, PicUnchecked = 21).
        ''' Inserting a member shifts every later value, which breaks any code that stores these as
        ''' numbers or uses them as indexes.
        ''' </summary>
        Public Enum ImageCollection
            ImagePrintTrendSet
            ImagePrintQuateno
            ImageHULset
            ImageHUL
            ImagePrintCircle
            ImagePrintTriangle
            ImagePrintQuad
            ImageSelect
            ImageNotSelect
            PicPatient
            PicSettings
            PicTimesCounters
            PicStatistics
            PicTherpay
            PicDataEvents
            PicAPC
            PicTime
            PicAlert
            PicParameter
            PicDelete
            PicChecked
            PicUnchecked

        End Enum

        ''' <summary>
        ''' Thirty members, valued 0 (Modus) to 29 (Atemzugvolumen) by position. Adding or
        ''' reordering members changes the number behind every later name.
        ''' </summary>
        Public Enum PrintDeviceParameters
            Modus
            Sprache
            Menueart
            Druckeinheit
            AnzeigeHelligkeit
            Druckrampe
            PincodeEinAus
            Pincode
            Softstartzeit
            AnfangsdruckSoftstart
            Maskentest
            AutomatikAktivieren
            AutomatikEinAus
            DruckschwelleEin
            DruckschwelleAus
            Automatikverzoegerung
            Maskenalarm
            Alarmverzoegerung
            Druckdifferenz
            MenueScrollingOnOff
            Druckanzeige
            Heizungsanzeige
            Heizstufe
            Maskentyp
            Atemstatus
            AlarmGeringerLuftauslass
            AlarmNiedrigesVolumen
            AlarmApnoe
            AnzeigeEffizienzdaten
            Atemzugvolumen

        End Enum

        ''' <summary>
        ''' Twelve measures take five consecutive values each, always ordered Average, Minimum,
        ''' Maximum, MinimumDate, MaximumDate. So a value is measure index times five plus offset:
        ''' PulseAverage is 11 * 5 + 0 = 55. The two percentage entries follow as 60 and 61. The
        ''' pattern holds only while the blocks stay whole and in order.
        ''' </summary>
        Public Enum StatisticEntries

            PressureAverage
            PressureMinimum
            PressureMaximum
            PressureMinimumDate
            PressureMaximumDate
            ApnoeAverage
            ApnoeMinimum
            ApnoeMaximum
            ApnoeMinimumDate
            ApnoeMaximumDate
            CApnoeAverage
            CApnoeMinimum
            CApnoeMaximum
            CApnoeMinimumDate
            CApnoeMaximumDate
            ObstructApnoeAverage
            ObstructMinimum
            ObstructMaximum
            ObstructMinimumDate
            ObstructMaximumDate
            MergedApnoeAverage
            MergedApnoeMinimum
            MergedApnoeMaximum
            MergedApnoeMinimumDate
            MergedApnoeMaximumDate
            HypopnoeAverage
            HypopnoeMinimum
            HypopnoeMaximum
            HypopnoeMinimumDate
            HypopnoeMaximumDate
            ObstructiveHypopnoeAverage
            ObstructiveHypopnoeMinimum
            ObstructiveHypopnoeMaximum
            ObstructiveHypopnoeMinimumDate
            ObstructiveHypopnoeMaximumDate
            RespirationAverage
            RespirationMinimum
            RespirationMaximum
            RespirationMinimumDate
            RespirationMaximumDate
            SnoringAverage
            SnoringMinimum
            SnoringMaximum
            SnoringMinimumDate
            SnoringMaximumDate
            AHIAverage
            AHIMinimum
            AHIMaximum
            AHIMinimumDate
            AHIMaximumDate
            OxigeneAverage
            OxigeneMinimum
            OxigeneMaximum
            OxigeneMinimumDate
            OxigeneMaximumDate
            PulseAverage
            PulseMinimum
            PulseMaximum
            PulseMinimumDate
            PulseMaximumDate
            PercentageAddictedPressureDistiribution
            PercentageAddictedEvaluationDistribution


        End Enum

    End Class


    ''' <summary>
    ''' The first 24 members are valued 0 to 23 in order. Each alias below only reuses one of those
    ''' values and never adds a new one.
    ''' </summary>
    Public Enum Document
        Patientdata
        DeviceSettings
        TimesNCounters
        AlertsAndEvents
        Evaluation
        TherapieCalendar
        TherapieProtocol
        DataNEvents
        TempPressureDistribution
        PressEffect
        CentralApnoeOccurrence
        ObstructiveApnoeOccurrence
        MergedApnoeOccurrence
        HypopnoeOccurrence
        ObstructiveHypopnoeOccurrence
        AirwayContractionOccurence
        DurationOfSnoring
        HyperventilationOccurence
        AdjustmentphaseOccurence
        LeakageOccurence
        CommonArtefactOccurence
        MouthexpirationOccurence
        CPAPBasePressureOccurence
        ''' <summary>
        ''' At 23 this is the highest value. It has no alias, and neither do DeviceSettings (1) and
        ''' Evaluation (4).
        ''' </summary>
        ADU_test
        ' second names of the print dialog (FrmPrint), one per document above
        Patienhtendata = Patientdata
        TimesNCounter = TimesNCounters
        TherapiecalendarALL = TherapieCalendar
        TherapiecalendarProtocoll = TherapieProtocol
        AlertNParameter = AlertsAndEvents
        TimeDistibution = TempPressureDistribution
        PressEffects = PressEffect
        ''' <summary>
        ''' This name and ESR2 both equal ObstructiveHypopnoeOccurrence (14). A Select Case on the
        ''' value therefore cannot tell these names apart.
        ''' </summary>
        HypopnoeFromMergedApnoeOccurrence = ObstructiveHypopnoeOccurrence
        AirwayContractionOccurrence = AirwayContractionOccurence
        SnoringOccurence = DurationOfSnoring
        ' names of the attachment list (Printer.printAttachment), matched by their captions
        Diagnosis = TherapieCalendar
        EMG_Data = TherapieProtocol
        Prescription_Protocol = DataNEvents
        Documenation = AlertsAndEvents
        Measurements = TempPressureDistribution
        SpEP = PressEffect
        StartleAc = CentralApnoeOccurrence
        Masseter = ObstructiveApnoeOccurrence
        Sternocleidomastoideus = MergedApnoeOccurrence
        Jaw_opener = HypopnoeOccurrence
        ESR2 = ObstructiveHypopnoeOccurrence
        Blink_Reflex = AirwayContractionOccurence
        Grasp_Reflex = DurationOfSnoring
        Overview_all = HyperventilationOccurence
        Overview_1 = AdjustmentphaseOccurence
        Overview_2 = LeakageOccurence
        Overview_3 = CommonArtefactOccurence
        Overview_4 = MouthexpirationOccurence
        Overview_Muscle_Guard = CPAPBasePressureOccurence
    End Enum

End Class
