' Represents a report category with a display order and a name. It raises PropertyChanged through
' a helper that accepts several names, copies its values onto another instance, and loads the full
' category list from the appointment data service.
Imports System.ComponentModel
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class ctReportCategory
    Inherits ModelBase
    Implements INotifyPropertyChanged

#Region "PropertyChange Event and PropertyChanged Method"

    ''' <summary>
    ''' On an event, NonSerialized applies to the hidden delegate field, so subscribers are not
    ''' pulled into binary serialization.
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' A single call can announce several properties; each name raises its own event, in the order
    ''' given, and a Nothing array raises none.
    ''' </summary>
    Protected Overridable Sub RaisePropertyChanged(ByVal ParamArray PropertyNames() As String)
        If PropertyNames IsNot Nothing Then
            For Each PropertyName As String In PropertyNames
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
            Next
        End If
    End Sub

#End Region

#Region "Copy"

    ''' <summary>
    ''' Copies ID, DisplayOrder and Name only. Target must not be Nothing, or the With block throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ctReportCategory)

        With Target

            .ID = Me.ID
            .DisplayOrder = Me.DisplayOrder
            .Name = Me.Name


        End With

    End Sub

#End Region

#Region "Simple Properties"

    <DataMember()>
    Public Property DisplayOrder As Integer

    <DataMember()>
    Public Property Name As String


#End Region


#Region "Static Method"
    Public Shared Function GetAllctReportCategory() As List(Of Model.ctReportCategory)

        Dim listofctReportCategory = DataServicesFactory.GetAppointmentDataService().GetAllctReportCategory()

        Return listofctReportCategory

    End Function

#End Region


End Class
