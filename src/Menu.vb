' Exports entities of the active AutoCAD drawing, picked by layer, into a DXF text file that is
' written group code by group code. Pressing Start runs MachEinDxf. It selects every entity on the
' chosen input layers and reads the extents of their geometry in a first pass, which gives the
' offsets that move the lowest corner to the origin. It then opens the file with BeginDXF, and a
' second pass hands each entity, by its runtime class name, to a Get* method; each Get* method
' reads the geometry, applies Transform and the shared offsets, and calls a Make* writer. The
' writer, offsets, scale, rotation, LimMax and the layer arrays are form fields shared by all
' these methods, so the extents pass must finish before BeginDXF, BeginDXF must run before any
' Make* call, and EndDXF ends the file. GetBlk folds a block reference's position, scale and
' rotation into that shared state for the block's entities and restores it afterwards.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput


Public Class Menu

    Structure MyPt
        Dim X1 As Double
        Dim Y1 As Double
    End Structure

    ''' <summary>
    ''' The result of CalcPolyArc: the centre, the radius, and the start and end angles in radians,
    ''' already ordered counter-clockwise as a DXF ARC expects. GetLwPLine adds the offsets to the
    ''' centre and turns the angles into degrees.
    ''' </summary>
    Structure DxfArc
        Dim Xc As Double
        Dim Yc As Double
        Dim ArcR As Double
        Dim SAngle As Double
        Dim EAngle As Double
    End Structure

    ''' <summary>
    ''' Set to π in Menu_Load and used for every radian/degree conversion and for the rotation wrap
    ''' in GetBlk. It stays 0 until the form has loaded.
    ''' </summary>
    Dim Pi As Double
    Dim CncLayer As LayerTable

    Dim ObjWahl As SelectionSet
    Dim AusWahl As SelectionSet

    ''' <summary>
    ''' The output writer shared by all Make* methods. BeginDXF creates it on fs and EndDXF closes
    ''' it, which also closes fs, so Make* calls work only between those two.
    ''' </summary>
    Dim a As StreamWriter
    Dim fs As FileStream
    ''' <summary>
    ''' The target path. Menu_Load, MakeDxfPath and TestModus_CheckedChanged set it, and every
    ''' change of TextBox5 overwrites it, so a path typed into the box wins. BeginDXF creates or
    ''' replaces this file.
    ''' </summary>
    Dim ExportFile As String
    Dim ExportPfad As String

    Dim DwgFile As String
    ''' <summary>
    ''' The active drawing's file name without its folder, read once in Menu_Load.
    ''' </summary>
    Dim DwgName As String

    ''' <summary>
    ''' Added to every X and Y written to the DXF. MachEinDxf sets them to minus the lowest extents
    ''' so the output starts at 0,0. GetBlk adds a block's insertion point for the block's entities
    ''' and subtracts it again afterwards.
    ''' </summary>
    Dim Xoffs As Double
    Dim Yoffs As Double
    ''' <summary>
    ''' The current scale and rotation (in radians) that Transform applies. Menu_Load sets them to
    ''' 1, 1 and 0, the identity. GetBlk multiplies in a block's scale factors, adds its rotation
    ''' and later restores the saved values. Radii and text heights scale only when TransX equals
    ''' TransY.
    ''' </summary>
    Dim TransX As Double
    Dim TransY As Double
    Dim TransRot As Double
    Dim RotTheBlk As Boolean

    ''' <summary>
    ''' This holds the maximum extents X/Y/Z from the first scan pass, shifted by the offsets
    ''' before MakeHeader reads it. When no entity has extents it keeps its previous value.
    ''' </summary>
    Dim LimMax(2) As Double

    ''' <summary>
    ''' The input layers. MachEinDxf selects entities on these, and GetLine, the polyline readers
    ''' and GetText compare an entity's layer with them to pick the output layer index.
    ''' </summary>
    Dim InKonturLayer As String
    Dim InBiegeLayer As String
    Dim InGravurLayer As String
    Dim InLasTxtLayer As String
    ''' <summary>
    ''' The output layer names. Menu_Load copies them into sLayerName, and the Make* methods read
    ''' only sLayerName, so changing these after load has no effect on the file.
    ''' </summary>
    Dim OutKonturLayer As String
    Dim OutBiegeLayer As String
    Dim OutGravurLayer As String
    Dim OutLasTxtLayer As String

    ''' <summary>
    ''' Index 0 is unused. The LayT values 1 to 4 used by the Make* methods index these
    ''' arrays directly: 1 Kontur, 2 Biegelinie, 3 Gravur, 4 LaserText.
    ''' </summary>
    Dim sLayerName(4) As String
    ''' <summary>
    ''' Group 62 colour numbers kept as strings, right-aligned to six characters, one per output
    ''' layer index.
    ''' </summary>
    Dim sLayerColor(4) As String

    ''' <summary>
    ''' GetMtext compares these, after Trim, with an MText's text style name to choose output layer
    ''' 3 or 4.
    ''' </summary>
    Dim GravurFont As String
    Dim LaserTextFont As String

    ''' <summary>
    ''' The flags from DebugLine to DebugTransform each make their handler show a message box with
    ''' raw and derived values for every entity it handles, which halts the export until the box is
    ''' closed.
    ''' </summary>
    Dim DebugLine As Boolean
    Dim DebugCircle As Boolean
    Dim DebugArc As Boolean
    Dim DebugPolyline As Boolean
    Dim Debug2dPolyl As Boolean
    Dim DebugBlock As Boolean
    Dim DebugText As Boolean
    Dim DebugMText As Boolean
    Dim DebugTransform As Boolean
    Dim DebugMain As Boolean

    ''' <summary>
    ''' These gate each entity type's Get* call in MachEinDxf and GetBlk. A type that is switched
    ''' off is skipped silently and is not counted in ErrElementCount.
    ''' </summary>
    Dim ProcessLine As Boolean
    Dim ProcessCircle As Boolean
    Dim ProcessArc As Boolean
    Dim ProcessPolyl As Boolean
    Dim Process2dPolyl As Boolean
    Dim ProcessBlock As Boolean
    Dim ProcessText As Boolean
    Dim ProcessMText As Boolean

    ''' <summary>
    ''' ScanBiegelinie, ScanGravur and ScanLaserText each add their input layer to the selection
    ''' filter in MachEinDxf. The Kontur layer is selected in every run.
    ''' </summary>
    Dim ScanKontur As Boolean
    Dim ScanBiegelinie As Boolean
    Dim ScanGravur As Boolean
    Dim ScanLaserText As Boolean

    ''' <summary>
    ''' Counts the entities handled in the second pass of MachEinDxf plus those inside processed
    ''' blocks, and is shown in TextBox6.
    ''' </summary>
    Dim ElementCounter As Long
    ''' <summary>
    ''' Counts entities of a type that has no handler. A value above 0 turns the status line red
    ''' after the export.
    ''' </summary>
    Dim ErrElementCount As Long
    ''' <summary>
    ''' When True, ShUnbekannt also reports each such entity in a message box.
    ''' </summary>
    Dim UnbekannteMelden As Boolean
    Dim ExplodeCounter As Long
    ''' <summary>
    ''' Written as group 41, the relative width factor of every TEXT entity.
    ''' </summary>
    Dim dTextlgFaktor As Double
    Dim acSSet As SelectionSet


    ''' <summary>
    ''' Runs when the form loads. It sets defaults for all flags, layers, fonts and the transform,
    ''' works out the export path and fills the form's fields. The layer names and colours are
    ''' copied into sLayerName and sLayerColor only here.
    ''' </summary>
    Private Sub Menu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ExportPath As String
        Dim DwgPath As String
        Dim DwgNameNoExt As String



        DebugMain = False

        DebugLine = False
        DebugCircle = False
        DebugArc = False

        DebugPolyline = False
        Debug2dPolyl = False

        DebugText = False
        DebugMText = False
        DebugBlock = False

        DebugTransform = False

        ProcessLine = True
        ProcessCircle = True
        ProcessArc = True
        ProcessPolyl = True
        Process2dPolyl = True
        ProcessText = True
        ProcessMText = True
        ProcessBlock = False

        ScanKontur = True
        ScanBiegelinie = False
        ScanGravur = False
        ScanLaserText = True

        ' These must match the MText text style names exactly, apart from leading and trailing
        ' blanks, or GetMtext writes nothing for that text.
        GravurFont = "isocp"
        LaserTextFont = "Laser sans Serif"


        TestModus.Checked = False

        UnbekannteMelden = False

        ' The form starts narrow. cmdShInfo toggles between this width and 850.
        bShowInfo = False
        Me.Width = 400

        ' Scale 1/1 and rotation 0 make Transform return its input unchanged at the top level.
        TransX = 1
        TransY = 1
        TransRot = 0
        Pi = 4 * Math.Atan(1)
        dTextlgFaktor = 0.85


        ' The Gravur and LaserText inputs share one layer by default. Enabling either adds the
        ' same layer to the filter, and GetText sends all text on that layer to output index 4.
        InKonturLayer = "AM_0"
        InBiegeLayer = "AM_11"
        InGravurLayer = "AM_6"
        InLasTxtLayer = "AM_6"


        OutKonturLayer = "Kontur"
        OutBiegeLayer = "Biegelinie"
        OutGravurLayer = "Gravur"
        OutLasTxtLayer = "LaserText"

        sLayerName(1) = OutKonturLayer
        sLayerName(2) = OutBiegeLayer
        sLayerName(3) = OutGravurLayer
        sLayerName(4) = OutLasTxtLayer

        ' Colour numbers for group 62, padded to six characters. Indexes 3 and 4 share one number.
        sLayerColor(1) = "     4"
        sLayerColor(2) = "     3"
        sLayerColor(3) = "     2"
        sLayerColor(4) = "     2"

        ' The folder MakeDxfPath uses for drawings whose names start with six digits.
        ExportPfad = "V:\DXF"

        ' FileInfo.Name keeps the extension, which MakeDxfPath cuts off again.
        DwgName = My.Computer.FileSystem.GetFileInfo(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name).Name
        TextBox1.Text = DwgName
        TextBox2.Text = 0

        ' A checked TestModus sends the export to a fixed test file. Otherwise MakeDxfPath builds
        ' ExportFile from DwgName.
        If TestModus.Checked Or ((DwgName.Length < 5) And (DwgName.Length > 10)) Then
            ExportFile = "C:\temp\test0.dxf"
        Else
            MakeDxfPath()
        End If


        Label11.Text = InKonturLayer

        ' Setting TextBox5 also fires TextBox5_TextChanged, which writes the same path back into
        ' ExportFile.
        TextBox5.Text = ExportFile
        TextBox6.Text = ElementCounter

        lbInfo.Text = "Beginnen mit Taste Start!"
        ' InfoBlock fills Label9 with the input layers that will be scanned.
        InfoBlock()

        tb_info1.Text = ""

    End Sub

    ''' <summary>
    ''' Returns the point at distance dDist from pPt in direction dAng, given in radians from the X
    ''' axis. The function declares no return type, so the result is an Object and callers cast it,
    ''' as CalcPolyArc does with CType. For example, (0,0) with π/4 and 70.71 gives about (50,50).
    ''' </summary>
    Public Shared Function PolarPoints(ByVal pPt As Point2d, ByVal dAng As Double, ByVal dDist As Double)
        Return New Autodesk.AutoCAD.Geometry.Point2d(pPt.X + dDist * Math.Cos(dAng),
            pPt.Y + dDist * Math.Sin(dAng))
    End Function

    ''' <summary>
    ''' Works like the 2D form. Z is copied unchanged, so the step lies in the XY plane.
    ''' </summary>
    Public Shared Function PolarPoints(ByVal pPt As Point3d, ByVal dAng As Double, ByVal dDist As Double)
        Return New Autodesk.AutoCAD.Geometry.Point3d(pPt.X + dDist * Math.Cos(dAng),
            pPt.Y + dDist * Math.Sin(dAng), pPt.Z)
    End Function

    ''' <summary>
    ''' Busy-waits for W_Sekunde seconds by polling Timer, the seconds since midnight. DoEvents
    ''' keeps the form responsive while it waits.
    ''' </summary>
    Public Sub WaitS(ByVal W_Sekunde As Double)
        Const Mitternacht = 0

        Dim StartZeit = Microsoft.VisualBasic.DateAndTime.Timer
        Do While Microsoft.VisualBasic.DateAndTime.Timer < StartZeit + W_Sekunde
            System.Windows.Forms.Application.DoEvents()
        Loop

    End Sub

    ''' <summary>
    ''' Looks up a layer name in the active drawing's layer table. The table is only read, so the
    ''' transaction ends on dispose without a commit.
    ''' </summary>
    Public Function LayerExist(ByVal strLayerName As String) As Boolean

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim res As Boolean

        Using Trans As Transaction = db.TransactionManager.StartTransaction()
            res = False
            Dim lt As LayerTable

            lt = CType(Trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)


            If lt.Has(strLayerName) Then
                res = True
            End If

        End Using

        Return res

    End Function

    ''' <summary>
    ''' Does the same check as LayerExist, against the linetype table.
    ''' </summary>
    Public Function LinetypeExist(ByVal strLTypeName As String) As Boolean
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim res As Boolean
        Using Trans As Transaction = db.TransactionManager.StartTransaction()
            res = False
            Dim lt As LinetypeTable
            lt = CType(Trans.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)

            If lt.Has(strLTypeName) Then

                res = True

            End If
        End Using
        Return res
    End Function

    ''' <summary>
    ''' Scales X by TransX and Y by TransY, then rotates the result by TransRot about the origin,
    ''' and returns the new values through the ByRef arguments. The inputs are copied first because
    ''' PtX is overwritten before PtY is computed from the original X. For example, TransX = TransY
    ''' = 2 and TransRot = π/2 turn (1, 0) into (0, 2), within floating-point error.
    ''' </summary>
    Public Sub Transform(ByRef PtX, ByRef PtY)

        Dim ObjX1 As Double
        Dim ObjY1 As Double
        Dim DebugStr As String

        ObjX1 = PtX
        ObjY1 = PtY

        PtX = (ObjX1 * TransX * Math.Cos(TransRot) - ObjY1 * TransY * Math.Sin(TransRot))
        PtY = (ObjX1 * TransX * Math.Sin(TransRot) + ObjY1 * TransY * Math.Cos(TransRot))

        If DebugTransform = True Then
            DebugStr = "Transformation von Koordinaten" & Chr(13)
            DebugStr = DebugStr & "Input X=     " & ObjX1.ToString & Chr(13)
            DebugStr = DebugStr & "Input Y=     " & ObjY1.ToString & Chr(13)
            DebugStr = DebugStr & "Output X=    " & PtX.ToString & Chr(13)
            DebugStr = DebugStr & "Output Y=    " & PtY.ToString & Chr(13)
            DebugStr = DebugStr & "Scale X=     " & TransX.ToString & Chr(13)
            DebugStr = DebugStr & "Scale Y=     " & TransY.ToString & Chr(13)
            DebugStr = DebugStr & "Rad =        " & TransRot.ToString & Chr(13)
            DebugStr = DebugStr & "Winkel =     " & (TransRot * 180 / Pi).ToString & Chr(13)
            DebugStr = DebugStr & "SIN(Alpha) = " & System.Math.Sin(TransRot).ToString & Chr(13)
            DebugStr = DebugStr & "COS(Alpha) = " & System.Math.Cos(TransRot).ToString & Chr(13)
            MsgBox(DebugStr, MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Writes the HEADER section. The minimum extents and limits are fixed at 0,0 because
    ''' MachEinDxf shifts the drawing so its lowest extents land on the origin. The maxima come from
    ''' LimMax, so the extents pass must finish before BeginDXF calls this.
    ''' </summary>
    Private Sub MakeHeader()
        a.WriteLine("  0")
        a.WriteLine("SECTION")
        a.WriteLine("  2")
        a.WriteLine("HEADER")
        a.WriteLine("  9")
        a.WriteLine("$ACADVER")
        a.WriteLine("  1")
        a.WriteLine("AC1.50")
        a.WriteLine("  9")
        a.WriteLine("$EXTMIN")
        a.WriteLine(" 10")
        a.WriteLine("0.000000")
        a.WriteLine(" 20")
        a.WriteLine("0.000000")
        a.WriteLine("  9")
        a.WriteLine("$EXTMAX")
        a.WriteLine(" 10")
        ' Str always formats numbers with a period as the decimal separator and puts a blank
        ' before non-negative values, and LTrim removes that blank. Every number in the file goes
        ' through this same pattern.
        a.WriteLine(LTrim(Str(LimMax(0))))
        a.WriteLine(" 20")
        a.WriteLine(LTrim(Str(LimMax(1))))
        a.WriteLine("  9")
        a.WriteLine("$LIMMIN")
        a.WriteLine(" 10")
        a.WriteLine("0.000000")
        a.WriteLine(" 20")
        a.WriteLine("0.000000")
        a.WriteLine("  9")
        a.WriteLine("$LIMMAX")
        a.WriteLine(" 10")
        a.WriteLine(LTrim(Str(LimMax(0))))
        a.WriteLine(" 20")
        a.WriteLine(LTrim(Str(LimMax(1))))
        a.WriteLine("  9")
        ' The view centre is half of the shifted maxima, and the view height equals LimMax(1). For
        ' example, LimMax (200, 100) gives centre (100, 50) and size 100.
        a.WriteLine("$VIEWCTR")
        a.WriteLine(" 10")
        a.WriteLine(LTrim(Str(LimMax(0) / 2)))
        a.WriteLine(" 20")
        a.WriteLine(LTrim(Str(LimMax(1) / 2)))
        a.WriteLine("  9")
        a.WriteLine("$VIEWSIZE")
        a.WriteLine(" 40")
        a.WriteLine(LTrim(Str(LimMax(1))))

        a.WriteLine("  0")
        a.WriteLine("ENDSEC")
    End Sub

    ''' <summary>
    ''' Writes a TABLES section with one LAYER table that holds only output layer 1, with flag value
    ''' 64, its colour and linetype CONTINUOUS. Entities on layers 2 to 4 still carry their layer
    ''' name and colour in groups 8 and 62 of each entity.
    ''' </summary>
    Private Sub MakeTable()

        a.WriteLine("  0")
        a.WriteLine("SECTION")
        a.WriteLine("  2")
        a.WriteLine("TABLES")
        a.WriteLine("  0")
        a.WriteLine("TABLE")
        a.WriteLine("  2")
        a.WriteLine("Layer")
        a.WriteLine("  0")
        a.WriteLine("LAYER")
        a.WriteLine("  2")
        a.WriteLine(sLayerName(1))
        a.WriteLine(" 70")
        a.WriteLine("    64")
        a.WriteLine(" 62")
        a.WriteLine(sLayerColor(1))
        a.WriteLine("  6")
        a.WriteLine("CONTINUOUS")
        a.WriteLine("  0")
        a.WriteLine("ENDTAB")
        a.WriteLine("  0")
        a.WriteLine("ENDSEC")

    End Sub

    Private Sub MakeBlocks()

        a.WriteLine("  0")
        a.WriteLine("SECTION")
        a.WriteLine("  2")
        a.WriteLine("BLOCKS")
        a.WriteLine("  0")
        a.WriteLine("ENDSEC")

    End Sub

    ''' <summary>
    ''' Opens the export file, writes HEADER and TABLES, and starts the ENTITIES section. Every
    ''' Make* call after this adds an entity, and EndDXF must close the section. FileMode.Create
    ''' replaces an existing file of the same name.
    ''' </summary>
    Private Sub BeginDXF()
        fs = New FileStream(ExportFile, FileMode.Create)
        a = New StreamWriter(fs, System.Text.Encoding.Default)
        MakeHeader()
        MakeTable()
        a.WriteLine("  0")
        a.WriteLine("SECTION")
        a.WriteLine("  2")
        a.WriteLine("ENTITIES")
    End Sub

    ''' <summary>
    ''' Ends ENTITIES, writes EOF and closes the writer, which flushes buffered output. Until this
    ''' runs, the file on disk can be incomplete.
    ''' </summary>
    Private Sub EndDXF()
        a.WriteLine("  0")
        a.WriteLine("ENDSEC")
        a.WriteLine("  0")
        a.WriteLine("EOF")
        a.Close()
    End Sub

    ''' <summary>
    ''' Writes one LINE from (Px1, Py1) to (Px2, Py2). The coordinates arrive already offset and
    ''' formatted as strings. LType indexes sLayerName and sLayerColor for groups 8 and 62.
    ''' </summary>
    Private Sub MakeLine(ByVal Px1 As String, ByVal Py1 As String, ByVal Px2 As String, ByVal Py2 As String, ByVal LType As Integer)
        a.WriteLine("  0")
        a.WriteLine("LINE")
        a.WriteLine("  8")
        a.WriteLine(sLayerName(LType))
        a.WriteLine(" 62")
        a.WriteLine(sLayerColor(LType))
        a.WriteLine(" 10")
        a.WriteLine(Px1)
        a.WriteLine(" 20")
        a.WriteLine(Py1)
        a.WriteLine(" 11")
        a.WriteLine(Px2)
        a.WriteLine(" 21")
        a.WriteLine(Py2)
    End Sub

    ''' <summary>
    ''' Writes one ARC: the centre in groups 10 and 20, the radius in 40, and the start and end
    ''' angles in degrees in 50 and 51. The arc runs counter-clockwise from start to end, so a
    ''' clockwise arc needs its angles swapped before the call, as CalcPolyArc does.
    ''' </summary>
    Private Sub MakeArc(ByVal Cx1 As String, ByVal Cy1 As String, ByVal Crad As String, ByVal Sang As String, ByVal Eang As String, ByVal LType As Integer)
        a.WriteLine("  0")
        a.WriteLine("ARC")
        a.WriteLine("  8")
        a.WriteLine(sLayerName(LType))
        a.WriteLine(" 62")
        a.WriteLine(sLayerColor(LType))
        a.WriteLine(" 10")
        a.WriteLine(Cx1)
        a.WriteLine(" 20")
        a.WriteLine(Cy1)
        a.WriteLine(" 40")
        a.WriteLine(Crad)
        a.WriteLine(" 50")
        a.WriteLine(Sang)
        a.WriteLine(" 51")
        a.WriteLine(Eang)

    End Sub

    ''' <summary>
    ''' Writes one CIRCLE with centre and radius. Layer and colour are chosen as in MakeLine.
    ''' </summary>
    Private Sub MakeCircle(ByVal Cx1 As String, ByVal Cy1 As String, ByVal Crad As String, ByVal LType As Integer)
        a.WriteLine("  0")
        a.WriteLine("CIRCLE")
        a.WriteLine("  8")
        a.WriteLine(sLayerName(LType))
        a.WriteLine(" 62")
        a.WriteLine(sLayerColor(LType))
        a.WriteLine(" 10")
        a.WriteLine(Cx1)
        a.WriteLine(" 20")
        a.WriteLine(Cy1)
        a.WriteLine(" 40")
        a.WriteLine(Crad)

    End Sub

    ''' <summary>
    ''' Writes one TEXT entity: the insertion point, a fixed Z of 0.0, the height (40), the width
    ''' factor LFact (41), the string (1) and the rotation in degrees (50). The string is written
    ''' exactly as given.
    ''' </summary>
    Private Sub MakeText(ByVal Px1 As String, ByVal Py1 As String, ByVal TxtHoehe As String, ByVal TxtDrehung As String, ByVal TxtS As String, ByVal LType As Integer, ByVal LFact As String)
        a.WriteLine("  0")
        a.WriteLine("TEXT")
        a.WriteLine("  8")
        a.WriteLine(sLayerName(LType))
        a.WriteLine(" 62")
        a.WriteLine(sLayerColor(LType))
        a.WriteLine(" 10")
        a.WriteLine(Px1)
        a.WriteLine(" 20")
        a.WriteLine(Py1)
        a.WriteLine(" 30")
        a.WriteLine("0.0")
        a.WriteLine(" 40")
        a.WriteLine(TxtHoehe)
        a.WriteLine(" 41")
        a.WriteLine(LFact)
        a.WriteLine(" 1")
        a.WriteLine(TxtS)
        a.WriteLine(" 50")
        a.WriteLine(TxtDrehung)
    End Sub

    ''' <summary>
    ''' Turns one lightweight-polyline segment with a bulge into a DXF arc. The bulge b is tan(θ/4)
    ''' of the included angle θ, so θ = 4·atan|b|, and the chord c gives the radius c / 2 /
    ''' sin(θ/2). The centre lies at that radius from P1, in the chord's direction turned by the
    ''' base angle of the isosceles triangle P1–centre–P2. For example, P1 (0,0), P2 (100,0) and b
    ''' 0.4142 give θ 90° and radius 70.71. A zero bulge would divide by sin 0, so GetLwPLine calls
    ''' this only for non-zero bulges.
    ''' </summary>
    Function CalcPolyArc(ByVal P1 As Point2d, ByVal P2 As Point2d, ByVal ArcBulge As Double) As DxfArc

        Dim Kx As Double
        Dim Ky As Double
        Dim Kz As Double
        Dim Tx As Long
        Dim ArcChrd As Double
        Dim ArcRad As Double
        Dim ArcAngleRAD As Double
        Dim ArcAngle As Double
        Dim ArcLen As Double
        Dim L_Pi As Double
        Dim PI_Differenz As Double
        Dim Normalenwinkel As Double
        Dim NormalenwinkelGrad As Double
        Dim Mittelpunktwinkel As Double
        Dim FiStart As Double
        Dim FiEnd As Double
        Dim AltTestfile As String
        Dim newppt As Point2d = New Point2d()
        Dim ArcCenter As Point2d = New Point2d()
        Dim Bogen As Boolean
        Dim LastPx As Double
        Dim LastPy As Double

        ' Sehne Berechnen
        ArcChrd = (Math.Sqrt((Math.Pow((Math.Sqrt(Math.Pow((P1.X - P2.X), 2) + Math.Pow((P1.Y - P2.Y), 2))), 2))))

        ' Restwinkel Bogen
        ArcAngleRAD = Math.Atan(Math.Abs(ArcBulge)) * 4

        ' Restwinkel > als 180°
        If ArcAngleRAD > Pi Then
            ' When |b| > 1, θ is over 180°: a major arc, whose centre lies on the other side of
            ' the chord.
            Bogen = True
        Else
            Bogen = False
        End If

        ' Radiusberechnung
        ArcRad = Math.Abs(ArcChrd) / 2 / Math.Sin(ArcAngleRAD / 2)

        ' in Degree umrechnen
        ArcAngle = (180 / Pi) * ArcAngleRAD

        ' Halbwinkel (Beta aus Gamma 180 - Alpha Beta / 2)
        If Bogen = True Then
            ' For a major arc the base angle is θ − 180°, halved below. For example, P1 (0,0), P2
            ' (100,0) and b 2.4142 give θ 270° and a base angle of 45°, so the centre is (50, −50)
            ' and the arc runs counter-clockwise from 135° to 45°.
            PI_Differenz = Pi - (2 * Pi - ArcAngleRAD)
        Else
            ' For a minor arc the base angle is 180° − θ, halved below, so θ 90° gives 45°.
            PI_Differenz = (Pi - ArcAngleRAD)
        End If

        PI_Differenz = PI_Differenz / 2

        ' Normalenwinkel Sehne zur X Achse.

        Normalenwinkel = P1.GetVectorTo(P2).Angle
        ' The angle of the vector from P1 to P2 against the X axis, in radians. The direction to
        ' the centre is built from it.
        NormalenwinkelGrad = (180 / Pi) * Normalenwinkel

        ' Richtung vom Startpunkt zum Mittelpunkt
        If ArcBulge < 0 Then
            If Bogen = True Then
                ' A negative bulge runs clockwise, which mirrors the rule: a positive bulge puts
                ' the centre left of the chord for a minor arc, and a negative one puts it right,
                ' with the sides swapped for major arcs.
                Mittelpunktwinkel = Normalenwinkel + PI_Differenz
            Else
                Mittelpunktwinkel = Normalenwinkel - PI_Differenz
            End If
        Else
            If Bogen = True Then
                Mittelpunktwinkel = Normalenwinkel - PI_Differenz
            Else
                Mittelpunktwinkel = Normalenwinkel + PI_Differenz
            End If
        End If

        ' Mittelpunktberechnung MP2

        ArcCenter = CType(PolarPoints(P1, Mittelpunktwinkel, Math.Abs(ArcRad)), Point2d)

        ' DXF arcs always run counter-clockwise from group 50 to group 51. A negative bulge runs
        ' clockwise from P1 to P2, so start and end swap. P1 (0,0), P2 (100,0) and bulge 0.4142
        ' give the centre (50,50) and the angles 225° to P1 and 315° to P2. The angles stay in
        ' radians, and the caller converts them to degrees.
        If ArcBulge < 0 Then
            FiStart = ArcCenter.GetVectorTo(P2).Angle
            FiEnd = ArcCenter.GetVectorTo(P1).Angle
        Else
            FiStart = ArcCenter.GetVectorTo(P1).Angle
            FiEnd = ArcCenter.GetVectorTo(P2).Angle
        End If


        Dim BogenDatenStr As String

        ' The debug box shows the values as computed here, with the start and end angles still in
        ' radians.
        If DebugPolyline Then
            BogenDatenStr = "Boogendaten " & Chr(13) & Chr(10) & "Bulge = " & ArcBulge.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "X/Y 1 = " & P1.X.ToString & " / " & P1.Y.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "X/Y 2 = " & P2.X.ToString & " / " & P2.Y.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Sehne = " & ArcChrd.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Bogenradiant = " & ArcAngleRAD.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Radius = " & ArcRad.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Winkel Alpha = " & ArcAngle.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Winkel Beta = " & (180 / Pi * PI_Differenz).ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Winkel Gamma= " & (180 / Pi * Mittelpunktwinkel).ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Winkel zu X = " & NormalenwinkelGrad.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Xcenter = " & ArcCenter.X.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Ycenter = " & ArcCenter.Y.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Startwinkel = " & FiStart.ToString
            BogenDatenStr = BogenDatenStr & Chr(13) & Chr(10) & "Endwinkel = " & FiEnd.ToString
            MsgBox(BogenDatenStr, MsgBoxStyle.Information)
        End If



        ' Assigning to the function name fills the returned structure. The radius is never
        ' negative, and the centre carries no offset yet.
        CalcPolyArc.Xc = ArcCenter.X
        CalcPolyArc.Yc = ArcCenter.Y
        CalcPolyArc.ArcR = ArcRad
        CalcPolyArc.SAngle = FiStart
        CalcPolyArc.EAngle = FiEnd

    End Function


    ''' <summary>
    ''' Reports an entity type that has no handler. Uelem has no declared type, so EntityName is
    ''' resolved at run time.
    ''' </summary>
    Private Sub ShUnbekannt(ByVal Uelem)
        MsgBox("Unbekanntes Element = " & Uelem.EntityName, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Writes an old-style 2D polyline as straight LINE segments between consecutive points from
    ''' GetStretchPoints. Bulges are not read here. It returns True once the end is reached.
    ''' </summary>
    Public Function Get2DPLine(ByVal PolyObj As Polyline2d) As Boolean

        Dim TextStr As String
        Dim SegText As String
        Dim ik As Integer
        Dim ArcAdr As Long
        Dim LastIndex As Long
        Dim LayType As String
        Dim LayT As Integer
        Dim ArcS As String
        Dim xStr As String
        Dim yStr As String
        Dim TransDone As Boolean
        Dim i As Integer

        Dim ReadPoints = New Point3dCollection()

        Dim Px As Double
        Dim Py As Double
        Dim LenAbschnitt As Double

        ' Any failing statement is skipped and the next one runs, so one bad point still lets the
        ' remaining segments be written.
        On Error Resume Next
        LayType = PolyObj.Layer
        LayT = 1
        TextStr = ""

        ' Only the Biege input layer maps to index 2. Every other layer writes to layer index 1.
        If LayType = InBiegeLayer Then
            LayT = 2
        End If

        PolyObj.GetStretchPoints(ReadPoints)
        ' 5 points give LastIndex 4 and segments 0-1 through 3-4.
        LastIndex = ReadPoints.Count - 1

        If Debug2dPolyl Then
            TextStr = "POLYLINE 2D - Koordinaten" & Chr(13) & Chr(10) & "Vertics = " & LastIndex.ToString
            ik = 0
            For i = 0 To LastIndex
                TextStr = TextStr & Chr(13) & Chr(10) & "X" & ik & " = " & ReadPoints(i).X.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "Y" & ik & " = " & ReadPoints(i).Y.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "Z" & ik & " = " & ReadPoints(i).Z.ToString
                ik = ik + 1
            Next i
        End If

        For i = 0 To LastIndex
            Transform(ReadPoints(i).X, ReadPoints(i).Y)
        Next i

        If Debug2dPolyl Then
            ik = 0
            For i = 0 To LastIndex
                TextStr = TextStr & Chr(13) & Chr(10) & "X" & ik & " = " & ReadPoints(i).X.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "Y" & ik & " = " & ReadPoints(i).Y.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "Z" & ik & " = " & ReadPoints(i).Z.ToString
                ik = ik + 1
            Next i
            MsgBox(TextStr, MsgBoxStyle.Information)
        End If

        ' Segment i joins point i and point i + 1, each shifted by the shared offsets.
        For i = 0 To LastIndex - 1

            MakeLine(LTrim(Str(ReadPoints(i).X + Xoffs)),
                LTrim(Str(ReadPoints(i).Y + Yoffs)),
                LTrim(Str(ReadPoints(i + 1).X + Xoffs)),
                LTrim(Str(ReadPoints(i + 1).Y + Yoffs)), LayT)
        Next i

        Return True
        On Error GoTo 0

    End Function


    ''' <summary>
    ''' Writes a lightweight polyline. Each segment with bulge 0 becomes a LINE and every other
    ''' segment an ARC from CalcPolyArc, and a closed polyline adds the segment from the last vertex
    ''' back to the first. Vertex positions come from GetStretchPoints and bulges from GetBulgeAt by
    ''' vertex index. The layer index is 2 on the Biege input layer and 1 otherwise.
    ''' </summary>
    Public Function GetLwPLine(ByVal PolyObj As Polyline) As Boolean

        Dim ReadPoints = New Point3dCollection()
        Dim TextStr As String
        Dim SegText As String
        Dim ik As Integer
        Dim Arc As DxfArc
        Dim ArcAdr As Long
        Dim VertexCount As Long
        Dim LayType As String
        Dim LayT As Integer
        Dim ArcS As String
        Dim xStr As String
        Dim yStr As String
        Dim TransDone As Boolean
        Dim ArcSeg As Double
        Dim i As Integer

        Dim Px As Double
        Dim Py As Double
        Dim Bulge As Double
        Dim LenAbschnitt As Double

        ' Errors are skipped statement by statement. The result at the end tells whether Err holds
        ' an error number.
        On Error Resume Next


        LayType = PolyObj.Layer
        LayT = 1
        TextStr = ""

        If LayType = InBiegeLayer Then
            LayT = 2
        End If

        PolyObj.GetStretchPoints(ReadPoints)
        VertexCount = PolyObj.NumberOfVertices

        ' The debug text lists each vertex with its bulge, before and after the Transform step.
        If DebugPolyline Then
            TextStr = "POLYLINE - Koordinaten" & Chr(13) & Chr(10) & "Vertics = " & VertexCount.ToString
            ik = 0
            For i = 0 To VertexCount - 1
                TextStr = TextStr & Chr(13) & Chr(10) & "X" & ik & " = " & ReadPoints(i).X.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "Y" & ik & " = " & ReadPoints(i).Y.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "B" & ik & " = " & PolyObj.GetBulgeAt(ik).ToString
                ik = ik + 1
            Next i
        End If

        For i = 0 To VertexCount - 1

            Transform(ReadPoints(i).X, ReadPoints(i).Y)

        Next i

        If DebugPolyline Then
            ik = 0
            For i = 0 To VertexCount - 1
                TextStr = TextStr & Chr(13) & Chr(10) & "X" & ik & " = " & ReadPoints(i).X.ToString
                TextStr = TextStr & Chr(13) & Chr(10) & "Y" & ik & " = " & ReadPoints(i).Y.ToString
                ik = ik + 1
            Next i
            MsgBox(TextStr, MsgBoxStyle.Information)
        End If

        ' Polyline lesen

        ik = 0
        ' Segment i runs from vertex i to vertex i + 1 and takes its bulge from vertex i. ik
        ' mirrors i so the closing step below can reuse it. For example, 4 vertices give segments
        ' 0–1, 1–2 and 2–3.
        For i = 0 To VertexCount - 2

            Bulge = PolyObj.GetBulgeAt(ik)

            ' An exact zero bulge marks a straight segment.
            If Bulge = 0 Then

                MakeLine(LTrim(Str(ReadPoints(i).X + Xoffs)),
                    LTrim(Str(ReadPoints(i).Y + Yoffs)),
                    LTrim(Str(ReadPoints(i + 1).X + Xoffs)),
                    LTrim(Str(ReadPoints(i + 1).Y + Yoffs)), LayT)

            Else

                ' These are Point2d copies of the two vertices, without offsets. The offsets are
                ' added to the arc centre afterwards, and the radius needs none.
                Dim SegStart As Point2d = New Point2d(ReadPoints(i).X, ReadPoints(i).Y)
                Dim SegEnd As Point2d = New Point2d(ReadPoints(i + 1).X, ReadPoints(i + 1).Y)
                Arc = CalcPolyArc(SegStart, SegEnd, Bulge)

                ' CalcPolyArc returns radians, so start and end are converted to degrees here.
                MakeArc(LTrim(Str(Arc.Xc + Xoffs)),
                    LTrim(Str(Arc.Yc + Yoffs)),
                    LTrim(Str(Arc.ArcR)),
                    LTrim(Str((180 / Pi) * Arc.SAngle)),
                    LTrim(Str((180 / Pi) * Arc.EAngle)), LayT)
            End If

            ik = ik + 1

        Next i

        ' After the For loop, i is VertexCount − 1 and ik equals it, so both name the last vertex.
        ' With 4 vertices the closing segment runs 3–0, using the bulge stored at vertex 3.
        If PolyObj.Closed Then
            If PolyObj.GetBulgeAt(ik) = 0 Then

                MakeLine(LTrim(Str(ReadPoints(i).X + Xoffs)),
                    LTrim(Str(ReadPoints(i).Y + Yoffs)),
                    LTrim(Str(ReadPoints(0).X + Xoffs)),
                    LTrim(Str(ReadPoints(0).Y + Yoffs)), LayT)
            Else
                Dim SegStart As Point2d = New Point2d(ReadPoints(i).X, ReadPoints(i).Y)
                Dim SegEnd As Point2d = New Point2d(ReadPoints(0).X, ReadPoints(0).Y)
                Arc = CalcPolyArc(SegStart, SegEnd, PolyObj.GetBulgeAt(ik))

                MakeArc(LTrim(Str(Arc.Xc + Xoffs)),
                    LTrim(Str(Arc.Yc + Yoffs)),
                    LTrim(Str(Arc.ArcR)),
                    LTrim(Str((180 / Pi) * Arc.SAngle)),
                    LTrim(Str((180 / Pi) * Arc.EAngle)), LayT)

            End If
        End If

        ' True when Err holds no error number. The calls in MachEinDxf and GetBlk discard this
        ' value.
        GetLwPLine = Err.Number = 0
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Writes a circular arc from its centre and its two stored angles, converted to degrees. The
    ''' layer index is 1 whatever the arc's layer is.
    ''' </summary>
    Public Function GetArc(ByVal ArcObj As Arc) As Boolean
        Dim PosAng As Double
        Dim SaEnAng As Double
        Dim NegAng As Double
        Dim LayT As Integer
        Dim LayVorh As Boolean
        Dim ArcCenter1 = New Point3d()
        Dim NormVect = New Vector3d()
        Dim ArcRad As Double
        Dim LayType As String
        Dim ArcLen As Double
        Dim ArcN As String
        Dim ArcThick As Double
        Dim TextStr As String
        Dim mLayerTable As LayerTable

        LayT = 1
        LayType = ArcObj.Layer

        ArcCenter1 = ArcObj.Center

        ArcRad = ArcObj.Radius
        ArcLen = ArcObj.Length

        NormVect = ArcObj.Normal

        ' Which stored angle becomes the DXF start (group 50) depends on the sign of the X of a
        ' vector perpendicular to the arc normal. When it is negative, the normal points down and
        ' the arc's plane is mirrored in X: each angle a lies at π - a, and start and end swap.
        If ArcObj.Normal.GetPerpendicularVector().X >= 0 Then
            ' A non-negative perpendicular X keeps the stored angles as they are.
            PosAng = ArcObj.StartAngle
            NegAng = ArcObj.EndAngle
        Else
            NegAng = Pi - ArcObj.StartAngle
            PosAng = Pi - ArcObj.EndAngle
        End If

        Transform(ArcCenter1.X, ArcCenter1.Y)

        ' A radius scales only under uniform scale. When TransX differs from TransY, the stored
        ' radius is written unchanged.
        If TransX = TransY Then ArcRad = ArcRad * TransX


        If DebugArc = True Then
            TextStr = "ARC - Koordinaten" & Chr(13) & Chr(10) & "X = " & ArcCenter1.X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Y = " & ArcCenter1.Y.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Z = " & ArcCenter1.Z.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "R = " & ArcRad.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Startw. = " & ArcObj.StartAngle.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "endw. = " & ArcObj.EndAngle.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Length = " & ArcLen.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "NormVect X= " & NormVect.GetPerpendicularVector().X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "NormVect Y= " & NormVect.GetPerpendicularVector().Y.ToString

            NormVect.GetPerpendicularVector()

            MsgBox(TextStr, MsgBoxStyle.Information)
        End If

        MakeArc(LTrim(Str(ArcCenter1.X + Xoffs)),
            LTrim(Str(ArcCenter1.Y + Yoffs)),
            LTrim(Str(ArcRad)),
            LTrim(Str((180 / Pi) * PosAng)),
            LTrim(Str((180 / Pi) * NegAng)), LayT)

        ' GetArc has no error handler of its own. An exception ends it and returns to the caller's
        ' On Error Resume Next in MachEinDxf, which goes on with its next statement.
        GetArc = Err.Number = 0
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Writes a full circle. Its layer index is 1 whatever the circle's layer is, and, as in
    ''' GetArc, the radius scales only when TransX equals TransY.
    ''' </summary>
    Public Function GetCircle(ByVal CircObj As Circle) As Boolean

        Dim ArcCenter1 = New Point3d()
        Dim ArcRad As Double
        Dim LayType As String
        Dim ArcN As String
        Dim TextStr As String
        Dim LayT As Integer

        LayT = 1
        LayType = CircObj.Layer
        ArcCenter1 = CircObj.Center
        ArcRad = CircObj.Radius

        Transform(ArcCenter1.Coordinate(0), ArcCenter1.Coordinate(1))

        If TransX = TransY Then ArcRad = ArcRad * TransX

        If DebugCircle Then
            TextStr = "CIRCLE - Koordinaten" & Chr(13) & Chr(10) & "X = " & ArcCenter1.X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Y = " & ArcCenter1.Y.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Z = " & ArcCenter1.Z.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "R = " & ArcRad.ToString
            MsgBox(TextStr, MsgBoxStyle.Information)
        End If

        MakeCircle(LTrim(Str(ArcCenter1.Coordinate(0) + Xoffs)),
            LTrim(Str(ArcCenter1.Coordinate(1) + Yoffs)),
            LTrim(Str(ArcRad)), LayT)

        GetCircle = Err.Number = 0
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Writes a line between its start and end points. The layer index is 2 on the Biege input
    ''' layer and 1 otherwise.
    ''' </summary>
    Public Function GetLine(ByVal LineObj As Line) As Boolean
        Dim LayType As String
        Dim LayT As Integer
        Dim EkMin As Point3d
        Dim EkMax As Point3d
        Dim OCSP1 = New Point3d()
        Dim OCSP2 = New Point3d()
        Dim TextStr As String


        LayType = LineObj.Layer
        LayT = 1
        If LayType = InBiegeLayer Then LayT = 2


        OCSP1 = LineObj.StartPoint
        OCSP2 = LineObj.EndPoint

        Transform(OCSP1.X, OCSP1.Y)
        Transform(OCSP2.X, OCSP2.Y)

        ' The geometric extents only feed the debug box. The written line uses the start and end
        ' points.
        EkMin = LineObj.GeometricExtents.MinPoint
        EkMax = LineObj.GeometricExtents.MaxPoint

        If DebugLine Then
            TextStr = "LINE - Koordinaten" & Chr(13) & Chr(10)

            TextStr = TextStr & Chr(13) & Chr(10) & "X min = " & OCSP1.X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Y min = " & OCSP1.Y.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Z min = " & OCSP1.Z.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "X max = " & OCSP2.X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Y max = " & OCSP2.Y.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "Z max = " & OCSP2.Z.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "min X Box = " & EkMin.X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "min Y Box = " & EkMin.Y.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "min Z Box = " & EkMin.Z.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "max X Box = " & EkMax.X.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "max Y Box = " & EkMax.Y.ToString
            TextStr = TextStr & Chr(13) & Chr(10) & "max Z Box = " & EkMax.Z.ToString
            MsgBox(TextStr, MsgBoxStyle.Information)
        End If

        MakeLine(LTrim(Str(OCSP1.Coordinate(0) + Xoffs)),
            LTrim(Str(OCSP1.Coordinate(1) + Yoffs)),
            LTrim(Str(OCSP2.Coordinate(0) + Xoffs)),
            LTrim(Str(OCSP2.Coordinate(1) + Yoffs)), LayT)

        GetLine = Err.Number = 0
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Writes an MText as one TEXT entity. The text style chooses the output layer, height and
    ''' width scale only under uniform scale, and the rotation is rounded to whole degrees. The
    ''' insertion point can be moved to a corner of the geometric extents.
    ''' </summary>
    Public Function GetMtext(ByVal MTxtObj As MText) As Boolean

        Dim TextStr As String
        Dim DebugStr As String
        Dim TextPos = New Double(2) {}
        Dim Extmin As Point3d
        Dim Extmax As Point3d
        Dim TextHoehe As Double
        Dim TextWinkel As Double
        Dim IsGravur As Boolean
        Dim IsLaserText As Boolean
        Dim LayT As Integer
        Dim TxtStyle As String
        Dim LayerCheck As String
        Dim AlignRel As Integer
        Dim LineSpacR As Double
        Dim LineSpac As Integer
        Dim TextWidth As Double
        Dim TextOk As Boolean


        TextPos(0) = MTxtObj.Location.X
        TextPos(1) = MTxtObj.Location.Y
        Extmin = MTxtObj.GeometricExtents.MinPoint
        Extmax = MTxtObj.GeometricExtents.MaxPoint
        TextHoehe = MTxtObj.Height
        ' Converts radians to degrees, rounded to a whole number, and the Select Case below picks
        ' its branch by this value. For example, 1.5708 rad gives 90.
        TextWinkel = System.Math.Round(MTxtObj.Rotation * 180 / Pi, 0)
        TxtStyle = MTxtObj.TextStyleName
        TextWidth = MTxtObj.Width
        LineSpacR = MTxtObj.LineSpacingFactor
        AlignRel = Int(MTxtObj.Attachment)
        LineSpac = Int(MTxtObj.LineSpacingStyle)

        LayT = 1
        TextOk = True
        IsGravur = False
        IsLaserText = False

        ' For MText the text style, not the entity layer, chooses the output layer. The gravure
        ' font goes to layer 3 and the laser font to layer 4. Any other style sets TextOk
        ' to False, and then nothing is written.
        LayerCheck = MTxtObj.TextStyleName

        ' Textstil bestimmt den Ausgabelayer
        If (Trim(LayerCheck) = Trim(GravurFont)) Then
            IsGravur = True
            LayT = 3

        ElseIf (Trim(LayerCheck) = Trim(LaserTextFont)) Then
            IsLaserText = True
            LayT = 4
        Else
            TextOk = False
        End If


        ' Contents is written unchanged, so any formatting codes inside the string reach the DXF
        ' as text.
        TextStr = MTxtObj.Contents

        ' Height and width scale only when TransX equals TransY, like radii elsewhere.
        If TransX = TransY Then
            TextHoehe = TextHoehe * TransY
            TextWidth = TextWidth * TransX
        End If

        ' Runs only when the extents reach to the left of or below the location. For example,
        ' location (10, 20), extents from (10, 15), height 2.5 and angle 0 move Y to 15 + 2.5 =
        ' 17.5. MakeText below subtracts the height again, so the TEXT starts at 15, the bottom of
        ' the extents.
        If Extmin.X < TextPos(0) Or Extmin.Y < TextPos(1) Then
            'Anpassung an die zweite Ziel

            Select Case TextWinkel
                ' The cases are tested in order and the first match wins, so exactly 270 falls
                ' here, 180 in the next case and 90 in the one after that.
                Case Is >= 270

                    TextPos(0) = Extmin.X
                    TextPos(1) = Extmax.Y + TextHoehe

                Case 180 To 270

                    TextPos(0) = Extmax.X
                    TextPos(1) = Extmin.Y + TextHoehe * 2

                Case 90 To 180

                    TextPos(0) = Extmin.X + TextHoehe
                    TextPos(1) = Extmin.Y + TextHoehe

                Case Is < 90

                    TextPos(0) = Extmin.X
                    TextPos(1) = Extmin.Y + TextHoehe
            End Select
            ' These checks run after every case: X moves to the extents' left edge when it lies
            ' right of it, and any Y above the bottom becomes bottom plus height.
            If (Extmin.X < TextPos(0)) Then TextPos(0) = Extmin.X
            If (Extmin.Y < TextPos(1)) Then TextPos(1) = Extmin.Y + TextHoehe
        End If

        ' The shift above is done before Transform, so the adjusted position is what gets scaled
        ' and rotated.
        Transform(TextPos(0), TextPos(1))

        If DebugMText Then
            MsgBox("AcDbMText Text= " & TextStr)
        End If

        ' Text in any other style is read but neither written nor counted as an error.
        If TextOk = True Then

            If DebugText Then
                DebugStr = "Text - Koordinaten" & Chr(13) & Chr(10) & "X = " & TextPos(0).ToString
                DebugStr = DebugStr & Chr(13) & Chr(10) & "Y     = " & TextPos(1).ToString
                DebugStr = DebugStr & Chr(13) & Chr(10) & "Z     = " & TextPos(2).ToString
                DebugStr = DebugStr & Chr(13) & Chr(10) & "H     = " & TextHoehe.ToString
                DebugStr = DebugStr & Chr(13) & Chr(10) & "R     = " & TextWinkel.ToString
                DebugStr = DebugStr & Chr(13) & Chr(10) & "Text  = " & TextStr
                MsgBox(DebugStr, MsgBoxStyle.Information)
            End If

            ' The height is subtracted from Y here. When the shift branch did not run, the written
            ' Y is the location minus the height.
            MakeText(LTrim(Str(TextPos(0) + Xoffs)),
            LTrim(Str(TextPos(1) + Yoffs - TextHoehe)),
            LTrim(Str(TextHoehe)),
            LTrim(Str(TextWinkel)),
            LTrim(TextStr), LayT, LTrim(Str(dTextlgFaktor)))

        End If


        GetMtext = Err.Number = 0
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Writes single-line text at its stored position, with the height scaled only under uniform
    ''' scale and the rotation rounded to whole degrees. Unlike MText, the layer picks the output,
    ''' not the style: index 4 on the LaserText input layer and 3 on any other layer, the Kontur
    ''' layer included.
    ''' </summary>
    Public Function GetText(ByVal TxtObj As DBText) As Boolean
        Dim TextStr As String
        Dim DebugStr As String
        Dim TextPos = New Double(2) {}
        Dim TextHoehe As Double
        Dim TextWinkel As Double
        Dim LayerCheck As String
        Dim LayT As Integer

        TextPos(0) = TxtObj.Position.X
        TextPos(1) = TxtObj.Position.Y
        TextHoehe = TxtObj.Height
        TextWinkel = System.Math.Round(TxtObj.Rotation * 180 / Pi, 0)
        TextStr = TxtObj.TextString
        LayerCheck = TxtObj.Layer

        If TransX = TransY Then TextHoehe = TextHoehe * TransY

        Transform(TextPos(0), TextPos(1))


        LayT = 3
        If LayerCheck = InLasTxtLayer Then
            LayT = 4
        End If

        If DebugText = True Then

            DebugStr = "Text - Koordinaten" & Chr(13) & Chr(10) & "X = " & TextPos(0).ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Y     = " & TextPos(1).ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Z     = " & TextPos(2).ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "H     = " & TextHoehe.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "R     = " & TextWinkel.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Text  = " & TextStr
            MsgBox(DebugStr, MsgBoxStyle.Information)
        End If

        ' The position is written as stored, without the height shift that GetMtext uses.
        MakeText(LTrim(Str(TextPos(0) + Xoffs)),
                    LTrim(Str(TextPos(1) + Yoffs)),
                    LTrim(Str(TextHoehe)),
                    LTrim(Str(TextWinkel)),
                    LTrim(TextStr), LayT, LTrim(Str(dTextlgFaktor)))

        GetText = Err.Number = 0
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Decides whether a block reference is measured and exported. It returns False for names
    ''' longer than three characters that start with la_ or din in any letter case, and for the
    ''' exact name GENAXEH. For example, DIN_A4 gives False, while din gives True because it is only
    ''' three characters long.
    ''' </summary>
    Public Function CheckBlock(ByVal BlkName As String) As Boolean
        CheckBlock = True

        If BlkName.Length > 3 Then
            If LCase(BlkName.Substring(0, 3)) = "la_" Then
                CheckBlock = False
            End If

            If LCase(BlkName.Substring(0, 3)) = "din" Then
                CheckBlock = False
            End If

        End If

        ' This comparison is case-sensitive, unlike the prefixes above, so genaxeh still gives
        ' True.
        If BlkName = "GENAXEH" Then
            CheckBlock = False
        End If

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Writes the entities inside a block reference. It pushes the reference's insertion point into
    ''' Xoffs and Yoffs and its scale and rotation into TransX, TransY and TransRot, handles each
    ''' entity of the block definition like the second pass of MachEinDxf, and then restores the
    ''' saved values. A nested reference recurses only when ProcessBlock is set.
    ''' </summary>
    Public Function GetBlk(ByVal BlkRef As BlockReference) As Boolean
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ObjEnt As Entity
        Dim Objpt As Point3d
        Dim Bi As ObjectId

        Dim XoffsAlt As Double
        Dim YoffsAlt As Double
        Dim ObjRotSav As Double
        Dim SavTransX As Double
        Dim SavTransY As Double
        System.Windows.Forms.Application.DoEvents()

        Err.Clear()

        Dim T As Transaction

        'Process an INSERT entity
        If CheckBlock(BlkRef.Name) = False Then
            ' A refused block leaves the shared offsets and transform untouched and returns False.
            Exit Function
        End If

        Objpt = BlkRef.Position

        Dim ObjRot As Double
        Dim ObjXscale As Double
        Dim ObjYscale As Double
        Dim ObjX1 As Double
        Dim ObjY1 As Double
        Dim XOffsNeu As Double
        Dim YOffsNeu As Double
        Dim DebugStr As String
        Dim acBlkTable As BlockTable
        Dim acBlkTableRecord As BlockTableRecord
        Dim acSSet As SelectionSet
        Dim acPrompSelRes As PromptSelectionResult

        Dim SubEKName As Entity
        Dim EklAdr As Long
        Dim TransDone As Boolean

        ObjRot = BlkRef.Rotation
        ObjXscale = BlkRef.ScaleFactors.X
        ObjYscale = BlkRef.ScaleFactors.Y

        ObjX1 = Objpt.X
        ObjY1 = Objpt.Y
        XOffsNeu = ObjX1
        YOffsNeu = ObjY1
        ' The offsets grow by the insertion point for the block's entities and shrink back after
        ' the loop.
        Xoffs = Xoffs + XOffsNeu
        Yoffs = Yoffs + YOffsNeu

        If ObjRot = 0 Then
            RotTheBlk = False
        Else
            RotTheBlk = True

        End If
        ' Each nesting level saves the values it finds, so on restore it undoes only its own
        ' change.
        SavTransX = TransX
        SavTransY = TransY
        ObjRotSav = TransRot
        TransX = TransX * ObjXscale
        TransY = TransY * ObjYscale

        TransRot = TransRot + ObjRot
        ' Keeps the summed rotation between 0 and 2π with one wrap in either direction. For
        ' example, 5.5 + 1.0 = 6.5 becomes about 0.217.
        If TransRot > (2 * Pi) Then
            TransRot = TransRot - (2 * Pi)
        End If
        If TransRot < 0 Then
            TransRot = (2 * Pi) + TransRot
        End If

        If DebugBlock Then

            DebugStr = "Block Ref NAme = " & BlkRef.Name

            DebugStr = DebugStr & Chr(13) & Chr(10) & "Block - Koordinaten"
            DebugStr = DebugStr & Chr(13) & Chr(10) & "X         = " & Objpt.X.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Y         = " & Objpt.Y.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Z         = " & Objpt.Z.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "ScaleX    = " & ObjXscale.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "ScaleY    = " & ObjYscale.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Rot (Rad) = " & ObjRot.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "Winkel    = " & (ObjRot * 180 / Pi).ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "TransX    = " & TransX.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "TransY    = " & TransY.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "SavTransX = " & SavTransX.ToString
            DebugStr = DebugStr & Chr(13) & Chr(10) & "SavTransY = " & SavTransY.ToString


            MsgBox(DebugStr, MsgBoxStyle.Information)
        End If


        ' Only reads happen here, so the transaction ends on dispose without a commit.
        Using Trans As Transaction = db.TransactionManager.StartTransaction()

            acBlkTable = CType(Trans.GetObject(db.BlockTableId,
                       OpenMode.ForRead), BlockTable)

            acBlkTableRecord = CType(Trans.GetObject(acBlkTable(BlkRef.Name),
                                             OpenMode.ForRead), BlockTableRecord)


            ' Each ObjectId in the block definition is opened for read. These entities are in
            ' block coordinates, which the pushed offsets and transform map to output.
            For Each Bi In acBlkTableRecord

                ' Open the Entity for read
                ObjEnt = CType(Bi.GetObject(
                                      OpenMode.ForRead), Entity)

                ' Entities inside the block count toward ElementCounter, and DoEvents lets the
                ' counter box refresh.
                ElementCounter = ElementCounter + 1
                TextBox6.Text = ElementCounter.ToString
                System.Windows.Forms.Application.DoEvents()

                tb_info1.Text = tb_info1.Text & ElementCounter.ToString & " : " & ObjEnt.GetRXClass.Name.ToString

                ' Uses the same dispatch by runtime class name as the second pass of MachEinDxf,
                ' except that a nested block reference calls GetBlk again.
                Select Case ObjEnt.GetRXClass.Name.ToString
                    Case "AcDbBlockReference"
                        If ProcessBlock Then
                            GetBlk(ObjEnt)
                        End If

                    Case "AcDbLine"
                        If ProcessLine Then

                            GetLine(ObjEnt)

                        End If
                    Case "AcDbCircle"
                        If ProcessCircle Then
                            GetCircle(ObjEnt)
                        End If
                    Case "AcDbArc"
                        If ProcessArc Then
                            GetArc(ObjEnt)
                        End If
                    Case "AcDbPolyline"
                        If ProcessPolyl Then
                            GetLwPLine(ObjEnt)
                        End If
                    Case "AcDb2dPolyline"
                        If Process2dPolyl Then
                            Get2DPLine(ObjEnt)
                        End If
                    Case "AcDbText"
                        If ProcessText Then
                            GetText(ObjEnt)
                        End If
                    Case "AcDbMText"
                        If ProcessMText Then
                            GetMtext(ObjEnt)
                        End If
                    Case Else
                        ErrElementCount = ErrElementCount + 1
                        If UnbekannteMelden Then ShUnbekannt(ObjEnt)
                End Select

            Next

            SubEKName = Nothing
            ' Undoes this level's offset and restores the scale and rotation saved above.
            Xoffs = Xoffs - XOffsNeu
            Yoffs = Yoffs - YOffsNeu
            TransX = SavTransX
            TransY = SavTransY
            TransRot = ObjRotSav

            GetBlk = Err.Number = 0

        End Using
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Runs the export. It collects the input layers into a selection filter, selects every
    ''' matching entity in the drawing and scans their extents for the offsets and header maxima. It
    ''' then opens the file, writes each entity through its Get* handler, closes the file, and sets
    ''' the status line from Err and ErrElementCount.
    ''' </summary>
    Private Sub MachEinDxf()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        Dim ObjEnt As Entity
        Dim acEntSSFilter As SelectionFilter
        Dim acSSet As SelectionSet
        Dim acPrompSelRes As PromptSelectionResult

        Dim Lays(4) As String
        Dim LayersCount As Short

        Dim bi As BlockReference


        Dim Objpt As Point3d
        Dim ObjXscale As Double
        Dim ObjYscale As Double
        Dim SubEKName As Entity
        Dim LayVorh As Boolean
        Dim EklAdr As Long
        Dim TransDone As Boolean
        Dim MinPt(2) As Double
        Dim i As Short

        System.Windows.Forms.Application.DoEvents()

        lbInfo.BackColor = System.Drawing.Color.Green
        lbInfo.Text = "Übertragung läuft"

        ' From here any failing statement is skipped and execution goes on with the next one,
        ' including after exceptions that escape the Get* calls.
        On Error Resume Next

        doc.Editor.Regen()
        ' The counters start from zero on every run.
        ElementCounter = 0
        TextBox6.Text = ElementCounter
        ErrElementCount = 0
        ExplodeCounter = 0

        tb_info1.Text = "Starte DWG Scan" & Chr(13) & Chr(10)
        tb_info1.Text = tb_info1.Text & "Kontur  : " & InKonturLayer & Chr(13) & Chr(10)

        ' Lays holds at most four names: Kontur at index 1, then one slot for each enabled option.
        LayersCount = 1
        Lays(1) = InKonturLayer

        If ScanBiegelinie Then
            LayersCount = LayersCount + 1
            Lays(LayersCount) = InBiegeLayer
            tb_info1.Text = tb_info1.Text & "Biegel  : " & InBiegeLayer & Chr(13) & Chr(10)
        End If
        If ScanGravur Then
            LayersCount = LayersCount + 1
            Lays(LayersCount) = InGravurLayer
            tb_info1.Text = tb_info1.Text & "Gravur  : " & InGravurLayer & Chr(13) & Chr(10)
        End If
        If ScanLaserText Then
            LayersCount = LayersCount + 1
            Lays(LayersCount) = InLasTxtLayer
            tb_info1.Text = tb_info1.Text & "Lasertxt: " & InLasTxtLayer & Chr(13) & Chr(10)
        End If

        ' Several layers are joined by -4 <OR and OR> markers around one group 8 entry each, in an
        ' array of LayersCount + 2 elements. With the defaults, Kontur plus LaserText, this gives
        ' <OR, 8 AM_0, 8 AM_6, OR>.
        If LayersCount > 1 Then
            Dim acTypValAr(LayersCount + 1) As TypedValue

            acTypValAr.SetValue(New TypedValue(-4, "<OR"), 0)
            For i = 1 To LayersCount
                acTypValAr.SetValue(New TypedValue(8, Lays(i)), i)
            Next i
            acTypValAr.SetValue(New TypedValue(-4, "OR>"), LayersCount + 1)
            acEntSSFilter = New SelectionFilter(acTypValAr)
        Else
            ' A single layer needs no OR wrapper.
            Dim acTypValAr(0) As TypedValue


            acTypValAr.SetValue(New TypedValue(8, Lays(1)), 0)
            acEntSSFilter = New SelectionFilter(acTypValAr)
        End If


        ' Only reads happen inside, so the transaction is never committed and ends on dispose. An
        ' error in the block, a DXF file that cannot be created among them, ends it at once.
        Err.Clear()
        Using Trans As Transaction = db.TransactionManager.StartTransaction()

            ' Selection mit Objekte erfolgt eine Abfrage

            acPrompSelRes = ed.SelectAll(acEntSSFilter)

            ' When the selection is not OK, as when nothing matches, no file is written and the
            ' log reports the failure.
            If acPrompSelRes.Status = PromptStatus.OK Then

                acSSet = acPrompSelRes.Value
                TextBox2.Text = acSSet.Count.ToString

                tb_info1.Text = tb_info1.Text & "Selection OK" & Chr(13) & Chr(10)
                ' Schleife über alle gewählten Objekte

                LayVorh = True

                ' Limitwerte Rücksetzen

                ' Offset finden
                MinPt(0) = 0
                MinPt(1) = 0
                MinPt(2) = 0


                ' First pass: only geometric extents are gathered here, and nothing is written.
                For Each ObjWahlAdr As SelectedObject In acSSet


                    Dim ekmin As Point3d
                    Dim ekmax As Point3d
                    Dim HasBlock As Boolean
                    Dim HasSomet As Boolean


                    ' Extends für Block ermitteln!!! 


                    If Not IsDBNull(ObjWahlAdr) Then

                        ' Both flags are reset for each entity, so a type without extents never
                        ' reuses the previous entity's box.
                        HasBlock = False
                        HasSomet = False
                        System.Windows.Forms.Application.DoEvents()


                        ObjEnt = CType(Trans.GetObject(ObjWahlAdr.ObjectId,
                               OpenMode.ForRead), Entity)

                        ' Lines, circles, arcs, both polyline kinds and the block references that
                        ' CheckBlock accepts count toward the extents. Text and MText do not.
                        Select Case ObjEnt.GetRXClass.Name.ToString

                            Case "AcDbLine", "AcDbCircle", "AcDbArc", "AcDb2dPolyline", "AcDbPolyline"

                                ekmin = ObjEnt.GeometricExtents.MinPoint
                                ekmax = ObjEnt.GeometricExtents.MaxPoint
                                HasSomet = True

                            Case "AcDbBlockReference"

                                bi = CType(ObjEnt, BlockReference)
                                ' A block that CheckBlock refuses adds nothing to the extents.
                                If (CheckBlock(bi.Name)) Then

                                    ekmin = ObjEnt.GeometricExtents.MinPoint
                                    ekmax = ObjEnt.GeometricExtents.MaxPoint
                                    HasBlock = True
                                End If

                        End Select

                    End If

                    ' LayVorh stays True until the first entity with extents, which seeds both the
                    ' minimum and the maximum. Later entities only widen them.
                    If LayVorh Then

                        If HasSomet = True Or HasBlock = True Then

                            MinPt(0) = ekmin.X
                            MinPt(1) = ekmin.Y
                            MinPt(2) = ekmin.Z
                            LimMax(0) = ekmax.X
                            LimMax(1) = ekmax.Y
                            LimMax(2) = ekmax.Z
                            LayVorh = False

                        End If

                    Else

                        If HasSomet = True Or HasBlock = True Then


                            If MinPt(0) > ekmin.X Then
                                MinPt(0) = ekmin.X
                            End If
                            If MinPt(1) > ekmin.Y Then
                                MinPt(1) = ekmin.Y
                            End If

                            If MinPt(2) > ekmin.Z Then
                                MinPt(2) = ekmin.Z

                            End If

                            If ekmax.X > LimMax(0) Then
                                LimMax(0) = ekmax.X
                            End If
                            If ekmax.Y > LimMax(1) Then LimMax(1) = ekmax.Y

                            If ekmax.Z > LimMax(2) Then
                                LimMax(2) = ekmax.Z
                            End If

                        End If

                    End If
                Next

                ' The offsets are the negated minimum, and LimMax is shifted by them, so the
                ' written drawing spans 0,0 to LimMax. For example, extents from (−50, 20) to
                ' (150, 120) give offsets 50 and −20 and LimMax (200, 100).
                Xoffs = MinPt(0) * -1
                Yoffs = MinPt(1) * -1
                LimMax(0) = LimMax(0) + Xoffs
                LimMax(1) = LimMax(1) + Yoffs
                TextBox3.Text = Xoffs.ToString
                TextBox4.Text = Yoffs.ToString

                ' Min. und Max. an Header übergeben.

                BeginDXF()


                ' Alle Objekte abfragen und Konvertieren

                For Each ObjWahlAdr As SelectedObject In acSSet

                    ' Second pass: each selected entity goes to its Get* method, which writes into
                    ' the file opened above.
                    If Not IsDBNull(ObjWahlAdr) Then
                        ElementCounter = ElementCounter + 1
                        TextBox6.Text = ElementCounter.ToString
                        System.Windows.Forms.Application.DoEvents()

                        ObjEnt = CType(Trans.GetObject(ObjWahlAdr.ObjectId,
                                      OpenMode.ForRead), Entity)

                        tb_info1.Text = tb_info1.Text & ElementCounter.ToString & " : " & ObjEnt.GetRXClass.Name.ToString

                        Select Case ObjEnt.GetRXClass.Name.ToString
                            ' Block references at the top level are only noted in the log as not
                            ' handled. They are neither written nor counted in ErrElementCount.
                            Case "AcDbBlockReference"
                                bi = CType(ObjEnt, BlockReference)
                                tb_info1.Text = tb_info1.Text & " : " & bi.Name & " geht n. nicht"

                            Case "AcDbLine"
                                If ProcessLine Then
                                    GetLine(ObjEnt)
                                End If
                            Case "AcDbCircle"
                                If ProcessCircle Then
                                    GetCircle(ObjEnt)
                                End If
                            Case "AcDbArc"
                                If ProcessArc Then
                                    GetArc(ObjEnt)
                                End If
                            Case "AcDbPolyline"
                                If ProcessPolyl Then
                                    GetLwPLine(ObjEnt)
                                End If
                            Case "AcDb2dPolyline"
                                If Process2dPolyl Then
                                    Get2DPLine(ObjEnt)
                                End If
                            Case "AcDbText"
                                If ProcessText Then
                                    GetText(ObjEnt)
                                End If
                            Case "AcDbMText"
                                If ProcessMText Then
                                    GetMtext(ObjEnt)
                                End If
                            ' Other types are logged as unknown and counted, which turns the final
                            ' status red.
                            Case Else
                                tb_info1.Text = tb_info1.Text & " Unbekannt!"
                                ErrElementCount = ErrElementCount + 1
                                If UnbekannteMelden Then ShUnbekannt(ObjEnt)
                        End Select

                        tb_info1.Text = tb_info1.Text & Chr(13) & Chr(10)

                    End If

                Next
                ' Writes ENDSEC and EOF and closes the writer.
                EndDXF()
            Else
                tb_info1.Text = tb_info1.Text & "Selection Fehler" & Chr(13) & Chr(10)
            End If


        End Using

        ' An error that ended the block above leaves the DXF file unwritten or unfinished. Else
        ' every entity type without a handler counts as not transferred. Both turn the status
        ' line red.
        If Err.Number <> 0 Then
            lbInfo.BackColor = System.Drawing.Color.Red
            lbInfo.Text = "Fehler!  DXF Datei nicht geschrieben!"
        ElseIf ErrElementCount > 0 Then
            lbInfo.BackColor = System.Drawing.Color.Red
            lbInfo.Text = "Fehler!  " & Str(ErrElementCount) & " Objekte nicht übertragen!"

        Else

            ' The green colour set at the start of the run stays when nothing failed.
            lbInfo.Text = "Übertragung OK, beginnen mit Taste Start!"


        End If

    End Sub


    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        ' The export lets the form's events run, so Start stays off until it has ended.
        cmdApply.Enabled = False
        MachEinDxf()
        cmdApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Closes the form without exporting.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub MakeDxfPath()

        ' A drawing name that starts with six digits, "123456_Blech.dwg", gives
        ' ExportPfad\123456.dxf. Other names, shorter ones among them, go to C:\temp with their
        ' last four characters, the extension with its dot, cut off, so "Teil.dwg" gives
        ' C:\temp\Teil.dxf.
        If DwgName.Length >= 6 AndAlso IsNumeric(DwgName.Substring(0, 6)) Then
            ExportFile = ExportPfad &
            "\" & DwgName.Substring(0, 6) & ".dxf"
            Exit Sub
        End If

        ExportFile = "C:\temp\" & DwgName.Substring(0, DwgName.Length - 4) & ".dxf"

    End Sub
    ''' <summary>
    ''' Shows the scanned input layers in Label9: Kontur in every case, plus Biege and Gravur when
    ''' enabled. The LaserText layer is not listed.
    ''' </summary>
    Private Sub InfoBlock()
        Label9.Text = InKonturLayer
        If ScanBiegelinie Then Label9.Text = Label9.Text & " / " & InBiegeLayer
        If ScanGravur Then Label9.Text = Label9.Text & " / " & InGravurLayer
    End Sub

    ''' <summary>
    ''' Switches ExportFile between a fixed test file and the name from MakeDxfPath, then shows it
    ''' in TextBox5.
    ''' </summary>
    Private Sub TestModus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestModus.CheckedChanged

        If TestModus.Checked = False Then
            MakeDxfPath()
        Else
            ExportFile = "C:\temp\test0.dxf"
        End If


        TextBox5.Text = ExportFile
    End Sub

    ''' <summary>
    ''' The checkboxes only set the scan flags. The filter is built from them at the next Start.
    ''' </summary>
    Private Sub cbBiegelinie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBiegelinie.CheckedChanged
        ScanBiegelinie = cbBiegelinie.Checked
        InfoBlock()
    End Sub

    Private Sub cbGravur_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGravur.CheckedChanged
        ScanGravur = cbGravur.Checked
        InfoBlock()
    End Sub

    ''' <summary>
    ''' Whatever TextBox5 holds, whether typed or set by code, becomes the export path.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        ExportFile = TextBox5.Text
    End Sub

    ''' <summary>
    ''' True while the wide layout is shown.
    ''' </summary>
    Dim bShowInfo As Boolean

    ''' <summary>
    ''' After a Yes, queues the command string explode_recursiv, ended by a carriage return, on the
    ''' active document's command line and closes the form. The confirmation text asks the user to
    ''' save first.
    ''' </summary>
    Private Sub cb_expl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_expl.Click

        If MsgBox("Achtung erst Sichern Zeichnung wird zerlegt!", MsgBoxStyle.YesNo) = vbYes Then

            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

            doc.SendStringToExecute("explode_recursiv" & Chr(13), True, False, False)

            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Toggles between the narrow form (width 400, button &gt;&gt;) and the wide one (850,
    ''' &lt;&lt;).
    ''' </summary>
    Private Sub cmdShInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShInfo.Click

        If bShowInfo = True Then
            cmdShInfo.Text = ">>"
            bShowInfo = False
            Me.Width = 400
        Else
            cmdShInfo.Text = "<<"
            bShowInfo = True
            Me.Width = 850
        End If

    End Sub

    ''' <summary>
    ''' Each checkbox handler copies its state into the matching flag, and the Get* methods read it
    ''' for the next entity they handle.
    ''' </summary>
    Private Sub cbDebugArc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugArc.CheckedChanged
        DebugArc = cbDebugArc.Checked
    End Sub

    Private Sub cbDebugCircle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugCircle.CheckedChanged
        DebugCircle = cbDebugCircle.Checked
    End Sub


    Private Sub cbDebugLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugLine.CheckedChanged
        DebugLine = cbDebugLine.Checked
    End Sub

    Private Sub cbDebugPolyLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugPolyLine.CheckedChanged
        DebugPolyline = cbDebugPolyLine.Checked
    End Sub

    Private Sub cbDebug2DPolyLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebug2DPolyLine.CheckedChanged
        Debug2dPolyl = cbDebug2DPolyLine.Checked
    End Sub

    Private Sub cbDebugText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugText.CheckedChanged
        DebugText = cbDebugText.Checked
    End Sub

    Private Sub cbDebugMText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugMText.CheckedChanged
        DebugMText = cbDebugMText.Checked
    End Sub

    Private Sub cbDebugBlock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDebugBlock.CheckedChanged
        DebugBlock = cbDebugBlock.Checked
    End Sub

    ''' <summary>
    ''' A process flag changed here takes effect for the next entity dispatched, both in MachEinDxf
    ''' and inside blocks.
    ''' </summary>
    Private Sub cbProcessArc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessArc.CheckedChanged
        ProcessArc = cbProcessArc.Checked
    End Sub

    Private Sub cbProcessCircle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessCircle.CheckedChanged
        ProcessCircle = cbProcessCircle.Checked
    End Sub

    Private Sub cbProcessLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessLine.CheckedChanged
        ProcessLine = cbProcessLine.Checked
    End Sub

    Private Sub cbProcessPolyLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessPolyLine.CheckedChanged
        ProcessPolyl = cbProcessPolyLine.Checked
    End Sub

    Private Sub cbProcess2DPolyLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcess2DPolyLine.CheckedChanged
        Process2dPolyl = cbProcess2DPolyLine.Checked
    End Sub

    Private Sub cbProcessText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessText.CheckedChanged
        ProcessText = cbProcessText.Checked
    End Sub

    Private Sub cbProcessMText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessMText.CheckedChanged
        ProcessMText = cbProcessMText.Checked
    End Sub

    Private Sub cbProcessBlock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProcessBlock.CheckedChanged
        MsgBox("Das funktioniert noch nicht!")
    End Sub


End Class
