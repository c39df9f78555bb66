' Stand-in for the CAD host's runtime types (Autodesk.AutoCAD.Runtime): only what the plug-in calls.

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>Marks a method as a command; the host registers it under this name.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    Public Class RXClass
        Public ReadOnly Property Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace
