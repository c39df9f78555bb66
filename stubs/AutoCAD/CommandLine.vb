' Stand-in for the CAD program that loads the plug-in: its command line, and nothing more.
'   mono AutoCAD.exe <path of SelraVik.dll> [drawing file]
' registers the plug-in's commands, makes the drawing the active document (else a new empty
' Drawing1.dwg) and runs each line of standard input on the Windows Forms thread.

Public Module CommandLine

    ''' <summary>The commands of the plug-in by their names, in any case.</summary>
    Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Text handed on by SendStringToExecute, read before the next typed line.</summary>
    Friend ReadOnly Queued As New Queue(Of String)

    ''' <summary>The typed lines; CompleteAdding ends the input.</summary>
    Public Input As New BlockingCollection(Of String)

    <STAThread>
    Sub Main(args As String())
        Load(args(0))
        Application.DocumentManager.MdiActiveDocument =
            If(args.Length > 1, Application.DocumentManager.Open(args(1), False), New Document(New Database("Drawing1.dwg", {})))

        Dim reader As New Thread(Sub()
                                     Dim typed = Console.ReadLine()
                                     Do Until typed Is Nothing
                                         Input.Add(typed)
                                         typed = Console.ReadLine()
                                     Loop
                                     Input.CompleteAdding()
                                 End Sub) With {.IsBackground = True}
        reader.Start()

        ' A window of a command stays live between commands; a running command, even while it
        ' shows a dialog, is not interrupted by the next line.
        Dim busy = False
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If busy Then Return
                                   busy = True
                                   Dim line = If(Queued.Count > 0, Queued.Dequeue(), Nothing)
                                   If line IsNot Nothing OrElse Input.TryTake(line) Then
                                       Execute(line)
                                       Console.Write("Befehl: ")
                                   ElseIf Input.IsCompleted AndAlso System.Windows.Forms.Application.OpenForms.Count = 0 Then
                                       System.Windows.Forms.Application.Exit()
                                   End If
                                   busy = False
                               End Sub
        Console.Write("Befehl: ")
        timer.Start()
        System.Windows.Forms.Application.Run()
    End Sub

    ''' <summary>Registers each method of the plug-in that carries a CommandMethod attribute.</summary>
    Public Sub Load(plugin As String)
        For Each pluginType In Assembly.LoadFrom(plugin).GetTypes()
            For Each method In pluginType.GetMethods()
                Dim command = method.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then Commands(command.GlobalName) = method
            Next
        Next
    End Sub

    ''' <summary>The next input: handed-on text first, then the typed lines; Nothing once the input has ended.</summary>
    Public Function ReadLine() As String
        If Queued.Count > 0 Then Return Queued.Dequeue()
        Dim line As String = Nothing
        Input.TryTake(line, Timeout.Infinite)
        Return line
    End Function

    ''' <summary>Runs a command in a new instance of its class; any other name prints that system variable.</summary>
    Public Sub Execute(line As String)
        Dim name = line.Trim()
        Dim method As MethodInfo = Nothing
        If name = "" Then Return
        If Commands.TryGetValue(name, method) Then
            Try
                method.Invoke(Activator.CreateInstance(method.DeclaringType), Nothing)
            Catch ex As TargetInvocationException
                Console.WriteLine(ex.InnerException.Message)
            End Try
        ElseIf Application.GetSystemVariable(name) IsNot Nothing Then
            Console.WriteLine(Application.GetSystemVariable(name))
        Else
            Console.WriteLine("Unbekannter Befehl """ & name & """.")
        End If
    End Sub

End Module
