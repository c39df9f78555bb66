' Stand-in for the CAD host's editor input (Autodesk.AutoCAD.EditorInput): only what the plug-in
' calls. Prompts go to the host's command line, whose next input line answers them.

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        [Error] = -5001
        OK = 5100
    End Enum

    Public Class PromptStringOptions
        Public ReadOnly Property Message As String
        Public Property DefaultValue As String = ""
        Public Property UseDefaultValue As Boolean

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptResult
        Public ReadOnly Property StringResult As String

        Friend Sub New(stringResult As String)
            Me.StringResult = stringResult
        End Sub
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

    Public Class SelectionSet
        Inherits List(Of SelectedObject)
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId

        Friend Sub New(objectId As ObjectId)
            Me.ObjectId = objectId
        End Sub
    End Class

    Public Class SelectionFilter
        Friend ReadOnly Values As TypedValue()

        Public Sub New(values As TypedValue())
            Me.Values = values
        End Sub
    End Class

    Public Class Editor

        Private ReadOnly Drawing As Database

        Friend Sub New(drawing As Database)
            Me.Drawing = drawing
        End Sub

        ''' <summary>
        ''' Writes the message to the command line and takes the next input line: an empty line gives
        ''' the default where UseDefaultValue is set, the end of the input an empty answer.
        ''' </summary>
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Console.Write(options.Message)
            Dim line = CommandLine.ReadLine()
            If line Is Nothing Then Return New PromptResult("")
            Return New PromptResult(If(line = "" AndAlso options.UseDefaultValue, options.DefaultValue, line))
        End Function

        ''' <summary>Selects the entities on the layers that the filter names (group 8, ignoring case).</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Dim layers = filter.Values.Where(Function(v) v.TypeCode = 8).Select(Function(v) CStr(v.Value)).ToList()
            Dim selection As New SelectionSet
            selection.AddRange(From e In Drawing.Entities
                               Where layers.Contains(e.Layer, StringComparer.OrdinalIgnoreCase)
                               Select New SelectedObject(New ObjectId(e)))
            Return New PromptSelectionResult(If(selection.Count > 0, PromptStatus.OK, PromptStatus.Error), selection)
        End Function

        ''' <summary>The stand-in draws nothing, so there is nothing to redraw.</summary>
        Public Sub Regen()
        End Sub

    End Class

End Namespace
