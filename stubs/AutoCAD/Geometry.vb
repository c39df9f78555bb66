' Stand-in for the CAD host's geometry types (Autodesk.AutoCAD.Geometry): only what the plug-in calls.

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Function GetVectorTo(point As Point2d) As Vector2d
            Return New Vector2d(point.X - X, point.Y - Y)
        End Function
    End Structure

    Public Structure Vector2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>The angle to the X axis, counter-clockwise, from 0 to below 2π.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(Y, X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public ReadOnly Property Coordinate(index As Integer) As Double
            Get
                Return {X, Y, Z}(index)
            End Get
        End Property
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        ''' <summary>
        ''' The X axis of the plane with this normal, by the DXF arbitrary-axis rule: the world Y
        ''' axis crossed with the normal when the normal lies near the world Z axis, else the world
        ''' Z axis crossed with it.
        ''' </summary>
        Public Function GetPerpendicularVector() As Vector3d
            Dim v As Vector3d
            If Math.Abs(X) < 1 / 64 AndAlso Math.Abs(Y) < 1 / 64 Then
                v = New Vector3d(Z, 0, -X)
            Else
                v = New Vector3d(-Y, X, 0)
            End If
            Dim length = Math.Sqrt(v.X * v.X + v.Y * v.Y + v.Z * v.Z)
            Return New Vector3d(v.X / length, v.Y / length, v.Z / length)
        End Function
    End Structure

    Public Class Point3dCollection
        Inherits List(Of Point3d)
    End Class

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

End Namespace
