' Stand-in for ArcGIS Desktop's ArcObjects library esriSystem (ESRI.ArcGIS.esriSystem).
' This is not the real library: ArcGIS cannot be had here. It declares only what the
' callers use, and its classes do the plain work their members promise.

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.esriSystem

#Region "Enumerations"
    ''' <summary>Extension license states.</summary>
    Public Enum esriExtensionState
        esriESEnabled = 1
        esriESDisabled = 2
        esriESUnavailable = 4
    End Enum

    ''' <summary>Esri product codes (seat levels).</summary>
    Public Enum esriProductCode
        esriProductCodeBasic = 100
        esriProductCodeStandard = 200
        esriProductCodeAdvanced = 300
    End Enum

    ''' <summary>Units of measure.</summary>
    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
        esriUnitsLast = 13
    End Enum

    ''' <summary>Case of a unit name.</summary>
    Public Enum esriCaseAppearance
        esriCaseAppearanceUnchanged = 0
    End Enum
#End Region

#Region "Interfaces"
    ''' <summary>A globally unique identifier (a GUID or a ProgID).</summary>
    Public Interface IUID
        Property Value As Object
    End Interface

    ''' <summary>Cloning and comparing of objects.</summary>
    Public Interface IClone
        Function Clone() As IClone
        Function IsEqual(other As IClone) As Boolean
    End Interface

    ''' <summary>An unordered set of objects.</summary>
    Public Interface ISet
        Sub Add(unk As Object)
        Sub RemoveAll()
        ReadOnly Property Count As Integer
        Sub Reset()
        Function [Next]() As Object
    End Interface

    ''' <summary>Named values, such as a workspace's connection properties.</summary>
    Public Interface IPropertySet
        Function GetProperty(Name As String) As Object
        Sub SetProperty(Name As String, Value As Object)
    End Interface

    ''' <summary>The stream an extension reads and writes with the document.</summary>
    Public Interface IVariantStream
    End Interface

    ''' <summary>An extension of the application.</summary>
    Public Interface IExtension
        ReadOnly Property Name As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    ''' <summary>The configurable state of an extension.</summary>
    Public Interface IExtensionConfig
        ReadOnly Property ProductName As String
        ReadOnly Property Description As String
        Property State As esriExtensionState
    End Interface

    ''' <summary>Persisting an object to a variant stream.</summary>
    Public Interface IPersistVariant
        ReadOnly Property ID As UID
        Sub Load(Stream As IVariantStream)
        Sub Save(Stream As IVariantStream)
    End Interface

    ''' <summary>Tracking of cancel requests.</summary>
    Public Interface ITrackCancel
        Sub Cancel()
        Function [Continue]() As Boolean
        Property CancelOnClick As Boolean
        Property CancelOnKeyPress As Boolean
    End Interface

    ''' <summary>A progressor that moves in steps.</summary>
    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property Message As String
        Property Position As Integer
        Property StepValue As Integer
    End Interface

    ''' <summary>The ArcGIS product (seat) the host runs with.</summary>
    Public Interface IESRILicenseInfo
        ReadOnly Property DefaultProduct As esriProductCode
    End Interface

    ''' <summary>Conversion between units.</summary>
    Public Interface IUnitConverter
        Function ConvertUnits(dValue As Double, inUnits As esriUnits, outUnits As esriUnits) As Double
        Function EsriUnitsAsString(units As esriUnits, appearance As esriCaseAppearance, bPlural As Boolean) As String
    End Interface
#End Region

