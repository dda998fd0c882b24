''' <summary>
''' On load, fills the caption and labels from the assembly's title, product name and version.
''' </summary>
Public Class About
   Private Sub About_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Me.Text = "About " & My.Application.Info.Title
      LabelProductName.Text = My.Application.Info.ProductName
      LabelVersion.Text = "Version " & My.Application.Info.Version.ToString()
   End Sub
End Class
