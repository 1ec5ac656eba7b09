Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.AO.Framework

Namespace AOGeometry

    ''' <summary>
    ''' Job A6: angles, the feet factor and the units label.
    ''' </summary>
    Public Class MathTests

        <Fact>
        Public Sub AnglesConvertBothWays()
            Dim angle As Double = 90
            ' The conversions change the variable passed in rather than returning a value. The
            ' same variable therefore goes from 90 to π/2 and back to 90, checked to 12 decimals.
            SolvofenMath.ConvertDegreesToRadians(angle)
            Assert.Equal(Math.PI / 2, angle, 12)
            SolvofenMath.ConvertRadiansToDegrees(angle)
            Assert.Equal(90, angle, 12)
        End Sub

        <Fact>
        Public Sub FeetFactorIsOneFootInMapUnitsOrMinusOne()
            ' The factor is one foot expressed in the given unit: 0.3048 for meters and 12 for
            ' inches. The last three units asserted here, including the enum's final marker, give
            ' -1 instead of a factor.
            Assert.Equal(0.3048, SolvofenMath.GetFeetConversionFactor(esriUnits.esriMeters), 12)
            Assert.Equal(12, SolvofenMath.GetFeetConversionFactor(esriUnits.esriInches), 12)
            Assert.Equal(-1, SolvofenMath.GetFeetConversionFactor(esriUnits.esriPoints))
            Assert.Equal(-1, SolvofenMath.GetFeetConversionFactor(esriUnits.esriUnknownUnits))
            Assert.Equal(-1, SolvofenMath.GetFeetConversionFactor(esriUnits.esriUnitsLast))
        End Sub

        <Fact>
        Public Sub UnitsLabelComesFromTheCoordinateSystemsUnitName()
            ' The label is chosen from the name of the system's linear unit. For example, Foot_US
            ' gives Feet, Meter gives Meters and Nautical_Mile gives Nautical Miles.
            Assert.Equal("Feet", SolvofenMath.SetUnitsLabel(New ProjectedCoordinateSystemClass("StatePlane", New LinearUnitClass("Foot_US"))))
            Assert.Equal("Meters", SolvofenMath.SetUnitsLabel(New ProjectedCoordinateSystemClass("UTM", New LinearUnitClass("Meter"))))
            Assert.Equal("Nautical Miles", SolvofenMath.SetUnitsLabel(New ProjectedCoordinateSystemClass("Sea", New LinearUnitClass("Nautical_Mile"))))
            ' A geographic system's label comes from its angular unit; radians keep the unit's name.
            Assert.Equal("Decimal Degrees", SolvofenMath.SetUnitsLabel(New GeographicCoordinateSystemClass("GCS_WGS_1984", New AngularUnitClass("Degrees"))))
            Assert.Equal("Radians", SolvofenMath.SetUnitsLabel(New GeographicCoordinateSystemClass("GCS_Radian", New AngularUnitClass("Radians"))))
            ' An angular unit outside the recognised ones gives Unknown Units. Passing no system
            ' at all gives an empty string rather than an exception.
            Assert.Equal("Unknown Units", SolvofenMath.SetUnitsLabel(New GeographicCoordinateSystemClass("GCS_Grad", New AngularUnitClass("Grad"))))
            Assert.Equal("", SolvofenMath.SetUnitsLabel(Nothing))
        End Sub

    End Class

End Namespace
