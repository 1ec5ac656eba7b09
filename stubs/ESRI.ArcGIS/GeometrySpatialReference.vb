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

    ''' <summary>A linear unit known by its name (for example Meter or Foot_US).</summary>
    Public Class LinearUnitClass
        Implements ILinearUnit

        Private ReadOnly _name As String

        Public Sub New(name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name As String Implements IUnit.Name
            Get
                Return _name
            End Get
        End Property
    End Class

    ''' <summary>An angular unit known by its name (for example Degree).</summary>
    Public Class AngularUnitClass
        Implements IAngularUnit

        Private ReadOnly _name As String

        Public Sub New(name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name As String Implements IUnit.Name
            Get
                Return _name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A projected coordinate system: its name, linear unit, XY domain and resolution. Two
    ''' are equal when their names, unit names and domains are equal; there is no vertical
    ''' coordinate system here, so both comparisons agree.
    ''' </summary>
    Public Class ProjectedCoordinateSystemClass
        Implements IProjectedCoordinateSystem5, IClone, ICompareCoordinateSystems, SpatialReferenceWork

        Private ReadOnly _name As String
        Private ReadOnly _unit As ILinearUnit
        Private ReadOnly _domain As Double() = {-450359962737.0495, 450359962737.0495, -450359962737.0495, 450359962737.0495}

        Public Sub New(name As String, coordinateUnit As ILinearUnit)
            _name = name
            _unit = coordinateUnit
        End Sub

        Public ReadOnly Property Name As String Implements ISpatialReference.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem5.CoordinateUnit
            Get
                Return _unit
            End Get
        End Property

        Public Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double) Implements ISpatialReference.GetDomain
            XMin = _domain(0) : XMax = _domain(1) : YMin = _domain(2) : YMax = _domain(3)
        End Sub

        Public Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double) Implements ISpatialReference.SetDomain
            _domain(0) = XMin : _domain(1) = XMax : _domain(2) = YMin : _domain(3) = YMax
        End Sub

        Private ReadOnly Property XYResolution As Double Implements SpatialReferenceWork.XYResolution
            Get
                Return 0.0001
            End Get
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New ProjectedCoordinateSystemClass(_name, _unit)
            result.SetDomain(_domain(0), _domain(1), _domain(2), _domain(3))
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Return IsEqualNoVCS(TryCast(other, ISpatialReference))
        End Function

        Public Function IsEqualNoVCS(other As ISpatialReference) As Boolean Implements ICompareCoordinateSystems.IsEqualNoVCS
            Dim projected As ProjectedCoordinateSystemClass = TryCast(other, ProjectedCoordinateSystemClass)
            If projected Is Nothing Then Return False
            Return projected._name = _name AndAlso projected._unit.Name = _unit.Name AndAlso projected._domain.SequenceEqual(_domain)
        End Function
    End Class

    ''' <summary>A geographic coordinate system: its name, angular unit, XY domain and resolution.</summary>
    Public Class GeographicCoordinateSystemClass
        Implements IGeographicCoordinateSystem2, IClone, ICompareCoordinateSystems, SpatialReferenceWork

        Private ReadOnly _name As String
        Private ReadOnly _unit As IAngularUnit
        Private ReadOnly _domain As Double() = {-400, 9006799.254740992, -400, 9006799.254740992}

        Public Sub New(name As String, coordinateUnit As IAngularUnit)
            _name = name
            _unit = coordinateUnit
        End Sub

        Public ReadOnly Property Name As String Implements ISpatialReference.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem2.CoordinateUnit
            Get
                Return _unit
            End Get
        End Property

        Public Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double) Implements ISpatialReference.GetDomain
            XMin = _domain(0) : XMax = _domain(1) : YMin = _domain(2) : YMax = _domain(3)
        End Sub

        Public Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double) Implements ISpatialReference.SetDomain
            _domain(0) = XMin : _domain(1) = XMax : _domain(2) = YMin : _domain(3) = YMax
        End Sub

        Private ReadOnly Property XYResolution As Double Implements SpatialReferenceWork.XYResolution
            Get
                Return 0.000000001
            End Get
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New GeographicCoordinateSystemClass(_name, _unit)
            result.SetDomain(_domain(0), _domain(1), _domain(2), _domain(3))
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Return IsEqualNoVCS(TryCast(other, ISpatialReference))
        End Function

        Public Function IsEqualNoVCS(other As ISpatialReference) As Boolean Implements ICompareCoordinateSystems.IsEqualNoVCS
            Dim geographic As GeographicCoordinateSystemClass = TryCast(other, GeographicCoordinateSystemClass)
            If geographic Is Nothing Then Return False
            Return geographic._name = _name AndAlso geographic._unit.Name = _unit.Name AndAlso geographic._domain.SequenceEqual(_domain)
        End Function
    End Class

End Namespace
