''' <summary>
''' Adds no members of its own; everything comes from ModelBase.
''' </summary>
Public Class TelehealthParticipantDemographics

    Inherits ModelBase

End Class
