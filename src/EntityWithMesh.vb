' Reads and writes the extra lines that follow the base fixed sections for the types FromString
' maps here: two numbers and an integer, three single integers, three names and a final integer.
' ParseProps reads them during the base constructor, and ToStringInternal writes them back in the
' same order.
Imports System.ComponentModel

Friend Class EntityWithMesh
    Inherits Entity

    ''some floats, one int
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown21 As Single
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown21b As Single
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown21c As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown22 As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown23 As Integer
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown24 As Integer
    ''meshes and textures used
    Public CHMName As String
    Public CHSName As String
    Public CHTName As String
    <EditorBrowsable(EditorBrowsableState.Advanced)> Public Unknown25 As Integer 'vbind

    Public Sub New(text As String)
        MyBase.New(text)
    End Sub

    Protected Overrides Sub ParseProps(r As IO.TextReader)
        ' The base reads nothing, so r still starts at this class's first line.
        MyBase.ParseProps(r)

        Dim line As String
        ''XAttachPoint YAttachPoint ObjectTag (always zero)
        line = r.ReadLine()
        ' Fields are split on single spaces, so a doubled space leaves an empty field for StrToNum
        ' or CInt.
        Dim split = line.Split(" "C)
        Unknown21 = StrToNum(split(0))
        Unknown21b = StrToNum(split(1))
        Unknown21c = CInt(split(2))
        Unknown22 = r.ReadLine()
        Unknown23 = r.ReadLine()
        Unknown24 = r.ReadLine()
        line = r.ReadLine()
        ' Only the first three names are kept, so extra fields are lost on write, and a name
        ' containing a space shifts the rest.
        split = line.Split(" "c)
        CHMName = split(0)
        CHSName = split(1)
        CHTName = split(2)
        Unknown25 = r.ReadLine()
    End Sub

    Protected Overrides Function ToStringInternal() As String
        Dim sb As New Text.StringBuilder
        sb.Append(MyBase.ToStringInternal())
        sb.AppendLine(NumToStr2(Unknown21) & " " & NumToStr2(Unknown21b) & " " & Unknown21c)
        sb.AppendLine(Unknown22)
        sb.AppendLine(Unknown23)
        sb.AppendLine(Unknown24)
        sb.AppendLine(CHMName & " " & CHSName & " " & CHTName)
        ' The final line break lets OtherProps start on a new line.
        sb.AppendLine(Unknown25)
        Return sb.ToString()
    End Function
End Class
