Public Class FormTrace
   ''' <summary>
   ''' The level of each line in ListBoxLog, in the same order: 0 Tx, -1 information, 1 error.
   ''' </summary>
   Friend ReadOnly levels As New List(Of Integer)

   ''' <summary>
   ''' Keeps the line whether the window is shown or not, so the trace holds every line since the
   ''' start.
   ''' </summary>
   Public Sub Addlog(ByVal text As String, ByVal level As Integer)
      levels.Add(level)
      ListBoxLog.Items.Add(text)
      ShowLastLine()
   End Sub

   Private Sub ShowLastLine() Handles Me.VisibleChanged
      If Visible AndAlso ListBoxLog.Items.Count > 0 Then ListBoxLog.TopIndex = ListBoxLog.Items.Count - 1
   End Sub

   Private Sub ListBoxLog_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ListBoxLog.DrawItem
      If e.Index < 0 Then Exit Sub
      e.DrawBackground()
      Dim colour As Color
      Select Case levels(e.Index)
         Case 0
            colour = Color.Blue
         Case 1
            colour = Color.Red
         Case Else
            colour = Color.Black
      End Select
      TextRenderer.DrawText(e.Graphics, ListBoxLog.Items(e.Index), e.Font, e.Bounds, colour, TextFormatFlags.Left)
   End Sub

   Private Sub FormTrace_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
      ' Closing only hides the window, so the lines logged so far stay with it.
      If e.CloseReason = CloseReason.UserClosing Then
         e.Cancel = True
         Hide()
      End If
   End Sub
End Class
