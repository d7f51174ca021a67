' Holds one income entry as a serializable record whose integer keys point at lookup lists in
' Configuration.Current. Each lookup property caches its resolved object: the getter looks it up
' by key only while the cache is empty, and the setter stores the object and copies its ID into
' the key. The lookup objects carry no DataMember, so only the keys travel when serialized. A
' cached object stays in place even if its key is changed afterwards.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class IncomeDetail
    Inherits ModelBase

    '_____________________________________________________ Database Model - Generated

    ''' <summary>
    ''' FK to Contacts table
    ''' </summary>
    <DataMember()>
    Public Property IncomeContactID As Integer

    Private m_lkIncomeSourceID As Integer
    ''' <summary>
    ''' FK to Lookups:IncomeSource
    ''' </summary>
    <DataMember()>
    Public Property lkIncomeSourceID As Integer
        Get
            Return m_lkIncomeSourceID
        End Get
        Set(value As Integer)
            m_lkIncomeSourceID = value
        End Set
    End Property

    Private m_IncomeSource As Lookup.IncomeSource
    Public Property IncomeSource As Lookup.IncomeSource
        Get
            ' A key of 0 means no source and skips the query, but any nonzero key with no match
            ' makes Single throw.
            If lkIncomeSourceID <> 0 AndAlso m_IncomeSource Is Nothing Then
                m_IncomeSource = (From x In Configuration.Current.IncomeSources Where x.ID = lkIncomeSourceID).Single()
            End If
            Return m_IncomeSource
        End Get
        Set(value As Lookup.IncomeSource)
            m_IncomeSource = value
            ' Assigning Nothing clears the cache but leaves the previous key in place.
            If m_IncomeSource IsNot Nothing Then m_lkIncomeSourceID = m_IncomeSource.ID
        End Set
    End Property


    ''' <summary>
    ''' Code Table FK - Frequency of earning income
    ''' </summary>
    <DataMember()>
    Public Property ctIncomeFrequencyID As Integer


    Private m_IncomeFrequency As Lookup.IncomeFrequency
    Public Property IncomeFrequency As Lookup.IncomeFrequency
        Get
            If m_IncomeFrequency Is Nothing Then
                If ctIncomeFrequencyID > 0 Then
                    ' SingleOrDefault yields Nothing on no match, so the query runs again on the
                    ' next read.
                    m_IncomeFrequency = (From _IncFreq In Configuration.Current.IncomeFrequencies Where _IncFreq.ID = ctIncomeFrequencyID).SingleOrDefault()
                End If
            End If

            Return m_IncomeFrequency
        End Get

        Set(value As Lookup.IncomeFrequency)
            m_IncomeFrequency = value
            If value IsNot Nothing Then ctIncomeFrequencyID = value.ID
            ' Comparing a Nothing HoursPerWeek yields no True, so only a stored value is cleared;
            ' for example, frequency ID 2 with 40 hours leaves HoursPerWeek as Nothing.
            If value IsNot Nothing AndAlso value.ID <> 1 AndAlso HoursPerWeek >= 0 Then
                HoursPerWeek = Nothing
            End If
        End Set
    End Property

    <DataMember()>
    Public Property Amount As Decimal

    <DataMember()>
    Public Property Duration As Integer

    <DataMember()>
    Public Property HoursPerWeek As System.Nullable(Of Integer)

    Private m_lkIncomeProofID As System.Nullable(Of Integer)
    ''' <summary>
    ''' FK to Lookups:IncomeProof
    ''' </summary>
    <DataMember()>
    Public Property lkIncomeProofID As System.Nullable(Of Integer)
        Get
            Return m_lkIncomeProofID
        End Get
        Set(value As System.Nullable(Of Integer))
            m_lkIncomeProofID = value
        End Set
    End Property

    Private m_IncomeProof As Lookup.IncomeProof
    Public Property IncomeProof As Lookup.IncomeProof
        Get
            ' A Nothing or non-positive key leaves the proof unresolved instead of querying.
            If m_IncomeProof Is Nothing AndAlso lkIncomeProofID.HasValue AndAlso lkIncomeProofID.Value > 0 Then
                m_IncomeProof = (From x In Configuration.Current.IncomeProofs Where x.ID = lkIncomeProofID.Value).Single()
            End If
            Return m_IncomeProof
        End Get
        Set(value As Lookup.IncomeProof)
            m_IncomeProof = value
            If m_IncomeProof IsNot Nothing Then m_lkIncomeProofID = m_IncomeProof.ID
        End Set
    End Property

End Class
