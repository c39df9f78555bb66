<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Menu
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Menu))
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.TestModus = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.cbBiegelinie = New System.Windows.Forms.CheckBox()
        Me.cbGravur = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cb_expl = New System.Windows.Forms.Button()
        Me.tb_info1 = New System.Windows.Forms.TextBox()
        Me.cmdShInfo = New System.Windows.Forms.Button()
        Me.cbDebugLine = New System.Windows.Forms.CheckBox()
        Me.cbDebugArc = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbDebugCircle = New System.Windows.Forms.CheckBox()
        Me.cbDebugPolyLine = New System.Windows.Forms.CheckBox()
        Me.cbDebug2DPolyLine = New System.Windows.Forms.CheckBox()
        Me.cbDebugText = New System.Windows.Forms.CheckBox()
        Me.cbDebugMText = New System.Windows.Forms.CheckBox()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbDebugBlock = New System.Windows.Forms.CheckBox()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbProcessArc = New System.Windows.Forms.CheckBox()
        Me.cbProcessCircle = New System.Windows.Forms.CheckBox()
        Me.cbProcessLine = New System.Windows.Forms.CheckBox()
        Me.cbProcessPolyLine = New System.Windows.Forms.CheckBox()
        Me.cbProcess2DPolyLine = New System.Windows.Forms.CheckBox()
        Me.cbProcessText = New System.Windows.Forms.CheckBox()
        Me.cbProcessMText = New System.Windows.Forms.CheckBox()
        Me.cbProcessBlock = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.Color.DimGray
        Me.cmdApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.Location = New System.Drawing.Point(298, 188)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(85, 40)
        Me.cmdApply.TabIndex = 0
        Me.cmdApply.Text = "Start"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'TestModus
        '
        Me.TestModus.AutoSize = True
        Me.TestModus.Location = New System.Drawing.Point(12, 163)
        Me.TestModus.Name = "TestModus"
        Me.TestModus.Size = New System.Drawing.Size(74, 17)
        Me.TestModus.TabIndex = 1
        Me.TestModus.Text = "TestMode"
        Me.TestModus.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Gray
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label10.Location = New System.Drawing.Point(-1, -1)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(396, 28)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "CAD in DXF  Datei schreiben   V:11.05.11"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(83, 54)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(300, 20)
        Me.TextBox1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "DXF Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Input"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "X/Y - Offset"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "DWG Name"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Output"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Gray
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(11, 131)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 23)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Einstellungen"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Gray
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(123, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(260, 23)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "INFO"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(83, 108)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(109, 20)
        Me.TextBox2.TabIndex = 11
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(83, 31)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(141, 20)
        Me.TextBox3.TabIndex = 12
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(242, 31)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(141, 20)
        Me.TextBox4.TabIndex = 13
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(83, 80)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(300, 20)
        Me.TextBox5.TabIndex = 14
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(272, 106)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(111, 20)
        Me.TextBox6.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(120, 162)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(263, 18)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Label9"
        '
        'lbInfo
        '
        Me.lbInfo.BackColor = System.Drawing.Color.Fuchsia
        Me.lbInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbInfo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lbInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInfo.Location = New System.Drawing.Point(12, 236)
        Me.lbInfo.Name = "lbInfo"
        Me.lbInfo.Size = New System.Drawing.Size(350, 23)
        Me.lbInfo.TabIndex = 17
        Me.lbInfo.Text = "Label4"
        '
        'cbBiegelinie
        '
        Me.cbBiegelinie.AutoSize = True
        Me.cbBiegelinie.Location = New System.Drawing.Point(12, 186)
        Me.cbBiegelinie.Name = "cbBiegelinie"
        Me.cbBiegelinie.Size = New System.Drawing.Size(71, 17)
        Me.cbBiegelinie.TabIndex = 19
        Me.cbBiegelinie.Text = "Biegelinie"
        Me.cbBiegelinie.UseVisualStyleBackColor = True
        '
        'cbGravur
        '
        Me.cbGravur.AutoSize = True
        Me.cbGravur.Location = New System.Drawing.Point(12, 211)
        Me.cbGravur.Name = "cbGravur"
        Me.cbGravur.Size = New System.Drawing.Size(58, 17)
        Me.cbGravur.TabIndex = 20
        Me.cbGravur.Text = "Gravur"
        Me.cbGravur.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.DimGray
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(209, 188)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(83, 40)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "ENDE"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cb_expl
        '
        Me.cb_expl.BackColor = System.Drawing.Color.Red
        Me.cb_expl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_expl.Location = New System.Drawing.Point(120, 188)
        Me.cb_expl.Name = "cb_expl"
        Me.cb_expl.Size = New System.Drawing.Size(83, 41)
        Me.cb_expl.TabIndex = 22
        Me.cb_expl.Text = "Explode"
        Me.cb_expl.UseVisualStyleBackColor = False
        '
        'tb_info1
        '
        Me.tb_info1.Location = New System.Drawing.Point(401, 12)
        Me.tb_info1.Multiline = True
        Me.tb_info1.Name = "tb_info1"
        Me.tb_info1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_info1.Size = New System.Drawing.Size(251, 247)
        Me.tb_info1.TabIndex = 24
        '
        'cmdShInfo
        '
        Me.cmdShInfo.Location = New System.Drawing.Point(356, 236)
        Me.cmdShInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdShInfo.Name = "cmdShInfo"
        Me.cmdShInfo.Size = New System.Drawing.Size(27, 23)
        Me.cmdShInfo.TabIndex = 25
        Me.cmdShInfo.Text = ">>"
        Me.cmdShInfo.UseVisualStyleBackColor = True
        '
        'cbDebugLine
        '
        Me.cbDebugLine.AutoSize = True
        Me.cbDebugLine.Location = New System.Drawing.Point(755, 77)
        Me.cbDebugLine.Name = "cbDebugLine"
        Me.cbDebugLine.Size = New System.Drawing.Size(46, 17)
        Me.cbDebugLine.TabIndex = 26
        Me.cbDebugLine.Text = "Line"
        Me.cbDebugLine.UseVisualStyleBackColor = True
        '
        'cbDebugArc
        '
        Me.cbDebugArc.AutoSize = True
        Me.cbDebugArc.Location = New System.Drawing.Point(755, 31)
        Me.cbDebugArc.Name = "cbDebugArc"
        Me.cbDebugArc.Size = New System.Drawing.Size(42, 17)
        Me.cbDebugArc.TabIndex = 28
        Me.cbDebugArc.Text = "Arc"
        Me.cbDebugArc.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(752, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Debugging"
        '
        'cbDebugCircle
        '
        Me.cbDebugCircle.AutoSize = True
        Me.cbDebugCircle.Location = New System.Drawing.Point(755, 54)
        Me.cbDebugCircle.Name = "cbDebugCircle"
        Me.cbDebugCircle.Size = New System.Drawing.Size(52, 17)
        Me.cbDebugCircle.TabIndex = 30
        Me.cbDebugCircle.Text = "Circle"
        Me.cbDebugCircle.UseVisualStyleBackColor = True
        '
        'cbDebugPolyLine
        '
        Me.cbDebugPolyLine.AutoSize = True
        Me.cbDebugPolyLine.Location = New System.Drawing.Point(755, 100)
        Me.cbDebugPolyLine.Name = "cbDebugPolyLine"
        Me.cbDebugPolyLine.Size = New System.Drawing.Size(62, 17)
        Me.cbDebugPolyLine.TabIndex = 31
        Me.cbDebugPolyLine.Text = "Polyline"
        Me.cbDebugPolyLine.UseVisualStyleBackColor = True
        '
        'cbDebug2DPolyLine
        '
        Me.cbDebug2DPolyLine.AutoSize = True
        Me.cbDebug2DPolyLine.Location = New System.Drawing.Point(755, 123)
        Me.cbDebug2DPolyLine.Name = "cbDebug2DPolyLine"
        Me.cbDebug2DPolyLine.Size = New System.Drawing.Size(86, 17)
        Me.cbDebug2DPolyLine.TabIndex = 32
        Me.cbDebug2DPolyLine.Text = "2D_PolyLine"
        Me.cbDebug2DPolyLine.UseVisualStyleBackColor = True
        '
        'cbDebugText
        '
        Me.cbDebugText.AutoSize = True
        Me.cbDebugText.Location = New System.Drawing.Point(755, 146)
        Me.cbDebugText.Name = "cbDebugText"
        Me.cbDebugText.Size = New System.Drawing.Size(47, 17)
        Me.cbDebugText.TabIndex = 33
        Me.cbDebugText.Text = "Text"
        Me.cbDebugText.UseVisualStyleBackColor = True
        '
        'cbDebugMText
        '
        Me.cbDebugMText.AutoSize = True
        Me.cbDebugMText.Location = New System.Drawing.Point(755, 169)
        Me.cbDebugMText.Name = "cbDebugMText"
        Me.cbDebugMText.Size = New System.Drawing.Size(56, 17)
        Me.cbDebugMText.TabIndex = 34
        Me.cbDebugMText.Text = "MText"
        Me.cbDebugMText.UseVisualStyleBackColor = True
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape3, Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(842, 261)
        Me.ShapeContainer1.TabIndex = 35
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 658
        Me.LineShape1.X2 = 834
        Me.LineShape1.Y1 = 26
        Me.LineShape1.Y2 = 26
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(226, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(12, 13)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "/"
        '
        'cbDebugBlock
        '
        Me.cbDebugBlock.AutoSize = True
        Me.cbDebugBlock.Location = New System.Drawing.Point(755, 192)
        Me.cbDebugBlock.Name = "cbDebugBlock"
        Me.cbDebugBlock.Size = New System.Drawing.Size(53, 17)
        Me.cbDebugBlock.TabIndex = 37
        Me.cbDebugBlock.Text = "Block"
        Me.cbDebugBlock.UseVisualStyleBackColor = True
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 379
        Me.LineShape2.X2 = 463
        Me.LineShape2.Y1 = 130
        Me.LineShape2.Y2 = 130
        '
        'LineShape3
        '
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 751
        Me.LineShape3.X2 = 750
        Me.LineShape3.Y1 = 6
        Me.LineShape3.Y2 = 256
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(661, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 13)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "Processing"
        '
        'cbProcessArc
        '
        Me.cbProcessArc.AutoSize = True
        Me.cbProcessArc.Checked = True
        Me.cbProcessArc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcessArc.Location = New System.Drawing.Point(664, 31)
        Me.cbProcessArc.Name = "cbProcessArc"
        Me.cbProcessArc.Size = New System.Drawing.Size(42, 17)
        Me.cbProcessArc.TabIndex = 39
        Me.cbProcessArc.Text = "Arc"
        Me.cbProcessArc.UseVisualStyleBackColor = True
        '
        'cbProcessCircle
        '
        Me.cbProcessCircle.AutoSize = True
        Me.cbProcessCircle.Checked = True
        Me.cbProcessCircle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcessCircle.Location = New System.Drawing.Point(664, 54)
        Me.cbProcessCircle.Name = "cbProcessCircle"
        Me.cbProcessCircle.Size = New System.Drawing.Size(52, 17)
        Me.cbProcessCircle.TabIndex = 40
        Me.cbProcessCircle.Text = "Circle"
        Me.cbProcessCircle.UseVisualStyleBackColor = True
        '
        'cbProcessLine
        '
        Me.cbProcessLine.AutoSize = True
        Me.cbProcessLine.Checked = True
        Me.cbProcessLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcessLine.Location = New System.Drawing.Point(664, 77)
        Me.cbProcessLine.Name = "cbProcessLine"
        Me.cbProcessLine.Size = New System.Drawing.Size(46, 17)
        Me.cbProcessLine.TabIndex = 41
        Me.cbProcessLine.Text = "Line"
        Me.cbProcessLine.UseVisualStyleBackColor = True
        '
        'cbProcessPolyLine
        '
        Me.cbProcessPolyLine.AutoSize = True
        Me.cbProcessPolyLine.Checked = True
        Me.cbProcessPolyLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcessPolyLine.Location = New System.Drawing.Point(664, 100)
        Me.cbProcessPolyLine.Name = "cbProcessPolyLine"
        Me.cbProcessPolyLine.Size = New System.Drawing.Size(62, 17)
        Me.cbProcessPolyLine.TabIndex = 42
        Me.cbProcessPolyLine.Text = "Polyline"
        Me.cbProcessPolyLine.UseVisualStyleBackColor = True
        '
        'cbProcess2DPolyLine
        '
        Me.cbProcess2DPolyLine.AutoSize = True
        Me.cbProcess2DPolyLine.Checked = True
        Me.cbProcess2DPolyLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcess2DPolyLine.Location = New System.Drawing.Point(664, 123)
        Me.cbProcess2DPolyLine.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.cbProcess2DPolyLine.Name = "cbProcess2DPolyLine"
        Me.cbProcess2DPolyLine.Size = New System.Drawing.Size(86, 17)
        Me.cbProcess2DPolyLine.TabIndex = 43
        Me.cbProcess2DPolyLine.Text = "2D_PolyLine"
        Me.cbProcess2DPolyLine.UseVisualStyleBackColor = True
        '
        'cbProcessText
        '
        Me.cbProcessText.AutoSize = True
        Me.cbProcessText.Checked = True
        Me.cbProcessText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcessText.Location = New System.Drawing.Point(664, 146)
        Me.cbProcessText.Name = "cbProcessText"
        Me.cbProcessText.Size = New System.Drawing.Size(47, 17)
        Me.cbProcessText.TabIndex = 44
        Me.cbProcessText.Text = "Text"
        Me.cbProcessText.UseVisualStyleBackColor = True
        '
        'cbProcessMText
        '
        Me.cbProcessMText.AutoSize = True
        Me.cbProcessMText.Checked = True
        Me.cbProcessMText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbProcessMText.Location = New System.Drawing.Point(664, 169)
        Me.cbProcessMText.Name = "cbProcessMText"
        Me.cbProcessMText.Size = New System.Drawing.Size(56, 17)
        Me.cbProcessMText.TabIndex = 45
        Me.cbProcessMText.Text = "MText"
        Me.cbProcessMText.UseVisualStyleBackColor = True
        '
        'cbProcessBlock
        '
        Me.cbProcessBlock.AutoSize = True
        Me.cbProcessBlock.Location = New System.Drawing.Point(664, 192)
        Me.cbProcessBlock.Name = "cbProcessBlock"
        Me.cbProcessBlock.Size = New System.Drawing.Size(53, 17)
        Me.cbProcessBlock.TabIndex = 46
        Me.cbProcessBlock.Text = "Block"
        Me.cbProcessBlock.UseVisualStyleBackColor = True
        '
        'Menu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(842, 261)
        Me.Controls.Add(Me.cbProcessBlock)
        Me.Controls.Add(Me.cbProcessMText)
        Me.Controls.Add(Me.cbProcessText)
        Me.Controls.Add(Me.cbProcess2DPolyLine)
        Me.Controls.Add(Me.cbProcessPolyLine)
        Me.Controls.Add(Me.cbProcessLine)
        Me.Controls.Add(Me.cbProcessCircle)
        Me.Controls.Add(Me.cbProcessArc)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cbDebugBlock)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cbDebugMText)
        Me.Controls.Add(Me.cbDebugText)
        Me.Controls.Add(Me.cbDebug2DPolyLine)
        Me.Controls.Add(Me.cbDebugPolyLine)
        Me.Controls.Add(Me.cbDebugCircle)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbDebugArc)
        Me.Controls.Add(Me.cbDebugLine)
        Me.Controls.Add(Me.cmdShInfo)
        Me.Controls.Add(Me.tb_info1)
        Me.Controls.Add(Me.cb_expl)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cbGravur)
        Me.Controls.Add(Me.cbBiegelinie)
        Me.Controls.Add(Me.lbInfo)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TestModus)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Menu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CAD2CNC"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents TestModus As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lbInfo As System.Windows.Forms.Label
    Friend WithEvents cbBiegelinie As System.Windows.Forms.CheckBox
    Friend WithEvents cbGravur As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cb_expl As System.Windows.Forms.Button
    Friend WithEvents tb_info1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdShInfo As System.Windows.Forms.Button
    Friend WithEvents cbDebugLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbDebugArc As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbDebugCircle As System.Windows.Forms.CheckBox
    Friend WithEvents cbDebugPolyLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbDebug2DPolyLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbDebugText As System.Windows.Forms.CheckBox
    Friend WithEvents cbDebugMText As System.Windows.Forms.CheckBox
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbDebugBlock As System.Windows.Forms.CheckBox
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbProcessArc As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessCircle As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessPolyLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcess2DPolyLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessText As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessMText As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessBlock As System.Windows.Forms.CheckBox
End Class
