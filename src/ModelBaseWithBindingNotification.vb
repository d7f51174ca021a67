' Adds property-change notification and a store of validation messages for each property to
' ModelBase, for data-bound models. The overridden audit properties raise PropertyChanged only
' when a value actually changes. Subclasses override OnValidate and call AddValidationError.
' Callers invoke Validate with property names, which clears those names' messages, reruns the
' hook, then notifies every derived validation property so bound views refresh. Warnings and
' errors share one list, told apart by the tuple's third item.
Imports System.Runtime.Serialization
Imports System.ComponentModel

Public Class ModelBaseWithBindingNotification
    Inherits ModelBase
    Implements INotifyPropertyChanged

#Region " Properties "

    ''' <summary>
    ''' Object.Equals compares the boxed old and new values, so setting the same ID raises no event;
    ''' the four audit properties below follow the same pattern.
    ''' </summary>
    Public Overrides Property ID() As Integer
        Get
            Return MyBase.ID
        End Get
        Set(ByVal value As Integer)
            If Object.Equals(MyBase.ID, value) = False Then
                MyBase.ID = value
                Me.RaisePropertyChanged("ID")
            End If
        End Set
    End Property

    Public Overrides Property CreatedDate() As DateTime
        Get
            Return MyBase.CreatedDate
        End Get
        Set(ByVal value As DateTime)
            If Object.Equals(MyBase.CreatedDate, value) = False Then
                MyBase.CreatedDate = value
                Me.RaisePropertyChanged("CreatedDate")
            End If
        End Set
    End Property

    Public Overrides Property CreatedByAppUserID() As Integer
        Get
            Return MyBase.CreatedByAppUserID
        End Get
        Set(ByVal value As Integer)
            If Object.Equals(MyBase.CreatedByAppUserID, value) = False Then
                MyBase.CreatedByAppUserID = value
                Me.RaisePropertyChanged("CreatedByAppUserID")
            End If
        End Set
    End Property

    Public Overrides Property LastModifiedDate() As DateTime
        Get
            Return MyBase.LastModifiedDate
        End Get
        Set(ByVal value As DateTime)
            If Object.Equals(MyBase.LastModifiedDate, value) = False Then
                MyBase.LastModifiedDate = value
                Me.RaisePropertyChanged("LastModifiedDate")
            End If
        End Set
    End Property

    Public Overrides Property LastModifiedByAppUserID() As Integer
        Get
            Return MyBase.LastModifiedByAppUserID
        End Get
        Set(ByVal value As Integer)
            If Object.Equals(MyBase.LastModifiedByAppUserID, value) = False Then
                MyBase.LastModifiedByAppUserID = value
                Me.RaisePropertyChanged("LastModifiedByAppUserID")
            End If
        End Set
    End Property

