' Links a pregnancy to one labor medication from the configured lookup list, serializing the
' pregnancy ID and the medication ID. The medication object is cached in a field. The ID setter
' drops that cache whenever a different ID arrives, and the object getter reloads by ID from
' configuration, so the cached object and the ID cannot point at different medications.
<Serializable()> _
Partial Public Class PregnancyLaborMedication
    Inherits ModelBase

    Private _LaborMedicationID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property LaborMedicationID() As Integer
        Get
            Return _LaborMedicationID
        End Get
        Set(value As Integer)
            ' With a cached medication of ID 3, setting 5 clears the cache so the next read loads
            ' ID 5; setting 3 keeps the cached object.
            If m_LaborMedication IsNot Nothing AndAlso m_LaborMedication.ID <> value Then m_LaborMedication = Nothing
            _LaborMedicationID = value
        End Set
    End Property
    Private _PregnancyID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property PregnancyID() As Integer
        Get
            Return _PregnancyID
        End Get
        Set(value As Integer)
            _PregnancyID = value
        End Set
    End Property

    Public Sub New()

    End Sub
    Public Sub New(ByVal LaborMedicationInput As Lookup.LaborMedication)
        MyBase.New()
        ' Going through the property also sets LaborMedicationID.
        Me.LaborMedication = LaborMedicationInput
    End Sub

    Private m_LaborMedication As Lookup.LaborMedication
    Public Property LaborMedication() As Lookup.LaborMedication
        Get
            ' For an Integer, "<> Nothing" compares with 0, so an unset ID loads nothing.
            If (m_LaborMedication Is Nothing AndAlso LaborMedicationID <> Nothing) Then
                m_LaborMedication = Configuration.Current.LaborMedications.Single(Function(_Item) _Item.ID = LaborMedicationID)
            End If
            Return m_LaborMedication
        End Get
        Set(ByVal value As Lookup.LaborMedication)
            m_LaborMedication = value
            ' Runs after the field is stored, so the ID setter sees matching IDs and keeps the new
            ' object; value must not be Nothing because its ID is read.
            LaborMedicationID = value.ID
        End Set
    End Property

End Class
