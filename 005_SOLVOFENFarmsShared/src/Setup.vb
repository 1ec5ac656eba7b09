''' <summary>
''' The setup values the report viewer reads from the project's setup table.
''' </summary>
Public Module Setup

    ''' <summary>
    ''' The parcel-number mask (FARMS, Any, Universal, ParcelMask), "" when absent.
    ''' </summary>
    Public Property ParcelMask As String = ""

    ''' <summary>
    ''' The parcel-number mask with "x" for each digit (FARMS, Any, Universal, XMask), "" when absent.
    ''' </summary>
    Public Property XMask As String = ""

    ''' <summary>
    ''' The county the project is for (FARMS, Any, FARMS, CountyName), "" when absent.
    ''' </summary>
    Public Property CountyName As String = ""

    ''' <summary>
    ''' Reads the values from the project's open setup table.
    ''' </summary>
    Public Sub ReadSetupTable(project As solvofenSystem.Net.SolvofenProject)

        ParcelMask = project.SetupTable.SelectVariableValue("FARMS", "Any", "Universal", "ParcelMask")
        XMask = project.SetupTable.SelectVariableValue("FARMS", "Any", "Universal", "XMask")
        CountyName = project.SetupTable.SelectVariableValue("FARMS", "Any", "FARMS", "CountyName")

    End Sub

End Module
