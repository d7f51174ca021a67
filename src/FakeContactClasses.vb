' Keeps a weight as one gram value, plus a sort key built from two ID strings and a history item
' typed to woman contacts. The Weight constructors turn metric or pound-and-ounce input into
' grams. Every read-only property then derives kilograms, grams, pounds, ounces or a quarter-ounce
' fraction from that stored decimal. Two lookup lists are built on first read and shared by all
' instances. Reading OunceFractions can round the stored weight up to the next whole ounce, which
' changes what later reads return.
Imports Tormevo.Framework
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class Weight
#Region "constructors"
    Public Sub New()
    End Sub

#Region "Integer Values"
    ''' <summary>
    ''' Standard treats smallValue as ounces, so 8 oz becomes 226.796185 g, and Pounds as
    ''' pounds; every other type (Metric, Actual, English, NotEntered) as grams. A negative
    ''' value is made positive rather than rejected.
    ''' </summary>
    Public Sub New(ByVal measureType As Tormevo.Framework.MeasurementType, ByVal smallValue As Decimal)
        If smallValue < 0 Then smallValue = smallValue * -1
        If measureType = Framework.MeasurementType.Pounds Then
            ' 2 lb becomes 2 × 16 × 28.349523125 = 907.18474 g.
            Me.m_Weight = smallValue * 16 * 28.349523125D
        ElseIf measureType = Framework.MeasurementType.Standard Then
            Me.m_Weight = smallValue * 28.349523125D
        Else
            Me.m_Weight = smallValue
        End If
    End Sub

    ''' <summary>
    ''' Metric reads kilograms and grams, and Standard reads pounds and ounces, so 1 lb 8 oz gives
    ''' 24 × 28.349523125 = 680.388555 g. Any other type leaves the weight at zero. Negative input
    ''' throws here, where the two-argument constructor flips its sign instead.
    ''' </summary>
    Public Sub New(ByVal measureType As Tormevo.Framework.MeasurementType, ByVal largeValue As Integer, ByVal smallValue As Integer)
        If smallValue < 0 OrElse largeValue < 0 Then
            Throw New Framework.Exceptions.InvalidDimensionException
        End If
        If measureType = Framework.MeasurementType.Metric Then
            Me.m_Weight = largeValue * 1000D
            Me.m_Weight += smallValue
        ElseIf measureType = Framework.MeasurementType.Standard Then
            Me.m_Weight = (largeValue * 16) * 28.349523125D
            Me.m_Weight += (smallValue) * 28.349523125D
        End If
    End Sub
    ''' <summary>
    ''' FractionValue adds extra ounces in the Standard branch only, so 1 lb, 2 oz and 0.5 give 18.5
    ''' oz = 524.4661778125 g; the Metric branch ignores it.
    ''' </summary>
    Public Sub New(ByVal measureType As Tormevo.Framework.MeasurementType, ByVal largeValue As Integer, ByVal smallValue As Decimal, ByVal FractionValue As Decimal)
        If smallValue < 0 OrElse largeValue < 0 Then
            Throw New Framework.Exceptions.InvalidDimensionException
        End If
        If measureType = Framework.MeasurementType.Metric Then
            Me.m_Weight = largeValue * 1000D
            Me.m_Weight += smallValue
        ElseIf measureType = Framework.MeasurementType.Standard Then
            Me.m_Weight = (largeValue * 16) * 28.349523125D
            Me.m_Weight += (smallValue * 28.349523125D) + (FractionValue * 28.349523125D)
        End If
    End Sub
#End Region
#End Region

#Region "private members"
    Private m_Weight As Decimal
    ''' <summary>
    ''' Set only by the OunceFractions getter, and not part of the data contract.
    ''' </summary>
    Private m_IsSmallValueAdjusted As Boolean

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' This is the only serialized member, and its setter stores grams with no sign check.
    ''' </summary>
    <DataMember()>
    Public Property Value As Decimal
        Get
            Return m_Weight
        End Get
        Set(ByVal value As Decimal)
            m_Weight = value
        End Set
    End Property

    Public ReadOnly Property Pounds As Integer
        Get
            Dim rv As Integer
            ' Rounds to whole ounces before dividing, then truncates: 1000 g is 35.27 oz, rounded
            ' to 35, and 35 / 16 gives 2 lb.
            rv = CInt(Int(Math.Round(TotalWeightInOunces) / 16))
            Return rv
        End Get
    End Property

    Public ReadOnly Property Ounces As Integer
        Get
            Dim rv As Integer
            ' Uses the same rounded count as Pounds, so 35 oz leaves 3.
            rv = CInt(Math.Round(Math.Round(TotalWeightInOunces) Mod 16))
            Return rv
        End Get
    End Property

    Public ReadOnly Property Kilograms As Integer
        Get
            ' Kilograms and Grams both truncate, so 1234.5 g reads as 1 kg and 234 g.
            Return CInt(Int(m_Weight / 1000))
        End Get
    End Property

    Public ReadOnly Property Grams As Integer
        Get
            Return CInt(Int(m_Weight Mod 1000))
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            ' A zero weight, from the parameterless constructor or an unhandled measure type,
            ' counts as invalid.
            Return (m_Weight > 0) AndAlso (m_Weight < 1000000)
        End Get
    End Property


    Public ReadOnly Property TotalWeightInGrams As Decimal
        Get
            Return m_Weight
        End Get
    End Property

    Public ReadOnly Property TotalWeightInKiloGrams As Decimal
        Get
            Return m_Weight / 1000
        End Get
    End Property

    Public Function DisplayString(ByVal IsMeasurementStandard As Boolean) As String
        If Not IsValid Then Return String.Empty
        ' For example, 1000 g shows as "2 lb., 3 oz." or "1 k., 0 gm.".
        If IsMeasurementStandard Then
            Return String.Format("{0} lb., {1} oz.", Pounds.ToString, Ounces.ToString)
        Else
            Return String.Format("{0} k., {1} gm.", Kilograms.ToString, Grams.ToString)
        End If
    End Function


    Private Sub FinalInputFormatting()
        m_Weight = m_Weight / 1000
        m_Weight = (m_Weight * 1000) / 1000
    End Sub
