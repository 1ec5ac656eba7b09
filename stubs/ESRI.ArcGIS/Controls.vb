' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Controls (snapping and the licence
' control). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.Controls

#Region "Interfaces"

    ''' <summary>The snapping environment of the application.</summary>
    Public Interface ISnappingEnvironment
        ReadOnly Property PointSnapper As IPointSnapper
    End Interface

    ''' <summary>Snaps a point to what is near it.</summary>
    Public Interface IPointSnapper
        Function Snap(point As ESRI.ArcGIS.Geometry.IPoint) As ISnappingResult
    End Interface

    ''' <summary>The result of a snap.</summary>
    Public Interface ISnappingResult
        ReadOnly Property Location As ESRI.ArcGIS.Geometry.IPoint
    End Interface

    ''' <summary>Shows where a point snapped.</summary>
    Public Interface ISnappingFeedback
        Sub Initialize(hook As Object, snappingEnv As ISnappingEnvironment, drawFeedback As Boolean)
        Sub Update(snapResult As ISnappingResult, hDC As Integer)
        Sub Refresh(hDC As Integer)
        Sub UnInitialize()
    End Interface

#End Region

End Namespace

Namespace ESRI.ArcGIS.Controls

    ''' <summary>
    ''' ArcGIS's licence control, placed on a form to bind the product licence. Here a plain control:
    ''' it holds the designer's state and grants or checks nothing.
    ''' </summary>
    Public Class AxLicenseControl
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Property OcxState As System.Windows.Forms.AxHost.State = Nothing

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
