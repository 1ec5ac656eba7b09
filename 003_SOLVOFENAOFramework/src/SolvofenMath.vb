Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Summary description for SolvofenMath.
''' </summary>
Public NotInheritable Class SolvofenMath
    ''' <summary>
    ''' Converts a double angle value from Degrees to Radians.
    ''' </summary>
    Public Shared Sub ConvertDegreesToRadians(ByRef angle As Double)
        ' The value is replaced in place through ByRef. For example, 90 degrees becomes PI/2,
        ' about 1.5708.
        angle = angle * Math.PI / 180.0   'degrees to radians 
    End Sub

    ''' <summary>
    ''' Converts a double angle value from Radians to Degrees.
    ''' </summary>
    Public Shared Sub ConvertRadiansToDegrees(ByRef angle As Double)
        ' PI radians becomes 180. Running both conversions in turn returns the starting value,
        ' apart from floating-point rounding.
        angle = angle * 180.0 / Math.PI   'radians to degrees
    End Sub

    ''' <summary>
    ''' Gets the number of units for a foot in the spatial reference.
    ''' Return -1 if the unit factor cannot be determined. 
    ''' </summary>
    ''' <param name="mapUnits">The current spatial reference to be converted</param>
    ''' <returns>feetfactor. Represents the number of units for a foot. 
    ''' ie. 0.3048 for a spatial reference in meters.</returns>
    Public Shared Function GetFeetConversionFactor(mapUnits As ESRI.ArcGIS.esriSystem.esriUnits) As Double
        Dim feetfactor As Double = -1
        ' Points, the enumeration's end marker and unknown units have no foot equivalent here.
        ' Callers must test for -1 before using the result as a multiplier.
        If mapUnits = esriUnits.esriPoints Or mapUnits = esriUnits.esriUnitsLast Or mapUnits = esriUnits.esriUnknownUnits Then Return feetfactor


        Dim feetUnitConverter As IUnitConverter = New UnitConverterClass
        ' One foot is expressed in map units. For example, a meter-based map gives 0.3048.
        feetfactor = feetUnitConverter.ConvertUnits(1.0, esriUnits.esriFeet, mapUnits)

        Return feetfactor
    End Function
    ''' <summary>
    ''' Gets a text string label for the map unit type.
    ''' </summary>
    ''' <param name="inSpatialReference">an ESRI ArcGIS Geometry ISpatialReference2 interface</param>
    ''' <returns>unitName. A text string representing a unit label. ie. meters, feet.</returns>
    Public Shared Function SetUnitsLabel(inSpatialReference As ISpatialReference2) As String

        Dim unitsLabel As String = ""  'The text string to be returned by this function.
        ' A missing spatial reference yields an empty label rather than an exception.
        If inSpatialReference Is Nothing Then Return unitsLabel

        Dim unitConverter As IUnitConverter = New UnitConverterClass
        Dim esriUnit As esriUnits = esriUnits.esriUnknownUnits
        Dim coordUnitName As String = ""

        'Determine if the coordinate system is a geographic or projected coordinate system
        'Get the linear unit name if it is a projected coordinate system
        'Get the angular unit if it is a geographic coordinate system
        If TypeOf inSpatialReference Is IGeographicCoordinateSystem2 Then
            Dim geoCoordSys As IGeographicCoordinateSystem2 = CType(inSpatialReference, IGeographicCoordinateSystem2)
            Dim angularUnit As IAngularUnit = geoCoordSys.CoordinateUnit
            coordUnitName = angularUnit.Name
        ElseIf TypeOf inSpatialReference Is IProjectedCoordinateSystem5 Then
            'Obtain the coordinate system's linear unit.
            Dim projCoordSys As IProjectedCoordinateSystem5 = CType(inSpatialReference, IProjectedCoordinateSystem5)
            Dim linearUnit As ILinearUnit = projCoordSys.CoordinateUnit
            coordUnitName = linearUnit.Name
        End If

        'Determine the type of unit of the current coordinate system.
        Select Case True
            ' Cases are tried in order and the first true one wins. Nautical_Mile must stay
            ' ahead of Mile, because a nautical mile unit name also contains Mile.
            Case coordUnitName.Contains("Foot")
                esriUnit = esriUnits.esriFeet
            Case coordUnitName.Contains("Inch")
                esriUnit = esriUnits.esriInches
            Case coordUnitName.Contains("Meter")
                esriUnit = esriUnits.esriMeters
            Case coordUnitName.Contains("Nautical_Mile")
                esriUnit = esriUnits.esriNauticalMiles
            Case coordUnitName.Contains("Mile")
                esriUnit = esriUnits.esriMiles
            Case coordUnitName.Contains("Yard")
                esriUnit = esriUnits.esriYards
            Case coordUnitName.Equals("Centimeter")
                esriUnit = esriUnits.esriCentimeters
            Case coordUnitName.Equals("Decimeter")
                esriUnit = esriUnits.esriDecimeters
            Case coordUnitName.Equals("Kilometer")
                esriUnit = esriUnits.esriKilometers
            Case coordUnitName.Equals("Millimeter")
                esriUnit = esriUnits.esriMillimeters
            Case coordUnitName.Equals("Degrees")
                esriUnit = esriUnits.esriDecimalDegrees
            Case coordUnitName.Equals("Radians")
                ' Radians has no entry in this conversion, so the coordinate unit name itself
                ' is returned as the label.
                Return coordUnitName
            Case Else
                ' Any other name, including an empty one, gets the converter's label for
                ' unknown units.
                esriUnit = esriUnits.esriUnknownUnits
        End Select

        'Translate the unit constant to a text string.
        unitsLabel = unitConverter.EsriUnitsAsString(esriUnit, esriCaseAppearance.esriCaseAppearanceUnchanged, True)
        Return unitsLabel
    End Function
End Class
