' Stand-in for Microsoft.VisualBasic.PowerPacks (not to be had here): the line shapes of the
' form's designer code and the container that paints them.

Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Public Property Name As String
    End Class

    Public Class LineShape
        Inherits Shape

        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer
    End Class

    ''' <summary>
    ''' A control behind the form's other controls that draws its line shapes in its fore colour;
    ''' when the form scales to its font, the shapes scale with it.
    ''' </summary>
    Public Class ShapeContainer
        Inherits Control

        Public ReadOnly Property Shapes As New List(Of Shape)

        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            For Each line In Shapes.OfType(Of LineShape)()
                line.X1 = CInt(line.X1 * factor.Width)
                line.X2 = CInt(line.X2 * factor.Width)
                line.Y1 = CInt(line.Y1 * factor.Height)
                line.Y2 = CInt(line.Y2 * factor.Height)
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using pen As New Pen(ForeColor)
                For Each line In Shapes.OfType(Of LineShape)()
                    e.Graphics.DrawLine(pen, line.X1, line.Y1, line.X2, line.Y2)
                Next
            End Using
        End Sub
    End Class

End Namespace
