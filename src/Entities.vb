''' <summary>
''' Entity list for one file. Items keeps the order of the file, and Save writes it back in that order.
''' </summary>
Friend Class Entities
	Public Items As List(Of Entity)

	Public Sub New()
		Items = New List(Of Entity)()
	End Sub

	Public Sub New(ByVal file As String)
		Items = New List(Of Entity)()
		Dim EntityTexts As New List(Of System.Text.StringBuilder)()
		Using R As New System.IO.StreamReader(file, System.Text.Encoding.GetEncoding(1250))
			Do Until R.EndOfStream
				Dim Line As String = R.ReadLine()
				' A line beginning with "; " starts a new entity. A file of no entities holds only
				' the -1 terminator that Save writes; any other first line has no entity to append to.
				If EntityTexts.Count = 0 AndAlso Line = "-1" Then Exit Do
				If Line.StartsWith("; ") Then EntityTexts.Add(New System.Text.StringBuilder())
				EntityTexts(EntityTexts.Count - 1).Append(Line)
				' No line break is added after the final line of the file, so the -1 check below
				' finds it at the very end.
				If Not R.EndOfStream Then EntityTexts(EntityTexts.Count - 1).AppendLine()
			Loop
		End Using
		For I As Integer = 0 To EntityTexts.Count - 1
			Dim Text As String = EntityTexts(I).ToString()
			If I = EntityTexts.Count - 1 Then
				' Only the last entity carries the -1 terminator that Save writes, and it is cut
				' off before parsing. An empty file, or one holding only the terminator, gives no
				' entities and skips this check.
				If Not Text.EndsWith("-1") Then Throw New System.IO.InvalidDataException()
				Text = Text.Substring(0, Text.Length - 2)
			End If
			Me.Items.Add(Entity.FromString(Text))
		Next I
	End Sub

	Public Sub Save(ByVal file As String)
		' FileMode.Create replaces any existing file of that name.
		Using W As New System.IO.StreamWriter(New System.IO.FileStream(file, System.IO.FileMode.Create, System.IO.FileAccess.Write), System.Text.Encoding.GetEncoding(1250))
			For I As Integer = 0 To Me.Items.Count - 1
				W.WriteLine(Me.Items(I).ToString())
			Next I
			W.Write("-1")
		End Using
	End Sub
End Class
