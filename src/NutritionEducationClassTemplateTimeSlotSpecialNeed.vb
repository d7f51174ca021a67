' Links one class template time slot to one special need by their IDs. Each ID also has an object
' property: setting the object copies its ID, and the special need is looked up in configuration
' on first read.
Imports System.Runtime.Serialization

<DataContract()> Public Class NutritionEducationClassTemplateTimeSlotSpecialNeed
    Inherits ModelBase
    Private m_NutritionEducationClassTemplateTimeSlot As NutritionEducationClassTemplateTimeSlot
    Private m_NutritionEducationClassTemplateTimeSlotID As Integer
    Private m_SpecialNeed As Lookup.SpecialNeed
    Private m_SpecialNeedID As Integer

    ''' <summary>
    ''' ID
    ''' </summary>
    <DataMember()> Public Property NutritionEducationClassTemplateTimeSlotID() As Integer
        Get
            Return m_NutritionEducationClassTemplateTimeSlotID
        End Get
        Set(value As Integer)
            m_NutritionEducationClassTemplateTimeSlotID = value
        End Set
    End Property

    ''' <summary>
    ''' ID
    ''' </summary>
    <DataMember()> Public Property SpecialNeedID() As Integer
        Get
            Return m_SpecialNeedID
        End Get
        Set(value As Integer)
            m_SpecialNeedID = value
        End Set
    End Property

    Public Property TimeSlot() As NutritionEducationClassTemplateTimeSlot
        Get
            Return m_NutritionEducationClassTemplateTimeSlot
        End Get
        Set(value As NutritionEducationClassTemplateTimeSlot)
            m_NutritionEducationClassTemplateTimeSlot = value
            ' Assigning Nothing leaves the stored time slot ID as it was.
            If Not m_NutritionEducationClassTemplateTimeSlot Is Nothing Then m_NutritionEducationClassTemplateTimeSlotID = m_NutritionEducationClassTemplateTimeSlot.ID
        End Set
    End Property
    Public Property SpecialNeed() As Lookup.SpecialNeed
        Get
            ' SingleOrDefault gives Nothing for an ID missing from the configured list, so the
            ' lookup runs again on each read until a match exists. It still throws if two entries
            ' share the ID. An ID of 0 or less never triggers a lookup.
            If m_SpecialNeed Is Nothing AndAlso SpecialNeedID > 0 Then m_SpecialNeed = Configuration.Current.SpecialNeeds.Where(Function(_LS) _LS.ID = SpecialNeedID).SingleOrDefault
            Return m_SpecialNeed
        End Get
        Set(value As Lookup.SpecialNeed)
            m_SpecialNeed = value
            ' Setting Nothing keeps the previous SpecialNeedID.
            If Not m_SpecialNeed Is Nothing Then m_SpecialNeedID = m_SpecialNeed.ID
        End Set
    End Property
End Class
