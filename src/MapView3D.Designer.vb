<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapView3D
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MapView3D))
        Me.GLPanel = New System.Windows.Forms.Panel
        Me.btnExport = New System.Windows.Forms.Button
        Me.ExportDlg = New System.Windows.Forms.FolderBrowserDialog
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog
        Me.tbEntity = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnApplyEntity = New System.Windows.Forms.Button
        Me.btnSaveEntities = New System.Windows.Forms.Button
        Me.cbIncludeUntexturedPolys = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tvEntities = New System.Windows.Forms.TreeView
        Me.tbClickedSurface = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'GLPanel
        '
        Me.GLPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GLPanel.Location = New System.Drawing.Point(2, 29)
        Me.GLPanel.Name = "GLPanel"
        Me.GLPanel.Size = New System.Drawing.Size(340, 462)
        Me.GLPanel.TabIndex = 0
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(5, 3)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 1
        Me.btnExport.Text = "Export map"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'ExportDlg
        '
        Me.ExportDlg.Description = "Export geometry as OBJ, textures as PNG, and a few things into an Unreal T3D fil" & _
            "e. A subdirectory will be created."
        '
        'SaveDlg
        '
        Me.SaveDlg.Filter = "DAT files|*.DAT"
        '
        'tbEntity
        '
        Me.tbEntity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbEntity.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tbEntity.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbEntity.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tbEntity.ForeColor = System.Drawing.Color.White
        Me.tbEntity.Location = New System.Drawing.Point(525, 19)
        Me.tbEntity.Multiline = True
        Me.tbEntity.Name = "tbEntity"
        Me.tbEntity.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbEntity.Size = New System.Drawing.Size(211, 447)
        Me.tbEntity.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.tbEntity, "Entity (colored cube) closest to you. You can edit the code, then press Apply. Af" & _
                "ter you're done with all changes, press Save all, which will update the game's f" & _
                "ile. A backup will be also created.")
        Me.tbEntity.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(522, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Nearest entity:"
        '
        'btnApplyEntity
        '
        Me.btnApplyEntity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyEntity.Enabled = False
        Me.btnApplyEntity.Location = New System.Drawing.Point(579, 468)
        Me.btnApplyEntity.Name = "btnApplyEntity"
        Me.btnApplyEntity.Size = New System.Drawing.Size(75, 23)
        Me.btnApplyEntity.TabIndex = 4
        Me.btnApplyEntity.Text = "Apply"
        Me.btnApplyEntity.UseVisualStyleBackColor = True
        '
        'btnSaveEntities
        '
        Me.btnSaveEntities.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveEntities.Enabled = False
        Me.btnSaveEntities.Location = New System.Drawing.Point(660, 468)
        Me.btnSaveEntities.Name = "btnSaveEntities"
        Me.btnSaveEntities.Size = New System.Drawing.Size(76, 23)
        Me.btnSaveEntities.TabIndex = 5
        Me.btnSaveEntities.Text = "Save all"
        Me.btnSaveEntities.UseVisualStyleBackColor = True
        '
        'cbIncludeUntexturedPolys
        '
        Me.cbIncludeUntexturedPolys.AutoSize = True
        Me.cbIncludeUntexturedPolys.Location = New System.Drawing.Point(84, 7)
        Me.cbIncludeUntexturedPolys.Name = "cbIncludeUntexturedPolys"
        Me.cbIncludeUntexturedPolys.Size = New System.Drawing.Size(141, 17)
        Me.cbIncludeUntexturedPolys.TabIndex = 6
        Me.cbIncludeUntexturedPolys.Text = "Include untextured polys"
        Me.ToolTip1.SetToolTip(Me.cbIncludeUntexturedPolys, "The result seems cleaner if you don't include them.")
        Me.cbIncludeUntexturedPolys.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'tvEntities
        '
        Me.tvEntities.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvEntities.Location = New System.Drawing.Point(342, 19)
        Me.tvEntities.Name = "tvEntities"
        Me.tvEntities.Size = New System.Drawing.Size(182, 167)
        Me.tvEntities.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.tvEntities, "Entities in the map, grouped by type. Click on one of them to move to its locatio" & _
                "n.")
        '
        'tbClickedSurface
        '
        Me.tbClickedSurface.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbClickedSurface.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tbClickedSurface.ForeColor = System.Drawing.Color.White
        Me.tbClickedSurface.Location = New System.Drawing.Point(342, 201)
        Me.tbClickedSurface.Multiline = True
        Me.tbClickedSurface.Name = "tbClickedSurface"
        Me.tbClickedSurface.ReadOnly = True
        Me.tbClickedSurface.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbClickedSurface.Size = New System.Drawing.Size(182, 290)
        Me.tbClickedSurface.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.tbClickedSurface, "Click on some wall to inspect its properties.")
        Me.tbClickedSurface.WordWrap = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(339, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Entities:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(343, 187)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Clicked surface:"
        '
        'MapView3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(737, 493)
        Me.Controls.Add(Me.tbClickedSurface)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbEntity)
        Me.Controls.Add(Me.btnSaveEntities)
        Me.Controls.Add(Me.tvEntities)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnApplyEntity)
        Me.Controls.Add(Me.cbIncludeUntexturedPolys)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.GLPanel)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MapView3D"
        Me.Text = "Pył Reader"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GLPanel As System.Windows.Forms.Panel
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents ExportDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tbEntity As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnApplyEntity As System.Windows.Forms.Button
    Friend WithEvents btnSaveEntities As System.Windows.Forms.Button
    Friend WithEvents cbIncludeUntexturedPolys As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tvEntities As System.Windows.Forms.TreeView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbClickedSurface As System.Windows.Forms.TextBox
End Class
