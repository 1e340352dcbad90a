<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CHSNumbersView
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
        Me.lvNumbers = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbBone = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lvNumbers
        '
        Me.lvNumbers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvNumbers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17, Me.ColumnHeader18})
        Me.lvNumbers.FullRowSelect = True
        Me.lvNumbers.Location = New System.Drawing.Point(0, 25)
        Me.lvNumbers.Name = "lvNumbers"
        Me.lvNumbers.Size = New System.Drawing.Size(662, 433)
        Me.lvNumbers.TabIndex = 0
        Me.lvNumbers.UseCompatibleStateImageBehavior = False
        Me.lvNumbers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Unk1"
        Me.ColumnHeader1.Width = 40
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "PosX"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "PosY"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "PosZ"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "XfromX"
        Me.ColumnHeader10.Width = 46
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "YfromX"
        Me.ColumnHeader11.Width = 46
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "ZfromX"
        Me.ColumnHeader12.Width = 46
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "XfromY"
        Me.ColumnHeader13.Width = 46
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "YfromY"
        Me.ColumnHeader14.Width = 46
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "ZfromY"
        Me.ColumnHeader15.Width = 46
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "XfromZ"
        Me.ColumnHeader16.Width = 46
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "YfromZ"
        Me.ColumnHeader17.Width = 46
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "ZfromZ"
        Me.ColumnHeader18.Width = 46
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Bone:"
        '
        'cmbBone
        '
        Me.cmbBone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBone.FormattingEnabled = True
        Me.cmbBone.Location = New System.Drawing.Point(50, 1)
        Me.cmbBone.Name = "cmbBone"
        Me.cmbBone.Size = New System.Drawing.Size(144, 21)
        Me.cmbBone.TabIndex = 2
        '
        'CHSNumbersView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(662, 458)
        Me.Controls.Add(Me.cmbBone)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvNumbers)
        Me.Name = "CHSNumbersView"
        Me.Text = "Animation in numbers"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvNumbers As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbBone As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
End Class
