Imports Tormevo.Framework

''' <summary>The model base classes and certification (src/ModelBase.vb, src/Certification.vb).</summary>
Public Class ModelBaseTests

    <Fact>
    Public Sub CertificationEndsOnItsTemporaryEndDateWhileOneIsSet()
        Dim c As New Certification With {.StartDate = #1/1/2024#, .EndDate = #6/30/2024#}
        ' With no temporary end set, the effective end falls back to the planned EndDate.
        Assert.Equal(#6/30/2024#, c.TheEffectiveEndDate)
        ' A temporary end overrides EndDate even when earlier, moving the effective end from 30
        ' June to 15 February.
        c.TemporaryEndDate = #2/15/2024#
        Assert.Equal(#2/15/2024#, c.TheEffectiveEndDate)
    End Sub

    <Fact>
    Public Sub ClearModelFieldsTreatsTheObjectAsNewOnlyWhenAsked()
        Dim a As New AccessLevel With {.ID = 7, .CreatedByAppUserID = 3, .CreatedDate = #3/1/2024#}
        ' Passing False keeps ID and creator. The parameterless call below clears them and
        ' CreatedDate to their type defaults, as for an unsaved object.
        a.ClearModelFields(False)
        Assert.Equal(7, a.ID)
        Assert.Equal(3, a.CreatedByAppUserID)
        a.ClearModelFields()
        Assert.Equal(0, a.ID)
        Assert.Equal(0, a.CreatedByAppUserID)
        Assert.Equal(Date.MinValue, a.CreatedDate)
    End Sub

End Class
