Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes

' The maker's cavity library on the example part (RevCut1 and RevCut2: one footprint whose parent
' is RevCut1; Cut-Extrude1: a slot; an engraving of RevCut1), and part 002's cavity pick started as
' the add-in starts it: Utility.SelectObject(Cavity, ...).
Public Class CavityTests
    ''' <summary>
    ''' This is the id of RevCut1 in the example part. It is compared with CavityID and used for the
    ''' lookups by GUID.
    ''' </summary>
    Private Const GuidRevCut1 As String = "{11111111-1111-1111-1111-111111111111}"

    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        ' The path climbs four folders up from the test binaries to reach example/parts/block.xml,
        ' which every test opens anew.
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    ''' <summary>
    ''' Each call builds a new CavityData from the part, so a value read after a change comes from
    ''' the part and not from an object that was kept. The unit defaults to millimetres.
    ''' </summary>
    Private Shared Function Read(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal name As String, Optional ByVal unit As swLengthUnit_e = swLengthUnit_e.swMM) As CavityData
        Dim cavity As New CavityData(app, doc.FeatureByName(name), doc, unit)
        ' A cavity that fails to prepare fails the test here, before any value is read.
        Assert.True(cavity.PrepareCavityForRead())
        Return cavity
    End Function

    Private Shared Function Centre(ByVal cavity As CavityData) As Double()
        Dim p As MathPoint = Nothing
        ' CavityCenterModelCord fills the point by reference and returns whether it succeeded. The
        ' point is in model metres, whatever the unit.
        Assert.True(cavity.CavityCenterModelCord(p))
        Return p.ArrayData
    End Function

    ''' <summary>
    ''' The offsets are in metres. Example: a centre of (0.03, 0, -0.02) shifted by (0.01, 0, 0.005)
    ''' gives (0.04, 0, -0.015), the value the move test expects back.
    ''' </summary>
    Private Shared Function Shifted(ByVal app As SldWorks, ByVal p() As Double, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double) As MathPoint
        Return CType(app.GetMathUtility(), MathUtility).CreatePoint(New Double() {p(0) + dx, p(1) + dy, p(2) + dz})
    End Function

    ''' <summary>
    ''' Only the first three components are compared, each to 9 decimals. The actual value arrives
    ''' as an Object, such as ArrayData, and is converted to Double().
    ''' </summary>
    Private Shared Sub Near(ByVal expected() As Double, ByVal actual As Object)
        Dim a() As Double = actual
        For k As Integer = 0 To 2
            Assert.Equal(expected(k), a(k), 9)
        Next
    End Sub

    Private Shared Function Param(ByVal doc As ModelDoc2, ByVal attributeName As String, ByVal name As String) As String
        ' The attribute is found as a feature by its name, for example "CavityAttribute-RevCut1",
        ' and the named parameter is read as text.
        Return CType(doc.FeatureByName(attributeName), Attribute).GetParameter(name).GetStringValue()
    End Function

    Private Shared Function DimValue(ByVal doc As ModelDoc2, ByVal fullName As String) As Double
        ' The system value of the dimension is in metres, so 40 mm reads back as 0.04.
        Return CType(CType(doc.Parameter(fullName), Dimension).GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, Nothing), Double())(0)
    End Function

    Private Shared Function Colour(ByVal doc As ModelDoc2, ByVal name As String) As Double()
        ' The call is late bound. RevCut2's result is Nothing once its highlight is gone, as the
        ' colour test expects.
        Return CObj(doc.FeatureByName(name)).GetMaterialPropertyValues2(swInConfigurationOpts_e.swThisConfiguration, Nothing)
    End Function

    ' ---- CavityData ----

    <Fact>
    Public Sub ReadGivesTheCavityFromItsFeatureInTheConstructorsUnit()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim cavity As CavityData = Read(app, doc, "RevCut1")
        Assert.Equal(GuidRevCut1, cavity.CavityID)
        Assert.Equal("PORT", cavity.CavityType)
        Assert.Equal("A", cavity.FaceLocation)
        Assert.True(cavity.IsFootPrint)
        ' The centre is in metres even though the cavity was read in millimetres.
        Near({0.03, 0, -0.02}, Centre(cavity))
        Dim axis As MathVector = Nothing
        cavity.CavityAxis(axis)
        Near({0, -1, 0}, axis.ArrayData)
        Dim face As Face2 = Nothing
        cavity.GetCavityFace(face)
        ' The cavity face must be the very same Face2 object as face 2 of the block, not just an
        ' equal one.
        Assert.Same(CType(doc.FeatureByName("Boss-Extrude1").GetFaces(), Object())(2), face)
        ' Sizes come back in the constructor's unit, so the diameter reads as 12 and not 0.012.
        Assert.Equal(12.0, cavity.GetCircleDia(0), 9)
        ' The location sketch's Depth1 (20 mm from the face) wins over the attribute's copy and
        ' is kept from the bottom of circle 0 (4 mm).
        Assert.Equal(16.0, cavity.GetCircleDepth(1), 9)
        ' The drill index is a Short, so it is compared with 12S.
        Assert.Equal(12S, cavity.GetDrillIndex())
        Assert.Equal(30.0, CDbl(cavity.GetDrillDepth()), 9)
        Assert.Equal(5.0, CDbl(cavity.GetDrillDia()), 9)
        Assert.Equal(20.0, cavity.GetMinDrillDepth(), 9)
        Assert.Equal("NetP", cavity.GetPortNetName(1))
        Assert.Equal(5.0, CDbl(cavity.GetPortDiameter(1)), 9)
        ' The same cavity read in inches gives its 30 mm drill depth as 30 / 25.4, about 1.1811.
        Assert.Equal(30.0 / 25.4, CDbl(Read(app, doc, "RevCut1", swLengthUnit_e.swINCHES).GetDrillDepth()), 9)
    End Sub

    <Fact>
    Public Sub MoveCavitySetsItsLocationAndItsFacesFollow()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim face As Face2 = CType(doc.FeatureByName("RevCut1").GetFaces(), Object())(0)
        Dim box() As Double = face.GetBox()
        Dim cavity As CavityData = Read(app, doc, "RevCut1")
        ' The move is +10 mm in x and +5 mm in z.
        cavity.MoveCavity(Shifted(app, Centre(cavity), 0.01, 0, 0.005))
        Near({0.04, 0, -0.015}, Centre(Read(app, doc, "RevCut1")))
        Dim moved() As Double = face.GetBox()
        ' Faces taken before the move are moved in place: box(0) is xmin and box(2) is zmin, and
        ' both shift by the same amounts as the centre.
        Assert.Equal(box(0) + 0.01, moved(0), 9)
        Assert.Equal(box(2) + 0.005, moved(2), 9)
    End Sub

    <Fact>
    Public Sub FootprintMembersMoveWithTheirParentCavityOnly()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' A member of the footprint moves alone.
        Dim member As CavityData = Read(app, doc, "RevCut2")
        ' RevCut2 starts at x = 0.06, so a 5 mm move gives 0.065. RevCut1, its parent, stays where
        ' it was.
        member.MoveCavity(Shifted(app, Centre(member), 0.005, 0, 0))
        Near({0.065, 0, -0.03}, Centre(Read(app, doc, "RevCut2")))
        Near({0.03, 0, -0.02}, Centre(Read(app, doc, "RevCut1")))
        ' The parent takes the members along; the slot, in no footprint, stays.
        Dim parent As CavityData = Read(app, doc, "RevCut1")
        ' The parent moves by (-10 mm, 0, +2 mm). RevCut1 goes from (0.03, -0.02) to (0.02,
        ' -0.018) in x and z, and RevCut2 follows from (0.065, -0.03) to (0.055, -0.028).
        parent.MoveCavity(Shifted(app, Centre(parent), -0.01, 0, 0.002))
        Near({0.02, 0, -0.018}, Centre(Read(app, doc, "RevCut1")))
        Near({0.055, 0, -0.028}, Centre(Read(app, doc, "RevCut2")))
        Near({0.07, -0.03, 0}, Centre(Read(app, doc, "Cut-Extrude1")))
    End Sub

    <Fact>
    Public Sub MoveForTheBlockToolsTakesTheCavitysEngravingAlong()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' The engravings are gathered in millimetres before the move and handed to it.
        Dim engravings As Collection = New LayoutVariables(app, doc).GetEmbossTextCollection(app, doc, swLengthUnit_e.swMM)
        Dim text As Sketch = doc.FeatureByName("Sketch5")
        ' The sketch point object is kept, and its X and Y are read again after the move. The
        ' assertions therefore see it moved in place.
        Dim before As SketchPoint = CType(text.GetSketchPoints(), Object())(0)
        Dim x As Double = before.X, y As Double = before.Y
        Dim cavity As CavityData = Read(app, doc, "RevCut1")
        cavity.MoveCavityStretchAndModifyBlock(Shifted(app, Centre(cavity), 0.01, 0, 0), engravings, True)
        ' Sketch5 lies on the +Y face with its x along the model's x.
        Assert.Equal(x + 0.01, before.X, 9)
        Assert.Equal(y, before.Y, 9)
    End Sub

    <Fact>
    Public Sub DepthChangesGoToTheCutAndTheAttribute()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim cavity As CavityData = Read(app, doc, "RevCut1")
        ' Both depths are given in millimetres, the unit the cavity was read in.
        cavity.SetDrillDepth(40)
        cavity.SetCircleDepth(1, 25)
        ' The part is rebuilt before the dimensions are read back.
        doc.EditRebuild3()
        Assert.Equal(0.04, DimValue(doc, "Depth12@Sketch2"), 9)
        ' The 25 mm circle depth is stored in the sketch as 29 mm, which is 25 mm plus the 4 mm of
        ' circle 0's bottom. The attribute keeps the plain 25 mm (0.025) instead.
        Assert.Equal(0.029, DimValue(doc, "Depth1@Sketch2"), 9)
        Assert.Equal(0.04, CDbl(Param(doc, "CavityAttribute-RevCut1", "Circle12Depth")), 9)
        Assert.Equal(0.025, CDbl(Param(doc, "CavityAttribute-RevCut1", "Circle1Depth")), 9)
        ' A new read gives back 25 mm, which mirrors the 20 − 4 = 16 mm read in the first test.
        Dim again As CavityData = Read(app, doc, "RevCut1")
        Assert.Equal(40.0, CDbl(again.GetDrillDepth()), 9)
        Assert.Equal(25.0, again.GetCircleDepth(1), 9)
    End Sub

    <Fact>
    Public Sub SlotDepthIsTheCutsOwnDimension()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' The slot's 9 mm goes straight into D1 of the cut as 0.009 m, with no offset.
        Read(app, doc, "Cut-Extrude1").SetCircleDepth(0, 9)
        Assert.Equal(0.009, DimValue(doc, "D1@Cut-Extrude1"), 9)
        Assert.Equal(9.0, Read(app, doc, "Cut-Extrude1").GetCircleDepth(0), 9)
    End Sub

    <Fact>
    Public Sub WritingAValueTheAttributeLacksRemakesTheAttribute()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' RevCut2's attribute holds no FaceLocation: the read finds "A" from the block face.
        Dim cavity As CavityData = Read(app, doc, "RevCut2")
        Assert.Equal("A", cavity.FaceLocation)
        ' For RevCut2 the drill depth is stored as Circle0Depth. The write also puts the
        ' FaceLocation found on read into the remade attribute, and the id is kept.
        cavity.SetDrillDepth(22)
        Assert.Equal("A", Param(doc, "CavityAttribute-RevCut2", "FaceLocation"))
        Assert.Equal(0.022, CDbl(Param(doc, "CavityAttribute-RevCut2", "Circle0Depth")), 9)
        Dim again As CavityData = Read(app, doc, "RevCut2")
        Assert.Equal("{22222222-2222-2222-2222-222222222222}", again.CavityID)
        Assert.Equal(22.0, CDbl(again.GetDrillDepth()), 9)
    End Sub

    ' ---- LayoutVariables ----

    <Fact>
    Public Sub CollectionsFindTheCavitiesOfThePart()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim layout As New LayoutVariables(app, doc)
        ' The names are joined in the order the collection holds them.
        Dim names As Func(Of Collection, String) = Function(c) String.Join(",", c.Cast(Of CavityData).Select(Function(d) d.swFeature.Name))
        ' All cavities include the slot, Cut-Extrude1. The cavities-only collection leaves it out.
        Assert.Equal("RevCut1,RevCut2,Cut-Extrude1", names(layout.GetAllCavityDataCollection(app, doc, swLengthUnit_e.swMM)))
        Assert.Equal("RevCut1,RevCut2", names(layout.GetCavitiesOnlyCollection(app, doc, swLengthUnit_e.swMM, False)))
        ' Looking up by GUID gives the Feature itself, the same object that FeatureByName returns.
        Assert.Same(doc.FeatureByName("RevCut1"), layout.GetCavityWithGUID(app, GuidRevCut1))
        Assert.Equal("PORT", layout.GetCavityDataWithGUID(app, doc, GuidRevCut1).CavityType)
    End Sub

    <Fact>
    Public Sub SuppressingTheFootprintsParentSuppressesTheFootprint()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim layout As New LayoutVariables(app, doc)
        ' Suppressing RevCut1 also suppresses RevCut2, its footprint member.
        layout.SuppressUnSuppressCavityOrFP(app, doc.FeatureByName("RevCut1"), True)
        Assert.True(CType(doc.FeatureByName("RevCut2").IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, Nothing), Boolean())(0))
        ' With False the suppressed cavities are left out, which here leaves none. With True both
        ' are counted.
        Assert.Equal(0, layout.GetCavitiesOnlyCollection(app, doc, swLengthUnit_e.swMM, False).Count)
        Assert.Equal(2, layout.GetCavitiesOnlyCollection(app, doc, swLengthUnit_e.swMM, True).Count)
        ' Unsuppressing the parent brings both cavities back into the unsuppressed collection.
        layout.SuppressUnSuppressCavityOrFP(app, doc.FeatureByName("RevCut1"), False)
        Assert.Equal(2, layout.GetCavitiesOnlyCollection(app, doc, swLengthUnit_e.swMM, False).Count)
    End Sub

    <Fact>
    Public Sub AnInchPartGivesUnitPrecisionAndSizeInInches()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        doc.Extension.SetUserPreferenceInteger(47, 0, swLengthUnit_e.swINCHES)
        doc.Extension.SetUserPreferenceInteger(49, 0, 3)
        Dim layout As New LayoutVariables(app, doc)
        Assert.Equal(swLengthUnit_e.swINCHES, layout.getMDToolsUnitOfMeasurement(app, doc, True))
        Assert.Equal("INCH", layout.GetDatabaseUnit(app, doc))
        Assert.Equal(3, layout.GetCurrentPrecision(app, doc, VESTReadCavityData985.PrecisionType.LocationPrecision))
        Dim l, w, h, mal, maw, mah As Double
        layout.GetManifoldSize(app, doc, l, w, h, mal, maw, mah)
        ' The block is 100 × 50 × 80 mm, so in inches it is about 3.937 × 1.969 × 3.150. These are
        ' compared to 6 decimals.
        Assert.Equal(100 / 25.4, l, 6)
        Assert.Equal(50 / 25.4, w, 6)
        Assert.Equal(80 / 25.4, h, 6)
        ' No unit is passed here, yet the 12 mm diameter comes back in inches, about 0.4724.
        Assert.Equal(12 / 25.4, layout.GetCavityDataWithGUID(app, doc, GuidRevCut1).GetCircleDia(0), 6)
    End Sub

    <Fact>
    Public Sub HighlightTakenOffGivesTheCavityItsColourBack()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' Colouring by type first gives RevCut1 a colour of its own, whose green component is
        ' 170/255. This is the colour the highlight must restore.
        Call New VESTColorCavity985.Coloring(app, doc, swLengthUnit_e.swMM).ColorCavityWithCavityObject(doc.FeatureByName("RevCut1"), "", Nothing, Nothing, True)
        Dim typeColour() As Double = Colour(doc, "RevCut1")
        Assert.Equal(170 / 255.0, typeColour(1), 6)
        Dim layout As New LayoutVariables(app, doc)
        layout.HighLightCavity(app, doc.FeatureByName("RevCut1"), True)
        ' With both highlighted, the two share one colour, and it differs from the type colour.
        layout.HighLightCavity(app, doc.FeatureByName("RevCut2"), True)
        Assert.NotEqual(typeColour, Colour(doc, "RevCut1"))
        Assert.Equal(Colour(doc, "RevCut1"), Colour(doc, "RevCut2"))
        layout.HighLightCavity(app, doc.FeatureByName("RevCut1"), False)
        layout.HighLightCavity(app, doc.FeatureByName("RevCut2"), False)
        ' Taking the highlight off gives RevCut1 its type colour back. RevCut2, which had no
        ' colour before, has none again.
        Assert.Equal(typeColour, Colour(doc, "RevCut1"))
        Assert.Null(Colour(doc, "RevCut2"))
    End Sub

    ' ---- part 002: SelectObject(Cavity) ----

    ' SelectObject for a cavity while the steps drive its dialog. Several: asks for the footprint
    ' box, which only the several-cavity dialog has.
    Private Shared Function SelectCavity(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal several As Boolean, ByVal rotate As Boolean,
                                         ByRef footprint As Boolean, ByRef angle As String, ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action)) As Object
        ' Ui.Drive gets the steps before SelectObject is called, so they are in place while its
        ' dialog is up.
        Ui.Drive(steps)
        Dim selector As New VESTSelect985.Utility(app, doc, swLengthUnit_e.swMM)
        Dim command As Short = If(rotate, 1S, 0S)
        Return selector.SelectObject(VESTSelect985.Utility.SelectionObject.Cavity, Nothing, several, rotate, footprint, angle, command)
    End Function

    ' A click in the stand-in's window once the dialog has taken the last one.
    Private Shared Function PickStep(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal entity As Object) As Tuple(Of Func(Of Boolean), Action)
        ' Each step is a pair: a condition that is waited for, then an action. The empty selection
        ' shows that the dialog has taken the previous pick before the next one is made.
        Return Ui.Step(Function() doc.SelectionManager.GetSelectedObjectCount() = 0, Sub() app.Frame().Pick(entity))
    End Function

    Private Shared Function Shown(ByVal name As String) As Tuple(Of Func(Of Boolean), Action)
        ' This step only waits for the named form and does nothing once it is there.
        Return Ui.Step(Function() Ui.OpenForm(name) IsNot Nothing, Sub()
                                                                     End Sub)
    End Function

    ' Once the dialog has taken the last click.
    Private Shared Function Press(ByVal doc As ModelDoc2, ByVal form As String, ByVal button As String) As Tuple(Of Func(Of Boolean), Action)
        ' The button is clicked only after the last pick is taken, the form is open and the button
        ' is enabled. Pressing any earlier would act on an unfinished dialog.
        Return Ui.Step(Function() doc.SelectionManager.GetSelectedObjectCount() = 0 AndAlso Ui.OpenForm(form) IsNot Nothing AndAlso Ui.Ctl(Of Button)(Ui.OpenForm(form), button).Enabled,
                       Sub() Ui.Ctl(Of Button)(Ui.OpenForm(form), button).PerformClick())
    End Function

    Private Shared Function Tick(ByVal form As String, ByVal box As String) As Tuple(Of Func(Of Boolean), Action)
        ' The box is set to Checked through CheckState, as a user's click would set it.
        Return Ui.Step(Function() Ui.OpenForm(form) IsNot Nothing, Sub() Ui.Ctl(Of CheckBox)(Ui.OpenForm(form), box).CheckState = CheckState.Checked)
    End Function

    Private Shared Function FaceOf(ByVal doc As ModelDoc2, ByVal feature As String, ByVal index As Integer) As Face2
        ' The index is a position in the feature's face list, for example 0 for the first face of
        ' RevCut1.
        Return CType(doc.FeatureByName(feature).GetFaces(), Object())(index)
    End Function

    <Fact>
    Public Sub OneCavityIsPickedByItsFace()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim footprint As Boolean, angle As String = ""
        Dim picked As Object = SelectCavity(app, doc, False, False, footprint, angle,
                                            Shown("frmSelectCavity"), PickStep(app, doc, FaceOf(doc, "RevCut1", 0)))
        ' A single-cavity pick returns the Feature itself, not a Collection.
        Assert.Same(doc.FeatureByName("RevCut1"), picked)
        ' The highlight of the pick is taken off again.
        Assert.Null(Colour(doc, "RevCut1"))
    End Sub

    <Fact>
    Public Sub APickThatIsNoCavityIsIgnored()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim footprint As Boolean, angle As String = ""
        ' A face of the block and the block feature itself are both ignored. The slot is the first
        ' cavity picked, so it is what comes back.
        Dim picked As Object = SelectCavity(app, doc, False, False, footprint, angle,
                                            Shown("frmSelectCavity"), PickStep(app, doc, FaceOf(doc, "Boss-Extrude1", 0)),
                                            PickStep(app, doc, doc.FeatureByName("Boss-Extrude1")), PickStep(app, doc, doc.FeatureByName("Cut-Extrude1")))
        Assert.Same(doc.FeatureByName("Cut-Extrude1"), picked)
    End Sub

    <Fact>
    Public Sub RotateFootprintGivesTheTypedAngle()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim footprint As Boolean, angle As String = ""
        ' After the pick, the angle is typed only once OK is enabled. OK is then pressed, and the
        ' angle comes back by reference as the text "45".
        Dim picked As Object = SelectCavity(app, doc, False, True, footprint, angle,
                                            Shown("frmSelectCavity"), PickStep(app, doc, doc.FeatureByName("RevCut1")),
                                            Ui.Step(Function() Ui.Ctl(Of Button)(Ui.OpenForm("frmSelectCavity"), "cmdOK").Enabled,
                                                    Sub() Ui.Ctl(Of TextBox)(Ui.OpenForm("frmSelectCavity"), "TxtRotationAngle").Text = "45"),
                                            Press(doc, "frmSelectCavity", "cmdOK"))
        Assert.Same(doc.FeatureByName("RevCut1"), picked)
        Assert.Equal("45", angle)
    End Sub

    <Fact>
    Public Sub SeveralCavitiesArePickedWithTheFootprintBox()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim footprint As Boolean, angle As String = ""
        ' Several-cavity mode: chkCavity is ticked first. The block face picked in the middle is
        ' ignored, and the footprint box is ticked just before OK.
        Dim picked As Object = SelectCavity(app, doc, True, False, footprint, angle,
                                            Tick("frmSelectMultipleCavities", "chkCavity"),
                                            PickStep(app, doc, FaceOf(doc, "RevCut1", 0)), PickStep(app, doc, FaceOf(doc, "Boss-Extrude1", 2)),
                                            PickStep(app, doc, doc.FeatureByName("Cut-Extrude1")),
                                            Tick("frmSelectMultipleCavities", "ChkSelectFP"), Press(doc, "frmSelectMultipleCavities", "cmdOK"))
        ' The collection keeps the order of the picks, and footprint reports the ticked box.
        Assert.Equal({"RevCut1", "Cut-Extrude1"}, CType(picked, Collection).Cast(Of Feature).Select(Function(f) f.Name).ToArray())
        Assert.True(footprint)
        Assert.Null(Colour(doc, "RevCut1"))
    End Sub

    <Fact>
    Public Sub ASecondClickOnAListedCavityTakesItOff()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim footprint As Boolean, angle As String = ""
        ' RevCut1 is picked, then RevCut2, then RevCut1 again. The second click takes RevCut1 off
        ' the list, so only RevCut2 is left.
        Dim picked As Object = SelectCavity(app, doc, True, False, footprint, angle,
                                            Tick("frmSelectMultipleCavities", "chkCavity"),
                                            PickStep(app, doc, FaceOf(doc, "RevCut1", 0)), PickStep(app, doc, doc.FeatureByName("RevCut2")),
                                            PickStep(app, doc, doc.FeatureByName("RevCut1")), Press(doc, "frmSelectMultipleCavities", "cmdOK"))
        Assert.Equal({"RevCut2"}, CType(picked, Collection).Cast(Of Feature).Select(Function(f) f.Name).ToArray())
        Assert.False(footprint)
        Assert.Null(Colour(doc, "RevCut1"))
    End Sub
End Class
