''' <summary>
''' Checks the plug-in's drawing commands through the host's command line. Each test lays out
''' drawing files and runs one command with its typed lines and dialog answers. It then compares the
''' messages shown with the active document's name or the file written.
''' </summary>
Public Class DwgCommandsTests
    Inherits Host

    Const Plate = "AcDbLine;AM_0;0;0;10;0"

    <Fact>
    Sub La_lddwg_OpensTheDrawingOfTheNumber()
        ' The entry 1234 is looked up zero-padded to six digits, so this is the file the command
        ' must open.
        Drawing("V:\dwg001\001234.dwg", Plate)
        Run("La_lddwg", dialogs:={"1234"})
        Assert.Equal("V:\dwg001\001234.dwg", Documents.MdiActiveDocument.Name)
        Assert.Equal({"Zeichnungsnummer eingeben|0"}, Shown)
    End Sub

    <Fact>
    Sub La_lddwg_AsksAgainWithTheNumberWhenNoSuchDrawing_AndEndsOnAnEmptyEntry()
        Run("La_lddwg", dialogs:={"1234", "OK", ""})
        ' After a missing drawing, the prompt comes back with 1234 after the bar where the first
        ' had 0. The empty entry then ends the command with no drawing opened.
        Assert.Equal({"Zeichnungsnummer eingeben|0", "Zeichnung V:\dwg001\001234.dwg nicht gefunden!", "Zeichnungsnummer eingeben|1234"}, Shown)
        Assert.Equal("Drawing1.dwg", Documents.MdiActiveDocument.Name)
    End Sub

    <Fact>
    Sub La_lddwg_RefusesAnEntryThatIsNoWholeNumber()
        Run("La_lddwg", dialogs:={"12.5", "OK", "12a", "OK", ""})
        ' Each refusal shows the entry appended to the range text. The prompt between them carries
        ' 9999999 after the bar, not the refused entry.
        Assert.Equal({"Falsche Eingabe, 0 - 99999912.5", "Zeichnungsnummer eingeben|9999999", "Falsche Eingabe, 0 - 99999912a"}, Shown.GetRange(1, 3))
        Assert.Equal("Drawing1.dwg", Documents.MdiActiveDocument.Name)
    End Sub

    <Fact>
    Sub La_savdwg_SavesTheDrawingUnderTheNumber_AndAsksAgainAfterAWrongEntry()
        Open("Blech.dwg", Plate)
        Run("La_savdwg", dialogs:={"12a", "OK", "1234"})
        Assert.Equal({Plate}, File.ReadAllLines("C:\d\dwg001\001234.dwg"))
        Assert.Equal("C:\d\dwg001\001234.dwg", Documents.MdiActiveDocument.Name)
    End Sub

    <Fact>
    Sub La_savdwg_AsksBeforeOverwriting_AndOverwritesOnYesOnly()
        Open("Blech.dwg", Plate)
        Drawing("C:\d\dwg001\001234.dwg", "old")
        Run("La_savdwg", dialogs:={"1234", "No"})
        Assert.Equal("Zeichnung C:\d\dwg001\001234.dwg überschreiben?", Shown(1))
        Assert.Equal({"old"}, File.ReadAllLines("C:\d\dwg001\001234.dwg"))
        Run("La_savdwg", dialogs:={"1234", "Yes"})
        Assert.Equal({Plate}, File.ReadAllLines("C:\d\dwg001\001234.dwg"))
        Assert.Equal("C:\d\dwg001\001234.dwg", Documents.MdiActiveDocument.Name)
    End Sub

    <Fact>
    Sub La_savdwg_ReportsAFailedSave()
        ' A folder at the drawing's path makes the save fail, which the command must report as a
        ' message.
        Directory.CreateDirectory("C:\d\dwg001\001234.dwg")
        Run("La_savdwg", dialogs:={"1234", "OK"})
        Assert.Equal("Zeichnung C:\d\dwg001\001234.dwg lässt sich nicht speichern!", Shown(1))
    End Sub

    <Fact>
    Sub La_ResetVars_SetsTheStandardOnEnter()
        ' An empty typed line counts as Enter; CLAYER and FIELDEVAL stand for the standard values
        ' set.
        Run("La_ResetVars", typed:={""}, dialogs:={"OK"})
        Assert.Equal({"Systemvaribale sind nun LA Standard gesetzt..."}, Shown)
        Assert.Equal("AM_0", Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CLAYER"))
        Assert.Equal(2, Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("FIELDEVAL"))
    End Sub

    <Fact>
    Sub La_ResetVars_SetsNothingOnAnotherAnswer()
        ' CLAYER is set first so the test can see that any other answer leaves it as it was.
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CLAYER", "0")
        Run("La_ResetVars", typed:={"n"})
        Assert.Equal("0", Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CLAYER"))
    End Sub

End Class
