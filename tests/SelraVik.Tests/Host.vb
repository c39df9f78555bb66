<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the plug-in as the host does, in a working folder of its own: the drawing paths of the
''' plug-in are file names there. Modal dialogs are answered by a timer in their message loop.
''' </summary>
Public MustInherit Class Host
    Implements IDisposable

    ''' <summary>The texts of the dialogs answered, in order.</summary>
    Protected ReadOnly Shown As New List(Of String)

    Private ReadOnly Answers As New Queue(Of String)
    Private Unexpected As String
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private WithEvents Timer As New Timer With {.Interval = 20}

    Protected Shared ReadOnly Documents As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager

    Shared Sub New()
        CommandLine.Load(GetType(DwgCommands).Assembly.Location)
    End Sub

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        Documents.MdiActiveDocument = Documents.Open(Drawing("Drawing1.dwg"), False)
    End Sub

    ''' <summary>Writes a drawing file in the stand-in's format and returns its name.</summary>
    Protected Shared Function Drawing(name As String, ParamArray entities As String()) As String
        File.WriteAllLines(name, entities)
        Return name
    End Function

    ''' <summary>Opens the drawing as the active document.</summary>
    Protected Shared Sub Open(name As String, ParamArray entities As String())
        Documents.MdiActiveDocument = Documents.Open(Drawing(name, entities), False)
    End Sub

    ''' <summary>
    ''' Types the command line, then the lines that its prompts take; each answer goes to the next
    ''' dialog: an input box gets it typed and OK, a message box the button of that text.
    ''' </summary>
    Protected Sub Run(command As String, Optional typed As String() = Nothing, Optional dialogs As String() = Nothing)
        CommandLine.Input = New BlockingCollection(Of String)
        For Each line In If(typed, {})
            CommandLine.Input.Add(line)
        Next
        CommandLine.Input.CompleteAdding()
        Click(Sub() CommandLine.Execute(command), dialogs)
    End Sub

    ''' <summary>Runs the action, answering its dialogs; every answer must be taken, and a dialog with none left fails.</summary>
    Protected Sub Click(action As Action, Optional dialogs As String() = Nothing)
        For Each answer In If(dialogs, {})
            Answers.Enqueue(answer)
        Next
        Timer.Start()
        action()
        Timer.Stop()
        Assert.Empty(Answers)
        Assert.Null(Unexpected)
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If dialog Is Nothing Then Return
        Dim field = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim box = dialog.Controls.OfType(Of TextBox)().FirstOrDefault()
        ' A message box keeps its text in a field of its own; an input box shows it in a label,
        ' and the text that it offers is recorded after a bar.
        Shown.Add(If(box Is Nothing, CStr(field.GetValue(dialog)), dialog.Controls.OfType(Of Label)().First().Text & "|" & box.Text))
        If Answers.Count = 0 Then
            Unexpected = Shown.Last()
            dialog.Close()
            Return
        End If
        Dim answer = Answers.Dequeue()
        If box IsNot Nothing Then box.Text = answer
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = If(box Is Nothing, answer, "OK")).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(Folder, True)
    End Sub

End Class
