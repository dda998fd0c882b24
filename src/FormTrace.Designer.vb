<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTrace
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
      Me.ListBoxLog = New System.Windows.Forms.ListBox()
      Me.SuspendLayout
      '
      'ListBoxLog
      '
      Me.ListBoxLog.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ListBoxLog.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
      Me.ListBoxLog.Font = New System.Drawing.Font("Courier New", 8.25!)
      Me.ListBoxLog.HorizontalScrollbar = true
      Me.ListBoxLog.IntegralHeight = false
      Me.ListBoxLog.Location = New System.Drawing.Point(0, 0)
      Me.ListBoxLog.Name = "ListBoxLog"
      Me.ListBoxLog.Size = New System.Drawing.Size(584, 361)
      Me.ListBoxLog.TabIndex = 0
      '
      'FormTrace
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(584, 361)
      Me.Controls.Add(Me.ListBoxLog)
      Me.Name = "FormTrace"
      Me.Text = "Comms Trace"
      Me.ResumeLayout(false)

End Sub

   Friend WithEvents ListBoxLog As System.Windows.Forms.ListBox
End Class
