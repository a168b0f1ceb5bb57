Imports System.IO
Imports System.Xml.Linq
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports RalvaTia

' 001's StretchManifold, started as the add-in starts it: StretchManifold.GetInstance(app, doc,
' face, code).Show(), or through 001's frmSelectFace; the arrow is dragged through the stand-in's
' Frame.Drag, and the part is read back from what it saves.
Public Class StretchManifoldTests
    ''' <summary>
    ''' Makes the host window visible before opening, because the tests read the arrow panel and the
    ''' preview list from its frame. The block part is found four directories above the test
    ''' binaries' base directory.
    ''' </summary>
    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        app.Visible = True
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    Private Shared Function BlockFace(ByVal doc As ModelDoc2, ByVal side As String) As Face2
        ' Of the faces of Boss-Extrude1, takes the first one that CommonFunctions.DecideFaceSide
        ' labels with the given letter. First throws if no face has that label.
        Return CType(doc.FeatureByName("Boss-Extrude1").GetFaces(), Object()).Cast(Of Face2).First(Function(f) CommonFunctions.DecideFaceSide(f) = side)
    End Function

    ''' <summary>
    ''' Looks the dialog up again on every call, so step conditions see whether StretchManifold is
    ''' visible at that moment. Nothing means the dialog is closed or not yet shown.
    ''' </summary>
    Private Shared Function Dialog() As Form
        Return Ui.OpenForm("StretchManifold")
    End Function

    Private Shared Function Txt() As TextBox
        ' Searches nested containers too. It fails if the dialog is not open, so it is only called
        ' from steps that run after a Dialog() check has passed.
        Return Ui.Ctl(Of TextBox)(Dialog(), "txtFinalDimension")
    End Function

    ''' <summary>
    ''' Returns the click as a delegate so it can be passed straight in as a step's action. The
    ''' button is looked up when the click runs, not when this is called.
    ''' </summary>
    Private Shared Function Click(ByVal button As String) As Action
        Return Sub() Ui.Ctl(Of Button)(Dialog(), button).PerformClick()
    End Function

    ' Runs the steps from inside the tools' message loop until no tool dialog is left open.
    Private Shared Sub RunUntilClosed(ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        ' Drive only starts timers and returns at once. The steps then fire from the messages
        ' pumped by this loop and by any loops the dialogs run.
        Ui.Drive(steps)
        ' The frame is left out of the check because it stays open for the whole test. Without
        ' that, this loop would never end.
        Do While Application.OpenForms.Cast(Of Form).Any(Function(x) x.Visible AndAlso TypeOf x IsNot Frame)
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    Private Shared Sub Stretch(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal side As String, ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        ' The resource manager is set before GetInstance, and Show is modeless, so the dialog is
        ' driven only by the pumped loop that follows.
        StretchManifold.SetResourceManager(New VestLocalization.ResManager())
        StretchManifold.GetInstance(app, doc, BlockFace(doc, side), "1000").Show()
        RunUntilClosed(steps)
    End Sub

    ' What the graphics area shows: the drag arrow's length (Nothing when no arrow is shown) and
    ' the preview bodies.
    Private Shared Function Arrow(ByVal app As SldWorks) As Decimal?
        ' The arrow is the first frame panel that holds a NumericUpDown, and its value is the
        ' arrow length. A hidden panel is read as no arrow.
        Dim panel As Panel = app.Frame().Controls.OfType(Of Panel)().First(Function(p) p.Controls.OfType(Of NumericUpDown)().Any())
        If Not panel.Visible Then Return Nothing
        Return panel.Controls.OfType(Of NumericUpDown)().First().Value
    End Function

    Private Shared Function Previews(ByVal app As SldWorks) As String()
        ' Keeps only the entries of the frame's first list box that are marked "(preview)". An
        ' empty result after OK or Cancel shows the previews were removed.
        Return app.Frame().Controls.OfType(Of ListBox)().First().Items.Cast(Of Object).Select(Function(i) i.ToString()).Where(Function(s) s.Contains("(preview)")).ToArray()
    End Function

    Private Shared Function Saved(ByVal doc As ModelDoc2) As XElement
        Dim file As String = Path.GetTempFileName()
        ' Reads the part back by saving it to a fresh temporary file and parsing that file as XML.
        ' The assertions never read the live model.
        doc.SaveAs(file)
        Return XDocument.Load(file).Root
    End Function

    Private Shared Function Feat(ByVal part As XElement, ByVal name As String) As XElement
        Return part.Elements("feature").First(Function(f) f.@name = name)
    End Function

    Private Shared Function Num(ByVal part As XElement, ByVal feature As String, ByVal element As String, ByVal name As String, ByVal attr As String) As Double
        ' Parses with the invariant culture so the dot in stored values reads the same on any
        ' machine. It throws if the feature, element or attribute is absent.
        Return Double.Parse(Feat(part, feature).Elements(element).First(Function(e) e.@name = name).Attribute(attr).Value, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Sub SetParam(ByVal doc As ModelDoc2, ByVal attribute As String, ByVal name As String, ByVal v As String)
        CType(CType(doc.FeatureByName(attribute), Feature).GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter(name).SetStringValue2(v, 1, "")
    End Sub

    ' Without allowances the block's sides are stock sides of the example material: for face A
    ' (width 50 and length 100 fixed) the bar sizes give heights 50, 60, 80, 100 and 120.
    Private Shared Sub NoAllowances(ByVal doc As ModelDoc2)
        For Each name As String In {"MachiningAllowanceLength", "MachiningAllowanceWidth", "MachiningAllowanceHeight"}
            ' All three allowances are zeroed on the block's attribute set, so the snap compares
            ' the raw height with the stock heights.
            CType(CType(doc.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1"), Feature).GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter(name).SetDoubleValue2(0, 1, "")
        Next
    End Sub

    <Fact>
    Public Sub LoadShowsTheFaceDimensionArrowAndPreview()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim seen As New List(Of Object)
        Stretch(app, doc, "E",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub()
                                                              ' Values are read once, as soon as the dialog is up,
                                                              ' before any drag. The expected arrow of 0.001 is
                                                              ' the base length that the later tests add the
                                                              ' change to.
                                                              seen.AddRange({Ui.Ctl(Of Label)(Dialog(), "lblSelectedDim").Text, Txt().Text, Arrow(app), String.Join("|", Previews(app)), Ui.Ctl(Of CheckBox)(Dialog(), "chkSnapXSection").Enabled})
                                                              Click("btnCancel")()
                                                          End Sub))
        ' The preview box spans X 0 to 0.1, and face E is its +X end, so "Length" is 100 mm. The
        ' test expects the snap box to be disabled for this face.
        Assert.Equal(New Object() {"Length", "100", CType(0.001D, Decimal?), "  (preview) Body box (0,-0.08,-0.05)-(0.1,0,0)", False}, seen.ToArray())
    End Sub

    <Fact>
    Public Sub DragWritesTheFinalDimensionAndPreview()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim seen As New List(Of String)
        Stretch(app, doc, "E",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() app.Frame().Drag(0.021)),
                Ui.Step(Function() True, Sub()
                                             seen.AddRange({Txt().Text, String.Join("|", Previews(app))})
                                             Click("btnCancel")()
                                         End Sub))
        Assert.Equal({"120", "  (preview) Body box (0,-0.08,-0.05)-(0.12,0,0)"}, seen.ToArray())
    End Sub

    <Fact>
    Public Sub TypingMovesTheArrow()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim seen As New List(Of Decimal?)
        Stretch(app, doc, "E",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() Txt().Text = "130"),
                Ui.Step(Function() True, Sub()
                                             seen.Add(Arrow(app))
                                             Click("btnCancel")()
                                         End Sub))
        ' Typing 130 means a change of 30 mm, so the arrow is expected at 0.001 + 0.030 = 0.031.
        Assert.Equal(0.031D, seen(0))
    End Sub

    <Fact>
    Public Sub SnapTakesTheNextStockSizeAndOkUsesIt()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        NoAllowances(doc)
        Dim text As String = ""
        Stretch(app, doc, "A",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ui.Ctl(Of CheckBox)(Dialog(), "chkSnapXSection").CheckState = CheckState.Checked),
                Ui.Step(Function() True, Sub() app.Frame().Drag(0.011)),
                Ui.Step(Function() True, Sub()
                                             text = Txt().Text
                                             Click("btnOK")()
                                         End Sub))
        Assert.Equal("100", text)
        ' D2 is the Sketch1 dimension that face A drives; after OK it holds the snapped 100 mm as
        ' 0.1.
        Assert.Equal(0.1, Num(Saved(doc), "Sketch1", "dimension", "D2", "value"))
    End Sub

    <Fact>
    Public Sub OkStretchesFaceDAndMovesWhatIsNotOnIt()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Stretch(app, doc, "D",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() app.Frame().Drag(0.021)),
                Ui.Step(Function() True, Click("btnOK")))
        Dim part As XElement = Saved(doc)
        ' For face D the length dimension D1 goes from 100 to 120 mm, the same change as the face
        ' E drag.
        Assert.Equal(0.12, Num(part, "Sketch1", "dimension", "D1", "value"))
        ' The block grows towards -X, then is rebuilt from the origin: the port and its footprint
        ' on A, the slot on B (to the location precision) and the engraving move by 20 mm.
        Assert.Equal({0.05, 0.08, 0.09, 0.05}, {"Sketch2", "Sketch3", "Sketch4", "Sketch5"}.Select(Function(s) Num(part, s, "point", "Point1", "x")).ToArray())
        Assert.NotNull(Feat(part, "RevCut1").Attribute("material"))
        ' OK also records "BlockStretch" as the LastChange parameter of the change identifier
        ' feature.
        Assert.Equal("BlockStretch", Feat(part, "VESTDRAWINGCHANGEIDENTIFIER").Elements("parameter").First(Function(p) p.@name = "LastChange").@value)
        ' After OK the arrow panel is hidden and no preview entries remain.
        Assert.Null(Arrow(app))
        Assert.Empty(Previews(app))
    End Sub

    <Fact>
    Public Sub CancelLeavesThePartAsItWas()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim before As String = Saved(doc).ToString()
        Stretch(app, doc, "D",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() app.Frame().Drag(0.021)),
                Ui.Step(Function() True, Click("btnCancel")))
        ' Compares the whole saved XML text, so any change that Cancel leaves behind fails the
        ' test.
        Assert.Equal(before, Saved(doc).ToString())
        Assert.Null(Arrow(app))
        Assert.Empty(Previews(app))
    End Sub

    <Fact>
    Public Sub PickedFaceEOpensTheStretchAndOkMovesNoCavity()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' A cavity's flat floor faces side A, but is no block face: the pick is ignored.
        Dim floor As Face2 = CType(doc.FeatureByName("RevCut1").GetFaces(), Object())(1)
        ' Becomes true only if the floor pick left the selector open without opening the stretch
        ' dialog.
        Dim waited As Boolean = False
        ' The stretch dialog's Load runs the message loop while the pick opens it: the drag waits
        ' until the pick, and so the Load, has returned.
        Dim loaded As Boolean = False
        frmSelectFace.SetResourceManager(New VestLocalization.ResManager())
        frmSelectFace.GetInstance(app, doc, "1000").Show()
        RunUntilClosed(Ui.Step(Function() Ui.OpenForm("frmSelectFace") IsNot Nothing, Sub()
                                                                                         app.Frame().Pick(floor)
                                                                                         waited = Dialog() Is Nothing AndAlso Ui.OpenForm("frmSelectFace") IsNot Nothing
                                                                                     End Sub),
                       Ui.Step(Function() waited, Sub()
                                                      app.Frame().Pick(BlockFace(doc, "E"))
                                                      loaded = True
                                                  End Sub),
                       Ui.Step(Function() loaded AndAlso Dialog() IsNot Nothing, Sub() app.Frame().Drag(0.021)),
                       Ui.Step(Function() True, Click("btnOK")))
        Assert.True(waited)
        Dim part As XElement = Saved(doc)
        Assert.Equal(0.12, Num(part, "Sketch1", "dimension", "D1", "value"))
        ' Face E grows toward +X, away from the origin, so the points keep their places (0.03,
        ' 0.06, 0.07, 0.03). The face D test expects each of them 0.02 further on.
        Assert.Equal({0.03, 0.06, 0.07, 0.03}, {"Sketch2", "Sketch3", "Sketch4", "Sketch5"}.Select(Function(s) Num(part, s, "point", "Point1", "x")).ToArray())
    End Sub

    <Fact>
    Public Sub EdgeOrCavityFacePickOpensNothing()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim cylinder As Face2 = CType(CType(doc.FeatureByName("RevCut1"), Feature).GetFaces(), Object()).OfType(Of Face2).First()
        Dim edge As Object = CType(BlockFace(doc, "E").GetEdges(), Object())(0)
        ' Starts as true so the assertion also fails if the final step never ran.
        Dim opened As Boolean = True
        frmSelectFace.SetResourceManager(New VestLocalization.ResManager())
        frmSelectFace.GetInstance(app, doc, "1000").Show()
        RunUntilClosed(Ui.Step(Function() Ui.OpenForm("frmSelectFace") IsNot Nothing, Sub() app.Frame().Pick(edge)),
                       Ui.Step(Function() True, Sub() app.Frame().Pick(cylinder)),
                       Ui.Step(Function() True, Sub()
                                                    ' Opening counts as either the stretch dialog
                                                    ' appearing or the selector closing after a pick.
                                                    opened = Dialog() IsNot Nothing OrElse Ui.OpenForm("frmSelectFace") Is Nothing
                                                    ' The selector is cancelled by hand because neither
                                                    ' pick should have closed it. This lets
                                                    ' RunUntilClosed end.
                                                    Ui.Ctl(Of Button)(Ui.OpenForm("frmSelectFace"), "cmdCancel").PerformClick()
                                                End Sub))
        Assert.False(opened)
    End Sub

    ' A plain BH on the stretched face, deeper than 40% of the block, is a through hole: it
    ' follows the block's growth (in the document's unit, not metres).
    <Fact>
    Public Sub ThroughHoleOnTheStretchedFaceStaysThrough()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        SetParam(doc, "CavityAttribute-RevCut2", "FootPrintID", "")
        ' A depth of 0.08 equals the block's current 80 mm height, which is well past the
        ' through-hole threshold.
        SetParam(doc, "CavityAttribute-RevCut2", "Circle0Depth", "0.08")
        Stretch(app, doc, "A",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() Txt().Text = "100"),
                Ui.Step(Function() True, Click("btnOK")))
        Dim part As XElement = Saved(doc)
        Assert.Equal(0.1, Num(part, "Sketch1", "dimension", "D2", "value"))
        ' The hole depth grows by the same 20 mm as the height, from 0.08 to 0.1.
        Assert.Equal(0.1, Num(part, "CavityAttribute-RevCut2", "parameter", "Circle0Depth", "value"))
    End Sub

    ' Snapping past the largest stock size stays at the largest one.
    <Fact>
    Public Sub SnapPastTheLargestStockSizeStaysAtIt()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        NoAllowances(doc)
        Dim text As String = ""
        Stretch(app, doc, "A",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ui.Ctl(Of CheckBox)(Dialog(), "chkSnapXSection").CheckState = CheckState.Checked),
                Ui.Step(Function() True, Sub() app.Frame().Drag(0.101)),
                Ui.Step(Function() True, Sub()
                                             text = Txt().Text
                                             Click("btnCancel")()
                                         End Sub))
        Assert.Equal("120", text)
    End Sub

    ' A drag past the opposite face gives 0 (shown red) and pins the arrow at the old size.
    <Fact>
    Public Sub DragBelowZeroGivesZeroAndPinsTheArrow()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim seen As New List(Of Object)
        Stretch(app, doc, "A",
                Ui.Step(Function() Dialog() IsNot Nothing, Sub()
                                                              ' Read once the drag is over: the handler pumps messages midway.
                                                              app.Frame().Drag(-0.1)
                                                              ' Both the text and its colour are read, because the
                                                              ' zero result is marked only by the red text.
                                                              seen.AddRange({Txt().Text, Txt().ForeColor, Arrow(app)})
                                                              Click("btnCancel")()
                                                          End Sub))
        ' The arrow stays at 0.001 + 0.080, the base plus the old 80 mm height of face A, rather
        ' than following the drag.
        Assert.Equal(New Object() {"0", Drawing.Color.Red, CType(0.081D, Decimal?)}, seen.ToArray())
    End Sub
End Class
