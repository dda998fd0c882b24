''' <summary>
''' A NumericUpDown whose border is drawn in BorderColor.
''' </summary>
Public Class CustomUpDown
   Inherits NumericUpDown
   Private ReadOnly border As New ParentBorder(Me, Color.Black)

   Public Sub New()
      ' Mono's up-down, unlike the framework's, does not pass on KeyUp from its own text box.
      If Type.GetType("Mono.Runtime") IsNot Nothing Then
         For Each child As Control In Controls
            AddHandler child.KeyUp, Sub(sender, e) OnKeyUp(e)
         Next
      End If
   End Sub

   Public Property BorderColor As Color
      Get
         Return border.Colour
      End Get
      Set(value As Color)
         border.Colour = value
      End Set
   End Property
End Class
