''' <summary>
''' Holds one entry for a parameter overview: an APC_Entry_ID key fixed at construction, a
''' replaceable text value, and a validity flag that callers set separately. The shared
''' CollectionArrangement property supplies a fixed, ordered sequence of 46 entry IDs, independent
''' of any instance.
''' </summary>
Public Class APC_OverviewParameter

#Region "constants"
#End Region

#Region "types"
#End Region

#Region "attributes"

  ''' <summary>
  ''' Assigned only in the constructor and exposed through the read-only ID property, so an instance
  ''' keeps its key for its whole life.
  ''' </summary>
  Private m_curAPC_ID As APC_Entry_ID
  Private m_valueText As String
  ' a flag showing data validity
  Private m_Validity As Boolean

#End Region

#Region "construction and decomposition"
  ''' <summary>
  ''' The validity flag is not set here, so a new instance reports isValid as False until a caller
  ''' assigns it.
  ''' </summary>
  Public Sub New(ByVal curAPC_ID As APC_Entry_ID, ByVal valueText As String)
    m_curAPC_ID = curAPC_ID
    m_valueText = valueText
  End Sub
#End Region

#Region "properties"

  Public ReadOnly Property ID() As APC_Entry_ID
    Get
      Return m_curAPC_ID
    End Get
  End Property

  ''' <summary>
  ''' The text is stored as given, with no parsing or checking, and nothing ties it to isValid.
  ''' </summary>
  Public Property valueText() As String
    Get
      Return m_valueText
    End Get
    Set(ByVal Value As String)
      m_valueText = Value
    End Set
  End Property

  Public Property isValid() As Boolean
    Get
      Return m_Validity
    End Get
    Set(ByVal Value As Boolean)
      m_Validity = Value
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Builds a new ArrayList on every read, so a caller may reorder or change the returned list
  ''' without affecting later reads. Items come back as Object from the untyped IList and must be
  ''' cast to APC_Entry_ID.
  ''' </summary>
  Public Shared ReadOnly Property CollectionArrangement() As System.Collections.IList
    Get
      Dim result As New ArrayList

      ' The order of these Add calls is the order of the list, so moving or removing a line shifts
      ' the index of every later entry.
      result.Add(APC_Entry_ID.Mode)

      result.Add(APC_Entry_ID.TherapiePressCPAP)
      result.Add(APC_Entry_ID.TherapiePressFlex)
      result.Add(APC_Entry_ID.FlexLevel)
      result.Add(APC_Entry_ID.TherapiePressAPAP)
      result.Add(APC_Entry_ID.ThreapiePressMaxAPAP)
      result.Add(APC_Entry_ID.ThreapiePressMinAPAP)
      result.Add(APC_Entry_ID.PressureSteepness)

      result.Add(APC_Entry_ID.IFLEX)
      result.Add(APC_Entry_ID.EFLEX)

      result.Add(APC_Entry_ID.I_FLEX_RESISTANCE)
      result.Add(APC_Entry_ID.E_FLEX_RESISTANCE)
      result.Add(APC_Entry_ID.InspPressure)
      result.Add(APC_Entry_ID.ExpPressure)
      result.Add(APC_Entry_ID.ISlope)
      result.Add(APC_Entry_ID.ESlope)
      result.Add(APC_Entry_ID.Trigger)
      result.Add(APC_Entry_ID.ITrigger)
      result.Add(APC_Entry_ID.ETrigger)
      result.Add(APC_Entry_ID.TargetVolume)
      result.Add(APC_Entry_ID.AdditionalPressure)

      result.Add(APC_Entry_ID.MinInspiTime)
      result.Add(APC_Entry_ID.MaxInspiTime)
      result.Add(APC_Entry_ID.BackupFrequency)
      result.Add(APC_Entry_ID.RespiFrequenz)
      result.Add(APC_Entry_ID.Inspiration_Ratio)
      result.Add(APC_Entry_ID.InspirationTime)
      result.Add(APC_Entry_ID.LatencyTime)

      result.Add(APC_Entry_ID.SoftStartTime)
      result.Add(APC_Entry_ID.SoftstartPressCPAP)
      result.Add(APC_Entry_ID.SoftstartPressAPAP)
      result.Add(APC_Entry_ID.SoftstartPressFlex)
      result.Add(APC_Entry_ID.SoftstartPressBilevel)

      result.Add(APC_Entry_ID.MaskAlertPressureDifference)
      result.Add(APC_Entry_ID.MaskAlertTime)

      result.Add(APC_Entry_ID.AutomaticStatus)
      result.Add(APC_Entry_ID.AutomaticDelayTime)
      result.Add(APC_Entry_ID.AutomaticPressThresholdOn)
      result.Add(APC_Entry_ID.AutomaticPressThresholdOff)
      result.Add(APC_Entry_ID.MaskType)
      result.Add(APC_Entry_ID.ParaLowTidalVolumeAlert)
      result.Add(APC_Entry_ID.ParaApnoeAlert)


      result.Add(APC_Entry_ID.FilterCounterDeleted)
      result.Add(APC_Entry_ID.OperationTimeDeleted)
      result.Add(APC_Entry_ID.TurbineTimeDeleted)
      result.Add(APC_Entry_ID.TherapieTimeDeleted)

      Return result

    End Get
  End Property

End Class
