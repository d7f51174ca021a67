' Extends LookupBase with its own IsActive flag, a data member whose private field is declared
' after the property and defaults to False.
Imports System.Runtime.Serialization
Imports Tormevo.Model.ModelProperty
Imports Tormevo.Framework.Classes.DataClasses

Namespace Lookup
    <Serializable(), DataContract()> Public Class CarePlanGoalOutcome
        Inherits LookupBase

        <DataMember()> Public Property IsActive() As Boolean
            Get
                Return m_IsActive
            End Get
            Set(ByVal value As Boolean)
                m_IsActive = value
            End Set
        End Property
        Private m_IsActive As Boolean

    End Class
End Namespace
