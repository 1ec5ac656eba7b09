Namespace Net

    ''' <summary>
    ''' The database engines a project can live in. The files also write OleDbJetAccess95_2003,
    ''' MSSqlServer and OracleServer: those are alias members of the same three values. A new
    ''' project has no type (0) until one is chosen.
    ''' </summary>
    Public Enum DatabaseTypes
        Access = 1
        SQLServer = 2
        Oracle = 3
        OleDbJetAccess95_2003 = Access
        MSSqlServer = SQLServer
        OracleServer = Oracle
    End Enum

End Namespace