#Region " Validation "

    ''' <summary>
    ''' Item1 is the property name, Item2 the message, and Item3 whether the entry is a warning
    ''' rather than an error.
    ''' </summary>
    Private m_ValidationErrors As List(Of Tuple(Of String, String, Boolean))

    ''' <summary>
    ''' Created on first read, so it never returns Nothing. ClearValidationError with names replaces
    ''' the instance, so a reference held from before can go stale.
    ''' </summary>
    <IgnoreDataMember()> Public Overridable ReadOnly Property ValidationErrors As List(Of Tuple(Of String, String, Boolean))
        Get
            If m_ValidationErrors Is Nothing Then
                m_ValidationErrors = New List(Of Tuple(Of String, String, Boolean))
            End If
            Return m_ValidationErrors
        End Get
    End Property

    ''' <summary>
    ''' Joins the distinct messages of both warnings and errors, one per line; the setter discards
    ''' its value.
    ''' </summary>
    Public Property ValidationString() As String
        Get
            If ValidationErrors IsNot Nothing Then
                If ValidationErrors.Count > 0 Then
                    'Build string of distinct, formatted errors
                    Return String.Join(Environment.NewLine, (From e In ValidationErrors Select e.Item2).Distinct.ToArray)
                End If
            End If
            Return String.Empty
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' ValidationString includes warnings, so a model with only warnings counts as not valid.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return ValidationString.IsEmpty
        End Get
    End Property

    Public ReadOnly Property IsNotValid() As Boolean
        Get
            Return ValidationString.IsNotEmpty
        End Get
    End Property

    'Warnings

    Public ReadOnly Property HasWarning() As Boolean
        Get
            Return WarningString.IsNotEmpty
        End Get
    End Property

    ''' <summary>
    ''' Includes only entries flagged as warnings, deduplicated by message text.
    ''' </summary>
    Public Property WarningString() As String
        Get
            If ValidationErrors IsNot Nothing Then
                If ValidationErrors.Count > 0 Then
                    'Build string of distinct, formatted warnings
                    Return String.Join(Environment.NewLine, (From e In ValidationErrors Where e.Item3 Select e.Item2).Distinct.ToArray)
                End If
            End If
            Return String.Empty
        End Get
        Set(value As String)
        End Set
    End Property

    'Errors

    Public ReadOnly Property HasError() As Boolean
        Get
            Return ErrorString.IsNotEmpty
        End Get
    End Property

    ''' <summary>
    ''' Includes only entries not flagged as warnings, so a message logged once as a warning and
    ''' once as an error appears in both strings.
    ''' </summary>
    Public Property ErrorString() As String
        Get
            If ValidationErrors IsNot Nothing Then
                If ValidationErrors.Count > 0 Then
                    'Build string of distinct, formatted errors
                    Return String.Join(Environment.NewLine, (From e In ValidationErrors Where Not e.Item3 Select e.Item2).Distinct.ToArray)
                End If
            End If
            Return String.Empty
        End Get
        Set(value As String)
        End Set
    End Property

#End Region

#End Region

#Region " Public Events "
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Raises one PropertyChanged event per name, in the order given; a Nothing array raises none.
    ''' </summary>
    Protected Overridable Sub RaisePropertyChanged(ByVal ParamArray PropertyNames() As String)
        If PropertyNames IsNot Nothing Then
            For Each Name As String In PropertyNames
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(Name))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each named property's messages are cleared before OnValidate runs, so the rules re-add only
    ''' the current problems. Called with no names, VB passes an empty array: nothing is
    ''' revalidated, but the derived properties are still notified.
    ''' </summary>
    Public Overridable Sub Validate(ByVal ParamArray PropertyNames() As String)
        If PropertyNames IsNot Nothing Then
            For Each _PropertyName As String In PropertyNames
                ClearValidationError(_PropertyName)
                OnValidate(_PropertyName)
            Next
            Me.RaisePropertyChanged("ValidationErrors", "ValidationString", "IsValid", "IsNotValid", "WarningString", "HasWarning", "ErrorString", "HasError")
        End If
    End Sub

    ''' <summary>
    ''' Override point for subclasses: inspect the named property and record any problems with
    ''' AddValidationError.
    ''' </summary>
    Protected Overridable Sub OnValidate(ByVal PropertyName As String)
        'Do Nothing
    End Sub

    ''' <summary>
    ''' Removes every message, warnings included, then notifies the same derived properties as
    ''' Validate.
    ''' </summary>
    Public Overridable Sub ClearValidationErrors()
        ClearValidationError()
        Me.RaisePropertyChanged("ValidationErrors", "ValidationString", "IsValid", "IsNotValid", "WarningString", "HasWarning", "ErrorString", "HasError")
    End Sub


    ''' <summary>
    ''' With no names the existing list is emptied in place. With names, a new filtered list
    ''' replaces the field, dropping every entry whose Item1 matches any of the names.
    ''' </summary>
    Public Sub ClearValidationError(ByVal ParamArray PropertyNames As String())
        If PropertyNames Is Nothing OrElse PropertyNames.Count = 0 Then
            ValidationErrors.Clear()
        Else
            m_ValidationErrors = (From m In ValidationErrors
                       Where Not PropertyNames.Contains(m.Item1)).ToList
        End If
    End Sub

    ''' <summary>
    ''' Skips an entry whose property name and message already exist, whatever its warning flag.
    ''' Adding ("Name", "Required", True) after ("Name", "Required", False) therefore leaves one
    ''' error entry. It raises no notification; Validate or the caller does that.
    ''' </summary>
    Public Sub AddValidationError(ByVal PropertyName As String, ByVal Message As String, Optional ByVal IsWarning As Boolean = False)
        If (From m In ValidationErrors
            Where m.Item1 = PropertyName AndAlso m.Item2 = Message).FirstOrDefault Is Nothing Then
            ValidationErrors.Add(New Tuple(Of String, String, Boolean)(PropertyName, Message, IsWarning))
        End If
    End Sub

#End Region
End Class
