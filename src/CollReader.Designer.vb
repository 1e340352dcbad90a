<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CollReader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CollReader))
        Me.lvAssets = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OpenDlg = New System.Windows.Forms.OpenFileDialog()
        Me.btnSaveAll = New System.Windows.Forms.Button()
        Me.SaveAllFolderDlg = New System.Windows.Forms.FolderBrowserDialog()
        Me.pbTextureView = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbViewMesh = New System.Windows.Forms.ComboBox()
        Me.cmbViewAnimation = New System.Windows.Forms.ComboBox()
        Me.cmbViewTextureSet = New System.Windows.Forms.ComboBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.pbTextureView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvAssets
        '
        Me.lvAssets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvAssets.BackColor = System.Drawing.Color.Gray
        Me.lvAssets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvAssets.ForeColor = System.Drawing.Color.White
        Me.lvAssets.FullRowSelect = True
        Me.lvAssets.HideSelection = False
        Me.lvAssets.Location = New System.Drawing.Point(0, 26)
        Me.lvAssets.MultiSelect = False
        Me.lvAssets.Name = "lvAssets"
        Me.lvAssets.Size = New System.Drawing.Size(268, 351)
        Me.lvAssets.TabIndex = 1
        Me.lvAssets.UseCompatibleStateImageBehavior = False
        Me.lvAssets.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Size"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Offset"
        Me.ColumnHeader3.Width = 67
        '
        'OpenDlg
        '
        Me.OpenDlg.Filter = "Pył data files|*.dat;*.gfx;*.lht;*.ent|All files|*.*"
        '
        'btnSaveAll
        '
        Me.btnSaveAll.Enabled = False
        Me.btnSaveAll.Location = New System.Drawing.Point(2, 2)
        Me.btnSaveAll.Name = "btnSaveAll"
        Me.btnSaveAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveAll.TabIndex = 2
        Me.btnSaveAll.Text = "Save all"
        Me.btnSaveAll.UseVisualStyleBackColor = True
        '
        'SaveAllFolderDlg
        '
        Me.SaveAllFolderDlg.Description = "Save all assets, converting them to more common formats where possible, to <sele" & _
            "cted path>\<file>_content\*.*"
        '
        'pbTextureView
        '
        Me.pbTextureView.Location = New System.Drawing.Point(0, 0)
        Me.pbTextureView.Name = "pbTextureView"
        Me.pbTextureView.Size = New System.Drawing.Size(128, 128)
        Me.pbTextureView.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbTextureView.TabIndex = 3
        Me.pbTextureView.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.pbTextureView)
        Me.Panel1.Location = New System.Drawing.Point(272, 136)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(190, 241)
        Me.Panel1.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbViewMesh)
        Me.GroupBox1.Controls.Add(Me.cmbViewAnimation)
        Me.GroupBox1.Controls.Add(Me.cmbViewTextureSet)
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(272, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(188, 128)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "View a mesh (custom combination)"
        '
        'cmbViewMesh
        '
        Me.cmbViewMesh.DropDownHeight = 212
        Me.cmbViewMesh.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbViewMesh.FormattingEnabled = True
        Me.cmbViewMesh.IntegralHeight = False
        Me.cmbViewMesh.Location = New System.Drawing.Point(65, 17)
        Me.cmbViewMesh.Name = "cmbViewMesh"
        Me.cmbViewMesh.Size = New System.Drawing.Size(119, 21)
        Me.cmbViewMesh.TabIndex = 2
        '
        'cmbViewAnimation
        '
        Me.cmbViewAnimation.DropDownHeight = 212
        Me.cmbViewAnimation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbViewAnimation.FormattingEnabled = True
        Me.cmbViewAnimation.IntegralHeight = False
        Me.cmbViewAnimation.Location = New System.Drawing.Point(65, 44)
        Me.cmbViewAnimation.Name = "cmbViewAnimation"
        Me.cmbViewAnimation.Size = New System.Drawing.Size(119, 21)
        Me.cmbViewAnimation.TabIndex = 2
        '
        'cmbViewTextureSet
        '
        Me.cmbViewTextureSet.DropDownHeight = 212
        Me.cmbViewTextureSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbViewTextureSet.FormattingEnabled = True
        Me.cmbViewTextureSet.IntegralHeight = False
        Me.cmbViewTextureSet.Location = New System.Drawing.Point(65, 71)
        Me.cmbViewTextureSet.Name = "cmbViewTextureSet"
        Me.cmbViewTextureSet.Size = New System.Drawing.Size(119, 21)
        Me.cmbViewTextureSet.TabIndex = 2
        '
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(107, 98)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(75, 23)
        Me.btnView.TabIndex = 1
        Me.btnView.Text = "View"
        Me.btnView.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Texture set:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Animation:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Mesh:"
        '
        'CollReader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(463, 377)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnSaveAll)
        Me.Controls.Add(Me.lvAssets)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CollReader"
        Me.Text = "Pył Reader"
        CType(Me.pbTextureView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvAssets As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpenDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnSaveAll As System.Windows.Forms.Button
    Friend WithEvents SaveAllFolderDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pbTextureView As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbViewMesh As System.Windows.Forms.ComboBox
    Friend WithEvents cmbViewAnimation As System.Windows.Forms.ComboBox
    Friend WithEvents cmbViewTextureSet As System.Windows.Forms.ComboBox
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
