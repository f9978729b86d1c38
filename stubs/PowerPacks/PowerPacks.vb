' Stand-in for Microsoft.VisualBasic.PowerPacks, which no package registry serves here: only the
' line shapes that the form's designer code uses. The container draws its lines (the separators
' in the button bar).

Namespace Global.Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Public Property Name As String
    End Class

    Public Class LineShape
        Inherits Shape
        Public Property X1 As Integer
        Public Property Y1 As Integer
        Public Property X2 As Integer
        Public Property Y2 As Integer
    End Class

    Public Class ShapeContainer
        Inherits System.Windows.Forms.Control

        Public ReadOnly Property Shapes As New List(Of Shape)

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            For Each Linie As LineShape In Shapes.OfType(Of LineShape)()
                e.Graphics.DrawLine(Pens.Black, Linie.X1, Linie.Y1, Linie.X2, Linie.Y2)
            Next
        End Sub
    End Class

End Namespace
