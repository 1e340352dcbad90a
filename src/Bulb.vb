' Reads and writes the property text of a Bulb entity, after the lines that EntityWithMesh
' handles. ParseProps calls the base parser first and then reads the following lines in a fixed
' order. ToStringInternal writes the base text and then the same groups in the same order, so a
' change to one method must be mirrored in the other or a saved file will no longer parse. Fields
' marked Zero must read as 0 or parsing throws InvalidDataException. The string lists and the
' light states are each stored as a count followed by that many entries.
Imports System.ComponentModel

Friend Class Bulb
	Inherits EntityWithMesh

	''' <summary>
	''' One entry of LightStates, filled from four consecutive lines: the first field alone, then R
	''' G B of Color, then the two radius fields, then Unknown4 and Unknown5.
	''' </summary>
	Public Structure LightState
		Public MaybeDuration As Single
		Public Color As Color
		Public MaybeMinRadius As Single
		Public MaybeMaxRadius As Single
		<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown4 As Single
		<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown5 As Single
	End Structure

	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero2 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero3 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero4 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero5 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero6 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero7 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public List3 As List(Of String)
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero8 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Zero9 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public List4 As List(Of String)
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public List5 As List(Of String)
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public List6 As List(Of String)
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public List7 As List(Of String)
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown9 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown10 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown11 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown12 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown13 As Single
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown14 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown15 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown16 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown17 As Integer
	''' <summary>
	''' Its count is not kept in any field. ParseProps takes it from the first field of the line
	''' before the entries, and ToStringInternal writes LightStates.Count there.
	''' </summary>
	Public LightStates As List(Of LightState)
	Public LensFlareTexture As String
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown18 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown19 As Integer
	<EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown20 As Integer

	Public Sub New(ByVal text As String)
		MyBase.New(text)
	End Sub

	Protected Overrides Sub ParseProps(ByVal r As System.IO.TextReader)
		MyBase.ParseProps(r)
		' The line after the base properties is read and dropped. ToStringInternal writes an empty
		' line in its place, so any text it held is not kept.
		r.ReadLine()
		Zero = CInt(r.ReadLine())
		' Each Zero field accepts only 0, so a saved file always writes 0 back. Any other value,
		' or a line CInt cannot convert, throws.
		If Zero <> 0 Then Throw New System.IO.InvalidDataException()
		Zero2 = CInt(r.ReadLine())
		If Zero2 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero3 = CInt(r.ReadLine())
		If Zero3 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero4 = CInt(r.ReadLine())
		If Zero4 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero5 = CInt(r.ReadLine())
		If Zero5 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero6 = CInt(r.ReadLine())
		If Zero6 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero7 = CInt(r.ReadLine())
		If Zero7 <> 0 Then Throw New System.IO.InvalidDataException()
		r.ReadLine()
		List3 = New List(Of String)
		' Each list is a count line followed by that many lines, each with one leading space that
		' is stripped here and restored on write. A count of 2 with lines " a" and " b" gives the
		' list {"a", "b"}, and a count of 0 reads no lines.
		For I As Integer = 0 To CInt(r.ReadLine()) - 1
			Dim S As String = r.ReadLine()
			' A line without the leading space, including an empty line, is rejected rather than
			' stored.
			If Not S.StartsWith(" ") Then Throw New System.IO.InvalidDataException()
			List3.Add(S.Substring(1))
		Next I
		Zero8 = CInt(r.ReadLine())
		If Zero8 <> 0 Then Throw New System.IO.InvalidDataException()
		Zero9 = CInt(r.ReadLine())
		If Zero9 <> 0 Then Throw New System.IO.InvalidDataException()
		List4 = New List(Of String)
		For I As Integer = 0 To CInt(r.ReadLine()) - 1
			Dim S As String = r.ReadLine()
			If Not S.StartsWith(" ") Then Throw New System.IO.InvalidDataException()
			List4.Add(S.Substring(1))
		Next I
		List5 = New List(Of String)
		For I As Integer = 0 To CInt(r.ReadLine()) - 1
			Dim S As String = r.ReadLine()
			If Not S.StartsWith(" ") Then Throw New System.IO.InvalidDataException()
			List5.Add(S.Substring(1))
		Next I
		List6 = New List(Of String)
		For I As Integer = 0 To CInt(r.ReadLine()) - 1
			Dim S As String = r.ReadLine()
			If Not S.StartsWith(" ") Then Throw New System.IO.InvalidDataException()
			List6.Add(S.Substring(1))
		Next I
		List7 = New List(Of String)
		For I As Integer = 0 To CInt(r.ReadLine()) - 1
			Dim S As String = r.ReadLine()
			If Not S.StartsWith(" ") Then Throw New System.IO.InvalidDataException()
			List7.Add(S.Substring(1))
		Next I
		' Fields are split at every single space, so a doubled space shifts later values into the
		' wrong fields or gives CInt an empty string, which it rejects. The first field is an
		' integer and the next four go through StrToNum.
		Dim Splitted As String() = r.ReadLine().Split(" "c)
		Unknown9 = CInt(Splitted(0))
		Unknown10 = StrToNum(Splitted(1))
		Unknown11 = StrToNum(Splitted(2))
		Unknown12 = StrToNum(Splitted(3))
		Unknown13 = StrToNum(Splitted(4))
		Splitted = r.ReadLine().Split(" "c)
		Unknown14 = CInt(Splitted(0))
		Unknown15 = CInt(Splitted(1))
		' Another dropped line, which ToStringInternal writes back as empty.
		r.ReadLine()
		' The first field is the light state count and serves only as the loop bound below; fields
		' 1 and 2 are stored. For "2 0 1", two states are read, Unknown16 becomes 0 and Unknown17
		' becomes 1.
		Splitted = r.ReadLine().Split(" "c)
		Unknown16 = CInt(Splitted(1))
		Unknown17 = CInt(Splitted(2))
		LightStates = New List(Of LightState)
		For I As Integer = 0 To CInt(Splitted(0)) - 1
			Dim L As LightState
			L.MaybeDuration = StrToNum(r.ReadLine())
			Splitted = r.ReadLine().Split(" "c)
			' FromArgb with three arguments sets alpha to 255 and throws ArgumentException for any
			' component outside 0 to 255.
			L.Color = Color.FromArgb(CInt(Splitted(0)), CInt(Splitted(1)), CInt(Splitted(2)))
			Splitted = r.ReadLine().Split(" "c)
			L.MaybeMinRadius = StrToNum(Splitted(0))
			L.MaybeMaxRadius = StrToNum(Splitted(1))
			Splitted = r.ReadLine().Split(" "c)
			L.Unknown4 = StrToNum(Splitted(0))
			L.Unknown5 = StrToNum(Splitted(1))
			LightStates.Add(L)
		Next I
		Splitted = r.ReadLine().Split(" "c)
		' The texture name is the first space-separated token, so a name containing a space would
		' be cut there and its remainder read as Unknown18.
		LensFlareTexture = Splitted(0)
		Unknown18 = CInt(Splitted(1))
		' Read and dropped; the matching output is the empty line written before the last line.
		r.ReadLine()
		Splitted = r.ReadLine().Split(" "c)
		Unknown19 = CInt(Splitted(0))
		Unknown20 = CInt(Splitted(1))
	End Sub

	Protected Overrides Function ToStringInternal() As String
		Dim Builder As New System.Text.StringBuilder()
		Builder.Append(MyBase.ToStringInternal())
		' Matches the line that ParseProps drops after the base properties.
		Builder.AppendLine()
		Builder.AppendLine(Zero)
		Builder.AppendLine(Zero2)
		Builder.AppendLine(Zero3)
		Builder.AppendLine(Zero4)
		Builder.AppendLine(Zero5)
		Builder.AppendLine(Zero6)
		Builder.AppendLine(Zero7)
		Builder.AppendLine()
		' Count first, then each entry with its leading space restored, mirroring the read loops.
		Builder.AppendLine(List3.Count)
		For Each S As String In List3
			Builder.AppendLine(" " & S)
		Next
		Builder.AppendLine(Zero8)
		Builder.AppendLine(Zero9)
		Builder.AppendLine(List4.Count)
		For Each S As String In List4
			Builder.AppendLine(" " & S)
		Next
		Builder.AppendLine(List5.Count)
		For Each S As String In List5
			Builder.AppendLine(" " & S)
		Next
		Builder.AppendLine(List6.Count)
		For Each S As String In List6
			Builder.AppendLine(" " & S)
		Next
		Builder.AppendLine(List7.Count)
		For Each S As String In List7
			Builder.AppendLine(" " & S)
		Next
		Builder.AppendLine(Unknown9 & " " & NumToStr2(Unknown10) & " " & NumToStr2(Unknown11) & " " & NumToStr2(Unknown12) & " " & NumToStr2(Unknown13))
		Builder.AppendLine(Unknown14 & " " & Unknown15)
		Builder.AppendLine()
		' The count written first is what ParseProps uses to know how many four-line groups
		' follow.
		Builder.AppendLine(LightStates.Count & " " & Unknown16 & " " & Unknown17)
		For Each L As LightState In LightStates
			Builder.AppendLine(NumToStr2(L.MaybeDuration))
			' Alpha is not written, so a Color with any alpha other than 255 comes back opaque
			' after a reload.
			Builder.AppendLine(L.Color.R & " " & L.Color.G & " " & L.Color.B)
			Builder.AppendLine(NumToStr2(L.MaybeMinRadius) & " " & NumToStr2(L.MaybeMaxRadius))
			Builder.AppendLine(NumToStr2(L.Unknown4) & " " & NumToStr2(L.Unknown5))
		Next
		Builder.AppendLine(LensFlareTexture & " " & Unknown18)
		Builder.AppendLine()
		Builder.AppendLine(Unknown19 & " " & Unknown20)
		Return Builder.ToString()
	End Function
End Class
