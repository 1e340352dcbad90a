<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MeshView3D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MeshView3D))
        Me.AnimTimer = New System.Windows.Forms.Timer(Me.components)
        Me.GLPanel = New System.Windows.Forms.Panel
        Me.cbPlay = New System.Windows.Forms.CheckBox
        Me.trbFrame = New System.Windows.Forms.TrackBar
        Me.labCurFrame = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.labNumFrames = New System.Windows.Forms.Label
        Me.btnExportCurrentFrame = New System.Windows.Forms.Button
        Me.ExportOBJDlg = New System.Windows.Forms.SaveFileDialog
        Me.cbIncludeUntexturedPolys = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbSimulateUnreal = New System.Windows.Forms.CheckBox
        Me.btnExportEntireMesh = New System.Windows.Forms.Button
        Me.ExportEntirelyDlg = New System.Windows.Forms.FolderBrowserDialog
        Me.btnExportUnreal3d = New System.Windows.Forms.Button
        Me.ExportUnrealDlg = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.trbFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AnimTimer
        '
        Me.AnimTimer.Interval = 50
        '
        'GLPanel
        '
        Me.GLPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GLPanel.Location = New System.Drawing.Point(1, 71)
        Me.GLPanel.Name = "GLPanel"
        Me.GLPanel.Size = New System.Drawing.Size(641, 403)
        Me.GLPanel.TabIndex = 0
        '
        'cbPlay
        '
        Me.cbPlay.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbPlay.Location = New System.Drawing.Point(9, 9)
        Me.cbPlay.Name = "cbPlay"
        Me.cbPlay.Size = New System.Drawing.Size(46, 24)
        Me.cbPlay.TabIndex = 1
        Me.cbPlay.Text = "Play"
        Me.cbPlay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cbPlay.UseVisualStyleBackColor = True
        '
        'trbFrame
        '
        Me.trbFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trbFrame.AutoSize = False
        Me.trbFrame.Location = New System.Drawing.Point(63, 9)
        Me.trbFrame.Name = "trbFrame"
        Me.trbFrame.Size = New System.Drawing.Size(500, 27)
        Me.trbFrame.TabIndex = 2
        Me.trbFrame.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'labCurFrame
        '
        Me.labCurFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labCurFrame.AutoSize = True
        Me.labCurFrame.Location = New System.Drawing.Point(569, 15)
        Me.labCurFrame.Name = "labCurFrame"
        Me.labCurFrame.Size = New System.Drawing.Size(25, 13)
        Me.labCurFrame.TabIndex = 3
        Me.labCurFrame.Text = "999"
        Me.labCurFrame.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(594, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(12, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "/"
        '
        'labNumFrames
        '
        Me.labNumFrames.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labNumFrames.AutoSize = True
        Me.labNumFrames.Location = New System.Drawing.Point(605, 15)
        Me.labNumFrames.Name = "labNumFrames"
        Me.labNumFrames.Size = New System.Drawing.Size(25, 13)
        Me.labNumFrames.TabIndex = 3
        Me.labNumFrames.Text = "999"
        '
        'btnExportCurrentFrame
        '
        Me.btnExportCurrentFrame.Location = New System.Drawing.Point(9, 42)
        Me.btnExportCurrentFrame.Name = "btnExportCurrentFrame"
        Me.btnExportCurrentFrame.Size = New System.Drawing.Size(123, 23)
        Me.btnExportCurrentFrame.TabIndex = 4
        Me.btnExportCurrentFrame.Text = "Export current frame"
        Me.btnExportCurrentFrame.UseVisualStyleBackColor = True
        '
        'ExportOBJDlg
        '
        Me.ExportOBJDlg.Filter = "Wavefront OBJ|*.obj"
        '
        'cbIncludeUntexturedPolys
        '
        Me.cbIncludeUntexturedPolys.AutoSize = True
        Me.cbIncludeUntexturedPolys.Location = New System.Drawing.Point(267, 46)
        Me.cbIncludeUntexturedPolys.Name = "cbIncludeUntexturedPolys"
        Me.cbIncludeUntexturedPolys.Size = New System.Drawing.Size(141, 17)
        Me.cbIncludeUntexturedPolys.TabIndex = 5
        Me.cbIncludeUntexturedPolys.Text = "Include untextured polys"
        Me.ToolTip1.SetToolTip(Me.cbIncludeUntexturedPolys, "Affects viewing and exporting." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Untextured polygons have usually been seen in ""dummy"" bones t" & _
                "hat are probably used for attachments.")
        Me.cbIncludeUntexturedPolys.UseVisualStyleBackColor = True
        '
        'cbSimulateUnreal
        '
        Me.cbSimulateUnreal.AutoSize = True
        Me.cbSimulateUnreal.Location = New System.Drawing.Point(522, 46)
        Me.cbSimulateUnreal.Name = "cbSimulateUnreal"
        Me.cbSimulateUnreal.Size = New System.Drawing.Size(100, 17)
        Me.cbSimulateUnreal.TabIndex = 8
        Me.cbSimulateUnreal.Text = "Simulate Unreal"
        Me.ToolTip1.SetToolTip(Me.cbSimulateUnreal, "Show simulation of limitations of Unreal's UV maps")
        Me.cbSimulateUnreal.UseVisualStyleBackColor = True
        '
        'btnExportEntireMesh
        '
        Me.btnExportEntireMesh.Location = New System.Drawing.Point(138, 42)
        Me.btnExportEntireMesh.Name = "btnExportEntireMesh"
        Me.btnExportEntireMesh.Size = New System.Drawing.Size(123, 23)
        Me.btnExportEntireMesh.TabIndex = 6
        Me.btnExportEntireMesh.Text = "Export entire mesh"
        Me.btnExportEntireMesh.UseVisualStyleBackColor = True
        '
        'ExportEntirelyDlg
        '
        Me.ExportEntirelyDlg.Description = "Export all frames as OBJ and all textures as PNG. A subdirectory will be created." & _
            ""
        '
        'btnExportUnreal3d
        '
        Me.btnExportUnreal3d.Location = New System.Drawing.Point(414, 42)
        Me.btnExportUnreal3d.Name = "btnExportUnreal3d"
        Me.btnExportUnreal3d.Size = New System.Drawing.Size(102, 23)
        Me.btnExportUnreal3d.TabIndex = 7
        Me.btnExportUnreal3d.Text = "Export Unreal .3d"
        Me.btnExportUnreal3d.UseVisualStyleBackColor = True
        '
        'ExportUnrealDlg
        '
        Me.ExportUnrealDlg.Description = "Export mesh (_a.3d, _d.3d) and textures. This is lossy."
        '
        'MeshView3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(643, 475)
        Me.Controls.Add(Me.cbSimulateUnreal)
        Me.Controls.Add(Me.btnExportUnreal3d)
        Me.Controls.Add(Me.btnExportEntireMesh)
        Me.Controls.Add(Me.cbIncludeUntexturedPolys)
        Me.Controls.Add(Me.btnExportCurrentFrame)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.labNumFrames)
        Me.Controls.Add(Me.labCurFrame)
        Me.Controls.Add(Me.trbFrame)
        Me.Controls.Add(Me.cbPlay)
        Me.Controls.Add(Me.GLPanel)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MeshView3D"
        Me.Text = "Pył Reader"
        CType(Me.trbFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AnimTimer As System.Windows.Forms.Timer
    Friend WithEvents GLPanel As System.Windows.Forms.Panel
    Friend WithEvents cbPlay As System.Windows.Forms.CheckBox
    Friend WithEvents trbFrame As System.Windows.Forms.TrackBar
    Friend WithEvents labCurFrame As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents labNumFrames As System.Windows.Forms.Label
    Friend WithEvents btnExportCurrentFrame As System.Windows.Forms.Button
    Friend WithEvents ExportOBJDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cbIncludeUntexturedPolys As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnExportEntireMesh As System.Windows.Forms.Button
    Friend WithEvents ExportEntirelyDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnExportUnreal3d As System.Windows.Forms.Button
    Friend WithEvents ExportUnrealDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cbSimulateUnreal As System.Windows.Forms.CheckBox
End Class
