' Shared helpers: binary readers for fixed-length zero-terminated strings, three-Single vectors
' and 24-bit integers; conversions of colours and light radius into byte ranges; invariant-culture
' number formatting; and a generic swap.
Imports System.Globalization
Imports System.Math
Imports PylReader.Map

Module Utils
    Public Function ReadFixedZString(ByVal r As IO.BinaryReader, ByVal len As Int32) As String
        Dim endPos As Long, s As String, b As Byte
        ' The stream always ends up len bytes past the start, whether or not a zero byte ends the
        ' string early.
        endPos = r.BaseStream.Position + len
        s = ""
        For i As Integer = 0 To len - 1
            b = r.ReadByte
            If b Then s &= Chr(b) Else Exit For
        Next
        r.BaseStream.Position = endPos
        Return s
    End Function

    Public Function ReadVector(ByVal r As IO.BinaryReader) As Vector
        Dim a As Vector
        a.X = r.ReadSingle
        a.Y = r.ReadSingle
        a.Z = r.ReadSingle
        Return a
    End Function

    Public Function ReadUInt24(ByVal r As IO.BinaryReader) As Int32
        ' Little-endian: the low 16 bits come first, then the top byte, giving 0..16777215.
        Dim val As Int32 = r.ReadUInt16
        val = val Or (CInt(r.ReadByte) << 16)
        Return val
    End Function

    Public Structure TextureAtlasPlacement
        Public iSource, iPage As Integer
        Public Position As Point
    End Structure
    Private Structure TextureAtlasSource
        Public iSource As Integer
        Public Size As Size
    End Structure

    Public Function ColorFromRGB555(ByVal pixel As UInt16) As Color
        ' Each 5-bit channel is moved to the top of an 8-bit byte, so 0x7FFF gives (248, 248,
        ' 248); bit 15 is ignored.
        Return Color.FromArgb((pixel And (31 << 10)) >> 7, (pixel And (31 << 5)) >> 2, (pixel And 31) << 3)
    End Function

    Public Sub LightColorToUnreal(ByVal col As Color, ByRef lightBrightness As Byte, ByRef lightHue As Byte, ByRef lightSaturation As Byte)
        ' Brightness is boosted by saturation and capped at 255. For pure red, 0.5 × 2 × 255 gives
        ' 255, with hue 0 and a saturation byte of 0.
        lightBrightness = Min(255%, CInt(col.GetBrightness * (1 + col.GetSaturation) * 255))
        lightHue = CInt(col.GetHue / 360 * 255)
        lightSaturation = CInt((1 - col.GetSaturation) * 255)
    End Sub

    Public Function LightRadiusToUnreal(ByVal radius As Single) As Byte
        ' A radius of 100 gives 4; larger results are capped at 255.
        Return Min(255%, CInt(radius / 25))
    End Function

    Public Function NumToStr(ByVal val As Single) As String
        ' The invariant culture keeps a period as the decimal separator whatever the machine
        ' locale.
        Return val.ToString("F6", CultureInfo.InvariantCulture)
    End Function

    Public Function NumToStr2(ByVal val As Single) As String
        Return val.ToString("F2", CultureInfo.InvariantCulture)
    End Function

    Public Function StrToNum(ByVal s As String) As Single
        Return Single.Parse(s, CultureInfo.InvariantCulture)
    End Function

    Public Sub Swap(Of T)(ByRef a As T, ByRef b As T)
        Dim tmp As T = a
        a = b
        b = tmp
    End Sub
End Module
