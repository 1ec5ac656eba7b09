Namespace Net

    ''' <summary>
    ''' The states of the United States.
    ''' </summary>
    Public NotInheritable Class SolvofenUnitedStates

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A blank first entry, then the two-letter codes of the fifty states and the District of
        ''' Columbia in alphabetical order. Each call gives a new list.
        ''' </summary>
        Public Shared ReadOnly Property StateCodes As List(Of String)
            Get
                Return New List(Of String) From {"",
                    "AK", "AL", "AR", "AZ", "CA", "CO", "CT", "DC", "DE", "FL", "GA", "HI", "IA", "ID", "IL", "IN", "KS",
                    "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NV",
                    "NY", "OH", "OK", "OR", "PA", "RI", "SC", "SD", "TN", "TX", "UT", "VA", "VT", "WA", "WI", "WV", "WY"}
            End Get
        End Property

    End Class

End Namespace
