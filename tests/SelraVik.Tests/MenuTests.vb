''' <summary>
''' Drives the CAD2CNC window end to end as a user would: each test writes a drawing into the
''' working folder, opens the window with La_cad2cnc, and changes its boxes. It then presses buttons
''' through Click, so that queued answers meet any dialogs and an unanswered or extra dialog fails
''' the test. After a press, Dxf and Header turn the written DXF file into short strings that can be
''' compared. Windows from earlier calls stay open until Dispose, so one test can hold several.
''' </summary>
Public Class MenuTests
    Inherits Host

    ''' <summary>Opens the drawing and the CAD2CNC window on it, as La_cad2cnc does.</summary>
    Function Cad2Cnc(name As String, ParamArray entities As String()) As SelraVik.Menu
        Open(name, entities)
        Run("La_cad2cnc")
        ' Last() picks the window just opened, because windows from earlier calls in the same test
        ' are still open; the first test counts three.
        Return Application.OpenForms.OfType(Of SelraVik.Menu)().Last()
    End Function

    Sub Press(menu As Form, name As String, Optional dialogs As String() = Nothing)
        ' Pressing goes through Click so that a dialog raised by the button gets the next queued
        ' answer.
        Click(Sub() CType(menu.Controls(name), Button).PerformClick(), dialogs)
    End Sub

    ''' <summary>The entities of the DXF file, each as its values (numbers rounded to 0.001).</summary>
    Shared Function Dxf(name As String) As List(Of String)
        Dim lines = File.ReadAllLines(name)
        Dim entities As New List(Of String)
        Dim number As Double
        ' DXF alternates group-code and value lines, so i walks the codes and i + 1 their values,
        ' starting just after the ENTITIES line; stopping at Length - 2 keeps i + 1 inside the
        ' array.
        For i = Array.IndexOf(lines, "ENTITIES") + 1 To lines.Length - 2 Step 2
            Dim value = lines(i + 1).Trim()
            If Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                ' Rounding and invariant formatting make 70.71067811 compare as 70.711 and keep a
                ' decimal point whatever the thread culture is.
                value = Math.Round(number, 3).ToString(CultureInfo.InvariantCulture)
            End If
            ' Code 0 starts a new entry with its type name, and every other value is appended in
            ' file order, giving for example "LINE Kontur 4 0 0 100 0".
            If lines(i).Trim() = "0" Then entities.Add(value) Else entities(entities.Count - 1) &= " " & value
        Next
        ' The last two entries are begun by the code-0 records that close the file after its
        ' entities, so they are dropped.
        Return entities.GetRange(0, entities.Count - 2)
    End Function

    ''' <summary>The values of a header variable of the DXF file.</summary>
    Shared Function Header(name As String, variable As String) As String
        Dim lines = File.ReadAllLines(name)
        ' The variable name must match a whole line; its code sits at at + 1 and its first value
        ' at at + 2.
        Dim at = Array.IndexOf(lines, variable)
        ' A code 20 after the first value adds the Y value: $EXTMAX gives "100.5 50", while
        ' $VIEWSIZE, without one, gives only "50".
        Return lines(at + 2) & If(lines(at + 3).Trim() = "20", " " & lines(at + 4), "")
    End Function

    <Fact>
    Sub Open_ShowsTheDrawing_AndNamesTheDxfFileAfterIt()
        ' A name of six digits and an underscore gives a file in V:\DXF named after the digits;
        ' Teil and even the number 1 go to C:\temp.
        Dim numbered = Cad2Cnc("123456_Blech.dwg")
        Assert.Equal(16, numbered.Icon.Width)
        Assert.Equal("123456_Blech.dwg", numbered.Controls("TextBox1").Text)
        Assert.Equal("V:\DXF\123456.dxf", numbered.Controls("TextBox5").Text)
        Assert.Equal("Beginnen mit Taste Start!", numbered.Controls("lbInfo").Text)
        Dim other = Cad2Cnc("Teil.dwg")
        Assert.Equal("C:\temp\Teil.dxf", other.Controls("TextBox5").Text)
        Assert.Equal("C:\temp\1.dxf", Cad2Cnc("1.dwg").Controls("TextBox5").Text)
        Assert.Equal(3, Application.OpenForms.OfType(Of SelraVik.Menu)().Count())
    End Sub

    <Fact>
    Sub Start_WritesTheEntitiesShiftedTo00()
        ' The smallest x and y come from the line (100, 50), so every entity moves by (-100, -50):
        ' the circle centre 150,100 becomes 50,50, and TextBox3 and TextBox4 show the shift.
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;100;50;200;50", "AcDbCircle;AM_0;150;100;10", "AcDbArc;AM_0;150;100;30;0;90")
        Press(menu, "cmdApply")
        Assert.Equal({"LINE Kontur 4 0 0 100 0", "CIRCLE Kontur 4 50 50 10", "ARC Kontur 4 50 50 30 0 90"}, Dxf("V:\DXF\123456.dxf"))
        Assert.Equal("Übertragung OK, beginnen mit Taste Start!", menu.Controls("lbInfo").Text)
        Assert.Equal({"3", "3", "-100", "-50"}, {"TextBox2", "TextBox6", "TextBox3", "TextBox4"}.Select(Function(box) menu.Controls(box).Text))
        Dim lines = File.ReadAllLines("V:\DXF\123456.dxf")
        ' The four lines after the "Layer" line must declare the Kontur layer.
        Assert.Equal({"  0", "LAYER", "  2", "Kontur"}, lines.Skip(Array.IndexOf(lines, "Layer") + 1).Take(4))
    End Sub

    <Fact>
    Sub Start_WritesTheShiftedExtentsIntoTheHeader_WithDecimalPoints()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' German culture writes 100,5, so this checks that the file still gets 100.5.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Press(Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;120;-35;220.5;15"), "cmdApply")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal({"LINE Kontur 4 0 0 100.5 50"}, Dxf("V:\DXF\123456.dxf"))
        ' The line (120,-35)-(220.5,15) moves by (-120, 35) to (0,0)-(100.5,50); the view centre
        ' is half of that, 50.25 25, and the view size is the height, 50.
        Assert.Equal({"100.5 50", "100.5 50", "50.25 25", "50"},
                     {"$EXTMAX", "$LIMMAX", "$VIEWCTR", "$VIEWSIZE"}.Select(Function(v) Header("V:\DXF\123456.dxf", v)))
    End Sub

    <Fact>
    Sub Start_WritesBulgedSegmentsAsArcs_AndTheClosingSegment()
        ' Vertices carry x, y and bulge, and the final 1 closes the polyline. A bulge of
        ' 0.41421356 on a 100 chord gives a quarter arc of radius 70.711. The negative one is
        ' written counterclockwise from 135 to 225, and the closing bulge of 1 gives a half circle
        ' from (100,100) to (0,0) about 50,50.
        Press(Cad2Cnc("123456_Blech.dwg", "AcDbPolyline;AM_0;1;0;0;0.41421356;100;0;-0.41421356;100;100;1"), "cmdApply")
        Assert.Equal({"ARC Kontur 4 50 50 70.711 225 315", "ARC Kontur 4 150 50 70.711 135 225", "ARC Kontur 4 50 50 70.711 45 225"},
                     Dxf("V:\DXF\123456.dxf"))
    End Sub

    <Fact>
    Sub Start_MirrorsAnArcWhoseNormalPointsDown()
        ' A normal of -1 mirrors the arc across the Y axis, 0–90 becoming 90–180; its extents then
        ' start at x = -10, so the centre moves to 10,0.
        Press(Cad2Cnc("123456_Blech.dwg", "AcDbArc;AM_0;0;0;10;0;90;-1"), "cmdApply")
        Assert.Equal({"ARC Kontur 4 10 0 10 90 180"}, Dxf("V:\DXF\123456.dxf"))
    End Sub

    <Fact>
    Sub Start_WritesTextsToTheLayerOfTheirInputLayerOrStyle()
        ' Texts on AM_6 go to LaserText and on AM_0 to Gravur; for MText the style decides, and
        ' Standard on AM_6 is not written. MText y 40 is written as 35, lower by its height of 5.
        Press(Cad2Cnc("123456_Blech.dwg", "AcDbText;AM_6;10;20;5;0;A", "AcDbText;AM_0;10;20;5;90;B",
                      "AcDbMText;AM_0;isocp;20;40;5;0;30;C", "AcDbMText;AM_6;Laser sans Serif;20;40;5;0;30;D",
                      "AcDbMText;AM_6;Standard;20;40;5;0;30;E"), "cmdApply")
        Assert.Equal({"TEXT LaserText 2 10 20 0 5 0.85 A 0", "TEXT Gravur 2 10 20 0 5 0.85 B 90",
                      "TEXT Gravur 2 20 35 0 5 0.85 C 0", "TEXT LaserText 2 20 35 0 5 0.85 D 0"}, Dxf("V:\DXF\123456.dxf"))
    End Sub

    <Fact>
    Sub Start_LeavesFrameBlocksOutOfTheExtents_AndWritesNoBlock()
        ' Only the din block at (-10,-20) counts toward the extents, giving the shift (10, 20);
        ' DIN_A4 is reported as entity 1 and no block is written.
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbBlockReference;AM_0;DIN_A4;-500;-500;0;1;1", "AcDbBlockReference;AM_0;La_Rahmen;-400;-400;0;1;1",
                           "AcDbBlockReference;AM_0;GENAXEH;-300;-300;0;1;1", "AcDbBlockReference;AM_0;din;-10;-20;0;1;1", "AcDbLine;AM_0;0;0;10;0")
        Press(menu, "cmdApply")
        Assert.Equal({"10", "20"}, {menu.Controls("TextBox3").Text, menu.Controls("TextBox4").Text})
        Assert.Equal({"LINE Kontur 4 10 20 20 20"}, Dxf("V:\DXF\123456.dxf"))
        Assert.Contains("1 : AcDbBlockReference : DIN_A4 geht n. nicht", menu.Controls("tb_info1").Text)
    End Sub

    <Fact>
    Sub Start_ReportsUnknownEntities_AnEmptySelection_AndAFileThatCannotBeWritten()
        ' The unknown hatch is counted and reported, yet the line before it is still written.
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;0;0;10;0", "AcDbHatch;AM_0")
        Press(menu, "cmdApply")
        Assert.Equal("Fehler!   1 Objekte nicht übertragen!", menu.Controls("lbInfo").Text)
        Assert.Contains("2 : AcDbHatch Unbekannt!", menu.Controls("tb_info1").Text)
        Assert.Equal({"LINE Kontur 4 0 0 10 0"}, Dxf("V:\DXF\123456.dxf"))

        ' Only AM_5 is in the drawing, so nothing is selected and no file appears.
        Dim empty = Cad2Cnc("654321.dwg", "AcDbLine;AM_5;0;0;10;0")
        Press(empty, "cmdApply")
        Assert.Contains("Selection Fehler", empty.Controls("tb_info1").Text)
        Assert.False(File.Exists("V:\DXF\654321.dxf"))

        ' A folder at the file's path makes the write fail.
        Directory.CreateDirectory("V:\DXF\777777.dxf")
        Dim locked = Cad2Cnc("777777.dwg", "AcDbLine;AM_0;0;0;10;0")
        Press(locked, "cmdApply")
        Assert.Equal("Fehler!  DXF Datei nicht geschrieben!", locked.Controls("lbInfo").Text)
    End Sub

    <Fact>
    Sub Start_LeavesOutTheTypesWhoseProcessingBoxIsCleared()
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;0;0;10;0", "AcDbCircle;AM_0;5;5;5")
        ' Clearing the line box drops lines only; the circle is still written.
        CType(menu.Controls("cbProcessLine"), CheckBox).Checked = False
        Press(menu, "cmdApply")
        Assert.Equal({"CIRCLE Kontur 4 5 5 5"}, Dxf("V:\DXF\123456.dxf"))
    End Sub

    <Fact>
    Sub Options_BiegelinieAndGravurAddTheirLayers()
        ' AM_11 entities are left out until Biegelinie is checked; then the 2D polyline's two
        ' segments are also written as lines in colour 3.
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;0;0;10;0", "AcDbLine;AM_11;0;5;10;5", "AcDb2dPolyline;AM_11;0;0;0;5;10;5")
        Press(menu, "cmdApply")
        Assert.Equal({"LINE Kontur 4 0 0 10 0"}, Dxf("V:\DXF\123456.dxf"))
        CType(menu.Controls("cbBiegelinie"), CheckBox).Checked = True
        CType(menu.Controls("cbGravur"), CheckBox).Checked = True
        Assert.Equal("AM_0 / AM_11 / AM_6", menu.Controls("Label9").Text)
        Press(menu, "cmdApply")
        Assert.Equal({"LINE Kontur 4 0 0 10 0", "LINE Biegelinie 3 0 5 10 5", "LINE Biegelinie 3 0 0 0 5", "LINE Biegelinie 3 0 5 10 5"},
                     Dxf("V:\DXF\123456.dxf"))
    End Sub

    <Fact>
    Sub Options_DebugAndBlockBoxesShowMessages()
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;0;0;10;0", "AcDbCircle;AM_0;5;5;5")
        ' Checking the block box raises its own message box at once, so it is clicked through
        ' Click with an answer.
        Click(Sub() CType(menu.Controls("cbProcessBlock"), CheckBox).Checked = True, {"OK"})
        CType(menu.Controls("cbDebugCircle"), CheckBox).Checked = True
        Press(menu, "cmdApply", {"OK"})
        Assert.Equal("Das funktioniert noch nicht!", Shown(0))
        Assert.StartsWith("CIRCLE - Koordinaten", Shown(1))
    End Sub

    <Fact>
    Sub Options_TestModeAndATypedNameChooseTheFile()
        ' Test mode writes C:\temp\test0.dxf, and clearing it puts the numbered name back; a typed
        ' relative name is written in the working folder instead.
        Dim menu = Cad2Cnc("123456_Blech.dwg", "AcDbLine;AM_0;0;0;10;0")
        Dim testMode = CType(menu.Controls("TestModus"), CheckBox)
        testMode.Checked = True
        Press(menu, "cmdApply")
        Assert.True(File.Exists("C:\temp\test0.dxf"))
        testMode.Checked = False
        Assert.Equal("V:\DXF\123456.dxf", menu.Controls("TextBox5").Text)
        menu.Controls("TextBox5").Text = "Platte.dxf"
        Press(menu, "cmdApply")
        Assert.Equal({"LINE Kontur 4 0 0 10 0"}, Dxf("Platte.dxf"))
        Assert.False(File.Exists("V:\DXF\123456.dxf"))
    End Sub

    <Fact>
    Sub Options_ShowAndHideTheRightHandPanel()
        Dim menu = Cad2Cnc("123456_Blech.dwg")
        Press(menu, "cmdShInfo")
        ' The panel toggles the width between 850 and 400 and the button text between << and >>.
        Assert.Equal({"850", "<<"}, {menu.Width.ToString(), menu.Controls("cmdShInfo").Text})
        Press(menu, "cmdShInfo")
        Assert.Equal({"400", ">>"}, {menu.Width.ToString(), menu.Controls("cmdShInfo").Text})
    End Sub

    <Fact>
    Sub Explode_HandsExplodeRecursivToTheHostOnYesOnly()
        Dim menu = Cad2Cnc("123456_Blech.dwg")
        ' On No nothing reaches the host command line and the window stays; on Yes
        ' explode_recursiv is handed over and the window closes.
        Press(menu, "cb_expl", {"No"})
        Assert.Equal("Achtung erst Sichern Zeichnung wird zerlegt!", Shown(0))
        Assert.Null(CommandLine.ReadLine())
        Assert.False(menu.IsDisposed)
        Press(menu, "cb_expl", {"Yes"})
        Assert.Equal("explode_recursiv", CommandLine.ReadLine())
        Assert.True(menu.IsDisposed)
    End Sub

    <Fact>
    Sub Ende_ClosesTheWindow()
        Dim menu = Cad2Cnc("123456_Blech.dwg")
        Press(menu, "cmdCancel")
        Assert.True(menu.IsDisposed)
    End Sub

End Class
