' Wraps adding a set of graphic elements to the focus map's graphics container as an undoable
' operation. The constructor stores the view and the element collection. It also computes one
' refresh envelope covering every element's screen bounds, enlarged by ten percent. Do and Redo
' add the whole collection to the container, and Undo deletes each element from it. All three
' repaint only that shared envelope, so changing the collection after construction would leave the
' envelope out of step with the elements.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' Class with undo/redo ability that adds graphic elements to a point or line graphic layer
''' </summary>
Public Class SolvofenAddGraphicElementsOperation
    Implements IOperation

    Dim _mxActiveView As IActiveView
    Dim _menuString As String
    Dim _elementColl As IElementCollection2
    ''' <summary>
    ''' Union of all element bounds, computed once in the constructor and reused by every partial
    ''' refresh.
    ''' </summary>
    Dim _refreshEnvelope As IEnvelope2

    Public Sub New(ByVal inActiveView As IActiveView, ByVal inElementColl As IElementCollection2, ByVal menuString As String)
        _mxActiveView = inActiveView
        _menuString = menuString
        _elementColl = inElementColl

        'compute envelope for refresh
        Dim inputEle As IElement = Nothing
        Dim refreshEnv As IEnvelope2 = Nothing
        _refreshEnvelope = New EnvelopeClass

        For eachElement As Integer = 0 To _elementColl.Count - 1
            _elementColl.QueryItem(eachElement, inputEle, 0, 0, Nothing)
            ' A fresh envelope per element, since QueryBounds fills the object passed to it.
            refreshEnv = New EnvelopeClass
            ' Bounds are measured against the screen display so they match the area PartialRefresh
            ' repaints.
            inputEle.QueryBounds(_mxActiveView.ScreenDisplay, refreshEnv)
            _refreshEnvelope.Union(refreshEnv)
        Next
        ' True makes the factors ratios, so width and height grow by ten percent about the centre;
        ' e.g. a 100 x 50 envelope becomes 110 x 55, which also covers symbol edges just outside
        ' the bounds.
        _refreshEnvelope.Expand(1.1, 1.1, True)
    End Sub

    Public ReadOnly Property CanRedo() As Boolean Implements ESRI.ArcGIS.SystemUI.IOperation.CanRedo
        Get
            ' The stored collection is enough to add or remove the elements again at any time, so
            ' both directions are always allowed.
            Return True
        End Get
    End Property

    Public ReadOnly Property CanUndo() As Boolean Implements ESRI.ArcGIS.SystemUI.IOperation.CanUndo
        Get
            Return True
        End Get
    End Property

    Public Sub [Do]() Implements ESRI.ArcGIS.SystemUI.IOperation.[Do]
        Call AddGraphicElements()
    End Sub

    Public ReadOnly Property MenuString() As String Implements ESRI.ArcGIS.SystemUI.IOperation.MenuString
        Get
            Return _menuString
        End Get
    End Property

    Public Sub Redo() Implements ESRI.ArcGIS.SystemUI.IOperation.Redo
        Call AddGraphicElements()
    End Sub

    Public Sub Undo() Implements ESRI.ArcGIS.SystemUI.IOperation.Undo
        RemoveGraphicElements()
    End Sub

    Private Sub AddGraphicElements()
        Dim mxGraphicContainer As IGraphicsContainer = CType(_mxActiveView.FocusMap, IGraphicsContainer)
        ' Adds every element in one call; the second argument is the z-order.
        mxGraphicContainer.AddElements(CType(_elementColl, IElementCollection), 0)
        ' Only the graphics phase inside the stored envelope is redrawn.
        _mxActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, _refreshEnvelope)
    End Sub

    Private Sub RemoveGraphicElements()
        Dim mxGraphicContainer As IGraphicsContainer = CType(_mxActiveView.FocusMap, IGraphicsContainer)

        Dim element As IElement = Nothing
        For eachElement As Integer = 0 To _elementColl.Count - 1
            _elementColl.QueryItem(eachElement, element, 0, 0, Nothing)
            ' Deletes by object, so the instances in the collection must be the same ones that
            ' were added.
            mxGraphicContainer.DeleteElement(element)
        Next
        ' Removal redraws geography and selection as well as graphics, so whatever the deleted
        ' elements covered is drawn again.
        _mxActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection Or esriViewDrawPhase.esriViewGraphics, Nothing, _refreshEnvelope)
    End Sub

End Class
