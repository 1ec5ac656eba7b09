' Stands in for Crystal Reports (CrystalDecisions.Shared), the report engine's parameter types, which cannot be had here.

Namespace CrystalDecisions.Shared

    ''' <summary>
    ''' The parameter fields of a report or of a viewer.
    ''' </summary>
    Public Class ParameterFields
        Inherits System.Collections.ObjectModel.Collection(Of ParameterField)
    End Class

    ''' <summary>
    ''' One named parameter and its current values.
    ''' </summary>
    Public Class ParameterField

        Public Property Name As String = ""
        Public ReadOnly Property CurrentValues As New ParameterValues

    End Class

    ''' <summary>
    ''' The values of a parameter field.
    ''' </summary>
    Public Class ParameterValues
        Inherits System.Collections.ObjectModel.Collection(Of ParameterDiscreteValue)
    End Class

    ''' <summary>
    ''' A single parameter value.
    ''' </summary>
    Public Class ParameterDiscreteValue

        Public Property Value As Object = Nothing

    End Class

End Namespace
