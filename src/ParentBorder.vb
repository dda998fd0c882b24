''' <summary>
''' Draws a two-pixel border in Colour just outside a control, on its parent, where neither the
''' control nor its own child windows paint. Color.Empty draws none.
''' </summary>
Public Class ParentBorder
   Private ReadOnly owner As Control
   Private parent As Control
   Private _Colour As Color

   Public Sub New(ByVal owner As Control, ByVal colour As Color)
      Me.owner = owner
      _Colour = colour
      AddHandler owner.ParentChanged, AddressOf Owner_ParentChanged
      ' A move repaints the whole parent, which clears the border drawn at the old place.
      AddHandler owner.Move, AddressOf Redraw
   End Sub

   Public Property Colour As Color
      Get
         Return _Colour
      End Get
      Set(value As Color)
         _Colour = value
         ' Setting Color.Empty also repaints, which clears a border that is already drawn.
         Redraw(owner, EventArgs.Empty)
      End Set
   End Property

   Private Sub Redraw(sender As Object, e As EventArgs)
      If parent IsNot Nothing Then parent.Invalidate()
   End Sub

   Private Sub Owner_ParentChanged(sender As Object, e As EventArgs)
      ' Moves the Paint handler to the new parent, so only the current parent draws the border.
      ' When the owner has no parent, nothing is drawn.
      If parent IsNot Nothing Then RemoveHandler parent.Paint, AddressOf Parent_Paint
      parent = owner.Parent
      If parent IsNot Nothing Then AddHandler parent.Paint, AddressOf Parent_Paint
   End Sub

   Private Sub Parent_Paint(sender As Object, e As PaintEventArgs)
      ' A hidden owner leaves no border.
      If _Colour = Color.Empty OrElse Not owner.Visible Then Exit Sub
      Dim r As Rectangle = owner.Bounds
      Using p As New Pen(_Colour)
         For i As Integer = 1 To 2
            ' Bounds of 10,10,100,20 grow to 9,9,102,22 and then to 8,8,104,24. The -1 keeps each
            ' outline inside that box.
            r.Inflate(1, 1)
            e.Graphics.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
         Next
      End Using
   End Sub
End Class
