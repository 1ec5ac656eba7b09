' Stand-in for ArcGIS Desktop's ArcObjects library esriDisplay (ESRI.ArcGIS.Display), and the
' OLE font (stdole) its text symbols take. This is not the real library: ArcGIS cannot be had
' here. Colors and symbols keep their values; the screen display draws nothing on screen but
' records what was drawn, with which symbol, and what was invalidated, so a caller can read it back.

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Display

#Region "Enumerations"
    ''' <summary>
    ''' Only the circle style is declared here, while ArcObjects also has square, cross, X and
    ''' diamond markers.
    ''' </summary>
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
    End Enum

    ''' <summary>
    ''' Only the solid style is declared; the ArcObjects enum also has dashed, dotted and null line
    ''' styles.
    ''' </summary>
    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
    End Enum

    ''' <summary>
    ''' Only the solid style is declared; ArcObjects also has null, hollow and hatched fill styles.
    ''' </summary>
    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
    End Enum

    ''' <summary>
    ''' Only the rectangle style is declared; ArcObjects also has rounded rectangle and oval balloon
    ''' callouts.
    ''' </summary>
    Public Enum esriBalloonCalloutStyle
        esriBCSRectangle = 0
    End Enum

    ''' <summary>Screen caches of a screen display.</summary>
    Public Enum esriScreenCache
        esriNoScreenCache = -1
        esriAllScreenCaches = -2
    End Enum
#End Region

#Region "Interfaces"
    Public Interface IColor
        Property UseWindowsDithering As Boolean
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    Public Interface ISymbol
    End Interface

    Public Interface ISimpleMarkerSymbol
        Property Angle As Double
        Property Color As IColor
        Property Size As Double
        Property Style As esriSimpleMarkerStyle
    End Interface

    Public Interface ISimpleLineSymbol
        Property Color As IColor
        Property Style As esriSimpleLineStyle
        Property Width As Double
    End Interface

    Public Interface IFillSymbol
        Property Color As IColor
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
        Property Style As esriSimpleFillStyle
    End Interface

    Public Interface ITextBackground
    End Interface

    Public Interface IBalloonCallout
        Inherits ITextBackground
        Property Style As esriBalloonCalloutStyle
        Property Symbol As IFillSymbol
    End Interface

    Public Interface ITextMargins
        Property LeftMargin As Double
        Property TopMargin As Double
        Property RightMargin As Double
        Property BottomMargin As Double
    End Interface

    Public Interface IFormattedTextSymbol
        Property Angle As Double
        Property Color As IColor
        Property Font As stdole.IFontDisp
        Property Background As ITextBackground
    End Interface

    Public Interface ISymbolIdentifier2
        ReadOnly Property ID As Integer
        ReadOnly Property Name As String
        ReadOnly Property Symbol As ISymbol
    End Interface

    Public Interface ISymbolCollection
    End Interface

    ''' <summary>Symbols with their names and ids, walked with Reset and Next.</summary>
    Public Interface ISymbolCollection2
        Sub Reset()
        Function [Next]() As ISymbolIdentifier2
    End Interface

    Public Interface IDisplayTransformation
        ReadOnly Property ScaleRatio As Double
        Property ReferenceScale As Double
    End Interface

    ''' <summary>Drawing on a device.</summary>
    Public Interface IDisplay
        ReadOnly Property DisplayTransformation As IDisplayTransformation
        ReadOnly Property hDC As Integer
        Sub StartDrawing(hDC As Integer, cacheID As Short)
        Sub SetSymbol(sym As ISymbol)
        Sub DrawPoint(Point As IGeometry)
        Sub DrawMultipoint(Multipoint As IGeometry)
        Sub DrawPolyline(Polyline As IGeometry)
        Sub DrawPolygon(Polygon As IGeometry)
        Sub FinishDrawing()
    End Interface

    ''' <summary>Drawing on a window, with invalidation.</summary>
    Public Interface IScreenDisplay
        Inherits IDisplay
        Sub Invalidate(rect As IEnvelope, bErase As Boolean, cacheIndex As Short)
    End Interface

    ''' <summary>The application's display.</summary>
    Public Interface IAppDisplay
        Inherits IScreenDisplay
    End Interface
#End Region