#End Region

#Region "public properties needed"
    Public ReadOnly Property TotalWeightInOunces As Decimal
        Get
            ' Pounds, Ounces and OunceFractions all start from this figure, rounded to two places
            ' with Math.Round's default banker's rounding.
            Return Math.Round(TotalWeightInGrams / 28.349523125D, 2)
        End Get
    End Property

    Public ReadOnly Property IsSmallValueAdjusted As Boolean
        Get
            Return m_IsSmallValueAdjusted
        End Get
    End Property

    Public ReadOnly Property OunceFractions As DictionaryEntry
        Get
            Dim oReturn As DictionaryEntry
            Dim AdjustSmallValue As Boolean
            Dim DecimalPart As Decimal = Math.Round(TotalWeightInOunces - Int(TotalWeightInOunces), 2)
            ' The ByRef flag comes back True when the nearest quarter step is a whole ounce.
            oReturn = FindClosestFraction(DecimalPart, 4, AdjustSmallValue)
            If AdjustSmallValue Then
                ' Removes the fraction's grams and adds one ounce, so 35.90 oz becomes 36 oz and
                ' the zero entry is returned. This writes m_Weight, so Pounds, Ounces and the
                ' other properties change too.
                m_Weight = m_Weight - (DecimalPart * 28.349523125D)
                m_Weight += 28.349523125D
                m_IsSmallValueAdjusted = True
            End If
            ' A fraction with no list entry, such as 1/3 from 0.30, arrives as an empty
            ' DictionaryEntry whose Key is Nothing.
            If Not (oReturn.Key Is Nothing) Then Return oReturn
            Return AvailableFractionWeightStdValues.Where(Function(_Item As DictionaryEntry) CType(_Item.Key, Decimal) = 0).FirstOrDefault
        End Get
    End Property

#End Region

#Region "Create hardcoded WeightValueItems in dictionary structures"
#Region "members"

    ''' <summary>
    ''' Built lazily by the shared properties below and reused by every instance. The ounce keys are
    ''' Integers 0 to 15, and the fraction keys are Decimals.
    ''' </summary>
    Private Shared m_AvailableOunces As List(Of DictionaryEntry)
    Private Shared m_FractionWeightStdValues As List(Of DictionaryEntry)
#End Region

#Region "readonly properties"
    Public Shared ReadOnly Property AvailableOunces() As List(Of DictionaryEntry)
        Get
            If m_AvailableOunces Is Nothing Then
                InitializeAvailableOuncesValues()
            End If
            Return m_AvailableOunces
        End Get
    End Property

    Public Shared ReadOnly Property AvailableFractionWeightStdValues() As List(Of DictionaryEntry)
        Get
            If m_FractionWeightStdValues Is Nothing Then
                InitializeStandardValues()
            End If
            Return m_FractionWeightStdValues
        End Get
    End Property

#End Region
    Private Shared Sub InitializeStandardValues()

        m_FractionWeightStdValues = New List(Of DictionaryEntry)
        m_FractionWeightStdValues.Add(New DictionaryEntry(0D, " "))
        m_FractionWeightStdValues.Add(New DictionaryEntry(0.25D, "1/4"))
        m_FractionWeightStdValues.Add(New DictionaryEntry(0.5D, "1/2"))
        m_FractionWeightStdValues.Add(New DictionaryEntry(0.75D, "3/4"))
    End Sub

    Private Shared Sub InitializeAvailableOuncesValues()

        m_AvailableOunces = New List(Of DictionaryEntry)

        m_AvailableOunces.Add(New DictionaryEntry(0, " "))
        m_AvailableOunces.Add(New DictionaryEntry(1, "1"))
        m_AvailableOunces.Add(New DictionaryEntry(2, "2"))
        m_AvailableOunces.Add(New DictionaryEntry(3, "3"))
        m_AvailableOunces.Add(New DictionaryEntry(4, "4"))
        m_AvailableOunces.Add(New DictionaryEntry(5, "5"))
        m_AvailableOunces.Add(New DictionaryEntry(6, "6"))
        m_AvailableOunces.Add(New DictionaryEntry(7, "7"))
        m_AvailableOunces.Add(New DictionaryEntry(8, "8"))
        m_AvailableOunces.Add(New DictionaryEntry(9, "9"))
        m_AvailableOunces.Add(New DictionaryEntry(10, "10"))
        m_AvailableOunces.Add(New DictionaryEntry(11, "11"))
        m_AvailableOunces.Add(New DictionaryEntry(12, "12"))
        m_AvailableOunces.Add(New DictionaryEntry(13, "13"))
        m_AvailableOunces.Add(New DictionaryEntry(14, "14"))
        m_AvailableOunces.Add(New DictionaryEntry(15, "15"))

    End Sub

