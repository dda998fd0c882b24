''' <summary>
''' A TextBox that also has a border drawn around it when BorderStyleCustom is CustomColor.
''' </summary>
Public Class CustomTextBox
   Inherits TextBox
   Private ReadOnly border As New ParentBorder(Me, Color.Empty)

   Public Enum CustomBorderStyles
      Standard
      CustomColor
   End Enum

   Private _BorderStyleCustom As CustomBorderStyles = CustomBorderStyles.Standard

   Public Property BorderStyleCustom As CustomBorderStyles
      Get
         Return _BorderStyleCustom
      End Get
      Set(value As CustomBorderStyles)
         _BorderStyleCustom = value
         border.Colour = If(value = CustomBorderStyles.CustomColor, Color.Black, Color.Empty)
      End Set
   End Property
End Class
