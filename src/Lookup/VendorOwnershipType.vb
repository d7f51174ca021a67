' Lookup entry for vendor ownership types. It adds four values: a corporate flag, an optional
' total-ownership requirement, and visibility flags for the owner and corporate-parent application
' sections. All four are plain stored values with no cross-checks.
Namespace Lookup
    <Serializable>
    Public Class VendorOwnershipType
        Inherits LookupBase

#Region "Properties"

        Public Property IsCorporate As Boolean
            Get
                Return _IsCorporate
            End Get
            Set(value As Boolean)
                _IsCorporate = value
            End Set
        End Property
        Private _IsCorporate As Boolean

        ''' <summary>
        ''' Nullable, so it has three states: True, False, and Nothing when no value is set. The
        ''' plain Boolean flags default to False.
        ''' </summary>
        Public Property RequireTotalOwnership As Boolean?
            Get
                Return _RequireTotalOwnership
            End Get
            Set(value As Boolean?)
                _RequireTotalOwnership = value
            End Set
        End Property
        Private _RequireTotalOwnership As Boolean?

        ''' <summary>
        ''' Independent of IsCorporate; the class does not tie either visibility flag to it.
        ''' </summary>
        Public Property OwnerAppVisible As Boolean
            Get
                Return _OwnerAppVisible
            End Get
            Set(value As Boolean)
                _OwnerAppVisible = value
            End Set
        End Property
        Private _OwnerAppVisible As Boolean

        Public Property CorporateParentAppVisible As Boolean
            Get
                Return _CorporateParentAppVisible
            End Get
            Set(value As Boolean)
                _CorporateParentAppVisible = value
            End Set
        End Property
        Private _CorporateParentAppVisible As Boolean


#End Region

    End Class
End Namespace
