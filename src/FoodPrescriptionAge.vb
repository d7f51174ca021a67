''' <summary>
''' Age variant whose month count uses calendar months and days of the dates themselves.
''' </summary>
Public Class FoodPrescriptionAge
    Inherits Age

    Public Sub New(ByVal dateOfBirth As Date, ByVal dateToCalculateAgeOn As Date)
        MyBase.New(dateOfBirth, dateToCalculateAgeOn)
    End Sub

    Protected Overrides Function CalculateAgeInMonths() As Integer
        Dim months As Integer = m_DateAgeCalculatedAt.Month
        If m_DateAgeCalculatedAt.Year > m_DateOfBirth.Year Then months += 12 * (m_DateAgeCalculatedAt.Year - m_DateOfBirth.Year)
        Dim ageInMonths As Integer = months - m_DateOfBirth.Month
        ' Borrows a month when the day is not reached: 31 January to 30 March gives 1.
        If m_DateOfBirth.Day > m_DateAgeCalculatedAt.Day Then ageInMonths -= 1
        Return ageInMonths
    End Function
End Class
