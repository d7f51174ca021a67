' Records the result of sending a card deactivation: the error code ID, whether communication
' succeeded, and the error or success times. EbtErrorCode turns the code ID into its text from the
' configured code list each time it is read. The conversion method copies the record into an
' EBTCardDeactivationFailureLog.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class FarmersMarketEBTCardDeactivationFailureLog
	Inherits ModelBase

#Region "Model Properties"
	<DataMember()>
	Public Property CardDeactivationID As Integer
	<DataMember()>
	Public Property ctEBTErrorCodeID As Integer
	<DataMember()>
	Public Property IsSuccessfullyCommunicated As Boolean
	<DataMember()>
	Public Property ErrorDateTime As Date?
	<DataMember()>
	Public Property SuccessfulDateTime As Date?
#End Region

#Region "Field Properties"

	Public ReadOnly Property EbtErrorCode As String
		Get
			' SingleOrDefault gives Nothing when no configured code has this ID and throws when
			' more than one does; the result is not cached.
			Return (From o In Configuration.Current.EBTErrorCodes
				Where o.ID = ctEBTErrorCodeID
				Select o.ErrorCode).SingleOrDefault()
		End Get
	End Property

#End Region

#Region "Model Conversion"
	Public Function ConvertToEBTCardDeactivationFailureLog() As EBTCardDeactivationFailureLog
		' User references cross names: CreatedByUser fills the target's CreatedByAppUser, and
		' LastModifiedByAppUser fills its LastModifiedByUser. Only the members listed here are
		' copied.
		Return New EBTCardDeactivationFailureLog With {
			.CardDeactivationID = CardDeactivationID,
			.CreatedByAppUser = CreatedByUser,
			.CreatedDate = CreatedDate,
			.ctEBTErrorCodeID = ctEBTErrorCodeID,
			.ID = ID,
			.IsSuccessfullyCommunicated = IsSuccessfullyCommunicated,
			.SuccessfulDateTime = SuccessfulDateTime,
			.ErrorDateTime = ErrorDateTime,
			.LastModifiedDate = LastModifiedDate,
			.LastModifiedByUser = LastModifiedByAppUser
		}
	End Function
#End Region

End Class
