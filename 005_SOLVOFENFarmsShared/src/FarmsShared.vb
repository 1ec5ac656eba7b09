''' <summary>
''' What the Farms programs share while they run.
''' </summary>
Public Module FarmsShared

    ''' <summary>
    ''' The program's log; the program's start creates it when none exists yet.
    ''' </summary>
    Public SolvofenLog As solvofenSystem.Net.SolvofenLogging = Nothing

End Module
