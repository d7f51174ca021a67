Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    <DataContract()>
    Public Class ExpenseRevenueCategory
        Inherits LookupBase

        ''' <summary>
        ''' Expense/revenue category IDs that the model names. Report798 asks for the NSA fund by
        ''' category 2.
        ''' </summary>
        Public Enum Category
            FederalAward = 1
        End Enum

        ''' <summary>
        ''' The single stored flag; the class has no separate revenue flag, and False is the
        ''' default.
        ''' </summary>
        <DataMember>
        Public Property IsExpense As Boolean
            Get
                Return _IsExpense
            End Get
            Set(ByVal value As Boolean)
                _IsExpense = value
            End Set
        End Property
        Private _IsExpense As Boolean

    End Class
End Namespace
