''' <summary>
''' Lists the assets of one opened collection file and offers previews, 3D mesh views and bulk
''' export of them. OpenFor loads the file into the shared curFile field, fills the asset list and
''' the mesh, animation and texture-set combo boxes, then shows the form modally, so every handler
''' afterwards reads that same curFile. Selecting one list row previews bitmaps in place or opens a
''' separate viewer for animations and meshes, with Shift choosing the alternate viewer. btnView
''' combines any chosen mesh, animation and texture set, while btnSaveAll writes each asset under a
''' "_content" folder, turning images into PNG files and keeping every output path inside that
''' folder.
''' </summary>
Public Class CollReader
    ''' <summary>
    ''' Set only by OpenFor, and every handler reads its assets from here.
    ''' </summary>
    Dim curFile As CollFile

    Public Sub OpenFor(ByVal file As String)
        curFile = New CollFile(file)

        lvAssets.BeginUpdate()
        lvAssets.Items.Clear()
        ' Rows are added in the same order as curFile.Assets, which lets the selection handler map
        ' a row index straight back to an asset.
        For Each asset As PylAsset In curFile.Assets
            Dim item As ListViewItem
            item = lvAssets.Items.Add(asset.Name)
            item.SubItems.Add(asset.Size)
            item.SubItems.Add(asset.Offset)
        Next
        lvAssets.EndUpdate()

        cmbViewMesh.BeginUpdate()
        cmbViewAnimation.BeginUpdate()
        cmbViewTextureSet.BeginUpdate()
        cmbViewMesh.Items.Clear()
        cmbViewAnimation.Items.Clear()
        cmbViewTextureSet.Items.Clear()
        ' Only the three asset kinds that a 3D view needs go into the combo boxes; other kinds
        ' appear only in the list above.
        For Each asset As PylAsset In curFile.Assets
            Select Case asset.Type
                Case PylAsset.AssetType.CHMMesh
                    cmbViewMesh.Items.Add(asset.Name)
                Case PylAsset.AssetType.CHSAnimation
                    cmbViewAnimation.Items.Add(asset.Name)
                Case PylAsset.AssetType.CHTTextureSet
                    cmbViewTextureSet.Items.Add(asset.Name)
            End Select
        Next
        cmbViewMesh.EndUpdate()
        cmbViewAnimation.EndUpdate()
        cmbViewTextureSet.EndUpdate()

        btnSaveAll.Enabled = True

        ' No row is selected yet, so this only clears the picture box, dropping any preview left
        ' from a previous file.
        lvAssets_SelectedIndexChanged(Nothing, Nothing)

        Me.Text = System.IO.Path.GetFileName(curFile.Path) & " - Pył Reader"

        ' The form is modal, so OpenFor does not return until the user closes it.
        Me.ShowDialog()
    End Sub

    Private Sub btnSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAll.Click
        SaveAllFolderDlg.SelectedPath = IO.Path.GetDirectoryName(curFile.Path)
        If (SaveAllFolderDlg.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Me.Cursor = Cursors.WaitCursor

            ' For a file named data.bin saved into D:\x, assets go under D:\x\data.bin_content.
            Dim outDir As String = IO.Path.Combine(SaveAllFolderDlg.SelectedPath, System.IO.Path.GetFileName(curFile.Path) & "_content")
            IO.Directory.CreateDirectory(outDir)

            For Each Asset As PylAsset In curFile.Assets
                Dim outFile As String = IO.Path.Combine(outDir, Asset.Name)
                ' An asset name that resolves outside outDir, such as one with .. segments, is
                ' skipped rather than written.
                If Not IsInsideFolder(outDir, outFile) Then Continue For
                Select Case Asset.Type
                    Case PylAsset.AssetType.Bitmap
                        Using bmp As Bitmap = Asset.ToBitmap
                            bmp.Save(outFile & ".PNG")
                        End Using
                    Case PylAsset.AssetType.PICBitmap
                        Using bmp As Bitmap = Asset.ToPICBitmap
                            bmp.Save(outFile & ".PNG")
                        End Using
                    Case PylAsset.AssetType.CHTTextureSet
                        Dim setFolder As String = IO.Path.Combine(outDir, Asset.Name)
                        IO.Directory.CreateDirectory(setFolder)
                        ' Each texture's bitmap is disposed after use, including one whose name
                        ' failed the folder check.
                        For Each texture As CHTTexture In Asset.ToCHTTextureSet()
                            Dim texFile As String = IO.Path.Combine(setFolder, texture.Name & ".png")
                            If IsInsideFolder(setFolder, texFile) Then
                                texture.Bitmap.Save(texFile)
                            End If
                            texture.Bitmap.Dispose()
                        Next
                    Case Else
                        ' Assets of any other type are written byte for byte, with no extension
                        ' added.
                        IO.File.WriteAllBytes(outFile, Asset.Data)
                End Select
            Next

            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Shared Function IsInsideFolder(ByVal folder As String, ByVal path As String) As Boolean
        ' Trimming and then re-adding one separator makes the prefix end at a folder boundary. For
        ' folder C:\out the base is C:\out\, so C:\out2\a fails, and C:\out\..\a, which resolves
        ' to C:\a, fails too. The comparison ignores case.
        Dim baseFull As String = IO.Path.GetFullPath(folder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return IO.Path.GetFullPath(path).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub lvAssets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAssets.SelectedIndexChanged
        pbTextureView.Image = Nothing
        If (lvAssets.SelectedItems.Count = 1) Then
            ' Relies on the row index matching the asset's position in curFile.Assets.
            Dim Asset As PylAsset = curFile.Assets(lvAssets.SelectedIndices(0))
            Select Case Asset.Type
                Case PylAsset.AssetType.Bitmap
                    pbTextureView.Image = Asset.ToBitmap()
                Case PylAsset.AssetType.PICBitmap
                    pbTextureView.Image = Asset.ToPICBitmap()
                Case PylAsset.AssetType.CHSAnimation
                    ' Holding Shift at selection time opens the numeric view of the animation
                    ' instead of the animated one.
                    If Control.ModifierKeys = Keys.Shift Then CHSNumbersView.OpenFor(Asset.ToCHSAnimation) Else CHSViewer.OpenFor(Asset.ToCHSAnimation)
                Case PylAsset.AssetType.CHMMesh
                    If Control.ModifierKeys = Keys.Shift Then
                        CHMViewer.OpenFor(Asset.ToCHMMesh)
                        Exit Select
                    End If
                    ' Companion assets are found by swapping the extension, so ROBOT.CHM looks for
                    ' ROBOT.CHS and ROBOT.CHT. Find returns the first exact match or Nothing.
                    Dim chs As PylAsset = curFile.Assets.Find(Function(x) x.Name = IO.Path.ChangeExtension(Asset.Name, ".CHS"))
                    Dim cht As PylAsset = curFile.Assets.Find(Function(x) x.Name = IO.Path.ChangeExtension(Asset.Name, ".CHT"))
                    If Not (chs Is Nothing Or cht Is Nothing) Then
                        Dim chs_an As CHSAnimation = chs.ToCHSAnimation
                        Dim cht_ts As List(Of CHTTexture) = cht.ToCHTTextureSet
                        MeshView3D.OpenFor(IO.Path.GetFileNameWithoutExtension(Asset.Name), Asset.ToCHMMesh, chs_an, cht_ts)
                    Else
                        MessageBox.Show("Mesh preview only works when all three assets (.CHM, .CHS, .CHT) are present with the same name. Try using ""View a mesh (custom combination)"" otherwise.")
                    End If
            End Select
        End If
    End Sub

    Private Sub CollReader_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Activate()
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        ' Nothing happens unless all three combo boxes have a selection.
        If (cmbViewMesh.SelectedIndex <> -1 And cmbViewAnimation.SelectedIndex <> -1 And cmbViewTextureSet.SelectedIndex <> -1) Then
            Dim chm As PylAsset = curFile.Assets.Find(Function(x) x.Name = cmbViewMesh.SelectedItem)
            Dim chs As PylAsset = curFile.Assets.Find(Function(x) x.Name = cmbViewAnimation.SelectedItem)
            Dim cht As PylAsset = curFile.Assets.Find(Function(x) x.Name = cmbViewTextureSet.SelectedItem)
            ' The title joins both base names, so ROBOT.CHM with WALK.CHS gives ROBOT_WALK,
            ' because the animation may come from a different model.
            MeshView3D.OpenFor(System.IO.Path.GetFileNameWithoutExtension(chm.Name) & "_" & System.IO.Path.GetFileNameWithoutExtension(chs.Name), chm.ToCHMMesh, chs.ToCHSAnimation, cht.ToCHTTextureSet)
        End If
    End Sub
End Class
