' Loads one map file and shows its surfaces, polygons, planes and cells in list views, beside a
' summary that prints each largest index next to the length of the array it points into. OpenFor
' must run first: it sets curFile, which the paint, click and value-changed handlers all read,
' then shows the form modally. The three cell pickers choose one cell, and nuCell_ValueChanged
' lists its vertex positions by following cell to polygon range to vertex-index run to vertex. The
' pPolycount panel draws one Y layer of cells as a grid shaded by polygon count, and clicking it
' sets the X and Z pickers.
Imports PylReader.Map

Public Class MapAnalyzer
    ''' <summary>
    ''' Set only by OpenFor and read by every handler below.
    ''' </summary>
    Dim curFile As MapFile

    Public Sub OpenFor(ByVal file As String)
        curFile = New MapFile(file)

        ' Redraw is suspended while each list is refilled, and Clear runs first so that opening
        ' another file replaces the old rows rather than appending to them.
        lvSurfaces.BeginUpdate()
        lvSurfaces.Items.Clear()

        For Each tSurf As Surface In curFile.Surfaces
            Dim item As ListViewItem

            item = lvSurfaces.Items.Add(tSurf.Texture)

            ' Sub-items fill the columns after the first in order, so changing the order of these
            ' adds shifts every value under a different column header.
            item.SubItems.Add(tSurf.TextureWidth)
            item.SubItems.Add(tSurf.TextureHeight)
            item.SubItems.Add(tSurf.UClamp)
            item.SubItems.Add(tSurf.VClamp)
            item.SubItems.Add(tSurf.iC)
            item.SubItems.Add(tSurf.iSomeSurf)
            item.SubItems.Add(tSurf.Origin.ToString)
            item.SubItems.Add(tSurf.TextureV.ToString)
            item.SubItems.Add(tSurf.TextureU.ToString)
        Next

        lvSurfaces.EndUpdate()

        lvPolygons.BeginUpdate()
        lvPolygons.Items.Clear()

        For Each tPoly As Polygon In curFile.Polygons
            Dim item As ListViewItem

            item = lvPolygons.Items.Add(tPoly.NumVerts)

            item.SubItems.Add(tPoly.iVertIndices)
            item.SubItems.Add(tPoly.iSurf)
        Next

        lvPolygons.EndUpdate()

        lvPlanes.BeginUpdate()
        lvPlanes.Items.Clear()

        For Each tPlane As Plane In curFile.Planes
            Dim item As ListViewItem

            item = lvPlanes.Items.Add(tPlane.Normal.ToString)

            item.SubItems.Add(tPlane.Distance)
        Next

        lvPlanes.EndUpdate()

        lvCells.BeginUpdate()
        lvCells.Items.Clear()

        For Each tCell As Cell In curFile.Cells
            Dim item As ListViewItem

            item = lvCells.Items.Add(tCell.CellX)

            item.SubItems.Add(tCell.CellY)
            item.SubItems.Add(tCell.CellZ)
            item.SubItems.Add(tCell.iFirstPoly)
            item.SubItems.Add(tCell.NumPolys)
            item.SubItems.Add(tCell.iLastPolyExcl)
        Next

        lvCells.EndUpdate()

        ' Maxima start at 0, so an empty array reports 0; min_numVerts starts at 255 and stays 255
        ' when there are no polygons.
        Dim max_iFirstPoly As Integer = 0
        Dim max_iVertIndices As Integer = 0
        Dim max_iC As Integer = 0
        Dim max_cellX As Integer = 0
        Dim max_cellY As Integer = 0
        Dim max_cellZ As Integer = 0
        Dim max_e As Integer = 0
        Dim min_numVerts As Integer = 255
        Dim max_numVerts As Integer = 0
        Dim max_iSurf As Integer = 0
        Dim max_iOtherSurf As Integer = 0

        For i As Integer = 0 To curFile.Surfaces.Length - 1
            Dim surface = curFile.Surfaces(i)

            max_iC = Math.Max(max_iC, surface.iC)
            max_iOtherSurf = Math.Max(max_iOtherSurf, surface.iSomeSurf)
        Next

        For Each poly In curFile.Polygons
            min_numVerts = Math.Min(min_numVerts, poly.NumVerts)
            max_numVerts = Math.Max(max_numVerts, poly.NumVerts)
            max_iVertIndices = Math.Max(max_iVertIndices, poly.iVertIndices)
            max_iSurf = Math.Max(max_iSurf, poly.iSurf)
        Next

        For Each cell In curFile.Cells
            max_iFirstPoly = Math.Max(max_iFirstPoly, cell.iFirstPoly)
            max_cellX = Math.Max(max_cellX, cell.CellX)
            max_cellY = Math.Max(max_cellY, cell.CellY)
            max_cellZ = Math.Max(max_cellZ, cell.CellZ)
        Next

        For Each e In curFile.VertIndices
            max_e = Math.Max(max_e, e)
        Next

        ' Each maximum sits next to the count it should stay below. For example, max_iSurf 41
        ' beside NumSurfaces 42 means every polygon's surface index is in range, while 42 or more
        ' would point past the end.
        labSanityCheck.Text = "        max_iC: " & max_iC & vbCrLf & _
            "          NumC: " & curFile.ArrayC.Length & vbCrLf & _
            "max_iOtherSurf: " & max_iOtherSurf & vbCrLf & _
            "   NumSurfaces: " & curFile.Surfaces.Length & vbCrLf & _
            "  min_numVerts: " & min_numVerts & vbCrLf & _
            "  max_numVerts: " & max_numVerts & vbCrLf & _
            "max_iVertIndices: " & max_iVertIndices & vbCrLf & _
            "          NumE: " & curFile.VertIndices.Length & vbCrLf & _
            "         max_e: " & max_e & vbCrLf & _
            "          NumA: " & curFile.Verts.Length & vbCrLf & _
            "          NumL: " & curFile.ArrayL.Length & vbCrLf & _
            "     max_iSurf: " & max_iSurf & vbCrLf & _
            "   NumSurfaces: " & curFile.Surfaces.Length & vbCrLf & _
            "max_iFirstPoly: " & max_iFirstPoly & vbCrLf & _
            "      NumPolys: " & curFile.Polygons.Length & vbCrLf & _
            "     max_cellX: " & max_cellX & vbCrLf & _
            "     NumCellsX: " & curFile.NumCellsX & vbCrLf & _
            "     max_cellY: " & max_cellY & vbCrLf & _
            "     NumCellsY: " & curFile.NumCellsY & vbCrLf & _
            "     max_cellZ: " & max_cellZ & vbCrLf & _
            "     NumCellsZ: " & curFile.NumCellsZ

        ' Cell coordinates start at 0, so the largest pickable coordinate is the count minus one;
        ' with 8 cells along X, X runs 0 to 7.
        nuCellX.Maximum = curFile.NumCellsX - 1
        nuCellY.Maximum = curFile.NumCellsY - 1
        nuCellZ.Maximum = curFile.NumCellsZ - 1

        nuCellX.Value = 0
        nuCellY.Value = 0
        nuCellZ.Value = 0
        ' The values were already 0, which raises no ValueChanged, so cell (0, 0, 0) is listed here.
        nuCell_ValueChanged(Nothing, Nothing)
        Me.Text = file & " - Pył Reader"
        ' ShowDialog blocks until the form closes, so OpenFor returns only then.
        ShowDialog()
    End Sub

    ''' <summary>
    ''' Each byte becomes its decimal text, right-aligned to three characters (7 becomes "  7", 42
    ''' becomes " 42"), with a space between bytes and a line break after every columns bytes; with
    ''' columns 4, index 3 gives 3 Mod 4 = 3 and ends the line.
    ''' </summary>
    Private Shared Function BytesToText(ByVal bytes As Byte(), ByVal columns As Integer) As String
        Dim text As New System.Text.StringBuilder()

        For i As Integer = 0 To bytes.Length - 1
            Dim strByte As String = bytes(i)

            Select Case strByte.Length
                Case 1
                    text.Append("  ")
                Case 2
                    text.Append(" ")
            End Select

            text.Append(strByte)

            If i Mod columns = columns - 1 Then
                text.AppendLine()
            Else
                text.Append(" ")
            End If
        Next

        Return text.ToString()
    End Function

    Private Sub pPolycount_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pPolycount.Paint
        Dim br As SolidBrush = New SolidBrush(Color.Blue)
        Dim layer As Integer = nuCellY.Value

        For Each tCell In curFile.Cells
            If tCell.CellY = layer And tCell.NumPolys > 0 Then
                ' Alpha is twice the polygon count, capped at 255: a cell with 10 polygons gets
                ' alpha 20, and any cell with 128 or more is fully opaque.
                br.Color = Color.FromArgb(Math.Min(255, tCell.NumPolys * 2), 0, 0, 255)
                ' Cell X maps across and cell Z down. With 8 cells on a 400-pixel-wide panel, cell
                ' X 3 starts at 3/8*400 = 150 and is 50 wide.
                e.Graphics.FillRectangle(br, CSng(tCell.CellX / curFile.NumCellsX * pPolycount.Width), CSng(tCell.CellZ / curFile.NumCellsZ * pPolycount.Height), CSng(pPolycount.Width / curFile.NumCellsX), CSng(pPolycount.Height / curFile.NumCellsZ))
                ' The count is drawn an eighth of a cell in from the cell's top-left corner.
                e.Graphics.DrawString(tCell.NumPolys, Font, Brushes.Black, (tCell.CellX + 0.125) / curFile.NumCellsX * pPolycount.Width, (tCell.CellZ + 0.125) / curFile.NumCellsZ * pPolycount.Height)
            End If
        Next
        ' One brush is reused, with its colour changed per cell, so it is disposed once after the
        ' loop.
        br.Dispose()
    End Sub

    Private Sub nuCellY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nuCellY.ValueChanged
        ' nuCellY also drives nuCell_ValueChanged; this handler only repaints the shown layer.
        pPolycount.Refresh()
    End Sub

    Private Sub nuCell_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nuCellX.ValueChanged, nuCellY.ValueChanged, nuCellZ.ValueChanged
        Dim xx As Integer = nuCellX.Value
        Dim yy As Integer = nuCellY.Value
        Dim zz As Integer = nuCellZ.Value

        lvCellVerts.BeginUpdate()
        lvCellVerts.Items.Clear()

        ' Only the first cell matching all three coordinates is used, because of the Exit For; if
        ' none matches, the list stays empty.
        For Each tCell In curFile.Cells
            If tCell.CellX = xx And tCell.CellY = yy And tCell.CellZ = zz Then
                ' iLastPolyExcl is exclusive: with iFirstPoly 12 and iLastPolyExcl 15, polygons
                ' 12, 13 and 14 are listed.
                For j = tCell.iFirstPoly To tCell.iLastPolyExcl - 1
                    Dim tP = curFile.Polygons(j)

                    ' A polygon's corners are NumVerts consecutive entries of VertIndices starting
                    ' at iVertIndices, and each entry is itself an index into Verts.
                    For k = tP.iVertIndices To tP.iVertIndices + tP.NumVerts - 1
                        Dim index = curFile.VertIndices(k)
                        Dim a = curFile.Verts(index).Position

                        Dim item As ListViewItem

                        item = lvCellVerts.Items.Add(a.X)
                        item.SubItems.Add(a.Y)
                        item.SubItems.Add(a.Z)
                    Next

                    ' A blank row marks where one polygon's vertices end.
                    lvCellVerts.Items.Add(" ")
                Next

                Exit For
            End If
        Next

        lvCellVerts.EndUpdate()
    End Sub

    Private Sub pPolycount_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPolycount.MouseClick
        ' Click position as a fraction of the panel, times the cell count, floored: x = 130 on a
        ' 400-pixel panel with 8 cells gives 2.6, which becomes cell 2. Setting Value raises
        ' ValueChanged, which relists the cell's vertices.
        nuCellX.Value = Math.Floor(e.X / Me.pPolycount.Width * curFile.NumCellsX)
        nuCellZ.Value = Math.Floor(e.Y / Me.pPolycount.Height * curFile.NumCellsZ)
    End Sub
End Class
