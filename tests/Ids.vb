''' <summary>Ids of a test's own (portal, company, member ...), so tests never read each other's rows.</summary>
Public Module Ids
    Private _last As Integer = CInt(Date.UtcNow.Ticks Mod 100000) * 10000

    Public Function NewId() As Integer
        Return Interlocked.Increment(_last)
    End Function
End Module
