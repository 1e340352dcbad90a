<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapAnalyzer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nuCellZ = New System.Windows.Forms.NumericUpDown()
        Me.nuCellX = New System.Windows.Forms.NumericUpDown()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pPolycount = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvCellVerts = New System.Windows.Forms.ListView()
        Me.ColumnHeader22 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader23 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader24 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nuCellY = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvSurfaces = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader15 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvPolygons = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lvPlanes = New System.Windows.Forms.ListView()
        Me.ColumnHeader11 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.lvCells = New System.Windows.Forms.ListView()
        Me.ColumnHeader16 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader17 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader18 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader19 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader20 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader21 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.labSanityCheck = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        CType(Me.nuCellZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuCellX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.nuCellY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(168, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "This feature is only for developers."
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(0, 36)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(538, 392)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Label5)
        Me.TabPage6.Controls.Add(Me.Label4)
        Me.TabPage6.Controls.Add(Me.nuCellZ)
        Me.TabPage6.Controls.Add(Me.nuCellX)
        Me.TabPage6.Controls.Add(Me.SplitContainer1)
        Me.TabPage6.Controls.Add(Me.nuCellY)
        Me.TabPage6.Controls.Add(Me.Label1)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(530, 366)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Cell view"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(254, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Z:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(158, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "X:"
        '
        'nuCellZ
        '
        Me.nuCellZ.Location = New System.Drawing.Point(277, 5)
        Me.nuCellZ.Name = "nuCellZ"
        Me.nuCellZ.Size = New System.Drawing.Size(68, 20)
        Me.nuCellZ.TabIndex = 5
        '
        'nuCellX
        '
        Me.nuCellX.Location = New System.Drawing.Point(181, 5)
        Me.nuCellX.Name = "nuCellX"
        Me.nuCellX.Size = New System.Drawing.Size(68, 20)
        Me.nuCellX.TabIndex = 5
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 31)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pPolycount)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvCellVerts)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Size = New System.Drawing.Size(530, 335)
        Me.SplitContainer1.SplitterDistance = 261
        Me.SplitContainer1.TabIndex = 4
        '
        'pPolycount
        '
        Me.pPolycount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pPolycount.Location = New System.Drawing.Point(3, 19)
        Me.pPolycount.Name = "pPolycount"
        Me.pPolycount.Size = New System.Drawing.Size(251, 309)
        Me.pPolycount.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(161, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Number of polygons in each cell:"
        '
        'lvCellVerts
        '
        Me.lvCellVerts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvCellVerts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader22, Me.ColumnHeader23, Me.ColumnHeader24})
        Me.lvCellVerts.Location = New System.Drawing.Point(3, 29)
        Me.lvCellVerts.Name = "lvCellVerts"
        Me.lvCellVerts.Size = New System.Drawing.Size(255, 299)
        Me.lvCellVerts.TabIndex = 2
        Me.lvCellVerts.UseCompatibleStateImageBehavior = False
        Me.lvCellVerts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "X"
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "Y"
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = "Z"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(66, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 26)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Details about selected cell:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Verts:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'nuCellY
        '
        Me.nuCellY.Location = New System.Drawing.Point(26, 5)
        Me.nuCellY.Name = "nuCellY"
        Me.nuCellY.Size = New System.Drawing.Size(62, 20)
        Me.nuCellY.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Y:"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvSurfaces)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(530, 366)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Surfaces"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvSurfaces
        '
        Me.lvSurfaces.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader13, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvSurfaces.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSurfaces.FullRowSelect = True
        Me.lvSurfaces.Location = New System.Drawing.Point(3, 3)
        Me.lvSurfaces.Name = "lvSurfaces"
        Me.lvSurfaces.Size = New System.Drawing.Size(524, 360)
        Me.lvSurfaces.TabIndex = 0
        Me.lvSurfaces.UseCompatibleStateImageBehavior = False
        Me.lvSurfaces.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Texture"
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "TexW"
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "TexH"
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Clamp"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Clamp"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "iC"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "iSomeSurf"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Origin"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "TextureV"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "TextureU"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvPolygons)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(530, 366)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Polygons"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvPolygons
        '
        Me.lvPolygons.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.lvPolygons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPolygons.FullRowSelect = True
        Me.lvPolygons.Location = New System.Drawing.Point(3, 3)
        Me.lvPolygons.Name = "lvPolygons"
        Me.lvPolygons.Size = New System.Drawing.Size(524, 360)
        Me.lvPolygons.TabIndex = 1
        Me.lvPolygons.UseCompatibleStateImageBehavior = False
        Me.lvPolygons.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "NumVerts"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "iVertInd"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "iSurf"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lvPlanes)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(530, 366)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Planes"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lvPlanes
        '
        Me.lvPlanes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader11, Me.ColumnHeader12})
        Me.lvPlanes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPlanes.FullRowSelect = True
        Me.lvPlanes.Location = New System.Drawing.Point(3, 3)
        Me.lvPlanes.Name = "lvPlanes"
        Me.lvPlanes.Size = New System.Drawing.Size(524, 360)
        Me.lvPlanes.TabIndex = 1
        Me.lvPlanes.UseCompatibleStateImageBehavior = False
        Me.lvPlanes.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Normal"
        Me.ColumnHeader11.Width = 160
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Distance"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lvCells)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(530, 366)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Cells"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'lvCells
        '
        Me.lvCells.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader16, Me.ColumnHeader17, Me.ColumnHeader18, Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader21})
        Me.lvCells.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvCells.FullRowSelect = True
        Me.lvCells.Location = New System.Drawing.Point(3, 3)
        Me.lvCells.Name = "lvCells"
        Me.lvCells.Size = New System.Drawing.Size(524, 360)
        Me.lvCells.TabIndex = 1
        Me.lvCells.UseCompatibleStateImageBehavior = False
        Me.lvCells.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "X"
        Me.ColumnHeader16.Width = 30
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "Y"
        Me.ColumnHeader17.Width = 30
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "Z"
        Me.ColumnHeader18.Width = 30
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "iFirstPoly"
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "NumPolys"
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "iLastPolyExcl"
        Me.ColumnHeader21.Width = 75
        '
        'labSanityCheck
        '
        Me.labSanityCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labSanityCheck.AutoSize = True
        Me.labSanityCheck.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.labSanityCheck.Location = New System.Drawing.Point(540, 9)
        Me.labSanityCheck.Name = "labSanityCheck"
        Me.labSanityCheck.Size = New System.Drawing.Size(25, 13)
        Me.labSanityCheck.TabIndex = 8
        Me.labSanityCheck.Text = "..."
        '
        'MapAnalyzer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 428)
        Me.Controls.Add(Me.labSanityCheck)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label12)
        Me.Name = "MapAnalyzer"
        Me.Text = "Pył Reader"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.nuCellZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuCellX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.nuCellY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents lvSurfaces As System.Windows.Forms.ListView
    Friend WithEvents lvPolygons As System.Windows.Forms.ListView
    Friend WithEvents lvPlanes As System.Windows.Forms.ListView
    Friend WithEvents lvCells As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents labSanityCheck As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents pPolycount As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nuCellY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nuCellZ As System.Windows.Forms.NumericUpDown
    Friend WithEvents nuCellX As System.Windows.Forms.NumericUpDown
    Friend WithEvents lvCellVerts As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader22 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader24 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
End Class
