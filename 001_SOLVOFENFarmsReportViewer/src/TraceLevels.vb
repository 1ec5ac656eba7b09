''' <summary>
''' Members take values 0 to 4 in declaration order, starting with General.
''' </summary>
Enum TraceLevels

    General
    Monitor
    Errors
    Sql
    Init

End Enum
