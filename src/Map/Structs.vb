' Field-only records for map cells, planes, polygons and vertices, with no methods or validation;
' every field starts at zero.
Namespace Map
Friend Structure Cell
  Public CellX, CellY, CellZ As Byte
  Public Unknown, iFirstPoly, NumPolys, iLastPolyExcl As UShort
End Structure

Friend Structure Plane
  Public Normal As Vector
  ''' <summary>
  ''' Stored as given; nothing here normalizes Normal or relates it to Distance.
  ''' </summary>
  Public Distance As Single
End Structure

Friend Structure Polygon
  Public NumVerts As Byte
  Public iVertIndices As Integer
  Public iSurf As UShort
End Structure

Friend Structure Vertex
  Public Position As Vector
  Public Unknown1, Unknown2 As Short
End Structure
End Namespace
