' Links a nutrition education class to a special-need lookup entry by ID, and resolves that entry
' from the current configuration's SpecialNeeds list.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationClassSpecialNeed
	Inherits ModelBase
#Region "Properties"

	Public Overridable Property NutritionEducationClassID As Integer

	Public Overridable Property lkSpecialNeedID As Integer

	Public ReadOnly Property SpecialNeed As Lookup.SpecialNeed
		Get
			' Single throws if no configured special need has this lkSpecialNeedID, or if more
			' than one does.
			Return Configuration.Current.SpecialNeeds.Where(Function(_Sp) _Sp.ID = lkSpecialNeedID).Single
		End Get
	End Property

#End Region

End Class
