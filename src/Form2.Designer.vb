<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
      Me.CheckBox1 = New System.Windows.Forms.CheckBox()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.NumericUpDownValue = New System.Windows.Forms.NumericUpDown()
      Me.ButtonSend = New System.Windows.Forms.Button()
      Me.ListBoxTDR = New System.Windows.Forms.ListBox()
      CType(Me.NumericUpDownValue,System.ComponentModel.ISupportInitialize).BeginInit
      Me.SuspendLayout
      '
      'CheckBox1
      '
      Me.CheckBox1.AutoSize = true
      Me.CheckBox1.Location = New System.Drawing.Point(12, 12)
      Me.CheckBox1.Name = "CheckBox1"
      Me.CheckBox1.Size = New System.Drawing.Size(170, 17)
      Me.CheckBox1.TabIndex = 0
      Me.CheckBox1.Text = "Send while Online is off"
      Me.CheckBox1.UseVisualStyleBackColor = true
      '
      'Label1
      '
      Me.Label1.AutoSize = true
      Me.Label1.Location = New System.Drawing.Point(12, 42)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(88, 13)
      Me.Label1.TabIndex = 1
      Me.Label1.Text = "Value for 0x01CC"
      '
      'NumericUpDownValue
      '
      Me.NumericUpDownValue.Location = New System.Drawing.Point(112, 40)
      Me.NumericUpDownValue.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
      Me.NumericUpDownValue.Name = "NumericUpDownValue"
      Me.NumericUpDownValue.Size = New System.Drawing.Size(80, 20)
      Me.NumericUpDownValue.TabIndex = 2
      '
      'ButtonSend
      '
      Me.ButtonSend.Location = New System.Drawing.Point(200, 38)
      Me.ButtonSend.Name = "ButtonSend"
      Me.ButtonSend.Size = New System.Drawing.Size(75, 23)
      Me.ButtonSend.TabIndex = 3
      Me.ButtonSend.Text = "Send 0x17"
      Me.ButtonSend.UseVisualStyleBackColor = true
      '
      'ListBoxTDR
      '
      Me.ListBoxTDR.FormattingEnabled = true
      Me.ListBoxTDR.Location = New System.Drawing.Point(12, 72)
      Me.ListBoxTDR.Name = "ListBoxTDR"
      Me.ListBoxTDR.Size = New System.Drawing.Size(263, 95)
      Me.ListBoxTDR.TabIndex = 4
      '
      'Form2
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(287, 181)
      Me.Controls.Add(Me.ListBoxTDR)
      Me.Controls.Add(Me.ButtonSend)
      Me.Controls.Add(Me.NumericUpDownValue)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.CheckBox1)
      Me.Name = "Form2"
      Me.Text = "Development Tools"
      CType(Me.NumericUpDownValue,System.ComponentModel.ISupportInitialize).EndInit
      Me.ResumeLayout(false)
      Me.PerformLayout

End Sub

   Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents NumericUpDownValue As System.Windows.Forms.NumericUpDown
   Friend WithEvents ButtonSend As System.Windows.Forms.Button
   Friend WithEvents ListBoxTDR As System.Windows.Forms.ListBox
End Class
