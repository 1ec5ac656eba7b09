Imports System.Xml.Linq

Namespace Net

    ''' <summary>
    ''' The FARMS identities of a parcel, each mapped to a column of the ParcelBuilder parcel table.
    ''' The standard identities are PIN (the parcel number, required) and Acreage (optional); they
    ''' are always present. Identity names compare without letter case.
    ''' </summary>
    Public Class SolvofenFarmsPbaIdentities

#Region "Constants"

        Private Const _pinIdentity As String = "PIN"
        Private Const _acreageIdentity As String = "Acreage"

#End Region

        Private _identities As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

#Region "Public Properties"

        ''' <summary>
        ''' The identity names, in the order they were added.
        ''' </summary>
        Public ReadOnly Property Keys As Dictionary(Of String, String).KeyCollection
            Get
                Return _identities.Keys
            End Get
        End Property

        ''' <summary>
        ''' The parcel table column mapped to the identity ("" when none).
        ''' </summary>
        Default Public Property Item(identity As String) As String
            Get
                Return _identities(identity)
            End Get
            Set(value As String)
                _identities(identity) = value
            End Set
        End Property

#End Region

#Region "Public Methods"

        Public Sub Add(identity As String, column As String)
            _identities.Add(identity, column)
        End Sub

        Public Sub Clear()
            _identities.Clear()
        End Sub

        ''' <summary>
        ''' Adds the standard identities that are missing, with no column.
        ''' </summary>
        Public Sub AddStandard()
            For Each identity As String In {_pinIdentity, _acreageIdentity}
                If Not _identities.ContainsKey(identity) Then _identities.Add(identity, "")
            Next
        End Sub

        Public Function IsStandardIdentity(identity As String) As Boolean
            Return IsRequiredIdentity(identity) OrElse _acreageIdentity.Equals(identity, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' True for the identities that need a column: PIN.
        ''' </summary>
        Public Function IsRequiredIdentity(identity As String) As Boolean
            Return _pinIdentity.Equals(identity, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' The identities as XML, the form of the PBAParcelTableColumns setup value.
        ''' </summary>
        Public Function Serialize() As String
            Dim root As New XElement("Identities")
            For Each pair As KeyValuePair(Of String, String) In _identities
                root.Add(New XElement("Identity", New XAttribute("Name", pair.Key), New XAttribute("Column", If(pair.Value, ""))))
            Next
            Return root.ToString(SaveOptions.DisableFormatting)
        End Function

        ''' <summary>
        ''' Replaces the identities with those of a value made by Serialize. The standard identities
        ''' are added when missing, so an empty value gives the standard set.
        ''' </summary>
        Public Sub Deserialize(value As String)
            _identities.Clear()
            If Not String.IsNullOrEmpty(value) AndAlso Not value.Trim.Equals("") Then
                For Each element As XElement In XElement.Parse(value).Elements("Identity")
                    _identities(CStr(element.Attribute("Name"))) = If(CStr(element.Attribute("Column")), "")
                Next
            End If
            AddStandard()
        End Sub

#End Region

    End Class

End Namespace