#Region "Colors and symbols"
    Public Class RgbColorClass
        Implements IRgbColor

        Public Property Red As Integer Implements IRgbColor.Red
        Public Property Green As Integer Implements IRgbColor.Green
        Public Property Blue As Integer Implements IRgbColor.Blue
        Public Property UseWindowsDithering As Boolean = True Implements IColor.UseWindowsDithering
    End Class

    Public Class SimpleMarkerSymbolClass
        Implements ISimpleMarkerSymbol, ISymbol

        Public Property Angle As Double Implements ISimpleMarkerSymbol.Angle
        Public Property Color As IColor Implements ISimpleMarkerSymbol.Color
        Public Property Size As Double = 8 Implements ISimpleMarkerSymbol.Size
        Public Property Style As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
    End Class

    Public Class SimpleMarkerSymbol
        Inherits SimpleMarkerSymbolClass
    End Class

    Public Class SimpleLineSymbolClass
        Implements ISimpleLineSymbol, ISymbol

        Public Property Color As IColor Implements ISimpleLineSymbol.Color
        Public Property Style As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
        Public Property Width As Double = 1 Implements ISimpleLineSymbol.Width
    End Class

    Public Class SimpleLineSymbol
        Inherits SimpleLineSymbolClass
    End Class

    Public Class SimpleFillSymbolClass
        Implements ISimpleFillSymbol, ISymbol

        Public Property Color As IColor Implements IFillSymbol.Color
        Public Property Style As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
    End Class

    Public Class SimpleFillSymbol
        Inherits SimpleFillSymbolClass
    End Class

    Public Class BalloonCalloutClass
        Implements IBalloonCallout, ITextMargins

        Public Property Style As esriBalloonCalloutStyle Implements IBalloonCallout.Style
        Public Property Symbol As IFillSymbol Implements IBalloonCallout.Symbol
        Public Property LeftMargin As Double Implements ITextMargins.LeftMargin
        Public Property TopMargin As Double Implements ITextMargins.TopMargin
        Public Property RightMargin As Double Implements ITextMargins.RightMargin
        Public Property BottomMargin As Double Implements ITextMargins.BottomMargin
    End Class

    Public Class TextSymbol
        Implements IFormattedTextSymbol, ISymbol

        Public Property Angle As Double Implements IFormattedTextSymbol.Angle
        Public Property Color As IColor Implements IFormattedTextSymbol.Color
        Public Property Font As stdole.IFontDisp Implements IFormattedTextSymbol.Font
        Public Property Background As ITextBackground Implements IFormattedTextSymbol.Background
    End Class

    ''' <summary>Symbols with their names and ids (none are added here), walked with Reset and Next.</summary>
    Public Class SymbolCollectionClass
        Inherits ListEnumerator

        Public Sub New()
            MyBase.New(New Object() {})
        End Sub
    End Class
#End Region

#Region "Displays"
    ''' <summary>The scale of a display: the ratio it shows at and the map's reference scale.</summary>
    Public Class DisplayTransformationClass
        Implements IDisplayTransformation

        ''' <summary>
        ''' ScaleRatio is a stored value here, zero until set, while in ArcObjects it follows from
        ''' the display's visible extent and device.
        ''' </summary>
        Public Property ScaleRatio As Double Implements IDisplayTransformation.ScaleRatio
        Public Property ReferenceScale As Double Implements IDisplayTransformation.ReferenceScale
    End Class

    ''' <summary>One draw call recorded by a screen display.</summary>
    Public Class DisplayDrawing
        ''' <summary>Point, Polyline or Polygon.</summary>
        Public Property Kind As String
        Public Property Geometry As IGeometry
        Public Property Symbol As ISymbol
        ''' <summary>The reference scale in force when it was drawn.</summary>
        Public Property ReferenceScale As Double
    End Class

    ''' <summary>
    ''' A window display. Drawing is allowed only between StartDrawing and FinishDrawing, and
    ''' needs a symbol. Draw calls go to Drawings, invalidated rectangles (copies; Nothing for
    ''' the whole window) to InvalidatedAreas.
    ''' </summary>
    Public Class ScreenDisplayClass
        Implements IScreenDisplay

        Private ReadOnly _transformation As New DisplayTransformationClass
        Private _symbol As ISymbol = Nothing

        Public ReadOnly Property Drawings As New List(Of DisplayDrawing)
        Public ReadOnly Property InvalidatedAreas As New List(Of IEnvelope)
        Public Property IsDrawing As Boolean
        Public Property hDC As Integer Implements IDisplay.hDC

        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return _transformation
            End Get
        End Property

        ''' <summary>
        ''' The hDC and cacheID arguments are ignored and nothing is drawn to a device, unlike
        ''' ArcObjects, which draws into the given device context and screen cache.
        ''' </summary>
        Public Sub StartDrawing(hDC As Integer, cacheID As Short) Implements IDisplay.StartDrawing
            If IsDrawing Then Throw New InvalidOperationException("The display is already drawing.")
            IsDrawing = True
            _symbol = Nothing
        End Sub

        Public Sub SetSymbol(sym As ISymbol) Implements IDisplay.SetSymbol
            _symbol = sym
        End Sub

        Private Sub Record(kind As String, shape As IGeometry)
            If Not IsDrawing Then Throw New InvalidOperationException("StartDrawing was not called.")
            If _symbol Is Nothing Then Throw New InvalidOperationException("No symbol is set.")
            If shape Is Nothing Then Throw New ArgumentNullException(NameOf(shape))
            Drawings.Add(New DisplayDrawing With {.Kind = kind, .Geometry = shape, .Symbol = _symbol, .ReferenceScale = _transformation.ReferenceScale})
        End Sub

        Public Sub DrawPoint(Point As IGeometry) Implements IDisplay.DrawPoint
            Record("Point", Point)
        End Sub

        Public Sub DrawMultipoint(Multipoint As IGeometry) Implements IDisplay.DrawMultipoint
            Record("Multipoint", Multipoint)
        End Sub

        Public Sub DrawPolyline(Polyline As IGeometry) Implements IDisplay.DrawPolyline
            Record("Polyline", Polyline)
        End Sub

        Public Sub DrawPolygon(Polygon As IGeometry) Implements IDisplay.DrawPolygon
            Record("Polygon", Polygon)
        End Sub

        Public Sub FinishDrawing() Implements IDisplay.FinishDrawing
            If Not IsDrawing Then Throw New InvalidOperationException("StartDrawing was not called.")
            IsDrawing = False
            _symbol = Nothing
        End Sub

        ''' <summary>
        ''' bErase and cacheIndex are ignored and the area is only recorded, while ArcObjects marks
        ''' the display's caches invalid and redraws the window.
        ''' </summary>
        Public Sub Invalidate(rect As IEnvelope, bErase As Boolean, cacheIndex As Short) Implements IScreenDisplay.Invalidate
            If rect Is Nothing Then
                InvalidatedAreas.Add(Nothing)
            Else
                InvalidatedAreas.Add(CType(CType(rect, IClone).Clone(), IEnvelope))
            End If
        End Sub
    End Class

    ''' <summary>The application's display, a screen display.</summary>
    Public Class AppDisplayClass
        Inherits ScreenDisplayClass
        Implements IAppDisplay
    End Class
#End Region

#Region "Cancel tracking"
    ''' <summary>Keeps whether a cancel was asked for; Continue is False after Cancel.</summary>
    Public Class CancelTracker
        Implements ITrackCancel

        Private _cancelled As Boolean = False

        Public Sub Cancel() Implements ITrackCancel.Cancel
            _cancelled = True
        End Sub

        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not _cancelled
        End Function

        ''' <summary>
        ''' These two flags are only kept; no click or key press ever cancels here, unlike the
        ''' ArcObjects tracker, which cancels on them when they are set.
        ''' </summary>
        Public Property CancelOnClick As Boolean Implements ITrackCancel.CancelOnClick
        Public Property CancelOnKeyPress As Boolean Implements ITrackCancel.CancelOnKeyPress
    End Class
#End Region

End Namespace

Namespace stdole

    ''' <summary>An OLE font.</summary>
    Public Interface IFontDisp
        Property Name As String
        Property Size As Decimal
    End Interface

    Public Class StdFont
        Implements IFontDisp

        Public Property Name As String = "MS Sans Serif" Implements IFontDisp.Name
        Public Property Size As Decimal = 8 Implements IFontDisp.Size
    End Class

End Namespace
