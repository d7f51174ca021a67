''' <summary>
''' Fills a shared list with five race code and name pairs on the first call, under a lock, and
''' returns that same list instance to every caller.
''' </summary>
Public Class CndsRace
    Public Property RaceName As String
    Public Property RaceCode As Char
    Private Shared ReadOnly m_AllRaces As New List(Of CndsRace)
    Public Shared Function AllCndsRaces() As List(Of CndsRace)
        SyncLock m_AllRaces
        ' A non-empty list means it is already filled, so returning here stops the entries from
        ' being added twice; the lock stops two first callers from both filling it.
        If m_AllRaces.Count > 0 Then Return m_AllRaces
        Dim r As New CndsRace
        r.RaceCode = "I"c
        r.RaceName = "American Indian Or Alaskan Native"
        m_AllRaces.Add(r)
        r = New CndsRace
        r.RaceCode = "A"c
        r.RaceName = "Asian"
        m_AllRaces.Add(r)
        r = New CndsRace
        r.RaceCode = "B"c
        r.RaceName = "Black Or African American"
        m_AllRaces.Add(r)
        r = New CndsRace
        r.RaceCode = "W"c
        r.RaceName = "white"
        m_AllRaces.Add(r)
        r = New CndsRace
        r.RaceCode = "P"c
        r.RaceName = "Native Hawaiian Or Pacific Islander"
        m_AllRaces.Add(r)
        Return m_AllRaces
        End SyncLock
    End Function

End Class