#Region "Classes"
    ''' <summary>A unique identifier holding its value.</summary>
    Public Class UID
        Implements IUID

        Private _value As Object = Nothing

        Public Property Value As Object Implements IUID.Value
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
            End Set
        End Property
    End Class

    ''' <summary>The creatable class of UID.</summary>
    Public Class UIDClass
        Inherits UID
    End Class

    ''' <summary>
    ''' Reports the seat of the ArcGIS installation. There is none here: the seat is the one the
    ''' caller playing the host sets in InstalledProduct (Basic unless set).
    ''' </summary>
    Public Class ESRILicenseInfoClass
        Implements IESRILicenseInfo

        Public Shared Property InstalledProduct As esriProductCode = esriProductCode.esriProductCodeBasic

        Public ReadOnly Property DefaultProduct As esriProductCode Implements IESRILicenseInfo.DefaultProduct
            Get
                Return InstalledProduct
            End Get
        End Property
    End Class

    ''' <summary>Named values; names are compared without case, an unknown name gives Nothing.</summary>
    Public Class PropertySetClass
        Implements IPropertySet

        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function GetProperty(Name As String) As Object Implements IPropertySet.GetProperty
            Dim value As Object = Nothing
            _values.TryGetValue(Name, value)
            Return value
        End Function

        Public Sub SetProperty(Name As String, Value As Object) Implements IPropertySet.SetProperty
            _values(Name) = Value
        End Sub
    End Class

    ''' <summary>
    ''' A list walked with Reset and Next, shared by the stand-in's enumerations, cursors, sets,
    ''' selections and symbol collections. Next gives Nothing at the end (-1 for IDs, "" for subtypes).
    ''' </summary>
    Public Class ListEnumerator
        Implements ISet, IEnumLayer, ISelection, IEnumFeature, IEnumGxObject, IEnumDatasetName, IEnumVersionInfo, IEnumIDs,
            ICursor, IFeatureCursor, IEnumSubtype, ISymbolCollection, ISymbolCollection2

        Private ReadOnly _items As New List(Of Object)
        Private _position As Integer = 0

        ''' <summary>Walks a copy of the items.</summary>
        Friend Sub New(items As IEnumerable)
            For Each item As Object In items
                _items.Add(item)
            Next
        End Sub

        Public Sub Add(unk As Object) Implements ISet.Add
            If Not _items.Contains(unk) Then _items.Add(unk)
        End Sub

        Public Sub RemoveAll() Implements ISet.RemoveAll
            _items.Clear()
            _position = 0
        End Sub

        Public ReadOnly Property Count As Integer Implements ISet.Count
            Get
                Return _items.Count
            End Get
        End Property

        Public Sub Reset() Implements ISet.Reset, IEnumLayer.Reset, IEnumFeature.Reset, IEnumGxObject.Reset, IEnumDatasetName.Reset,
            IEnumVersionInfo.Reset, IEnumIDs.Reset, IEnumSubtype.Reset, ISymbolCollection2.Reset
            _position = 0
        End Sub

        Public Function [Next]() As Object Implements ISet.Next
            If _position >= _items.Count Then Return Nothing
            _position += 1
            Return _items(_position - 1)
        End Function

        Private Function NextLayer() As ILayer Implements IEnumLayer.Next
            Return CType([Next](), ILayer)
        End Function

        Private Function NextFeature() As IFeature Implements IEnumFeature.Next, IFeatureCursor.NextFeature
            Return TryCast([Next](), IFeature)
        End Function

        Private Function NextRow() As IRow Implements ICursor.NextRow
            Return CType([Next](), IRow)
        End Function

        Private Function NextGxObject() As IGxObject Implements IEnumGxObject.Next
            Return CType([Next](), IGxObject)
        End Function

        Private Function NextDatasetName() As IDatasetName Implements IEnumDatasetName.Next
            Return CType([Next](), IDatasetName)
        End Function

        Private Function NextVersionInfo() As IVersionInfo Implements IEnumVersionInfo.Next
            Return CType([Next](), IVersionInfo)
        End Function

        Private Function NextSymbol() As ISymbolIdentifier2 Implements ISymbolCollection2.Next
            Return CType([Next](), ISymbolIdentifier2)
        End Function

        Private Function NextID() As Integer Implements IEnumIDs.Next
            If _position >= _items.Count Then Return -1
            Return CInt([Next]())
        End Function

        ''' <summary>The next subtype's name and code.</summary>
        Private Function NextSubtype(ByRef subtypeCode As Integer) As String Implements IEnumSubtype.Next
            If _position >= _items.Count Then Return ""
            Dim subtype As KeyValuePair(Of Integer, String) = CType([Next](), KeyValuePair(Of Integer, String))
            subtypeCode = subtype.Key
            Return subtype.Value
        End Function
    End Class

    ''' <summary>A set of distinct objects, walked with Reset and Next.</summary>
    Public Class SetClass
        Inherits ListEnumerator

        Public Sub New()
            MyBase.New(New Object() {})
        End Sub
    End Class

    ''' <summary>
    ''' Converts between the linear units through their length in meters. Decimal degrees count
    ''' as degrees of arc on the equator of a sphere of radius 6378137 meters.
    ''' </summary>
    Public Class UnitConverterClass
        Implements IUnitConverter

        Private Shared Function MetersPerUnit(units As esriUnits) As Double
            Select Case units
                Case esriUnits.esriInches : Return 0.0254
                Case esriUnits.esriPoints : Return 0.0254 / 72.0
                Case esriUnits.esriFeet : Return 0.3048
                Case esriUnits.esriYards : Return 0.9144
                Case esriUnits.esriMiles : Return 1609.344
                Case esriUnits.esriNauticalMiles : Return 1852.0
                Case esriUnits.esriMillimeters : Return 0.001
                Case esriUnits.esriCentimeters : Return 0.01
                Case esriUnits.esriMeters : Return 1.0
                Case esriUnits.esriKilometers : Return 1000.0
                Case esriUnits.esriDecimalDegrees : Return 6378137.0 * Math.PI / 180.0
                Case esriUnits.esriDecimeters : Return 0.1
                Case Else
                    Throw New ArgumentException("The unit has no length: " & units.ToString)
            End Select
        End Function

        Public Function ConvertUnits(dValue As Double, inUnits As esriUnits, outUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            If inUnits = outUnits Then Return dValue
            Return dValue * MetersPerUnit(inUnits) / MetersPerUnit(outUnits)
        End Function

        Public Function EsriUnitsAsString(units As esriUnits, appearance As esriCaseAppearance, bPlural As Boolean) As String Implements IUnitConverter.EsriUnitsAsString
            Select Case units
                Case esriUnits.esriInches : Return If(bPlural, "Inches", "Inch")
                Case esriUnits.esriPoints : Return If(bPlural, "Points", "Point")
                Case esriUnits.esriFeet : Return If(bPlural, "Feet", "Foot")
                Case esriUnits.esriYards : Return If(bPlural, "Yards", "Yard")
                Case esriUnits.esriMiles : Return If(bPlural, "Miles", "Mile")
                Case esriUnits.esriNauticalMiles : Return If(bPlural, "Nautical Miles", "Nautical Mile")
                Case esriUnits.esriMillimeters : Return If(bPlural, "Millimeters", "Millimeter")
                Case esriUnits.esriCentimeters : Return If(bPlural, "Centimeters", "Centimeter")
                Case esriUnits.esriMeters : Return If(bPlural, "Meters", "Meter")
                Case esriUnits.esriKilometers : Return If(bPlural, "Kilometers", "Kilometer")
                Case esriUnits.esriDecimalDegrees : Return If(bPlural, "Decimal Degrees", "Decimal Degree")
                Case esriUnits.esriDecimeters : Return If(bPlural, "Decimeters", "Decimeter")
                Case Else : Return If(bPlural, "Unknown Units", "Unknown Unit")
            End Select
        End Function
    End Class
#End Region

End Namespace