#End Region
#Region "private functions"
    ''' <summary>
    ''' Walks the Stern–Brocot mediants between 0/1 and 1/1 until a denominator passes
    ''' MaxDenominator, keeping in l the bracket end that did not move on the last step. mDen starts
    ''' at 0, so the loop runs at least once. For 0.75 the mediants 1/2, 2/3, 3/4 and 5/7 leave l at
    ''' 3/4; 0.30 leaves 1/3, and 0.90 leaves 1/1.
    ''' </summary>
    Private Function FindClosestFraction(ByVal DecimalExtract As Decimal, ByVal MaxDenominator As Integer, ByRef AdjustSmallValue As Boolean) As DictionaryEntry
        Dim outputfraction As Decimal
        Dim aNum As Integer = 0
        Dim aDen As Integer = 1
        Dim bNum As Integer = 1
        Dim bDen As Integer = 1
        Dim mNum, mDen, lNum, lDen As Integer

        While (mDen <= MaxDenominator)
            mNum = aNum + bNum
            mDen = aDen + bDen
            If (mNum < (DecimalExtract * mDen)) Then
                aNum = mNum
                aDen = mDen
                lNum = bNum
                lDen = bDen
            Else
                bNum = mNum
                bDen = mDen
                lNum = aNum
                lDen = aDen
            End If
        End While
        If lNum = 1 And lDen = 1 Then
            AdjustSmallValue = True
        End If
        ' FirstOrDefault yields an empty entry when the rounded value, such as 1.0 or 0.33, has no
        ' matching key.
        outputfraction = Math.Round(lNum / lDen, 2)
        Return AvailableFractionWeightStdValues.Where(Function(_Item As DictionaryEntry) CType(_Item.Key, Decimal) = outputfraction).FirstOrDefault

    End Function


#End Region


End Class
Public Class SortableWicID
    Implements IComparable

    Private m_IDValue As String
    Private m_PaddingChar As Char = "0"

    Public ReadOnly Property IDValue() As String
        Get
            Return Me.m_IDValue
        End Get
    End Property

    Public Sub New(ByVal WicID As String, ByVal ParticipantID As String)
        ' Zero padding to ten characters sorts shorter IDs first: "99" and "100" become
        ' "0000000099" and "0000000100". Longer IDs are not cut, and ParticipantID is appended as
        ' is.
        Me.m_IDValue = WicID.PadLeft(10, Me.m_PaddingChar) + ParticipantID
    End Sub

    Public Function CompareTo(ByVal SortData As Object) As Integer Implements System.IComparable.CompareTo
        ' Any argument other than a SortableWicID makes CType throw InvalidCastException.
        Dim WicIDObject As SortableWicID = CType(SortData, SortableWicID)
        Return IDValue.CompareTo(WicIDObject.IDValue)
    End Function

End Class

''' <summary>
''' Typed wrapper, so callers get a WomanAnthropometricContact and its gestation weeks without
''' casting.
''' </summary>
<DataContract()>
Public Class WomanAnthropometricContactHistoryItem
    Inherits AnthropometricContactHistoryItem

    Public Sub New(ByVal currentContact As WomanAnthropometricContact, ByVal previousContact As WomanAnthropometricContact)
        MyBase.New(currentContact, previousContact)
    End Sub

    Public Sub New(ByVal currentContact As WomanAnthropometricContact)
        MyBase.New(currentContact)
    End Sub

    Public ReadOnly Property Contact As WomanAnthropometricContact
        Get
            ' Reading through MyBase keeps the shadowing property below from calling itself.
            Return CType(MyBase.CurrentAnthropometricContact, WomanAnthropometricContact)
        End Get
    End Property

    Protected Shadows ReadOnly Property CurrentAnthropometricContact As WomanAnthropometricContact
        Get
            Return Contact
        End Get
    End Property

    ''' <summary>
    ''' Weeks of gestation at this contact's measurement date.
    ''' </summary>
    Public ReadOnly Property CurrentWeeksGestation As Integer
        Get
            Return Contact.CurrentWeeksGestation
        End Get
    End Property

End Class
