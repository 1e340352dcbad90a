<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CHSViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CHSViewer))
        Me.trbFrame = New System.Windows.Forms.TrackBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.nuXPan = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.nuZoom = New System.Windows.Forms.NumericUpDown
        CType(Me.trbFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuXPan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trbFrame
        '
        Me.trbFrame.AutoSize = False
        Me.trbFrame.Location = New System.Drawing.Point(57, 0)
        Me.trbFrame.Name = "trbFrame"
        Me.trbFrame.Size = New System.Drawing.Size(290, 31)
        Me.trbFrame.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Frame:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "X pan:"
        '
        'nuXPan
        '
        Me.nuXPan.Location = New System.Drawing.Point(55, 37)
        Me.nuXPan.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nuXPan.Minimum = New Decimal(New Integer() {99999, 0, 0, -2147483648})
        Me.nuXPan.Name = "nuXPan"
        Me.nuXPan.Size = New System.Drawing.Size(92, 20)
        Me.nuXPan.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(154, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Zoom:"
        '
        'nuZoom
        '
        Me.nuZoom.DecimalPlaces = 6
        Me.nuZoom.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.nuZoom.Location = New System.Drawing.Point(198, 37)
        Me.nuZoom.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nuZoom.Minimum = New Decimal(New Integer() {1, 0, 0, 393216})
        Me.nuZoom.Name = "nuZoom"
        Me.nuZoom.Size = New System.Drawing.Size(92, 20)
        Me.nuZoom.TabIndex = 3
        Me.nuZoom.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'CHSViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 417)
        Me.Controls.Add(Me.nuZoom)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nuXPan)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.trbFrame)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CHSViewer"
        Me.Text = "CHSViewer"
        CType(Me.trbFrame, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuXPan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents trbFrame As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nuXPan As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nuZoom As System.Windows.Forms.NumericUpDown
End Class
