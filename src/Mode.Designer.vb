<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Mode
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btCigaretteReject = New System.Windows.Forms.Button()
        Me.btCFKurasan = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.btMaker = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(12, 26)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(215, 192)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "SAPON"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btCigaretteReject
        '
        Me.btCigaretteReject.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCigaretteReject.Location = New System.Drawing.Point(233, 26)
        Me.btCigaretteReject.Name = "btCigaretteReject"
        Me.btCigaretteReject.Size = New System.Drawing.Size(216, 192)
        Me.btCigaretteReject.TabIndex = 1
        Me.btCigaretteReject.Text = "CIGARETTE REJECT"
        Me.btCigaretteReject.UseVisualStyleBackColor = True
        '
        'btCFKurasan
        '
        Me.btCFKurasan.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCFKurasan.Location = New System.Drawing.Point(12, 224)
        Me.btCFKurasan.Name = "btCFKurasan"
        Me.btCFKurasan.Size = New System.Drawing.Size(215, 192)
        Me.btCFKurasan.TabIndex = 2
        Me.btCFKurasan.Text = "CF KURASAN"
        Me.btCFKurasan.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(233, 224)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(215, 192)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "RETURN AYAKAN"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'btMaker
        '
        Me.btMaker.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMaker.Location = New System.Drawing.Point(1049, 224)
        Me.btMaker.Name = "btMaker"
        Me.btMaker.Size = New System.Drawing.Size(215, 192)
        Me.btMaker.TabIndex = 4
        Me.btMaker.Text = "MAKER"
        Me.btMaker.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(828, 230)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(215, 192)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "OUTPUT"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(1049, 12)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(216, 192)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "PACKER"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(455, 26)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(216, 192)
        Me.Button5.TabIndex = 7
        Me.Button5.Text = "SPILLAGE FEEDER"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(458, 224)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(215, 192)
        Me.Button6.TabIndex = 8
        Me.Button6.Text = "WINNOWER"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Mode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 434)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btMaker)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.btCFKurasan)
        Me.Controls.Add(Me.btCigaretteReject)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Mode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mode"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btCigaretteReject As System.Windows.Forms.Button
    Friend WithEvents btCFKurasan As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents btMaker As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
End Class
