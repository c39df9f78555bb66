' Stand-in for the CAD host's application services (Autodesk.AutoCAD.ApplicationServices): only
' what the plug-in calls.

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application

        Private Shared ReadOnly SystemVariables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            SystemVariables(name) = value
        End Sub

        ''' <summary>The value last set under this name, or Nothing for a name never set.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Dim value As Object = Nothing
            SystemVariables.TryGetValue(name, value)
            Return value
        End Function

        Public Shared Sub ShowAlertDialog(message As String)
            System.Windows.Forms.MessageBox.Show(message, "AutoCAD")
        End Sub

    End Class

    Public Class DocumentCollection

        Public Property MdiActiveDocument As Document

        ''' <summary>Reads the drawing file into a new document named by its path; a missing file throws.</summary>
        Public Function Open(path As String, forReadOnly As Boolean) As Document
            Return New Document(New Database(path, File.ReadAllLines(path)))
        End Function

    End Class

    Public Class Document

        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor

        Friend Sub New(database As Database)
            Me.Database = database
            Editor = New Editor(database)
        End Sub

        ''' <summary>The path of the drawing's file.</summary>
        Public ReadOnly Property Name As String
            Get
                Return Database.Filename
            End Get
        End Property

        ''' <summary>Hands the text to the command line, where it is the next input after the running command.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            CommandLine.Queued.Enqueue(command.TrimEnd(ChrW(13)))
        End Sub

    End Class

End Namespace
