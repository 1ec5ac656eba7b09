' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Controls: ArcMap's snapping
' environment (the "ESRI Snapping" extension), its point snapper and the snapping feedback.
' No ArcGIS is to be had here.

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Controls

    ''' <summary>
    ''' The snapping environment: snaps to the nearest vertex of a feature in a visible feature layer
    ''' of the application's focus map, within Tolerance (map units).
    ''' </summary>
    Public Class SnappingEnvironment
        Inherits ESRI.ArcGIS.Framework.HostExtension
        Implements ISnappingEnvironment

        Public Property Tolerance As Double = 10

        Public Sub New()
            MyBase.New("ESRI Snapping")
        End Sub

        Public ReadOnly Property PointSnapper As IPointSnapper Implements ISnappingEnvironment.PointSnapper
            Get
                Return New PointSnapper(Me)
            End Get
        End Property

        ''' <summary>The vertices of the features of the visible feature layers of the focus map.</summary>
        Friend Iterator Function Vertices() As IEnumerable(Of IPoint)
            If Application Is Nothing Then Return
            Dim map As IMap = DirectCast(Application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            Dim layers As IEnumLayer = map.Layers(Nothing, True)
            layers.Reset()
            Dim layer As ILayer = layers.Next
            While layer IsNot Nothing
                If layer.Valid AndAlso layer.Visible AndAlso TypeOf layer Is IFeatureLayer Then
                    Dim cursor As IFeatureCursor = DirectCast(layer, IFeatureLayer).FeatureClass.Search(Nothing, False)
                    Dim feature As IFeature = cursor.NextFeature
                    While feature IsNot Nothing
                        Dim shape As IGeometry = feature.ShapeCopy
                        If TypeOf shape Is IPoint Then
                            Yield DirectCast(shape, IPoint)
                        ElseIf TypeOf shape Is ISegmentCollection Then
                            Dim segments As ISegmentCollection = DirectCast(shape, ISegmentCollection)
                            For i As Integer = 0 To segments.SegmentCount - 1
                                Yield segments.Segment(i).FromPoint
                                Yield segments.Segment(i).ToPoint
                            Next
                        End If
                        feature = cursor.NextFeature
                    End While
                End If
                layer = layers.Next
            End While
        End Function
    End Class

    ''' <summary>Snaps a point to the nearest vertex within the environment's tolerance.</summary>
    Public Class PointSnapper
        Implements IPointSnapper

        Private ReadOnly _environment As SnappingEnvironment

        Friend Sub New(environment As SnappingEnvironment)
            _environment = environment
        End Sub

        ''' <summary>Nothing when no vertex lies within the tolerance.</summary>
        Public Function Snap(point As IPoint) As ISnappingResult Implements IPointSnapper.Snap
            Dim nearest As IPoint = Nothing
            Dim nearestDistance As Double = _environment.Tolerance
            For Each vertex As IPoint In _environment.Vertices()
                Dim distance As Double = Math.Sqrt((vertex.X - point.X) ^ 2 + (vertex.Y - point.Y) ^ 2)
                If distance <= nearestDistance Then
                    nearest = vertex
                    nearestDistance = distance
                End If
            Next
            If nearest Is Nothing Then Return Nothing
            Dim location As IPoint = New PointClass
            location.PutCoords(nearest.X, nearest.Y)
            Return New SnappingResult(location)
        End Function
    End Class

    ''' <summary>Where a point snapped to.</summary>
    Public Class SnappingResult
        Implements ISnappingResult

        Private ReadOnly _location As IPoint

        Friend Sub New(location As IPoint)
            _location = location
        End Sub

        Public ReadOnly Property Location As IPoint Implements ISnappingResult.Location
            Get
                Return _location
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Draws a marker at the last snapped location on the application's display; Refresh draws it
    ''' again.
    ''' </summary>
    Public Class SnappingFeedback
        Implements ISnappingFeedback

        Private _display As ESRI.ArcGIS.Display.IScreenDisplay = Nothing
        Private _drawFeedback As Boolean = False
        Private _result As ISnappingResult = Nothing

        Public Sub Initialize(hook As Object, snappingEnv As ISnappingEnvironment, drawFeedback As Boolean) Implements ISnappingFeedback.Initialize
            Dim mxApplication As ESRI.ArcGIS.ArcMapUI.IMxApplication = TryCast(hook, ESRI.ArcGIS.ArcMapUI.IMxApplication)
            If mxApplication IsNot Nothing Then _display = mxApplication.Display
            _drawFeedback = drawFeedback
        End Sub

        Public Sub Update(snapResult As ISnappingResult, hDC As Integer) Implements ISnappingFeedback.Update
            _result = snapResult
            Draw(hDC)
        End Sub

        Public Sub Refresh(hDC As Integer) Implements ISnappingFeedback.Refresh
            Draw(hDC)
        End Sub

        Public Sub UnInitialize() Implements ISnappingFeedback.UnInitialize
            _display = Nothing
            _result = Nothing
        End Sub

        Private Sub Draw(hDC As Integer)
            If Not _drawFeedback OrElse _display Is Nothing OrElse _result Is Nothing Then Exit Sub
            _display.StartDrawing(hDC, ESRI.ArcGIS.Display.esriScreenCache.esriNoScreenCache)
            _display.SetSymbol(New ESRI.ArcGIS.Display.SimpleMarkerSymbolClass)
            _display.DrawPoint(_result.Location)
            _display.FinishDrawing()
        End Sub
    End Class

End Namespace
