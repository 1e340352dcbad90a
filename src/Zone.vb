' Parses and writes the property text of a Zone entity, after the lines that the base Entity class
' handles. ParseProps reads a fixed sequence of lines, and ToStringInternal writes them back in
' the same order, so both methods must change together. Four leading zero fields are checked.
' Bounds is stored as a count line followed by one line per bound, each holding a name and six
' numbers.
Imports System.ComponentModel

Friend Class Zone
	Inherits Entity

	''' <summary>
	''' One named box. Its six numbers are stored per axis, min then max, rather than as two whole
	''' vectors.
	''' </summary>
	Public Structure Bound
		Public Name As String
		Public Min As Vector
		Public Max As Vector
	End Structure

	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero0 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero1 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero2 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero3 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown9 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown10 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown11 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown12 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown13 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown14 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown15 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown16 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown17 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown18 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown19 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown20 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown21 As Integer
	Public Bounds As List(Of Bound)
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown24 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown25 As Vector

	Public Sub New(ByVal text As String)
		MyBase.New(text)
	End Sub

	Protected Overrides Sub ParseProps(ByVal r As System.IO.TextReader)
		MyBase.ParseProps(r)
		' Unlike Bulb, no line is skipped after the base properties. The four Zero fields follow
		' at once, and each must be 0 or parsing throws InvalidDataException.
		Zero0 = CInt(r.ReadLine())
		If Zero0 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero1 = CInt(r.ReadLine())
		If Zero1 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero2 = CInt(r.ReadLine())
		If Zero2 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero3 = CInt(r.ReadLine())
		If Zero3 <> 0 Then Throw New System.IO.InvalidDataException()
		Dim Splitted As String() = r.ReadLine().Split(" "c)
		Unknown9 = CInt(Splitted(0))
		Unknown10 = StrToNum(Splitted(1))
		Unknown11 = StrToNum(Splitted(2))
		Unknown12 = StrToNum(Splitted(3))
		Unknown13 = StrToNum(Splitted(4))
		Splitted = r.ReadLine().Split(" "c)
		Unknown14 = CInt(Splitted(0))
		Unknown15 = CInt(Splitted(1))
		' This line is read and dropped, and ToStringInternal writes an empty line in its place.
		r.ReadLine()
		' Six integer fields on one line. A line with fewer than six fields makes the indexing
		' throw IndexOutOfRangeException.
		Splitted = r.ReadLine().Split(" "c)
		Unknown16 = CInt(Splitted(0))
		Unknown17 = CInt(Splitted(1))
		Unknown18 = CInt(Splitted(2))
		Unknown19 = CInt(Splitted(3))
		Unknown20 = CInt(Splitted(4))
		Unknown21 = CInt(Splitted(5))
		' Read before the list is created, which fixes the loop bound. A count of 0 reads no bound
		' lines.
		Dim BoundCount As Integer = CInt(r.ReadLine())
		Bounds = New List(Of Bound)
		For I As Integer = 0 To BoundCount - 1
			Dim B As Bound
			' For "box 0 10 -5 5 0 2", Name becomes "box", Min becomes (0, -5, 0) and Max becomes
			' (10, 5, 2).
			Splitted = r.ReadLine().Split(" "c)
			B.Name = Splitted(0)
			B.Min.X = StrToNum(Splitted(1))
			B.Max.X = StrToNum(Splitted(2))
			B.Min.Y = StrToNum(Splitted(3))
			B.Max.Y = StrToNum(Splitted(4))
			B.Min.Z = StrToNum(Splitted(5))
			B.Max.Z = StrToNum(Splitted(6))
			Bounds.Add(B)
		Next I
		' An integer followed by the X, Y and Z of Unknown25, which ToStringInternal writes back
		' through ToENTString after the integer and a space.
		Splitted = r.ReadLine().Split(" "c)
		Unknown24 = CInt(Splitted(0))
		Unknown25.X = StrToNum(Splitted(1))
		Unknown25.Y = StrToNum(Splitted(2))
		Unknown25.Z = StrToNum(Splitted(3))
	End Sub

	Protected Overrides Function ToStringInternal() As String
		Dim Builder As New System.Text.StringBuilder()
		Builder.Append(MyBase.ToStringInternal())
		Builder.AppendLine(Zero0)
		Builder.AppendLine(Zero1)
		Builder.AppendLine(Zero2)
		Builder.AppendLine(Zero3)
		Builder.AppendLine(Unknown9 & " " & NumToStr2(Unknown10) & " " & NumToStr2(Unknown11) & " " & NumToStr2(Unknown12) & " " & NumToStr2(Unknown13))
		Builder.AppendLine(Unknown14 & " " & Unknown15)
		Builder.AppendLine()
		Builder.AppendLine(Unknown16 & " " & Unknown17 & " " & Unknown18 & " " & Unknown19 & " " & Unknown20 & " " & Unknown21)
		Builder.AppendLine(Bounds.Count)
		For Each B As Bound In Bounds
			' Writes the interleaved axis order that ParseProps expects, so Min.X comes before
			' Max.X and likewise for Y and Z.
			Builder.AppendLine(B.Name & " " & NumToStr2(B.Min.X) & " " & NumToStr2(B.Max.X) & " " & NumToStr2(B.Min.Y) & " " & NumToStr2(B.Max.Y) & " " & NumToStr2(B.Min.Z) & " " & NumToStr2(B.Max.Z))
		Next
		' Uses Append rather than AppendLine, so the text ends after this line with no line
		' terminator.
		Builder.Append(Unknown24 & " " & Unknown25.ToENTString())
		Return Builder.ToString()
	End Function
End Class
