Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel

''' <summary>
''' One vendor row for overpayment notices. Overpayment, Email and Print raise PropertyChanged on
''' every set, even when the value does not change.
''' </summary>
Public Class VendorPriceSurveyOverpayment
    Inherits ModelBase
    Implements INotifyPropertyChanged

#Region "Properties"

    Public Property Vendor As VendorSearchResult
    Public Property Overpayment As Decimal?
        Get
            Return m_Overpayment
        End Get
        Set(ByVal value As Decimal?)
            m_Overpayment = value
            RaisePropertyChanged("Overpayment")
        End Set
    End Property
    Private m_Overpayment As Decimal?

    ''' <summary>
    ''' A UI binding property to identify whether the check box is selected
    ''' </summary>
    Public Property IsSelected As Boolean = False
    ''' <summary>
    ''' A UI binding property to identify the Email radio button is selected
    ''' </summary>
    Public Property Email As Boolean
        Get
            Return m_Email
        End Get
        Set(ByVal value As Boolean)
            m_Email = value
            RaisePropertyChanged("Email")
        End Set
    End Property
    Private m_Email As Boolean
    Public Property Print As Boolean
        Get
            Return m_Print
        End Get
        Set(ByVal value As Boolean)
            m_Print = value
            RaisePropertyChanged("Print")
        End Set
    End Property
    Private m_Print As Boolean
    ''' <summary>
    ''' A read-only UI binding property to determine whether the Email radio button is enabled
    ''' based on the vendor's Email address for the designated Email Type of COntact or Parent.
    ''' </summary>
    Public ReadOnly Property EmailEnabled As Boolean
        Get
            ' Vendor must be set before this is read. A Nothing preference reads as 0 and falls to
            ' Case Else, as does any value other than 1 or 2.
            Select Case Me.Vendor.ctCommunicationPreferenceID.GetValueOrDefault(0) 'Zero does nothing. default only
                Case 1 'Parent for email type
                    ' An address of only whitespace counts as missing.
                    Return Not String.IsNullOrWhiteSpace(Me.Vendor.ParentEmailAddress)
                Case 2 'Contact for email type
                    Return Not String.IsNullOrWhiteSpace(Me.Vendor.ContactEmailAddress)
                Case Else 'Any email address exists
                    Return (Not String.IsNullOrWhiteSpace(Me.Vendor.ParentEmailAddress)) OrElse (Not String.IsNullOrWhiteSpace(Me.Vendor.ContactEmailAddress))
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A read-only UI binding property to determine that the vendor location can be printed. (Always true)
    ''' </summary>
    Public ReadOnly Property PrintEnabled As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' A UI binding property to store the individual checks related to the vendor for the times that over payments have occurred.
    ''' </summary>
    Public Property FoodInstrumentOverpaymentList As List(Of FoodInstrumentOverpayment)
        Get
            Return m_FoodInstrumentOverpaymentList
        End Get
        Set(ByVal value As List(Of FoodInstrumentOverpayment))
            m_FoodInstrumentOverpaymentList = value
            'Set sum to overpayment total
            If m_FoodInstrumentOverpaymentList IsNot Nothing AndAlso m_FoodInstrumentOverpaymentList.Count > 0 Then
                ' Only selected items count. For example, items of 2.50 (selected), 1.00 (not
                ' selected) and 4.00 (selected) give 6.50. This is recomputed only when a list is
                ' assigned, not when items change later. An empty list leaves Overpayment as it
                ' was.
                Overpayment = Aggregate o In m_FoodInstrumentOverpaymentList Where o.IsSelected Into Sum(o.AmountOverPS)
            End If
        End Set
    End Property
    Private m_FoodInstrumentOverpaymentList As List(Of FoodInstrumentOverpayment)
#End Region

#Region "Methods"
    Public Shared Function GetVendorFoodInstrumentOverpayment(StartDate As Date?, EndDate As Date?) As List(Of VendorPriceSurveyOverpayment)
        Dim dtSrv = DataServicesFactory.GetVendorDataservice()

        Return dtSrv.GetVendorFoodInstrumentOverpayment(StartDate, EndDate)
    End Function
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The name passed in must match the property name exactly, or bound controls will not refresh.
    ''' </summary>
    Private Sub RaisePropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

#End Region

End Class
