' Stand-in for ArcGIS Desktop's ArcObjects library esriGeometry (ESRI.ArcGIS.Geometry):
' spatial references and their units. This is not the real library: ArcGIS cannot be
' had here. A caller builds a coordinate system from its name and unit; the XY domain
' and resolution are plain values (ArcGIS's high-precision defaults until set).

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>What the geometry classes read from a spatial reference when snapping.</summary>
    Friend Interface SpatialReferenceWork
        ReadOnly Property XYResolution As Double
    End Interface

    ''' <summary>A unit known by its name (for example Meter, Foot_US or Degree).</summary>
    Public MustInherit Class UnitBase
        Implements IUnit

        Protected Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String Implements IUnit.Name
    End Class

    Public Class LinearUnitClass
        Inherits UnitBase
        Implements ILinearUnit

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class AngularUnitClass
        Inherits UnitBase
        Implements IAngularUnit

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>
    ''' What both coordinate systems share: a name, a unit, an XY domain and a resolution. Two
    ''' are equal when they are of one kind and their names, unit names and domains are equal;
    ''' there is no vertical coordinate system here, so both comparisons agree.
    ''' </summary>
    Public MustInherit Class CoordinateSystemBase
        Implements ISpatialReference3, IClone, ICompareCoordinateSystems, SpatialReferenceWork

        Protected ReadOnly Unit As IUnit
        Private _domain As Double()
        Private ReadOnly _resolution As Double

        Protected Sub New(name As String, unit As IUnit, domain As Double(), resolution As Double)
            Me.Name = name
            Me.Unit = unit
            _domain = domain
            _resolution = resolution
        End Sub

        Public ReadOnly Property Name As String Implements ISpatialReference.Name

        Public Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double) Implements ISpatialReference.GetDomain
            XMin = _domain(0) : XMax = _domain(1) : YMin = _domain(2) : YMax = _domain(3)
        End Sub

        Public Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double) Implements ISpatialReference.SetDomain
            _domain = New Double() {XMin, XMax, YMin, YMax}
        End Sub

        Private ReadOnly Property XYResolution As Double Implements SpatialReferenceWork.XYResolution
            Get
                Return _resolution
            End Get
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Return IsEqualNoVCS(TryCast(other, ISpatialReference))
        End Function

        Public Function IsEqualNoVCS(other As ISpatialReference) As Boolean Implements ICompareCoordinateSystems.IsEqualNoVCS
            Dim system As CoordinateSystemBase = TryCast(other, CoordinateSystemBase)
            If system Is Nothing OrElse system.GetType() IsNot Me.GetType() Then Return False
            Return system.Name = Name AndAlso system.Unit.Name = Unit.Name AndAlso system._domain.SequenceEqual(_domain)
        End Function
    End Class

    ''' <summary>A projected coordinate system with its linear unit.</summary>
    Public Class ProjectedCoordinateSystemClass
        Inherits CoordinateSystemBase
        Implements IProjectedCoordinateSystem5

        Public Sub New(name As String, coordinateUnit As ILinearUnit)
            MyBase.New(name, coordinateUnit, {-450359962737.0495, 450359962737.0495, -450359962737.0495, 450359962737.0495}, 0.0001)
        End Sub

        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem5.CoordinateUnit
            Get
                Return CType(Unit, ILinearUnit)
            End Get
        End Property
    End Class

    ''' <summary>A geographic coordinate system with its angular unit.</summary>
    Public Class GeographicCoordinateSystemClass
        Inherits CoordinateSystemBase
        Implements IGeographicCoordinateSystem2

        Public Sub New(name As String, coordinateUnit As IAngularUnit)
            MyBase.New(name, coordinateUnit, {-400, 9006799.254740992, -400, 9006799.254740992}, 0.000000001)
        End Sub

        Public ReadOnly Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem2.CoordinateUnit
            Get
                Return CType(Unit, IAngularUnit)
            End Get
        End Property
    End Class

End Namespace
