<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class History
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
        Me.dtDari = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtHingga = New System.Windows.Forms.DateTimePicker()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btRefresh = New System.Windows.Forms.Button()
        Me.btSaveCSV = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.btReprint = New System.Windows.Forms.Button()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.txLU = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtDari
        '
        Me.dtDari.Location = New System.Drawing.Point(12, 15)
        Me.dtDari.Name = "dtDari"
        Me.dtDari.Size = New System.Drawing.Size(239, 22)
        Me.dtDari.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(257, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "s/d"
        '
        'dtHingga
        '
        Me.dtHingga.Location = New System.Drawing.Point(290, 15)
        Me.dtHingga.Name = "dtHingga"
        Me.dtHingga.Size = New System.Drawing.Size(239, 22)
        Me.dtHingga.TabIndex = 2
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(11, 47)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(1355, 505)
        Me.DataGridView1.TabIndex = 3
        '
        'btRefresh
        '
        Me.btRefresh.Location = New System.Drawing.Point(739, 12)
        Me.btRefresh.Name = "btRefresh"
        Me.btRefresh.Size = New System.Drawing.Size(75, 29)
        Me.btRefresh.TabIndex = 4
        Me.btRefresh.Text = "Refresh"
        Me.btRefresh.UseVisualStyleBackColor = True
        '
        'btSaveCSV
        '
        Me.btSaveCSV.Location = New System.Drawing.Point(1049, 12)
        Me.btSaveCSV.Name = "btSaveCSV"
        Me.btSaveCSV.Size = New System.Drawing.Size(147, 29)
        Me.btSaveCSV.TabIndex = 5
        Me.btSaveCSV.Text = "Save CSV"
        Me.btSaveCSV.UseVisualStyleBackColor = True
        '
        'btReprint
        '
        Me.btReprint.Location = New System.Drawing.Point(820, 12)
        Me.btReprint.Name = "btReprint"
        Me.btReprint.Size = New System.Drawing.Size(147, 29)
        Me.btReprint.TabIndex = 6
        Me.btReprint.Text = "Re-Print"
        Me.btReprint.UseVisualStyleBackColor = True
        Me.btReprint.Visible = False
        '
        'btDelete
        '
        Me.btDelete.Location = New System.Drawing.Point(1219, 12)
        Me.btDelete.Name = "btDelete"
        Me.btDelete.Size = New System.Drawing.Size(147, 29)
        Me.btDelete.TabIndex = 7
        Me.btDelete.Text = "Delete"
        Me.btDelete.UseVisualStyleBackColor = True
        '
        'txLU
        '
        Me.txLU.Location = New System.Drawing.Point(601, 15)
        Me.txLU.Name = "txLU"
        Me.txLU.Size = New System.Drawing.Size(100, 22)
        Me.txLU.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(569, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 17)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "LU"
        '
        'History
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1378, 564)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txLU)
        Me.Controls.Add(Me.btDelete)
        Me.Controls.Add(Me.btReprint)
        Me.Controls.Add(Me.btSaveCSV)
        Me.Controls.Add(Me.btRefresh)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.dtHingga)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtDari)
        Me.Name = "History"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "History"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtDari As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtHingga As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btRefresh As System.Windows.Forms.Button
    Friend WithEvents btSaveCSV As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btReprint As System.Windows.Forms.Button
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents txLU As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
