Namespace Farms

#Region "FARMS values"
  ''' <summary>
  ''' UnknownType is 0, so an unassigned variable of this type reads as unknown.
  ''' </summary>
  Public Enum SolvofenGeneralDataTypes
    UnknownType = 0
    NumericType = 1
    DateType = 2
    StringType = 3
  End Enum


  Public Enum FarmsLayerType
    ParcelLayer = 0
    SoilsLayer = 1
    LanduseLayer = 2
    LinearLayer = 3
    ModifierLayer = 4
    SpotsLayer = 5
    DrainageDistrictsLayer = 6
    FloodLayer = 7
    LandcoverLayer = 8
    CRPLayer = 9
    StateLayer = 10
    PbaProjectLayer = 11
    ''' <summary>
    ''' Values 0 to 11 are consecutive. Other is 99, so the highest value is not a count of layer
    ''' types.
    ''' </summary>
    Other = 99
  End Enum

#End Region


End Namespace
