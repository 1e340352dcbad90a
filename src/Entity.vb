' Parses one entity from a block of text and writes it back in the same line layout. FromString
' reads the name after "; " on the header line and picks the class to build. The constructor then
' reads the fixed sections in order and passes the reader to the overridable ParseProps so a
' subclass can read its own lines. It keeps every remaining line unchanged in OtherProps. ToString
' writes the same sections in the same order and inserts ToStringInternal where ParseProps read,
' so parsing and writing stay symmetric.
Imports System.ComponentModel
Imports System.IO

Friend Class Entity
    ''' <summary>
    ''' Set from the second text line, which is converted to this enum as a number and must match
    ''' the first field of the third line.
    ''' </summary>
    Public Type As EType
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public TypeName As String
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Tag As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown As Integer
    Public Location As Vector
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown2 As Vector
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown3 As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown4 As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown5 As Vector
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown6 As Integer
    Public LongName As String
    Public LongName2 As String
    ''' <summary>
    ''' Filled from the run of lines that begin with a space right after LongName2, two integers per
    ''' line.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown7 As New List(Of TwoInts)
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public List1 As New List(Of ThreeInts)
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown8 As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public List2 As New List(Of ThreeInts)
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown8b As New List(Of Integer)
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public OtherProps As New List(Of String)

    ''' <summary>
    ''' A number on the second line that is not listed here still converts, to an unnamed value,
    ''' rather than failing.
    ''' </summary>
    Public Enum EType
        Sope = 0
        LevelManager = 2
        LEVEL_MUSIC_SOURCE = 3
        LEVEL_SPEECH_SOURCE = 4
        LEVEL_TIMER = 5
        Bulb = 7
        Door = 8
        Trash = 9
        Switch = 10
        QILF = 12
        Elevator = 13
        Zone = 14
        Scene = 15
        Steam = 16
        Part = 17
        Rod = 18
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Structure TwoInts
        Public A As Integer
        Public B As Integer
    End Structure

    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Structure ThreeInts
        Public A As Integer
        Public B As Integer
        Public C As Integer
    End Structure

    Public Shared Function FromString(s As String) As Entity
        If Not s.StartsWith("; ") Then
            Throw New InvalidDataException
        End If

        ' The header ends at the first line break, CRLF or LF; a CR before the LF is not part of
        ' the type name.
        Dim i = s.IndexOf(vbLf)
        ' With no line feed, i is -1 and Substring throws ArgumentOutOfRangeException rather than
        ' InvalidDataException.
        Dim str = s.Substring(2, i - 2).TrimEnd(vbCr)
        ' For example, "; Door" followed by CRLF gives str "Door", upper-cased to "DOOR", so an
        ' EntityWithMesh is built from the whole text s; an unlisted name throws.
        Select Case str.ToUpper(Globalization.CultureInfo.InvariantCulture)
            Case "BULB"
                Return New Bulb(s)
            Case "SOPE", "DOOR", "TRASH", "SWITCH", "QILF", "ELEVATOR", "SCENE", "STEAM", "PART", "ROD"
                Return New EntityWithMesh(s)
            Case "ZONE"
                Return New Zone(s)
            ' These types read no extra lines, so everything after the Unknown8b values goes into
            ' OtherProps.
            Case "LEVEL_MUSIC_SOURCE", "LEVEL_SPEECH_SOURCE", "LEVEL_TIMER", "LEVELMANAGER"
                Return New Entity(s)
            Case Else
                Throw New InvalidDataException()
        End Select
    End Function

    Public Sub New(text As String)
        Using sr As New IO.StringReader(text)

            Dim Count As Integer
            Dim line As String
            line = sr.ReadLine()
            If Not line.StartsWith("; ") Then _
                Throw New InvalidDataException
            ' TypeName keeps the case as read; ReadLine has already removed the line break.
            TypeName = line.Substring(2)
            Type = sr.ReadLine()

            Dim parts As String()
            ''sope tag unknown
            parts = sr.ReadLine().Split(" "c)
            ' The third line must repeat the type number in its first field, followed by Tag and
            ' Unknown.
            If parts(0) <> Type Then Throw New InvalidDataException
            Tag = parts(1)
            Unknown = parts(2)
            ''location in game
            Location = Vector.FromSpaces(sr.ReadLine())
            ''unknown vector in world
            Unknown2 = Vector.FromSpaces(sr.ReadLine())
            ''unk?
            parts = sr.ReadLine().Split(" "c)
            Unknown3 = parts(0)
            Unknown4 = parts(1)
            ''unkV?
            Unknown5 = Vector.FromSpaces(sr.ReadLine())
            ''((red mist rod (long list, bottom))) == 1 else 13
            Unknown6 = sr.ReadLine()
            ''TYPE NAME
            LongName = sr.ReadLine()
            ''LEVEL NUMBER # (WARPPOINT ?), HFIRST (TEST), OFFICERDRAPER (SEE: IN), # (ANDRE.RUN?), LEVEL_MUSIC_SOURCE, LEVEL_SPEECH_SOURCE
            LongName2 = sr.ReadLine()

            ''names including filename
            While True
                line = sr.ReadLine()
                ' The first line without a leading space ends this run and is then reused below as
                ' List1's count.
                If Not line.StartsWith(" ") Then
                    Exit While
                End If
                parts = line.Split({" "}, StringSplitOptions.RemoveEmptyEntries)
                Unknown7.Add(New TwoInts With {.A = parts(0), .B = parts(1)})
            End While

            ''pipes and raccoons, count in Line
            Count = line
            ' Every one of the Count rows must begin with a space; rows are split on runs of
            ' spaces, so extra padding is tolerated.
            For i = 0 To Count - 1
                line = sr.ReadLine()
                If Not line.StartsWith(" ") Then Throw New InvalidDataException
                parts = line.Split({" "}, StringSplitOptions.RemoveEmptyEntries)
                List1.Add(New ThreeInts With {.A = parts(0), .B = parts(1), .C = parts(2)})
            Next
            ''raccoon hubs, count and one unknown
            parts = sr.ReadLine().Split(" "c)
            Unknown8 = parts(1)
            Count = parts(0)
            For i = 0 To Count - 1
                line = sr.ReadLine()
                parts = line.Split(" "c)
                List2.Add(New ThreeInts With {.A = parts(0), .B = parts(1), .C = parts(2)})
            Next
            ''snake pits and greaseweasel doors, count followed by some stuff (general layer id in snake pit case
            Count = sr.ReadLine()
            parts = sr.ReadLine().Split({" "}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length <> Count Then
                Throw New InvalidDataException
            End If
            For Each part In parts
                Unknown8b.Add(part)
            Next

            ' Subclasses read their own fixed lines here, so this call must stay between the
            ' Unknown8b line and the loop that keeps trailing lines.
            ParseProps(sr)

            ' Everything left is kept verbatim until the reader ends; a line that looks like a
            ' header is rejected.
            While True
                line = sr.ReadLine
                If line Is Nothing Then
                    Exit While
                End If
                If line.StartsWith("; ") Then
                    Throw New InvalidDataException
                End If
                OtherProps.Add(line)
            End While

        End Using
    End Sub

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine("; " & TypeName)
        sb.AppendLine(Type)
        sb.AppendLine(Type & " " & Tag & " " & Unknown)
        sb.AppendLine(Location.ToENTString())
        sb.AppendLine(Unknown2.ToENTString())
        sb.AppendLine(Unknown3 & " " & Unknown4)
        sb.AppendLine(Unknown5.ToENTString())
        sb.AppendLine(Unknown6)
        sb.AppendLine(LongName)
        sb.AppendLine(LongName2)
        ' Rows get a leading space so the parse loop accepts them, and the List1 count line that
        ' follows has none, which ends that loop.
        For Each twoInts In Unknown7
            sb.AppendLine(" " & twoInts.A & " " & twoInts.B)
        Next
        sb.AppendLine(List1.Count)
        For Each threeInts In List1
            sb.AppendLine(" " & threeInts.A & " " & threeInts.B & " " & threeInts.C)
        Next
        ' Count first, then Unknown8, matching parts(0) and parts(1) in the parse.
        sb.AppendLine(List2.Count & " " & Unknown8)
        For Each threeInts In List2
            sb.AppendLine(threeInts.A & " " & threeInts.B & " " & threeInts.C)
        Next
        sb.AppendLine(Unknown8b.Count)
        ' Each value gets a trailing space, which the parser drops by removing empty entries; with
        ' no values an empty line is written, which parses back as zero.
        For Each v In Unknown8b
            sb.Append(v & " ")
        Next
        sb.AppendLine()
        ' Subclass lines go here, the same position ParseProps read them from.
        sb.Append(ToStringInternal)
        For i = 0 To OtherProps.Count - 1
            sb.Append(OtherProps(i))
            If i < OtherProps.Count - 1 Then
                sb.AppendLine()
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Does nothing here; an override reads from r, which sits just after the Unknown8b values. It
    ''' runs inside the base constructor, so subclass field initializers run afterwards and would
    ''' overwrite values set here.
    ''' </summary>
    Protected Overridable Sub ParseProps(r As IO.TextReader)
    End Sub

    ''' <summary>
    ''' A non-empty result must end in a line break, since OtherProps is appended straight after it.
    ''' </summary>
    Protected Overridable Function ToStringInternal() As String
        Return ""
    End Function
End Class
