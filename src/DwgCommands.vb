' Adds AutoCAD commands that open or save drawings by a number typed into a dialog, reset a fixed
' set of system variables, and show a form. La_lddwg and La_savdwg both call f_GetDwgNr in a loop.
' It fills the ByRef number and reports whether the entry was a whole number. The number is padded
' to six digits, and its first three digits name the folder. The loops prompt again after a
' non-numeric entry, and when loading also after a missing file; they end on an empty, cancelled,
' zero or negative entry.
#Region "Imports"

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

#End Region

Public Class DwgCommands

#Region "Menu"

    <CommandMethod("La_lddwg")> _
    Public Sub La_lddwg()

        Dim docs As DocumentCollection = Application.DocumentManager
        Dim bGutErhalten As Boolean = False
        Dim lngDwgNr As Long = 0


        Do
            ' Returns True only for a whole number. An empty or cancelled entry sets the number to
            ' 0, which ends the loop.
            bGutErhalten = f_GetDwgNr(lngDwgNr)

            ' A negative whole number returns True but fails the test here, so the loop below ends
            ' without doing anything.
            If bGutErhalten And lngDwgNr > 0 Then
                ' For 1234 the padded text is "001234", giving "V:\dwg001\001234.dwg". A number
                ' with more than six digits keeps them all, and its first three still name the
                ' folder.
                Dim strNr As String = lngDwgNr.ToString("D6")
                Dim strPath As String
                Dim strFile As String

                strPath = "V:\dwg"

                strPath = strPath & strNr.Substring(0, 3) & "\"
                strFile = strPath & strNr & ".dwg"

                'Prüfung
                If System.IO.File.Exists(strFile) Then
                    ' Clearing the number, with bGutErhalten still True, ends the loop once the
                    ' drawing is opened.
                    lngDwgNr = 0
                    Dim doc As Document
                    ' False is the read-only flag, so the drawing opens for editing and then
                    ' becomes the active document.
                    doc = docs.Open(strFile, False)
                    docs.MdiActiveDocument = doc
                Else
                    MsgBox("Zeichnung " & strFile & " nicht gefunden!")
                    ' The number is kept, so the loop repeats and the next prompt is prefilled
                    ' with it.
                    bGutErhalten = False
                End If
            End If

        Loop Until bGutErhalten = True Or lngDwgNr < 1
    End Sub

    <CommandMethod("La_savdwg")> _
    Public Sub La_savdwg()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim bGutErhalten As Boolean = False
        Dim lngDwgNr As Long = 0

        Do
            bGutErhalten = f_GetDwgNr(lngDwgNr)

            If bGutErhalten And lngDwgNr > 0 Then
                Dim strNr As String = lngDwgNr.ToString("D6")
                Dim strPath As String
                Dim strFile As String

                ' Paths are built the same way as in La_lddwg, but under a local root.
                strPath = "C:\d\dwg"

                strPath = strPath & strNr.Substring(0, 3) & "\"
                strFile = strPath & strNr & ".dwg"


                'Prüfung
                If System.IO.File.Exists(strFile) Then
                    ' Clearing the number here ends the loop whichever way the overwrite question
                    ' is answered. A No leaves the drawing unsaved.
                    lngDwgNr = 0
                    If MsgBox("Zeichnung " & strFile & _
                              " überschreiben?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        doc.Database.SaveAs(strFile, True, _
                                            DwgVersion.AC1024, doc.Database.SecurityParameters)
                    End If
                Else
                    ' Clearing the number before the attempt makes this the only save attempt in
                    ' this pass.
                    lngDwgNr = 0
                    'saveas
                    Try
                        doc.Database.SaveAs(strFile, True, _
                                            DwgVersion.AC1024, doc.Database.SecurityParameters)
                    Catch
                        MsgBox("Zeichnung " & strFile & " lässt sich nicht speichern!")
                        bGutErhalten = False

                    End Try
                End If
            End If

        Loop Until bGutErhalten = True Or lngDwgNr < 1
    End Sub

    <CommandMethod("La_ResetVars")> _
    Public Sub La_ResetVars()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim sopt As New PromptStringOptions("" & vbLf & "Systemvariable aendern ? <J> ")
        Dim spres As PromptResult

        sopt.DefaultValue = "J"
        ' Pressing Enter alone yields "J", and ToUpper also accepts "j". Any other answer leaves
        ' every variable as it was.
        sopt.UseDefaultValue = True
        spres = doc.Editor.GetString(sopt)

        If spres.StringResult.ToUpper = "J" Then

            Application.SetSystemVariable("ATTDIA", 1)
            Application.SetSystemVariable("PSLTSCALE", 0)
            Application.SetSystemVariable("UCSICON", 3)
            Application.SetSystemVariable("CMDDIA", 1)
            Application.SetSystemVariable("CMLSCALE", 20.0)
            Application.SetSystemVariable("CLAYER", "AM_0")

            Application.SetSystemVariable("DIMALTTD", 2)
            Application.SetSystemVariable("DIMAZIN", 2)
            Application.SetSystemVariable("DIMDEC", 2)
            Application.SetSystemVariable("DIMLWD", -1)
            Application.SetSystemVariable("DIMLWE", -1)
            Application.SetSystemVariable("DIMTDEC", 3)
            Application.SetSystemVariable("DIMTOLJ", 0)
            Application.SetSystemVariable("DIMTZIN", 8)
            Application.SetSystemVariable("FILEDIA", 1)
            Application.SetSystemVariable("INSUNITS", 4)
            Application.SetSystemVariable("MEASUREMENT", 1)
            Application.SetSystemVariable("MBUTTONPAN", 1)
            Application.SetSystemVariable("SPLINESEGS", 16)

            Application.SetSystemVariable("LIMCHECK", 0)
            Application.SetSystemVariable("FIELDEVAL", 2)

            Application.ShowAlertDialog("Systemvaribale sind nun LA Standard gesetzt...")
        End If

    End Sub

    <CommandMethod("La_cad2cnc")> _
    Public Sub La_cad2cnc()
        ' Show the modeless form - commands can run
        Dim dlg As New Menu
        ' Each run of the command creates and shows a new form instance.
        dlg.Show()
    End Sub

#End Region

#Region "functions"

    ''' <summary>
    ''' lngNr is used twice: its value is shown as the default text in the box, and it receives the
    ''' parsed result.
    ''' </summary>
    Public Function f_GetDwgNr(ByRef lngNr As Long) As Boolean

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        f_GetDwgNr = False
        Dim strNr As String = InputBox("Zeichnungsnummer eingeben", "Zeichnung laden", lngNr.ToString)

        ' InputBox returns an empty string on Cancel as well as on an empty entry, so both end the
        ' callers' loops.
        If strNr.Length < 1 Then
            lngNr = 0
        ElseIf Long.TryParse(strNr, lngNr) Then
            f_GetDwgNr = True
        Else
            Application.ShowAlertDialog("Falsche Eingabe, 0 - 999999" & strNr)
            ' Any other entry, such as 12.5 or 12a, gives a value above 0 with result False, so
            ' callers prompt again.
            lngNr = 9999999
        End If

    End Function

#End Region

End Class
