' Holds a nutrition education class template and its time slots, and keeps each slot's
' back-reference to its owning template. Saving hands the template to the appointment data service
' and stores the ID it returns. Copying builds new slot objects for the target template, so the
' source and target do not share slot instances.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationClassTemplate : Inherits AppointmentTemplateBase

  Private m_NutritionEducationClassTemplateTimeSlots As New List(Of NutritionEducationClassTemplateTimeSlot)
  <DataMember()>
  Public Property NutritionEducationClassTemplateTimeSlots() As List(Of NutritionEducationClassTemplateTimeSlot)
    Get
      Return m_NutritionEducationClassTemplateTimeSlots
    End Get
    Set(ByVal value As List(Of NutritionEducationClassTemplateTimeSlot))
      m_NutritionEducationClassTemplateTimeSlots = value
      ' Assigning Nothing is allowed. Only assigning a whole list links the slots; slots later
      ' added to the returned list keep whatever template they had.
      If m_NutritionEducationClassTemplateTimeSlots IsNot Nothing Then
        For Each temp As NutritionEducationClassTemplateTimeSlot In m_NutritionEducationClassTemplateTimeSlots
          temp.NutritionEducationClassTemplate = Me
        Next
      End If
    End Set
  End Property

  Public Function AddOrUpdateNutritionEducationClassTemplate() As Boolean
    Try
      Dim tmpTemplate As New NutritionEducationClassTemplate
      tmpTemplate = Me
      Me.ID = DataServicesFactory.GetAppointmentDataService().AddOrUpdateNutritionEducationClassTemplate(tmpTemplate)
      m_NutritionEducationClassTemplateTimeSlots = tmpTemplate.NutritionEducationClassTemplateTimeSlots
      AddOrUpdateNutritionEducationClassTemplate = True

    Catch ex As Exception
      AddOrUpdateNutritionEducationClassTemplate = False
    End Try

  End Function

  Public Sub CopyValuesTo(ByRef Template As NutritionEducationClassTemplate)

    With Template
      .ID = ID
      .IsEnabled = IsEnabled
      .Clinic = Clinic
      .ClinicID = ClinicID
      .Name = Name
      .Description = Description
      .AppointmentTemplateDurationType = AppointmentTemplateDurationType
      .AppointmentTemplateDurationTypeID = AppointmentTemplateDurationTypeID
      .CommentThreadID = CommentThreadID

      Dim TempTimeSlots As New List(Of NutritionEducationClassTemplateTimeSlot)
      For Each temp As NutritionEducationClassTemplateTimeSlot In NutritionEducationClassTemplateTimeSlots
        Dim tempTimeSlot As New NutritionEducationClassTemplateTimeSlot
        temp.CopyValuesTo(tempTimeSlot, Template)
        TempTimeSlots.Add(tempTimeSlot)
      Next
      ' Going through the property rather than the field runs the setter, which points every
      ' copied slot at Template.
      .NutritionEducationClassTemplateTimeSlots = TempTimeSlots
    End With

  End Sub

End Class
