''' <summary>
''' Shows a progress bar for the shared transaction queue. While the form is visible, a timer reads
''' current_transaction and noof_transactions on each tick. The form closes itself once
''' noof_transactions is -1. status records whether the form closed that way or through Abort.
''' </summary>
Public Enum FormProgressStatus
   Progress_Running
   Progress_Aborted
End Enum

''' <summary>
''' Shows strText and how far the transaction queue has got, and closes once comms is idle again.
''' </summary>
Public Class FormProgress
   Public strText As String
   Public status As FormProgressStatus

   Private Sub FormProgress_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
      If Visible Then
         status = FormProgressStatus.Progress_Running
         LabelText.Text = strText
         ProgressBar1.Value = 0
         TimerProgress.Start()
      Else
         TimerProgress.Stop()
      End If
   End Sub

   Private Sub TimerProgress_Tick(sender As Object, e As EventArgs) Handles TimerProgress.Tick
      If noof_transactions = -1 Then
         Close()
      Else
         ' With current_transaction 3 and noof_transactions 5, the bar reads 3 of a maximum of 8.
         ' Maximum is set before Value, so Value never goes past it.
         ProgressBar1.Maximum = current_transaction + noof_transactions
         ProgressBar1.Value = current_transaction
      End If
   End Sub

   Private Sub ButtonAbort_Click(sender As Object, e As EventArgs) Handles ButtonAbort.Click
      status = FormProgressStatus.Progress_Aborted
      Close()
   End Sub
End Class
