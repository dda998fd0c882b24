''' <summary>
''' Development Tools: sends one read/write-multiple (function &amp;H17) request and shows the six
''' registers it returns.
''' </summary>
Public Class Form2
   Private Sub ButtonSend_Click(sender As Object, e As EventArgs) Handles ButtonSend.Click
      WaitForTransactions()
      transaction_queue(0) = TDR_ReadWrite_register(NumericUpDownValue.Value)
      transaction_queue(1) = ""
      noof_transactions = 1
      current_transaction = 0
      Start_transcations()
   End Sub

   ''' <summary>
   ''' Lists TDR_vals, the registers from &amp;H01C2 that the last &amp;H17 reply carried.
   ''' </summary>
   Public Sub Show_TDR_Data()
      ListBoxTDR.Items.Clear()
      For i As Integer = 0 To 5
         ListBoxTDR.Items.Add("0x" & GetHexStr(&H1C2 + i, 1) & " = " & TDR_vals(i))
      Next
   End Sub
End Class
