''' <summary>
''' Field-only records for polygons, vertices and frames, built from Vector and Matrix3x3 fields,
''' with no methods or validation.
''' </summary>
Friend Structure CHMPoly
  Public iVert1, iVert2, iVert3, iTexture As UShort
  Public U1, V1, _
         U2, V2, _
         U3, V3 As Single

  Public Normal As Vector
End Structure

Friend Structure CHMVertex
  Public Position, MaybeNormal As Vector
End Structure

Friend Structure CHSFrame
  Public Unknown As Byte
  Public Position As Vector
  Public Matrix As Matrix3x3
End Structure
