Namespace Farms

#Region "FarmsOverlayField"
  ''' <summary>
  ''' One attribute field of an overlay layer's feature class, with the overlay results column it
  ''' is written to when IncludeInOverlay is set.
  ''' </summary>
  Public Class FarmsOverlayField

    Public Property Name As String = ""
    Public Property AliasName As String = ""
    ''' <summary>
    ''' The .NET type code of the field's values (String, Int32, Double, DateTime, ...).
    ''' </summary>
    Public Property DataType As TypeCode = TypeCode.Empty
    ''' <summary>
    ''' The field's length; only meaningful for text fields.
    ''' </summary>
    Public Property Length As Integer = 0
    Public Property IncludeInOverlay As Boolean = False
    ''' <summary>
    ''' The Overlay results column the field is mapped to; "" when it is not mapped.
    ''' </summary>
    Public Property OverlayColumnName As String = ""

    Friend Function Clone() As FarmsOverlayField
      Return DirectCast(Me.MemberwiseClone, FarmsOverlayField)
    End Function

  End Class
#End Region

#Region "FarmsOverlayFields"
  ''' <summary>
  ''' The fields of an overlay layer in their feature class order, looked up by name (ignoring
  ''' case). Item returns Nothing for an unknown name; setting Item replaces the field of that
  ''' name, or adds it when there is none.
  ''' </summary>
  Public Class FarmsOverlayFields
    Implements IEnumerable(Of FarmsOverlayField)

    Private _fields As New List(Of FarmsOverlayField)

    ''' <summary>
    ''' Used by the XML serializer when the layer is read back.
    ''' </summary>
    Public Sub Add(ByVal field As FarmsOverlayField)
      _fields.Add(field)
    End Sub

    Public ReadOnly Property Count As Integer
      Get
        Return _fields.Count
      End Get
    End Property

    Default Public Property Item(ByVal name As String) As FarmsOverlayField
      Get
        Dim index As Integer = IndexOf(name)
        If index < 0 Then Return Nothing
        Return _fields(index)
      End Get
      Set(ByVal value As FarmsOverlayField)
        Dim index As Integer = IndexOf(name)
        If index < 0 Then
          _fields.Add(value)
        Else
          _fields(index) = value
        End If
      End Set
    End Property

    Public Function GetEnumerator() As IEnumerator(Of FarmsOverlayField) Implements IEnumerable(Of FarmsOverlayField).GetEnumerator
      Return _fields.GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
      Return _fields.GetEnumerator
    End Function

    Private Function IndexOf(ByVal name As String) As Integer
      Return _fields.FindIndex(Function(field) String.Equals(field.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

  End Class
#End Region

End Namespace
