Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class AgeCategory
        Inherits ModelBase

        Private _LowValue As Integer
        Private _HighValue As Integer
        Private _Description As String

        <DataMember()> Public Property LowValue() As Integer
            Get
                Return _LowValue
            End Get
            Set(ByVal value As Integer)
                _LowValue = value
            End Set
        End Property
        <DataMember()> Public Property HighValue() As Integer
            Get
                Return _HighValue
            End Get
            Set(ByVal value As Integer)
                _HighValue = value
            End Set
        End Property
        <DataMember()> Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        ''' <summary>
        ''' Maps an age in whole months to a hard-coded category ID. For example, 18 months gives 5
        ''' and 60 months gives 6. Assigning to the function name sets the return value.
        ''' </summary>
        Public Shared Function GetAgeCategoryID(AgeInMonths As Integer) As Integer
            'Revisit - the following ages work for Screening and Certification at this time,
            'however, the certification ageCategories are not available from CertificationDS or any other datasource
            'It is my understanding that the certification values could change
            Select Case AgeInMonths
                Case 0
                    GetAgeCategoryID = 1 'Infant Birth Eligibility Determined
                Case 1, 2
                    GetAgeCategoryID = 2 'Infant 1-2
                Case 3, 4, 5
                    GetAgeCategoryID = 3 'Infant 3-5
                Case 6 To 11
                    GetAgeCategoryID = 4 'Infant 6-11
                Case 12 To 23
                    GetAgeCategoryID = 5 'Toddler 1-2
                Case 24 To 60
                    GetAgeCategoryID = 6 'Child 2-5
                Case 96 To 203
                    GetAgeCategoryID = 8 'Child 8-17
                Case 204 To 780
                    GetAgeCategoryID = 9 '17 to 65
                ' Negative ages, ages from 61 to 95 months and ages above 780 all reach this
                ' branch and throw; no age returns 7.
                Case Else
                    Throw New FormatException("Could not Determine Correct WICAgeCategory")

            End Select


        End Function

    End Class
End Namespace
