<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProgress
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
      Me.components = New System.ComponentModel.Container()
      Me.LabelText = New System.Windows.Forms.Label()
      Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
      Me.ButtonAbort = New System.Windows.Forms.Button()
      Me.TimerProgress = New System.Windows.Forms.Timer(Me.components)
      Me.SuspendLayout
      '
      'LabelText
      '
      Me.LabelText.AutoSize = true
      Me.LabelText.Location = New System.Drawing.Point(12, 12)
      Me.LabelText.Name = "LabelText"
      Me.LabelText.Size = New System.Drawing.Size(0, 13)
      Me.LabelText.TabIndex = 0
      '
      'ProgressBar1
      '
      Me.ProgressBar1.Location = New System.Drawing.Point(12, 36)
      Me.ProgressBar1.Name = "ProgressBar1"
      Me.ProgressBar1.Size = New System.Drawing.Size(276, 16)
      Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
      Me.ProgressBar1.TabIndex = 1
      '
      'ButtonAbort
      '
      Me.ButtonAbort.Location = New System.Drawing.Point(213, 64)
      Me.ButtonAbort.Name = "ButtonAbort"
      Me.ButtonAbort.Size = New System.Drawing.Size(75, 23)
      Me.ButtonAbort.TabIndex = 2
      Me.ButtonAbort.Text = "Abort"
      Me.ButtonAbort.UseVisualStyleBackColor = true
      '
      'FormProgress
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(300, 99)
      Me.ControlBox = false
      Me.Controls.Add(Me.ButtonAbort)
      Me.Controls.Add(Me.ProgressBar1)
      Me.Controls.Add(Me.LabelText)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Name = "FormProgress"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Progress"
      Me.ResumeLayout(false)
      Me.PerformLayout

End Sub

   Friend WithEvents LabelText As System.Windows.Forms.Label
   Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
   Friend WithEvents ButtonAbort As System.Windows.Forms.Button
   Friend WithEvents TimerProgress As System.Windows.Forms.Timer
End Class
