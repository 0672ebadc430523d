<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class List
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
        Me.btSave = New System.Windows.Forms.Button
        Me.PanelList = New System.Windows.Forms.Panel
        Me.btRefresh = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btResetPassword = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(12, 15)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(146, 36)
        Me.btSave.TabIndex = 100
        Me.btSave.Text = "Save"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'PanelList
        '
        Me.PanelList.BackColor = System.Drawing.SystemColors.Control
        Me.PanelList.Location = New System.Drawing.Point(12, 57)
        Me.PanelList.Name = "PanelList"
        Me.PanelList.Size = New System.Drawing.Size(864, 516)
        Me.PanelList.TabIndex = 1
        '
        'btRefresh
        '
        Me.btRefresh.Location = New System.Drawing.Point(412, 15)
        Me.btRefresh.Name = "btRefresh"
        Me.btRefresh.Size = New System.Drawing.Size(146, 36)
        Me.btRefresh.TabIndex = 101
        Me.btRefresh.Text = "Refresh"
        Me.btRefresh.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'btResetPassword
        '
        Me.btResetPassword.Location = New System.Drawing.Point(667, 15)
        Me.btResetPassword.Name = "btResetPassword"
        Me.btResetPassword.Size = New System.Drawing.Size(146, 36)
        Me.btResetPassword.TabIndex = 102
        Me.btResetPassword.Text = "Reset Password"
        Me.btResetPassword.UseVisualStyleBackColor = True
        Me.btResetPassword.Visible = False
        '
        'List
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 593)
        Me.Controls.Add(Me.btResetPassword)
        Me.Controls.Add(Me.btRefresh)
        Me.Controls.Add(Me.PanelList)
        Me.Controls.Add(Me.btSave)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "List"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "List"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents PanelList As System.Windows.Forms.Panel
    Friend WithEvents btRefresh As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btResetPassword As System.Windows.Forms.Button
End Class
