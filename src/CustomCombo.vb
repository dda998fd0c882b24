''' <summary>
''' A ComboBox whose border is drawn in BorderColor.
''' </summary>
Public Class CustomCombo
   Inherits ComboBox
   Private ReadOnly border As New ParentBorder(Me, Color.Black)

   Public Property BorderColor As Color
      Get
         Return border.Colour
      End Get
      Set(value As Color)
         border.Colour = value
      End Set
   End Property
End Class
