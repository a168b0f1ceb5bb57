Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

' frmCreateCutout, started as the add-in starts it: GetInstance(app, doc), then showForm. The
' user picks a block face, then the X and Y reference edges, fills the sizes and presses OK.
Public Class CutoutTests
    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        ' Climbs four folders up from the test binaries to reach the example block part, so this
        ' path holds only while the build output stays at that depth; every test in this class
        ' starts from this same part.
        Dim doc As ModelDoc2 = app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
        app.Visible = True
        Return doc
    End Function

    ' The block's face in GetFaces order: 0 +X, 1 -X, 2 +Y, 3 -Y, 4 +Z, 5 -Z.
    Private Shared Function BlockFace(ByVal doc As ModelDoc2, ByVal index As Integer) As Face2
        ' GetFaces returns a plain object array, and the chosen element is converted to Face2 on
        ' return. Most tests use face 4 (+Z, the top); the rounded-cut test uses face 2 (+Y).
        Return CType(doc.FeatureByName("Boss-Extrude1"), Feature).GetFaces()(index)
    End Function

    ' The edge of the face that runs along the model axis (0 X, 1 Y, 2 Z) at the low end of the other.
    Private Shared Function FaceEdge(ByVal face As Face2, ByVal along As Integer) As Edge
        ' GetCurveParams2 gives the edge's start point in p(0..2) and its end point in p(3..5). An
        ' edge whose coordinate along the axis changes by less than 0.000001 m is skipped. Of the
        ' rest, the edge whose start point has the lowest sum of the two other coordinates wins.
        ' On the +Z face at z 0, the edges along X lie at y -0.08 and y 0, giving sums of -0.08
        ' and 0, so the y -0.08 edge is returned. Ties keep the first edge met, and Nothing comes
        ' back when no edge runs along the axis.
        Dim best As Edge = Nothing, bestSum As Double = Double.MaxValue
        For Each e As Edge In CType(face.GetEdges(), Object())
            Dim p() As Double = e.GetCurveParams2()
            If Math.Abs(p(3 + along) - p(along)) < 0.000001 Then Continue For
            Dim sum As Double = p(0) + p(1) + p(2) - p(along)
            If sum < bestSum Then best = e : bestSum = sum
        Next
        Return best
    End Function

    ''' <summary>
    ''' Called afresh by every check and action instead of being kept, so each one gets the form as
    ''' it is at that moment. The first pick step guards with IsNot Nothing because the dialog may
    ''' not be open yet.
    ''' </summary>
    Private Shared Function Dlg() As Form
        Return Ui.OpenForm("frmCreateCutout")
    End Function

    ''' <summary>
    ''' Both helpers resolve the dialog again and then the named control in it, so they are only
    ''' usable while the dialog is open.
    ''' </summary>
    Private Shared Function Chk(ByVal name As String) As CheckBox
        Return Ui.Ctl(Of CheckBox)(Dlg(), name)
    End Function

    Private Shared Function Txt(ByVal name As String) As TextBox
        Return Ui.Ctl(Of TextBox)(Dlg(), name)
    End Function

    ' The open message box's text, or Nothing.
    Private Shared Function MessageText() As String
        ' Iterates a copied list of the open forms, so the collection may change meanwhile. Any
        ' form whose type name contains MessageBox counts, and only the first one found is read.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                ' The text comes from the box's private msgbox_text field through reflection; when
                ' that field does not exist, the window caption is returned instead.
                Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
            End If
        Next
        Return Nothing
    End Function

    Private Shared Sub CloseMessage()
        ' First throws when no message box is open; the timer calls this only in the same tick in
        ' which MessageText has just found one.
        Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name.Contains("MessageBox")).Close()
    End Sub

    ' The steps of a user's pick of the face, then of the X and Y reference edges.
    Private Shared Function PickSteps(ByVal app As SldWorks, ByVal face As Object, ByVal edgeX As Object, ByVal edgeY As Object) As List(Of Tuple(Of Func(Of Boolean), Action))
        ' Each tuple pairs a check of the dialog's state with the user's action, in the order a
        ' user acts. With the face box checked, the face is picked. When that box clears and the X
        ' box is enabled, the X box is checked and the X edge picked, and then the same for Y.
        ' edgeX and edgeY are Object so callers that keep only the first one or three steps can
        ' pass Nothing.
        Return New List(Of Tuple(Of Func(Of Boolean), Action)) From {
            Ui.Step(Function() Dlg() IsNot Nothing AndAlso Chk("chkSelectFace").Checked, Sub() app.Frame().Pick(face)),
            Ui.Step(Function() Not Chk("chkSelectFace").Checked AndAlso Chk("chkDir1").Enabled, Sub() Chk("chkDir1").CheckState = CheckState.Checked),
            Ui.Step(Function() Chk("chkDir1").Checked, Sub() app.Frame().Pick(edgeX)),
            Ui.Step(Function() Not Chk("chkDir1").Checked AndAlso Chk("chkDir2").Enabled, Sub() Chk("chkDir2").CheckState = CheckState.Checked),
            Ui.Step(Function() Chk("chkDir2").Checked, Sub() app.Frame().Pick(edgeY))}
    End Function

    ' Type, extent and sizes (mm) as the user sets them once both edges are taken.
    Private Shared Function FillStep(ByVal rounded As Boolean, ByVal through As Boolean, ByVal x As String, ByVal y As String, ByVal l As String, ByVal w As String, ByVal depthOrRadius As String) As Tuple(Of Func(Of Boolean), Action)
        ' Not chkDir2.Checked also holds before the Y pick starts, so this step belongs after the
        ' steps of PickSteps, where it marks the moment the Y edge has been taken.
        Return Ui.Step(Function() Not Chk("chkDir2").Checked,
                       Sub()
                           Chk(If(rounded, "chkRectRounded", "chkRect")).CheckState = CheckState.Checked
                           ' PerformClick raises the radio button's Click as a user's click does,
                           ' rather than only setting Checked.
                           Ui.Ctl(Of RadioButton)(Dlg(), If(through, "rdThrough", "rdDist")).PerformClick()
                           Txt("txtDist1").Text = x
                           Txt("txtDist2").Text = y
                           Txt("txtLength").Text = l
                           Txt("txtWidth").Text = w
                           ' The last size goes to the radius box for a rounded cut and to the
                           ' depth box for a square one, so this step gives a rounded cut no
                           ' depth. Sizes are typed in millimetres and checked later in metres, so
                           ' 10 becomes 0.01.
                           Txt(If(rounded, "txtRadius", "txtDistanceCut")).Text = depthOrRadius
                       End Sub)
    End Function

    ' The fill, then a press of the button once the fill (and the previews it redraws) is done.
    Private Shared Function FillThenClick(ByVal rounded As Boolean, ByVal through As Boolean, ByVal x As String, ByVal y As String, ByVal l As String, ByVal w As String, ByVal depthOrRadius As String, ByVal button As String) As Tuple(Of Func(Of Boolean), Action)()
        ' filled is captured by both lambdas, so the button's step can only be satisfied after the
        ' fill's action has run. The two steps come back as an array so a caller can put its own
        ' step between them, as the cancel test does.
        Dim filled As Boolean
        Dim fill = FillStep(rounded, through, x, y, l, w, depthOrRadius)
        Return {Ui.Step(fill.Item1, Sub()
                                        fill.Item2.Invoke()
                                        filled = True
                                    End Sub),
                Ui.Step(Function() filled, Sub() Ui.Ctl(Of Button)(Dlg(), button).PerformClick())}
    End Function

    ' Opens the dialog as the add-in does and runs the host's message loop until it closes.
    Private Shared Sub RunDialog(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal steps As IEnumerable(Of Tuple(Of Func(Of Boolean), Action)))
        ' The steps are handed over before the dialog is opened, so they are already in place for
        ' its first state.
        Ui.Drive(steps.ToArray())
        RalvaTia.frmCreateCutout.SetResourceManager(New VestLocalization.ResManager())
        RalvaTia.frmCreateCutout.GetInstance(app, doc).showForm()
        ' Polls by exact type name, pumping messages with 5 ms pauses and no time limit. The loop
        ' ends only when the dialog closes, so every step list needs a step that leads to its
        ' closing.
        Do While Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType().Name = "frmCreateCutout")
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ' The preview boxes that the graphics window shows.
    Private Shared Function Previews(ByVal app As SldWorks) As String()
        ' Takes the first ListBox among the frame's controls, so this throws when the frame has
        ' none. Order is kept, and the tests compare the whole result, so an extra or missing
        ' preview line fails them.
        Return app.Frame().Controls.OfType(Of ListBox)().First().Items.Cast(Of Object).Select(Function(i) i.ToString()).Where(Function(t) t.Contains("(preview)")).ToArray()
    End Function

    Private Shared Function SketchDim(ByVal cut As Feature, ByVal name As String) As Double
        ' The cut's first sub-feature is read as its sketch; GetSystemValue3 returns an array in
        ' system units (metres), so a 10 mm offset reads as 0.01.
        Return CType(cut.GetFirstSubFeature().Parameter(name), Dimension).GetSystemValue3(1, Nothing)(0)
    End Function

    ' The messages the tool showed while the dialog ran; each is closed as the user would.
    Private Shared Function RunDialogCollecting(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal steps As IEnumerable(Of Tuple(Of Func(Of Boolean), Action))) As List(Of String)
        Dim messages As New List(Of String)
        ' A Windows Forms timer, so Tick runs on this thread while RunDialog pumps messages. Each
        ' tick records and closes at most one box, which keeps the messages in the order shown.
        ' Stopping after RunDialog means boxes raised after the dialog has closed are not
        ' collected.
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               Dim m As String = MessageText()
                               If m IsNot Nothing Then messages.Add(m) : CloseMessage()
                           End Sub
        t.Start()
        RunDialog(app, doc, steps)
        t.Stop()
        Return messages
    End Function

    <Fact>
    Public Sub RectangleBlindCutIsPlacedFromTheReferenceEdges()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = BlockFace(doc, 4)
        Dim steps = PickSteps(app, face, FaceEdge(face, 0), FaceEdge(face, 1))
        ' Offsets of 10 and 5 mm from the X and Y reference edges, a 30 by 20 mm rectangle, 8 mm
        ' deep, then OK.
        steps.AddRange(FillThenClick(False, False, "10", "5", "30", "20", "8", "btnOK"))
        ' An empty list means the tool showed no message at any point.
        Assert.Empty(RunDialogCollecting(app, doc, steps))

        ' The new cut is found by the name Cut-Extrude2; the tests where the tool refuses the cut
        ' check that this name is absent.
        Dim cut As Feature = doc.FeatureByName("Cut-Extrude2")
        ' Sketch values come back in metres: D1 and D2 are the 10 and 5 mm offsets, and L and W
        ' the 30 by 20 mm size.
        Assert.Equal(0.01, SketchDim(cut, "D1"), 9)
        Assert.Equal(0.005, SketchDim(cut, "D2"), 9)
        Assert.Equal(0.03, SketchDim(cut, "L"), 9)
        Assert.Equal(0.02, SketchDim(cut, "W"), 9)
        Assert.Equal(0.008, CType(cut.Parameter("ExtDepth"), Dimension).GetSystemValue3(1, Nothing)(0), 9)
        ' The floor: 30 x 20 mm at 10, 5 mm from the corner of the edges (x 0, y -80), 8 mm deep.
        Dim floor As Face2 = CType(cut.GetFaces(), Object()).Cast(Of Face2).Single(Function(f) CType(f.Normal, Double())(2) > 0.5)
        ' The floor is the one cut face whose normal has a z component above 0.5, so it faces up;
        ' Single fails if there are none or several.
        Dim box() As Double = floor.GetBox()
        ' Traced from the reference corner (x 0, y -0.08): x runs from 0 + 0.01 to 0.01 + 0.03 =
        ' 0.04, and y from -0.08 + 0.005 = -0.075 to -0.075 + 0.02 = -0.055. Both z values sit at
        ' the 8 mm depth below the face at z 0.
        Dim expected() As Double = {0.01, -0.075, -0.008, 0.04, -0.055, -0.008}
        For k As Integer = 0 To 5
            Assert.Equal(expected(k), box(k), 9)
        Next
        ' The attribute feature must be owned by the cut itself and carry a non-empty FeatureID.
        Dim att As Feature = doc.FeatureByName("VEST_Cutout-1")
        Assert.Same(cut, att.GetOwnerFeature())
        Assert.NotEqual("", CType(att.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter("FeatureID").GetStringValue())
        Dim saved As String = Path.GetTempFileName()
        doc.SaveAs(saved)
        ' The saved file is read line by line; exactly one line may name Cut-Extrude2, and it must
        ' carry that material value.
        Assert.Contains("material=""192 192 192", File.ReadAllLines(saved).Single(Function(l) l.Contains("name=""Cut-Extrude2""")))
    End Sub

    <Fact>
    Public Sub RoundedThroughCutIsFilletedAndKeptForTheNextDialog()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = BlockFace(doc, 2)
        ' On the +Y face the X reference runs along X and the Y reference along Z, each at the low
        ' end of the other axis.
        Dim steps = PickSteps(app, face, FaceEdge(face, 0), FaceEdge(face, 2))
        ' Rounded, through all, radius 3 mm.
        steps.AddRange(FillThenClick(True, True, "10", "5", "30", "20", "3", "btnOK"))
        Assert.Empty(RunDialogCollecting(app, doc, steps))

        Dim cut As Feature = doc.FeatureByName("Cut-Extrude2")
        ' A through-all cut has no ExtDepth dimension, so the lookup returns Nothing.
        Assert.Null(cut.Parameter("ExtDepth"))
        Dim faces = CType(cut.GetFaces(), Object()).Cast(Of Face2).ToList()
        ' Four rounded corners of radius 3 mm, and walls through the whole block (y -80 to 0).
        Dim corners = faces.Where(Function(f) Not f.GetSurface().IsPlane()).ToList()
        ' Planar faces are the walls; the non-planar ones counted here are the rounded corners.
        Assert.Equal(4, corners.Count)
        For Each c As Face2 In corners
            Dim b() As Double = c.GetBox()
            Assert.Equal(0.006, b(3) - b(0), 9)
        Next
        For Each f As Face2 In faces
            Dim b() As Double = f.GetBox()
            Assert.Equal(-0.08, b(1), 9)
            Assert.Equal(0.0, b(4), 9)
        Next
        Assert.Equal(0.01, SketchDim(cut, "D1"), 9)
        Assert.Equal(0.005, SketchDim(cut, "D2"), 9)

        ' The next dialog opens with the rounded type and the through-all extent.
        Dim rounded As Boolean, through As Boolean
        ' Run without the message timer, since this dialog is only read and cancelled. The check
        ' is the same as the first pick step's, so the states are read once the dialog is up and
        ' waiting for a face.
        RunDialog(app, doc, {Ui.Step(Function() Dlg() IsNot Nothing AndAlso Chk("chkSelectFace").Checked,
                                     Sub()
                                         rounded = Chk("chkRectRounded").Checked
                                         through = Ui.Ctl(Of RadioButton)(Dlg(), "rdThrough").Checked
                                         Ui.Ctl(Of Button)(Dlg(), "btnCancel").PerformClick()
                                     End Sub)})
        Assert.True(rounded)
        Assert.True(through)
    End Sub

    <Fact>
    Public Sub PreviewFollowsTheOffsetsAndTheExtent()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = BlockFace(doc, 4)
        Dim box As String = "  (preview) Body box "
        Dim steps = PickSteps(app, face, FaceEdge(face, 0), FaceEdge(face, 1))
        ' The fill alone, with no button pressed, so the dialog stays open while the preview is
        ' watched.
        steps.Add(FillStep(False, False, "10", "5", "30", "20", "8"))
        ' Each change shows the preview box where the cut will go (the block's face is at z 0).
        steps.Add(Ui.Step(Function() Previews(app).SequenceEqual({box & "(0.01,-0.075,-0.008)-(0.04,-0.055,0)"}), Sub() Txt("txtDist2").Text = "15"))
        ' Each check compares the full string, leading spaces included, and wants exactly one
        ' line. The first wants the blind-cut box: x 0.01 to 0.04, y -0.075 to -0.055, z from
        ' -0.008 up to the face. Raising the Y offset from 5 to 15 mm moves both y values up by
        ' 0.01, to -0.065 and -0.045, and leaves x and z alone.
        steps.Add(Ui.Step(Function() Previews(app).SequenceEqual({box & "(0.01,-0.065,-0.008)-(0.04,-0.045,0)"}), Sub() Ui.Ctl(Of RadioButton)(Dlg(), "rdThrough").PerformClick()))
        Dim followed As Boolean
        ' Through all takes the bottom of the box from -0.008 to -0.05.
        steps.Add(Ui.Step(Function() Previews(app).SequenceEqual({box & "(0.01,-0.065,-0.05)-(0.04,-0.045,0)"}), Sub()
                                                                                                                   ' followed is set only in the action that cancels,
                                                                                                                   ' so it is true only once this last preview has been
                                                                                                                   ' seen.
                                                                                                                   followed = True
                                                                                                                   Ui.Ctl(Of Button)(Dlg(), "btnCancel").PerformClick()
                                                                                                               End Sub))
        Assert.Empty(RunDialogCollecting(app, doc, steps))
        Assert.True(followed)
    End Sub

    <Fact>
    Public Sub CancelLeavesThePartAsItWas()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim before As String = Path.GetTempFileName(), after As String = Path.GetTempFileName()
        ' Saved before any step, so the whole file can be compared with one saved after Cancel.
        doc.SaveAs(before)
        Dim face As Face2 = BlockFace(doc, 4)
        Dim steps = PickSteps(app, face, FaceEdge(face, 0), FaceEdge(face, 1))
        Dim previewed As Boolean
        ' Rounded, blind, radius 3 mm, ending with Cancel instead of OK.
        Dim fill = FillThenClick(True, False, "10", "5", "30", "20", "3", "btnCancel")
        steps.Add(fill(0))
        ' The fill's two steps are split so the preview count can be read between the fill and the
        ' Cancel press, while the dialog is still open; the press itself is still done by the
        ' second step's action.
        steps.Add(Ui.Step(fill(1).Item1, Sub()
                                             previewed = Previews(app).Length = 1
                                             fill(1).Item2.Invoke()
                                         End Sub))
        Assert.Empty(RunDialogCollecting(app, doc, steps))
        Assert.True(previewed)
        ' Once the dialog has closed, no preview line may remain.
        Assert.Empty(Previews(app))
        doc.SaveAs(after)
        ' Equal text means Cancel removed the preview and added no feature.
        Assert.Equal(File.ReadAllText(before), File.ReadAllText(after))
    End Sub

    <Fact>
    Public Sub CutoutStartingOffTheFaceGivesTheToolsMessage()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = BlockFace(doc, 4)
        Dim steps = PickSteps(app, face, FaceEdge(face, 0), FaceEdge(face, 1))
        ' The X edge is 100 mm long.
        steps.AddRange(FillThenClick(False, False, "120", "5", "30", "20", "8", "btnOK"))
        ' The dialog stays open for a correction: the X reference can be picked again.
        Dim picked As Boolean, repicked As Boolean
        ' Runs once no message box is open after the OK press. The dialog is then still open, and
        ' checking the X box starts the X pick again.
        steps.Add(Ui.Step(Function() MessageText() Is Nothing, Sub() Chk("chkDir1").CheckState = CheckState.Checked))
        steps.Add(Ui.Step(Function() Chk("chkDir1").Checked, Sub()
                                                                 ' The same X edge is picked a second time.
                                                                 app.Frame().Pick(FaceEdge(face, 0))
                                                                 picked = True
                                                             End Sub))
        steps.Add(Ui.Step(Function() picked, Sub()
                                                 ' The X box clearing after the pick shows that the
                                                 ' new pick was taken.
                                                 repicked = Not Chk("chkDir1").Checked
                                                 Ui.Ctl(Of Button)(Dlg(), "btnCancel").PerformClick()
                                             End Sub))
        ' Exactly one message is shown, and no cut is made.
        Assert.Equal({"The feature is outside the manifold."}, RunDialogCollecting(app, doc, steps))
        Assert.True(repicked)
        Assert.Null(doc.FeatureByName("Cut-Extrude2"))
    End Sub

    <Fact>
    Public Sub ReferenceEdgeOffTheFaceIsRefused()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = BlockFace(doc, 4)
        ' An edge along X of the bottom face (index 5), which is not an edge of the picked top
        ' face.
        Dim offFace As Edge = FaceEdge(BlockFace(doc, 5), 0)
        ' Take(3) keeps the face pick, the check of the X box and the pick of the off-face edge;
        ' edgeY is never reached, hence Nothing.
        Dim steps = PickSteps(app, face, offFace, Nothing).Take(3).ToList()
        Dim stillPicking As Boolean
        ' The step waits for an empty selection after the refused pick; the X box still being
        ' checked means the dialog is still waiting for an X edge.
        steps.Add(Ui.Step(Function() doc.SelectionManager.GetSelectedObjectCount() = 0, Sub()
                                                                                            stillPicking = Chk("chkDir1").Checked
                                                                                            Ui.Ctl(Of Button)(Dlg(), "btnCancel").PerformClick()
                                                                                        End Sub))
        Assert.Equal({"Select a valid linear edge."}, RunDialogCollecting(app, doc, steps))
        Assert.True(stillPicking)
    End Sub

    <Fact>
    Public Sub ReferenceEdgesMustBeAtRightAngles()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = BlockFace(doc, 4)
        ' The top face's edges whose X changes, that is, its two parallel edges along X, given as
        ' both the X and the Y reference.
        Dim alongX = CType(face.GetEdges(), Object()).Cast(Of Edge).Where(Function(e) Math.Abs(e.GetCurveParams2()(3) - e.GetCurveParams2()(0)) > 0.000001).ToList()
        Dim steps = PickSteps(app, face, alongX(0), alongX(1))
        steps.AddRange(FillThenClick(False, False, "10", "5", "30", "20", "8", "btnOK"))
        Dim messages As List(Of String) = RunDialogCollecting(app, doc, steps)
        ' The message may come more than once, but every one must be this text, and no cut may be
        ' made.
        Assert.NotEmpty(messages)
        Assert.All(messages, Sub(m) Assert.Equal("Select two valid references.", m))
        Assert.Null(doc.FeatureByName("Cut-Extrude2"))
    End Sub

    <Fact>
    Public Sub CurvedFaceIsRefused()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' The first non-planar face of RevCut1 serves as the curved face.
        Dim curved As Face2 = CType(doc.FeatureByName("RevCut1").GetFaces(), Object()).Cast(Of Face2).First(Function(f) Not f.GetSurface().IsPlane())
        ' edgesOpen starts True, so the check below fails unless the step ran and found the X box
        ' disabled.
        Dim stillPicking As Boolean, edgesOpen As Boolean = True
        ' Only the face pick step is kept; the edge picks are never reached.
        Dim steps = PickSteps(app, curved, Nothing, Nothing).Take(1).ToList()
        steps.Add(Ui.Step(Function() doc.SelectionManager.GetSelectedObjectCount() = 0, Sub()
                                                                                            stillPicking = Chk("chkSelectFace").Checked
                                                                                            edgesOpen = Chk("chkDir1").Enabled
                                                                                            Ui.Ctl(Of Button)(Dlg(), "btnCancel").PerformClick()
                                                                                        End Sub))
        Assert.Equal({"Select a planar face."}, RunDialogCollecting(app, doc, steps))
        Assert.True(stillPicking)
        Assert.False(edgesOpen)
    End Sub
End Class
