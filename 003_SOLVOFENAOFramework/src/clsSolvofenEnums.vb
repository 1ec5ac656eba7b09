' Declares click-count values 0 to 4 and shape-type bit flags (1, 2, 4, 8, 16), whose sum
' AllShapes is 31.
Imports ESRI.ArcGIS.Geometry

#Region "Framework values"
Public Enum SolvofenMouseClickCount
  None = 0
  FirstClick = 1
  SecondClick = 2
  ThirdClick = 3
  FourthClick = 4
End Enum


Public Enum SolvofenShapeTypes
  None = 0
  Point = 1
  Polyline = 2
  Polygon = 4
  MultiPoint = 8
  MultiPatch = 16
  AllShapes = Point + Polyline + Polygon + MultiPoint + MultiPatch
End Enum

#End Region
