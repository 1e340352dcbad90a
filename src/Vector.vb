''' <summary>
''' Holds a three-component single-precision value with component arithmetic, length, normalization,
''' dot product and text conversion. As a structure, each operator builds a new Vector and never
''' changes its operands. Display and the bracketed X=,Y=,Z= form go through Utils.NumToStr, the
''' space-separated form uses invariant two-decimal formatting, and FromSpaces reads space-separated
''' text back through Utils.StrToNum.
''' </summary>
Friend Structure Vector
  Public X, Y, Z As Single

  Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
    Me.X = x : Me.Y = y : Me.Z = z
  End Sub

  Public ReadOnly Property Length() As Single
    Get
      ' X ^ 2 is Double, so the Double root is narrowed to Single on return; (3,4,0) gives 5.
      Return System.Math.Sqrt((X ^ 2) + (Y ^ 2) + (Z ^ 2))
    End Get
  End Property

  Public ReadOnly Property Normalized() As Vector
    Get
      ' A zero vector gives NaN components, since 0/0 is NaN; (3,4,0) becomes (0.6,0.8,0).
      Return Me / Length
    End Get
  End Property

#Region "Operators"
  Public Shared Operator +(ByVal lhs As Vector, ByVal rhs As Vector) As Vector
    Return New Vector(lhs.X + rhs.X, lhs.Y + rhs.Y, lhs.Z + rhs.Z)
  End Operator

  Public Shared Operator -(ByVal lhs As Vector, ByVal rhs As Vector) As Vector
    Return New Vector(lhs.X - rhs.X, lhs.Y - rhs.Y, lhs.Z - rhs.Z)
  End Operator

  Public Shared Operator *(ByVal lhs As Vector, ByVal rhs As Single) As Vector
    Return New Vector(lhs.X * rhs, lhs.Y * rhs, lhs.Z * rhs)
  End Operator

  Public Shared Operator *(ByVal lhs As Single, ByVal rhs As Vector) As Vector
    Return New Vector(lhs * rhs.X, lhs * rhs.Y, lhs * rhs.Z)
  End Operator

  Public Shared Operator *(ByVal lhs As Vector, ByVal rhs As Vector) As Vector
    ' Component-wise product, not a dot product; Dot gives the scalar.
    Return New Vector(lhs.X * rhs.X, lhs.Y * rhs.Y, lhs.Z * rhs.Z)
  End Operator

  Public Shared Operator /(ByVal lhs As Vector, ByVal rhs As Single) As Vector
    Return New Vector(lhs.X / rhs, lhs.Y / rhs, lhs.Z / rhs)
  End Operator
#End Region

  Public Shared Function Dot(ByVal v1 As Vector, ByVal v2 As Vector) As Single
    Return v1.X * v2.X + v1.Y * v2.Y + v1.Z * v2.Z
  End Function

  Public Overrides Function ToString() As String
    Return Utils.NumToStr(X) & ", " & Utils.NumToStr(Y) & ", " & Utils.NumToStr(Z)
  End Function

  Public Function ToENTString() As String
    ' (1.5,-2,0) gives "1.50 -2.00 0.00" whatever the current culture.
    Return X.ToString("F2", System.Globalization.CultureInfo.InvariantCulture) & " " & _
           Y.ToString("F2", System.Globalization.CultureInfo.InvariantCulture) & " " & _
           Z.ToString("F2", System.Globalization.CultureInfo.InvariantCulture)
  End Function

  Public Function ToUnrealString() As String
    Return "(X=" & Utils.NumToStr(X) & _
           ",Y=" & Utils.NumToStr(Y) & _
           ",Z=" & Utils.NumToStr(Z) & ")"
  End Function

  Public Shared Function FromSpaces(ByVal s As String) As Vector
    ' RemoveEmptyEntries skips repeated spaces; fewer than three parts throws
    ' IndexOutOfRangeException and extra parts are ignored.
    Dim Parts() As String = s.Split(New String() {" "}, System.StringSplitOptions.RemoveEmptyEntries)

    Return New Vector(Utils.StrToNum(Parts(0)), _
                      Utils.StrToNum(Parts(1)), _
                      Utils.StrToNum(Parts(2)))
  End Function
End Structure
