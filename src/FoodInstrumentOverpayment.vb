' Bindable row for reviewing overpaid food instruments: it holds amounts and dates, lets a UI tick
' rows, and becomes read-only once a communication or an email is marked as sent. The constructor
' starts every instance selected. The CommunicationSent and EmailSent setters raise
' PropertyChanged for themselves and also for IsReadOnly, because IsReadOnly is computed from them
' and has no setter of its own to announce a change. The remaining auto-properties raise no
' notifications. GetFoodInstrument fetches the full instrument by SerialNumber from the food data
' service.
Imports System.ComponentModel

Public Class FoodInstrumentOverpayment
    Inherits ModelBase
    Implements INotifyPropertyChanged

    Public Sub New()
        MyBase.New()
        ' Sets the backing field directly, so no PropertyChanged is raised during construction.
        mIsSelected = True
    End Sub

    'Properties.
    Public Property SerialNumber() As Decimal

    Public Property VendorID() As Integer
    Public Property FoodInstrumentTypeID() As Nullable(Of Integer)

    Public Property PaidAmount() As Decimal

    Public Property PresentmentAmount() As Nullable(Of Decimal)
    Public Property PeerGroupMaxAmount() As Nullable(Of Decimal)
    Public Property AmountOverPS() As Nullable(Of Decimal)
    Public Property PriceSurveyAmount() As Nullable(Of Decimal)

    Public Property IssuedDate() As Nullable(Of Date)
    Public Property PaidDate() As Nullable(Of Date)
    Public Property PrintDate() As Nullable(Of Date)
    Public Property CommunicationSent() As Boolean
        Get
            Return m_CommunicationSent
        End Get
        Set(ByVal value As Boolean)
            ' The equality guard keeps a repeated assignment of the same value from raising any
            ' events.
            If m_CommunicationSent <> value Then
                m_CommunicationSent = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CommunicationSent"))
                ' IsReadOnly derives from this flag, so bound controls must be told to re-read it;
                ' without this line they would show a stale editable or locked state.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsReadOnly"))
            End If
        End Set
    End Property
    Private m_CommunicationSent As Boolean

    Public Property EmailSent() As Boolean
        Get
            Return m_EmailSent
        End Get
        Set(ByVal value As Boolean)
            If m_EmailSent <> value Then
                m_EmailSent = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("EmailSent"))
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsReadOnly"))
            End If
        End Set
    End Property
    Private m_EmailSent As Boolean

    Public Property IsSelected As Boolean
        Get
            Return mIsSelected
        End Get
        Set
            ' Same guard as the sent flags; IsSelected affects nothing else, so it raises only its
            ' own event.
            If (mIsSelected <> value) Then
                mIsSelected = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsSelected"))
            End If
        End Set
    End Property
    Private mIsSelected As Boolean

    Public ReadOnly Property IsReadOnly As Boolean

        Get
            ' True when either flag is set; for example, CommunicationSent False and EmailSent
            ' True gives True.
            Return CommunicationSent OrElse EmailSent
        End Get

    End Property

    Public Function GetFoodInstrument() As FoodInstrument
        ' Each call goes to the data service; nothing is cached on this object.
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentBySerialNumber(SerialNumber)
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
