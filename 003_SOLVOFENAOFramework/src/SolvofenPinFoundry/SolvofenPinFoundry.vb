Namespace SolvofenPinFoundry

#Region "clsSolvofenPins"
  ''' <summary>
  ''' The parcel-number glyphs (PINs) known by name.
  ''' </summary>
  Public Class clsSolvofenPins

    Private _pins As New Dictionary(Of String, clsSolvofenPin)(StringComparer.OrdinalIgnoreCase)

    Public Function Exists(ByVal name As String) As Boolean
      Return _pins.ContainsKey(name)
    End Function

    Public Sub Remove(ByVal name As String)
      _pins.Remove(name)
    End Sub

    ''' <summary>
    ''' Adds an empty glyph under name and returns it. The name must not exist yet.
    ''' </summary>
    Public Function Create(ByVal name As String, ByVal description As String) As clsSolvofenPin
      Dim pin As New clsSolvofenPin(name, description)
      _pins.Add(name, pin)
      Return pin
    End Function

  End Class
#End Region

#Region "clsSolvofenPin"
  ''' <summary>
  ''' One parcel-number glyph: the parts of the parcel number as the stored glyph lists them, in
  ''' their order.
  ''' </summary>
  Public Class clsSolvofenPin

    Private _segments As New List(Of String)

    Friend Sub New(ByVal name As String, ByVal description As String)
      Me.Name = name
      Me.Description = description
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property Description As String

    ''' <summary>
    ''' The glyph's parts as read by DeSerialize, unchanged.
    ''' </summary>
    Public ReadOnly Property Segments As List(Of String)
      Get
        Return _segments
      End Get
    End Property

    ''' <summary>
    ''' Reads the glyph's parts from text, split on delimiter; the parts read before are dropped.
    ''' </summary>
    Public Sub DeSerialize(ByVal text As String, ByVal delimiter As String)
      _segments.Clear()
      If String.IsNullOrEmpty(text) Then Return
      _segments.AddRange(text.Split(New String() {delimiter}, StringSplitOptions.None))
    End Sub

  End Class
#End Region

End Namespace
