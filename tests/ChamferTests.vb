Imports System.IO
Imports System.Threading
Imports System.Xml.Linq
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports RalvaTia

' frmCreateChamfer, started as the add-in starts it: GetInstance(app, doc).showForm(). The block
' edge used is Y:+X-Z, from (0.1, -0.08, -0.05) to (0.1, 0, -0.05), between the faces +X and -Z.
Public Class ChamferTests
    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        ' The application is made visible before the part is opened, as the example program also
        ' does.
        app.Visible = True
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    Private Shared Function Face(ByVal doc As ModelDoc2, ByVal index As Integer) As Face2
        ' Faces are taken by their index in Boss-Extrude1's face list: 0 is +X and 5 is -Z, as the
        ' file's header shows.
        Return CType(doc.FeatureByName("Boss-Extrude1"), Feature).GetFaces()(index)
    End Function

    ' The edge shared by the faces +X (0) and -Z (5).
    Private Shared Function BlockEdge(ByVal doc As ModelDoc2) As Edge
        ' The edge is the first edge of the +X face whose two adjacent faces contain the -Z face.
        ' Contains compares the face objects themselves.
        Return CType(Face(doc, 0).GetEdges(), Object()).Cast(Of Edge).First(Function(e) CType(e.GetTwoAdjacentFaces2(), Object()).Contains(Face(doc, 5)))
    End Function

    ' The tool's saved settings (RalvaTia's My.Settings).
    Private Shared Function Setting(ByVal name As String) As Object
        ' VB's My.MySettings class is Friend, so the settings are reached by reflection through
        ' the Default instance in the RalvaTia assembly.
        Dim t As Type = GetType(frmCreateChamfer).Assembly.GetType("RalvaTia.My.MySettings")
        Return t.GetProperty(name).GetValue(t.GetProperty("Default").GetValue(Nothing))
    End Function

    Private Shared Sub SetSetting(ByVal name As String, ByVal value As Object)
        Dim t As Type = GetType(frmCreateChamfer).Assembly.GetType("RalvaTia.My.MySettings")
        ' Settings stay in the process from one test to the next, so each test sets the values it
        ' relies on before opening the tool.
        t.GetProperty(name).SetValue(t.GetProperty("Default").GetValue(Nothing), value)
    End Sub

    Private Shared Function Dialog() As Form
        Return Ui.OpenForm("frmCreateChamfer")
    End Function

    ' The tool's message box (a Form under Mono, titled MDTools).
    Private Shared Function MessageBox() As Form
        ' Any visible form titled MDTools counts as the message box.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "MDTools")
    End Function

    Private Shared Function MessageText() As String
        ' The text is read from the message form's private field msgbox_text.
        Return CStr(MessageBox().GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(MessageBox()))
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal name As String) As T
        Return Ui.Ctl(Of T)(Dialog(), name)
    End Function

    ' Opens the tool and runs the steps in its message loop until it closes.
    Private Shared Sub RunTool(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        frmCreateChamfer.SetResourceManager(New VestLocalization.ResManager())
        ' The instance is shown first. The steps then run while the loop below pumps messages
        ' every 5 ms until the dialog is gone, so everything is done before RunTool returns.
        frmCreateChamfer.GetInstance(app, doc).showForm()
        Ui.Drive(steps)
        Do While Dialog() IsNot Nothing
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    Private Shared Function Always() As Boolean
        ' This is used as the condition of a step that may run at once.
        Return True
    End Function

    ' The lines of the graphics area (the stand-in's window) that show the marker.
    Private Shared Function WindowLines(ByVal app As SldWorks, ByVal marker As String) As String()
        ' The first ListBox in the frame lists what the graphics area shows. Only the lines that
        ' contain the marker, such as "(preview)" or "(highlighted)", are kept.
        Dim list As ListBox = app.Frame().Controls.OfType(Of ListBox)().First()
        Return list.Items.Cast(Of Object).Select(Function(i) i.ToString()).Where(Function(s) s.Contains(marker)).ToArray()
    End Function

    ' The bevel face of the chamfer: xmin, ymin, zmin, xmax, ymax, zmax.
    Private Shared Function Bevel(ByVal doc As ModelDoc2, ByVal name As String) As Double()
        ' The bevel is the first face of the chamfer feature, and its box is in metres.
        Return CType(CType(CType(doc.FeatureByName(name), Feature).GetFaces(), Object())(0), Face2).GetBox()
    End Function

    ' The saved part (the printout) as XML.
    Private Shared Function Saved(ByVal doc As ModelDoc2) As XElement
        ' The part is saved to a temp file, loaded as XML and the file deleted, so comparing two
        ' of these strings shows whether the part changed.
        Dim file As String = Path.GetTempFileName()
        doc.SaveAs(file)
        Dim root As XElement = XElement.Load(file)
        IO.File.Delete(file)
        Return root
    End Function

    Private Shared Function SavedFeature(ByVal doc As ModelDoc2, ByVal name As String) As XElement
        Return Saved(doc).Elements("feature").First(Function(x) x.Attribute("name").Value = name)
    End Function

    Private Shared Sub AssertLegs(ByVal box() As Double, ByVal onPlusX As Double, ByVal onMinusZ As Double)
        ' The edge lies at x = 0.1, z = -0.05. The leg on -Z runs back along x and the leg on +X
        ' runs up along z. Example: legs of 3 mm give x from 0.097 to 0.1 and z from -0.05 to
        ' -0.047.
        Assert.Equal(0.1 - onMinusZ, box(0), 6)
        Assert.Equal(0.1, box(3), 6)
        Assert.Equal(-0.05, box(2), 6)
        Assert.Equal(-0.05 + onPlusX, box(5), 6)
    End Sub

    <Fact>
    Public Sub EqualDistanceChamfersTheEdgeWithTheTypedDistance()
        ' Option 0 with 2 mm makes the dialog open showing "2". The test then types 3 over it.
        SetSetting("CreateChamferOption", 0) : SetSetting("ChamferD1MM", 2.0)
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim shown As String = ""
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub()
                                                              shown = Ctl(Of TextBox)("txtChamferParam1").Text
                                                              Ctl(Of TextBox)("txtChamferParam1").Text = "3"
                                                          End Sub),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(BlockEdge(doc))),
                Ui.Step(AddressOf Always, Sub() Ctl(Of Button)("btnOK").PerformClick()))
        Assert.Equal("2", shown)
        AssertLegs(Bevel(doc, "Chamfer1"), 0.003, 0.003)
        Dim chamfer As XElement = SavedFeature(doc, "Chamfer1")
        ' Each option is saved with its own chamferType: "18" here, "1" for distance and angle,
        ' and "2" for two distances.
        Assert.Equal("18", chamfer.Attribute("chamferType").Value)
        Assert.Equal({"0.003", "0.003"}, chamfer.Elements("dimension").Select(Function(d) d.Attribute("value").Value).ToArray())
        Assert.Equal("192 192 192 1 1 1 1 1 1", chamfer.Attribute("material").Value)
        ' The chamfer owns a sub-feature attribute, VEST_Chamfer-1. Its FeatureID parameter must
        ' parse as a GUID.
        Assert.Equal("VEST_Chamfer-1", chamfer.Element("sub").Attribute("name").Value)
        Dim attr As XElement = SavedFeature(doc, "VEST_Chamfer-1")
        Assert.Equal("MDToolsNonRectFeatureAttributes", attr.Attribute("definition").Value)
        Assert.Equal("feature:Chamfer1", attr.Attribute("owner").Value)
        Assert.True(Guid.TryParse(attr.Elements("parameter").Single(Function(p) p.Attribute("name").Value = "FeatureID").Attribute("value").Value, Nothing))
        ' OK writes the chosen option and the typed distance back to the settings, so the next run
        ' opens with 3.
        Assert.Equal(0, CInt(Setting("CreateChamferOption")))
        Assert.Equal(3.0, CDbl(Setting("ChamferD1MM")))
    End Sub

    <Fact>
    Public Sub DistanceAngleChamfersWithTheDistanceOnThePickedFace()
        ' Option 1 is distance and angle, so the dialog opens showing "4/30".
        SetSetting("CreateChamferOption", 1) : SetSetting("ChamferD1MM", 4.0) : SetSetting("ChamferAngle", 30.0)
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim shown As String = ""
        Dim highlighted() As String = {}
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() shown = Ctl(Of TextBox)("txtChamferParam1").Text & "/" & Ctl(Of TextBox)("txtChamferParam2").Text),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(BlockEdge(doc))),
                Ui.Step(AddressOf Always, Sub() Ctl(Of CheckBox)("chkFace").CheckState = CheckState.Checked),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(Face(doc, 0))),
                Ui.Step(AddressOf Always, Sub()
                                              ' The highlighted lines are captured before OK,
                                              ' while the picked face is still shown.
                                              highlighted = WindowLines(app, "(highlighted)")
                                              Ctl(Of Button)("btnOK").PerformClick()
                                          End Sub))
        Assert.Equal("4/30", shown)
        ' The picked face (+X, x = 0.1) is the one highlighted until OK.
        Assert.Equal(4, highlighted.Count(Function(l) l.StartsWith("  Edge (0.1,") AndAlso l.Contains(" - (0.1,")))
        Assert.Equal(4, highlighted.Length)
        Assert.Empty(WindowLines(app, "(highlighted)"))
        ' The distance of 4 mm lies on +X. The angle of 30° gives the other leg, 4 × tan 30° ≈
        ' 2.309 mm, on -Z.
        AssertLegs(Bevel(doc, "Chamfer1"), 0.004, 0.004 * Math.Tan(Math.PI / 6))
        Dim chamfer As XElement = SavedFeature(doc, "Chamfer1")
        Assert.Equal("1", chamfer.Attribute("chamferType").Value)
        Assert.Equal("Angle", chamfer.Elements("dimension")(1).Attribute("kind").Value)
        Assert.Equal(1, CInt(Setting("CreateChamferOption")))
    End Sub

    <Fact>
    Public Sub TwoDistancesChamferWithTheFirstOnThePickedFace()
        SetSetting("CreateChamferOption", 0) : SetSetting("ChamferD1MM", 1.0) : SetSetting("ChamferD2MM", 1.5)
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim shown As String = ""
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub()
                                                              ' Clicking rdD1D2 shows both saved distances,
                                                              ' "1/1.5". The test then types 4 and 2 over them.
                                                              Ctl(Of RadioButton)("rdD1D2").PerformClick()
                                                              shown = Ctl(Of TextBox)("txtChamferParam1").Text & "/" & Ctl(Of TextBox)("txtChamferParam2").Text
                                                              Ctl(Of TextBox)("txtChamferParam1").Text = "4"
                                                              Ctl(Of TextBox)("txtChamferParam2").Text = "2"
                                                          End Sub),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(BlockEdge(doc))),
                Ui.Step(AddressOf Always, Sub() Ctl(Of CheckBox)("chkFace").CheckState = CheckState.Checked),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(Face(doc, 0))),
                Ui.Step(AddressOf Always, Sub() Ctl(Of Button)("btnOK").PerformClick()))
        Assert.Equal("1/1.5", shown)
        ' The first distance, 4 mm, lies on the picked +X face, and the second, 2 mm, lies on -Z.
        AssertLegs(Bevel(doc, "Chamfer1"), 0.004, 0.002)
        Assert.Equal("2", SavedFeature(doc, "Chamfer1").Attribute("chamferType").Value)
        ' The two-distance option is saved as 2, and both typed distances are saved too.
        Assert.Equal(2, CInt(Setting("CreateChamferOption")))
        Assert.Equal(4.0, CDbl(Setting("ChamferD1MM")))
        Assert.Equal(2.0, CDbl(Setting("ChamferD2MM")))
    End Sub

    <Fact>
    Public Sub PreviewFollowsTheDistancesAndCancelLeavesThePart()
        ' Option 2 starts with distances of 2 mm and 1.5 mm.
        SetSetting("CreateChamferOption", 2) : SetSetting("ChamferD1MM", 2.0) : SetSetting("ChamferD2MM", 1.5)
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim before As String = Saved(doc).ToString()
        Dim previews As New List(Of String)
        Dim highlighted As Integer
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() app.Frame().Pick(BlockEdge(doc))),
                Ui.Step(AddressOf Always, Sub()
                                              ' The preview lines are gathered before and after
                                              ' distance 2 is changed to 3, which gives one line
                                              ' each time.
                                              previews.AddRange(WindowLines(app, "(preview)"))
                                              highlighted = WindowLines(app, "(highlighted)").Length
                                              Ctl(Of TextBox)("txtChamferParam2").Text = "3"
                                              previews.AddRange(WindowLines(app, "(preview)"))
                                          End Sub),
                Ui.Step(AddressOf Always, Sub() Ctl(Of Button)("btnCancel").PerformClick()))
        ' With no face picked, distance 1 lies on -Z (the edge's second adjacent face), distance 2 on +X.
        Assert.Equal(2, previews.Count)
        ' Distance 1 of 2 mm on -Z gives x = 0.098, and distance 2 of 1.5 mm on +X gives z =
        ' -0.0485. After the change, 3 mm gives z = -0.047.
        Assert.Contains("(0.098,-0.08,-0.05)-(0.1,0,-0.0485)", previews(0))
        Assert.Contains("(0.098,-0.08,-0.05)-(0.1,0,-0.047)", previews(1))
        Assert.Equal(4, highlighted)
        Assert.Empty(WindowLines(app, "(preview)"))
        Assert.Empty(WindowLines(app, "(highlighted)"))
        ' Cancel takes away the preview and the highlights and leaves the saved part exactly as it
        ' was.
        Assert.Equal(before, Saved(doc).ToString())
    End Sub

    <Fact>
    Public Sub FaceBeforeTheEdgeOrOffItIsRefused()
        SetSetting("CreateChamferOption", 2) : SetSetting("ChamferD1MM", 4.0) : SetSetting("ChamferD2MM", 2.0)
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim waiting As New List(Of Boolean)
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ctl(Of CheckBox)("chkFace").CheckState = CheckState.Checked),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(Face(doc, 0))),
                Ui.Step(AddressOf Always, Sub()
                                              ' A face picked before any edge is refused: chkFace
                                              ' is still checked and the selection has been
                                              ' emptied.
                                              waiting.Add(Ctl(Of CheckBox)("chkFace").Checked AndAlso doc.SelectionManager.GetSelectedObjectCount() = 0)
                                              Ctl(Of CheckBox)("chkEdge").CheckState = CheckState.Checked
                                          End Sub),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(BlockEdge(doc))),
                Ui.Step(AddressOf Always, Sub() Ctl(Of CheckBox)("chkFace").CheckState = CheckState.Checked),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(Face(doc, 1))),
                Ui.Step(AddressOf Always, Sub()
                                              waiting.Add(Ctl(Of CheckBox)("chkFace").Checked AndAlso doc.SelectionManager.GetSelectedObjectCount() = 0)
                                              Ctl(Of Button)("btnOK").PerformClick()
                                          End Sub))
        Assert.Equal({True, True}, waiting)
        ' Distance 1 stays on the default face, -Z (the edge's second adjacent face).
        AssertLegs(Bevel(doc, "Chamfer1"), 0.002, 0.004)
    End Sub

    <Fact>
    Public Sub OkWithoutAnEdgeMakesNothing()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim before As String = Saved(doc).ToString()
        Dim message As String = ""
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ctl(Of Button)("btnOK").PerformClick()),
                Ui.Step(Function() MessageBox() IsNot Nothing, Sub()
                                                                   message = MessageText()
                                                                   MessageBox().Close()
                                                               End Sub),
                Ui.Step(Function() MessageBox() Is Nothing, Sub() Ctl(Of Button)("btnCancel").PerformClick()))
        Assert.Equal("Select an edge to create the chamfer.", message)
        ' The refused OK leaves the part unchanged.
        Assert.Equal(before, Saved(doc).ToString())
    End Sub

    <Fact>
    Public Sub CurvedEdgeIsRefusedWithTheToolsMessage()
        SetSetting("CreateChamferOption", 0)
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim before As String = Saved(doc).ToString()
        ' The bore is the first face of RevCut1 that is not planar, so its edges are curved.
        Dim bore As Face2 = CType(CType(doc.FeatureByName("RevCut1"), Feature).GetFaces(), Object()).OfType(Of Face2).First(Function(f) Not f.GetSurface().IsPlane)
        Dim faceTaken As Boolean = True
        Dim message As String = ""
        Dim stillWaiting As Boolean
        RunTool(app, doc,
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() faceTaken = app.Frame().Pick(Face(doc, 0))),
                Ui.Step(AddressOf Always, Sub() app.Frame().Pick(bore.GetEdges()(0))),
                Ui.Step(Function() MessageBox() IsNot Nothing, Sub()
                                                                   message = MessageText()
                                                                   MessageBox().Close()
                                                               End Sub),
                Ui.Step(Function() MessageBox() Is Nothing, Sub()
                                                                ' chkEdge still being checked after the message
                                                                ' shows that the tool is still waiting for an edge.
                                                                stillWaiting = Ctl(Of CheckBox)("chkEdge").Checked
                                                                Ctl(Of Button)("btnCancel").PerformClick()
                                                            End Sub))
        Assert.False(faceTaken)
        Assert.Equal("Select a linear edge.", message)
        Assert.True(stillWaiting)
        ' Neither refused pick changed the part.
        Assert.Equal(before, Saved(doc).ToString())
    End Sub
End Class
