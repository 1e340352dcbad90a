<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CHMViewer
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbBone = New System.Windows.Forms.ComboBox()
        Me.labTextures = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bone:"
        '
        'cmbBone
        '
        Me.cmbBone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBone.FormattingEnabled = True
        Me.cmbBone.Location = New System.Drawing.Point(44, 0)
        Me.cmbBone.Name = "cmbBone"
        Me.cmbBone.Size = New System.Drawing.Size(133, 21)
        Me.cmbBone.TabIndex = 1
        '
        'labTextures
        '
        Me.labTextures.AutoSize = True
        Me.labTextures.Location = New System.Drawing.Point(3, 27)
        Me.labTextures.Name = "labTextures"
        Me.labTextures.Size = New System.Drawing.Size(16, 13)
        Me.labTextures.TabIndex = 2
        Me.labTextures.Text = "..."
        '
        'CHMViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 271)
        Me.Controls.Add(Me.labTextures)
        Me.Controls.Add(Me.cmbBone)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.Name = "CHMViewer"
        Me.Text = "Mesh Preview"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbBone As System.Windows.Forms.ComboBox
    Friend WithEvents labTextures As System.Windows.Forms.Label
End Class
