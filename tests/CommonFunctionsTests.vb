Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes
Imports RalvaTia

' CommonFunctions, the public module the add-in's tools call, one purpose group a test, on the
' example block (example/parts/block.xml) in the stand-in host.
Public Class CommonFunctionsTests
    ''' <summary>
    ''' Climbs four folders up from the test's output folder to reach the example part, so the tests
    ''' must run from a folder four levels below the one holding "example". Each test opens its own
    ''' copy of the block.
    ''' </summary>
    Private Shared Function Block(ByVal app As SldWorks) As ModelDoc2
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    ' A drawing of the block: the sheet, then a top view "A" (half scale, moved), a front view
    ' "B" holding a cavity dimension, a right view and a view turned 45 degrees about Y.
    Private Shared Function Drawing(ByVal app As SldWorks) As DrawingDoc
        ' OpenDoc takes a path, so the drawing text is first written to a temporary file.
        Dim file As String = Path.GetTempFileName()
        ' Each transform lists sixteen numbers in the layout of a SolidWorks math transform's
        ' data: a 3x3 rotation, a translation, a scale and three unused values. "Sheet1" comes
        ' first so that GetFirstView returns the sheet, and the model views follow it.
        IO.File.WriteAllText(file,
            "<drawing title=""Draw1"">" &
            "<view name=""Sheet1""/>" &
            "<view name=""A"" transform=""1 0 0 0 0 1 0 -1 0 0.1 0.2 0 0.5 0 0 0""><annotation text=""Block1"" layer=""Notes""/></view>" &
            "<view name=""B"" transform=""1 0 0 0 1 0 0 0 1 0.1 0.05 0 0.5 0 0 0""><annotation text=""12"" layer=""cavitydimension""/></view>" &
            "<view name=""Drawing View3"" transform=""0 0 1 0 1 0 -1 0 0 0 0 0 1 0 0 0""/>" &
            "<view name=""Drawing View4"" transform=""0.70710678 0 0.70710678 0 1 0 -0.70710678 0 0.70710678 0 0 0 1 0 0 0""/>" &
            "</drawing>")
        Dim doc As DrawingDoc = app.OpenDoc(file, swDocumentTypes_e.swDocDRAWING)
        ' The file is deleted right after opening, and the tests go on using the returned document
        ' without it.
        IO.File.Delete(file)
        Return doc
    End Function

    ' An attribute as the add-in makes one: definition, string parameters, instance on its owner
    ' (the document, a feature or a face), then the values.
    Private Shared Function AddAttribute(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal owner As Object, ByVal definition As String, ByVal name As String, ByVal ParamArray nameValue() As String) As SolidWorks.Interop.sldworks.Attribute
        ' Every parameter is added before Register is called, and CreateInstance5 is called only
        ' on the registered definition.
        Dim def As AttributeDef = app.DefineAttribute(definition)
        ' nameValue holds name and value pairs. Even indexes are parameter names and the next
        ' index is that parameter's value. Every parameter is declared as a string. The count must
        ' be even, because the second loop reads nameValue(i + 1).
        For i As Integer = 0 To nameValue.Length - 1 Step 2
            def.AddParameter(nameValue(i), swParamType_e.swParamTypeString, 0, 0)
        Next
        def.Register()
        ' The instance gets the given name and, with swAllConfiguration, applies to every
        ' configuration. The owner may be the document itself, which is how the part-level and
        ' drawing-level attributes below are made.
        Dim att As SolidWorks.Interop.sldworks.Attribute = def.CreateInstance5(doc, owner, name, 0, swInConfigurationOpts_e.swAllConfiguration)
        For i As Integer = 0 To nameValue.Length - 1 Step 2
            ' Values are written only once the instance exists, because GetParameter is called on
            ' the instance, not on the definition.
            att.GetParameter(nameValue(i)).SetStringValue2(nameValue(i + 1), swInConfigurationOpts_e.swAllConfiguration, "")
        Next
        ' The instance is returned so a caller can read a parameter back directly, as the
        ' older-set test does with HoleMachiningID.
        Return att
    End Function

    ' Values written to an attribute's parameters as the add-in stores them.
    Private Shared Sub SetParameters(ByVal doc As ModelDoc2, ByVal attribute As String, ByVal ParamArray nameValue() As String)
        For i As Integer = 0 To nameValue.Length - 1 Step 2
            ' FeatureByName runs again for every pair, so the attribute must already exist in the
            ' block under that feature name, such as "CavityAttribute-RevCut1". Pairs use the same
            ' even and odd layout as in AddAttribute.
            CType(doc.FeatureByName(attribute), SolidWorks.Interop.sldworks.Attribute).GetParameter(nameValue(i)).SetStringValue2(nameValue(i + 1), swInConfigurationOpts_e.swAllConfiguration, "")
        Next
    End Sub

    Private Shared Function Cavity(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal name As String) As CavityData
        ' Each call builds a new CavityData in millimetres. Tests call Cavity again after
        ' SetParameters so that the changed values are read; the velocity test does this after
        ' clearing Port1Diameter.
        Dim c As New CavityData(app, doc.FeatureByName(name), doc, swLengthUnit_e.swMM)
        ' Asserting PrepareCavityForRead here makes a failed read show up at setup rather than as
        ' a wrong value later.
        Assert.True(c.PrepareCavityForRead())
        Return c
    End Function

    <Fact>
    Public Sub FaceFilterLetsOnlyFacesBePickedUntilReset()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        Dim face As Face2 = CType(doc.FeatureByName("Boss-Extrude1"), Feature).GetFaces()(0)
        Dim edge As Edge = face.GetEdges()(0)
        ' Selection-through is switched on first, so the test can watch SetFaceSelectionFilters
        ' turn it off and ResetSelectionFilters turn it back on.
        app.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
        ' The user's own filter list (edges, not applied) comes back with the reset.
        app.SetSelectionFilter(swSelectType_e.swSelEDGES, True)

        CommonFunctions.SetFaceSelectionFilters(app)
        ' Once face filtering is set, an edge of the very face that can be picked is refused.
        Assert.False(app.Frame().Pick(edge))
        Assert.True(app.Frame().Pick(face))
        Assert.False(app.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough))
        ' Reset brings back both the user's edge-only list and the toggle, and the next three
        ' asserts check each of them.
        CommonFunctions.ResetSelectionFilters(app)
        Assert.True(app.Frame().Pick(edge))
        Assert.True(app.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough))
        Assert.Equal({CInt(swSelectType_e.swSelEDGES)}, CType(app.GetSelectionFilters(), Integer()))

        ' With sketches allowed a sketch can be picked too, an edge still not.
        CommonFunctions.SetFaceSelectionFilters(app, True)
        ' The second argument adds sketches to what can be picked, but edges stay blocked.
        Assert.True(app.Frame().Pick(doc.FeatureByName("Sketch1")))
        Assert.False(app.Frame().Pick(edge))
        ' A reset after the sketch variant also gives edges back, so the extra argument leaves
        ' nothing behind.
        CommonFunctions.ResetSelectionFilters(app)
        Assert.True(app.Frame().Pick(edge))
    End Sub

    <Fact>
    Public Sub BlockFacesAndPlanesGetTheirSideLetters()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' The faces come back in the host's face order, and the expected letters are tied to that
        ' order, so the asserts compare position by position.
        Dim faces() As Face2 = CType(CType(doc.FeatureByName("Boss-Extrude1"), Feature).GetFaces(), Object()).Cast(Of Face2).ToArray()
        Assert.Equal({"E", "D", "A", "C", "B", "F"}, faces.Select(Function(f) CommonFunctions.DecideActualFaceSide(f)).ToArray())
        ' DecideFaceSide agrees with DecideActualFaceSide on all six flat, axis-aligned faces of
        ' the block.
        Assert.Equal({"E", "D", "A", "C", "B", "F"}, faces.Select(Function(f) CommonFunctions.DecideFaceSide(f)).ToArray())
        ' A sketch's side from the plane it lies on (as MManifoldResize.GetFaceName asks it).
        Assert.Equal("B", CommonFunctions.DecideFaceSideFromRefPlane(CType(doc.FeatureByName("Sketch1"), Sketch).GetReferenceEntity(0)))
        ' Standard planes get letters too: Top Plane gives A and Right Plane gives E. Sketch1's
        ' reference plane, just above, gives B.
        Assert.Equal("A", CommonFunctions.DecideFaceSideFromRefPlane(doc.FeatureByName("Top Plane")))
        Assert.Equal("E", CommonFunctions.DecideFaceSideFromRefPlane(doc.FeatureByName("Right Plane")))
        ' Preferred faces 5 = Top (A) and Bottom (C).
        Assert.Equal("Top, Bottom", CommonFunctions.PreferredFaces(5))
        ' Only the third and fourth faces, lettered A and C above, count as lying on preferred
        ' faces 5. This matches the "Top, Bottom" text.
        Assert.Equal({False, False, True, True, False, False}, faces.Select(Function(f) CommonFunctions.IsOnPreferredFace(f, 5)).ToArray())

        ' Not axis-aligned: a 10 x 20 mm chamfer's bevel takes its dominant side; a bore has none.
        Assert.True(doc.Extension.SelectByID2("", "EDGE", 0.1, 0, -0.025, False, 0, Nothing, 0))
        Dim bevel As Face2 = doc.FeatureManager.InsertFeatureChamfer(4, swChamferType_e.swChamferDistanceDistance, 0.02, 0, 0.01, 0, 0, 0).GetFaces()(0)
        ' The bevel is flat but not square to any axis. DecideFlatFaceSide rejects it, while
        ' DecideActualFaceSide still gives it the side it mostly faces, A.
        Assert.False(CommonFunctions.DecideFlatFaceSide(bevel))
        Assert.Equal("A", CommonFunctions.DecideActualFaceSide(bevel))
        Dim bore As Face2 = CType(doc.FeatureByName("RevCut1"), Feature).GetFaces()(0)
        ' The bore wall gets Nothing rather than "" from DecideActualFaceSide, yet the next assert
        ' still counts it as lying on preferred faces 5.
        Assert.Null(CommonFunctions.DecideActualFaceSide(bore))
        Assert.True(CommonFunctions.IsOnPreferredFace(bore, 5))
        ' Passing Nothing to DecideFaceSide gives an empty string, not Nothing.
        Assert.Equal("", CommonFunctions.DecideFaceSide(Nothing))
    End Sub

    <Fact>
    Public Sub DrawingViewsAreNamedByTheirDirection()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        Dim draw As DrawingDoc = Drawing(app)
        Dim views As New List(Of View)
        ' The walk starts at the view after the sheet, so the list holds the four model views in
        ' drawing order.
        Dim v As View = draw.GetFirstView().GetNextView()
        While v IsNot Nothing
            views.Add(v)
            v = v.GetNextView()
        End While
        ' View3, turned 90 degrees about Y, is named "E". View4, turned 45 degrees, matches no
        ' side and keeps its own name.
        Assert.Equal({"A", "B", "E", "Drawing View4"}, views.Select(Function(x) CommonFunctions.GetMDToolsViewName1(app, x)).ToArray())

        ' The result is True because view B holds an annotation on the cavitydimension layer. The
        ' next assert shows that the search leaves nothing selected.
        Assert.True(CommonFunctions.IsDimensionExistsInDrawing(app, draw, doc))
        Assert.Equal(0, draw.SelectionManager.GetSelectedObjectCount())
        ' Only views named A to F are searched.
        views(1).Name = "G"
        ' Renaming B to "G" is enough to hide the same annotation from the search.
        Assert.False(CommonFunctions.IsDimensionExistsInDrawing(app, draw, doc))
    End Sub

    <Fact>
    Public Sub PressureIsConvertedToThePartUnitAndBack()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' Before the part has a pressure attribute, the overload taking only the document gives
        ' "", while the overload taking the application falls back to "bar".
        Assert.Equal("", CommonFunctions.GetpartPressureUnit(doc))
        Assert.Equal("bar", CommonFunctions.GetpartPressureUnit(app, doc))
        ' Stores the part's pressure unit as a document-level attribute whose definition and
        ' instance share one name.
        AddAttribute(app, doc, doc, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", "PartPressureUnit", "bar")

        Dim unit As String = ""
        ' One bar is 14.5038 psi, so 145.038 psi is 10 bar, and the ByRef unit is set to the
        ' part's unit. The last argument of Assert.Equal is the number of decimal places compared.
        Assert.Equal(10.0, CommonFunctions.ConvertPressureToCurrentUnit(app, "145.038 psi", unit, False, ""), 2)
        Assert.Equal("bar", unit)
        ' A value kept in psi (either form) gets the new value in psi, tagged psi, and reads back as it was.
        Dim stored As String = CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "3000 psi", "10")
        Assert.Equal("psi", stored.Split(";"c)(1))
        Assert.Equal(145.038, CDbl(stored.Split(";"c)(0)), 3)
        Assert.Equal(10.0, CommonFunctions.ConvertPressureToCurrentUnit(app, stored, unit, False, ""), 2)
        ' The old value written as "3000;psi" yields exactly the same string as "3000 psi", so
        ' both stored forms are read alike.
        Assert.Equal(stored, CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "3000;psi", "10"))
        ' A bare number from an inch schematic is psi.
        Assert.Equal(6.894757, CommonFunctions.ConvertPressureToCurrentUnit(app, "100", unit, True, "Inch"), 6)

        ' Empty: 0 in the part's unit; an unknown unit keeps the number.
        unit = ""
        ' Blank text converts to 0, and the ByRef unit is still filled with the part's unit.
        Assert.Equal(0.0, CommonFunctions.ConvertPressureToCurrentUnit(app, " ", unit, False, ""))
        Assert.Equal("bar", unit)
        ' An unrecognised unit leaves the number unconverted, so 10 stays 10.
        Assert.Equal(10.0, CommonFunctions.ConvertPressureToCurrentUnit(app, "10 foo", unit, False, ""))
        ' When there is no old value, the new number comes back bare, with no ";unit" part.
        Assert.Equal("10", CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "", "10"))
    End Sub

    <Fact>
    Public Sub VelocityAndDrillSizeFollowFromThePortFlow()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' RevCut1's port 1 (20 l/min) has a diameter of its own: no velocity is worked out.
        Assert.Equal(0.0, CommonFunctions.Velocity(Cavity(app, doc, "RevCut1"), 1, swLengthUnit_e.swMM, False))
        ' Port1Diameter is set to "0", and a new CavityData is built on the next line so that the
        ' cleared value is read.
        SetParameters(doc, "CavityAttribute-RevCut1", "Port1Diameter", "0")
        Dim port As CavityData = Cavity(app, doc, "RevCut1")
        ' Through its 5 mm drill: 20 l/min / (pi * 2.5^2 mm^2) = 16.977 m/s, and back to 5 mm.
        Dim v As Double = CommonFunctions.Velocity(port, 1, swLengthUnit_e.swMM, False)
        ' 20 l/min is 3.333e-4 m^3/s. The area is pi x 0.0025^2 = 1.9635e-5 m^2, and 3.333e-4 /
        ' 1.9635e-5 = 16.977 m/s.
        Assert.Equal(16.977, v, 3)
        ' The expected 5 mm is the inverse of that: sqrt(4 x 3.333e-4 / (pi x 16.977)) = 0.005 m,
        ' compared to two decimals.
        Assert.Equal(5.0, CommonFunctions.GetXDrillDiaFromNominalVelocity(port, 1, swLengthUnit_e.swMM, False, v), 2)
        ' Imperial: 10 gpm through 0.5 inch is 16.34 ft/s.
        Assert.Equal(16.34, CommonFunctions.VelocityFromDiaFlow(0.5, 10, swLengthUnit_e.swINCHES, True), 2)
        ' Going back from 16.34 ft/s at 10 gpm gives the 0.5 inch diameter, to two decimals.
        Assert.Equal(0.5, CommonFunctions.GetXDrillDiaFromVelocity(10, swLengthUnit_e.swINCHES, True, 16.34), 2)
        ' No flow: nothing to work out.
        Assert.Equal(0.0, CommonFunctions.VelocityFromDiaFlow(10, 0, swLengthUnit_e.swMM, False))
        ' A negative flow also gives a diameter of 0.
        Assert.Equal(0.0, CommonFunctions.GetXDrillDiaFromVelocity(-1, swLengthUnit_e.swMM, False, 5))
    End Sub

    <Fact>
    Public Sub NetsAreFoundByColourAndCheckedByPortType()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' The net-colour instance is named "VESTNETCOLORNetP", and its VESTNETCOLOR parameter
        ' holds "NetPV2". With it in place, NetP counts as used and NetT does not.
        AddAttribute(app, doc, doc, "VESTNETCOLOR", "VESTNETCOLORNetP", "VESTNETCOLOR", "NetPV2")
        Assert.True(CommonFunctions.NetNameUsedInManifold(doc, "NetP"))
        Assert.False(CommonFunctions.NetNameUsedInManifold(doc, "NetT"))
        Dim name As String = "NetP"
        ' When the net is found, the ByRef name comes back unchanged as "NetP".
        Assert.True(CommonFunctions.NetNameUsedInManifoldforReplaceNet(doc, name))
        Assert.Equal("NetP", name)

        Dim msg As String = ""
        ' A Tank check against a net holding Pressure ports returns True. It also fills msg with
        ' the net name and that port type.
        Assert.True(CommonFunctions.ValidationForNetType("Tank", "NetP", msg, "Pressure"))
        Assert.Equal("NetP contains Pressure type ports.", msg)
        msg = ""
        ' When the check returns False, msg is left empty.
        Assert.False(CommonFunctions.ValidationForNetType("Pressure", "NetX", msg, "Pilot"))
        Assert.Equal("", msg)
        Dim netType As String = "Pilot"
        ' The result is True, and netType is rewritten to the lower-case form of the first
        ' argument, "tank".
        Assert.True(CommonFunctions.CheckMisMatchInNet("Tank", netType))
        Assert.Equal("tank", netType)

        ' A net joining RevCut1's port (rank 1, 20 l/min) and the body hole RevCut2 (rank 3).
        Dim port As CavityData = Cavity(app, doc, "RevCut1")
        Dim bh As CavityData = Cavity(app, doc, "RevCut2")
        Dim flow As Double = 0
        Dim flowType As String = ""
        ' The expected rank 2 lies between the port's rank 1 and the body hole's rank 3. The flow
        ' and flow type come out as the port's 20 l/min and "P".
        Assert.Equal(2, CommonFunctions.GetNewCavityRank(port, 1, bh, 1, flow, flowType))
        Assert.Equal(20.0, flow)
        Assert.Equal("P", flowType)
        ' An orifice placed in RevCut1 takes its bottom port's net.
        SetParameters(doc, "CavityAttribute-RevCut2", "Free1", port.CavityID)
        Dim netFlow As String = "", netName As String = ""
        flowType = ""
        ' A new CavityData for RevCut2 is passed so the changed Free1 is read. The three ByRef
        ' strings come back as text: RevCut1's bottom-port flow, flow type and net.
        CommonFunctions.GetOrificeParentCavBottomPortInfo(app, doc, Cavity(app, doc, "RevCut2"), netFlow, flowType, netName)
        Assert.Equal({"20", "P", "NetP"}, {netFlow, flowType, netName})
    End Sub

    <Fact>
    Public Sub VirtualFeatureAttributesAreStoredAndReadBack()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' Before anything is stored, the cavity list reads as "".
        Assert.Equal("", CommonFunctions.GetStoredVirtualPartAttribute(app, doc, CommonFunctions.ATTB_VESTVIRTUALCAVITIES))
        CommonFunctions.StoreVirtualPartAttribute(app, doc)
        ' After StoreVirtualPartAttribute, asking for "Virtual" returns "Virtual".
        Assert.Equal("Virtual", CommonFunctions.GetStoredVirtualPartAttribute(app, doc, "Virtual"))
        CommonFunctions.SetVirtualPartAttribute(app, doc, CommonFunctions.ATTB_VESTVIRTUALCAVITIES, "7;9;12")
        ' Lists are separated by semicolons. Removing "9" from "7;9;12" drops both the ID and its
        ' separator, leaving "7;12".
        CommonFunctions.VirtualPartAttributeRemoveCavID(app, doc, CommonFunctions.ATTB_VESTVIRTUALCAVITIES, "9")
        Assert.Equal("7;12", CommonFunctions.GetStoredVirtualPartAttribute(app, doc, CommonFunctions.ATTB_VESTVIRTUALCAVITIES))

        ' A virtual undercut drawn as a sketch on the top face, its attribute naming its parent.
        doc.Extension.SelectByID2("", "FACE", 0.05, 0, -0.025, False, 0, Nothing, 0)
        ' The first InsertSketch2(True) opens a sketch on the selected top face, and the second
        ' one closes it, so the sketch becomes the last feature added.
        doc.InsertSketch2(True)
        doc.CreatePoint2(-0.03, -0.02, 0)
        doc.InsertSketch2(True)
        ' That closed sketch is the feature that stands for the virtual undercut.
        Dim virt As Feature = doc.Extension.GetLastFeatureAdded()
        Assert.True(CommonFunctions.StoreVirtualCavityAttribute(app, doc, virt))
        ' The stored attribute can be found as a feature named with the set prefix followed by the
        ' feature's ID.
        Assert.NotNull(doc.FeatureByName(CommonFunctions.ATTB_SET_VESTMDTOOLSVIRTUAL & virt.GetID()))
        CommonFunctions.SetVirtualCavAttribute(app, doc, virt, CommonFunctions.ATTB_ENTITYTYPE, "UnderCut")
        ' The parent is stored as the text of RevCut1's GetID. In the block that ID is 7, so the
        ' read below expects "7".
        CommonFunctions.SetVirtualCavAttribute(app, doc, virt, CommonFunctions.ATTB_PARENTFEATUREID, CStr(doc.FeatureByName("RevCut1").GetID()))
        Assert.Equal("UnderCut", CommonFunctions.GetStoredVirtualCavAttribute(app, doc, virt, CommonFunctions.ATTB_ENTITYTYPE))
        Assert.Equal("7", CommonFunctions.GetStoredVirtualCavAttribute(app, doc, virt, CommonFunctions.ATTB_PARENTFEATUREID))
        ' A feature without the attribute reads "".
        Assert.Equal("", CommonFunctions.GetStoredVirtualCavAttribute(app, doc, doc.FeatureByName("Sketch1"), CommonFunctions.ATTB_ENTITYTYPE))
    End Sub

    ' Removing an ID before the part attribute exists makes it with every list, so the others can
    ' be stored later.
    <Fact>
    Public Sub RemovingAnIdFirstLeavesRoomForEveryVirtualList()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        CommonFunctions.VirtualPartAttributeRemoveCavID(app, doc, CommonFunctions.ATTB_VESTVIRTUALCAVITIES, "9")
        CommonFunctions.SetVirtualPartAttribute(app, doc, CommonFunctions.ATTB_VESTVIRTUALSLOTS, "3")
        ' The slots list reads back as stored, even though the attribute was created by the
        ' removal call above.
        Assert.Equal("3", CommonFunctions.GetStoredVirtualPartAttribute(app, doc, CommonFunctions.ATTB_VESTVIRTUALSLOTS))
    End Sub

    ' A pocket in the top face groups the body holes: its walls carry the holes' attributes.
    Private Shared Function GroupBH(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByRef walls() As Face2) As Feature
        ' Selects the top face at x 0.05, z -0.025, the same point used for the virtual sketch.
        doc.Extension.SelectByID2("", "FACE", 0.05, 0, -0.025, False, 0, Nothing, 0)
        doc.InsertSketch2(True)
        ' The corners (-0.06, -0.03) and (-0.04, -0.02) make a 20 x 10 mm outline.
        doc.SketchRectangle(-0.06, -0.03, 0, -0.04, -0.02, 0, False)
        ' The sketch is still open here, so FeatureCut uses it, and the 0.01 depth makes the
        ' pocket 10 mm deep. The result is assigned through the function's own name so the
        ' attribute and walls can be set up before returning.
        GroupBH = doc.FeatureManager.FeatureCut(True, False, False, 0, 0, 0.01, 0, False, False, False, False, 0, 0, False, False, False, False, False, False, False)
        ' The structure XML carries footprint {FP1}, and the hole footprints below are set to
        ' match it or differ from it. The instance name is "FeatureCavity-" followed by the cut's
        ' name.
        AddAttribute(app, doc, GroupBH, "MDToolsFeatureCavity", "FeatureCavity-" & GroupBH.Name, CommonFunctions.ATTB_FEATURECAVITYSTRUCTURE, "<Cavity><FootPrintID>{FP1}</FootPrintID></Cavity>")
        ' The walls come back in the host's face order. The tests use at least five of them, and
        ' walls(4) gets no hole attribute.
        walls = CType(GroupBH.GetFaces(), Object()).Cast(Of Face2).ToArray()
    End Function

    <Fact>
    Public Sub GroupBHFacesAreFoundByCavityAndFootprint()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        Dim walls() As Face2 = Nothing
        Dim group As Feature = GroupBH(app, doc, walls)
        ' walls(0) and walls(1) share cavity C1, with footprints that differ only in case.
        ' walls(2) is C2 on {FP2}, and walls(3) carries the newer set.
        AddAttribute(app, doc, walls(0), CommonFunctions.ATTSET_GROUPBH, "GroupBH1", "HoleCavityID", "C1", "HoleFootprintID", "{FP1}", "HoleMachiningID", "M1")
        AddAttribute(app, doc, walls(1), CommonFunctions.ATTSET_GROUPBH, "GroupBH2", "HoleCavityID", "C1", "HoleFootprintID", "{fp1}", "HoleMachiningID", "M1")
        AddAttribute(app, doc, walls(2), CommonFunctions.ATTSET_GROUPBH, "GroupBH3", "HoleCavityID", "C2", "HoleFootprintID", "{FP2}", "HoleMachiningID", "M1")
        AddAttribute(app, doc, walls(3), CommonFunctions.ATTSET_GROUPBHNew, "GroupBH4", "HoleCavityID", "C3", "HoleFootprintID", "{FP1}", "HoleMachiningID", "M1")

        ' The collection is keyed by cavity ID, with one face per cavity. Only C1 (its first wall)
        ' and C3 (the newer-set wall), both on footprint {FP1} in some case, are collected. C2, on
        ' {FP2}, is not.
        Dim unique As Collection = CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(app, group)
        Assert.Equal(2, unique.Count)
        Assert.Same(walls(0), unique("C1"))
        Assert.Same(walls(3), unique("C3"))
        ' Asking for "c1" in lower case still returns both C1 walls, in face order.
        Dim all As Collection = CommonFunctions.GetAllCavityFacesOfBHFromGroupBHFeature(app, group, "c1")
        Assert.Equal({walls(0), walls(1)}, all.Cast(Of Face2).ToArray())
        Dim bhFace As Face2 = Nothing
        CommonFunctions.GetBHCavityFaceFromGroupBHFeature(app, group, "C2", bhFace)
        Assert.Same(walls(2), bhFace)
        ' The result is True for a wall whose footprint matches the feature's {FP1}, and False for
        ' C2's wall on {FP2}.
        Assert.True(CommonFunctions.IsBHFaceHasOwnerFeatureofSameFP(app, group, walls(0)))
        Assert.False(CommonFunctions.IsBHFaceHasOwnerFeatureofSameFP(app, group, walls(2)))
        Assert.Equal("C3", CommonFunctions.GetCavityIDFromBHFace(app, walls(3)))
        ' A wall with no group attribute gives Nothing.
        Assert.Null(CommonFunctions.GetCavityIDFromBHFace(app, walls(4)))

        ' The machining ID is changed on every wall of C1, across both footprint spellings.
        CommonFunctions.UpdateBHMachIDForGroupBH(app, group, "M7", "C1")
        ' An empty machining ID is stored as a single space, which the last expected value shows.
        CommonFunctions.UpdateBHMachIDForGroupBH(app, group, "", "C3")
        ' Reads HoleMachiningID back from whichever set a wall carries: the newer set for walls(3)
        ' and the older set for the others.
        Dim mach = Function(f As Face2) CType(f.FindAttribute(app.DefineAttribute(If(f Is walls(3), CommonFunctions.ATTSET_GROUPBHNew, CommonFunctions.ATTSET_GROUPBH)), 0), SolidWorks.Interop.sldworks.Attribute).GetParameter("HoleMachiningID").GetStringValue()
        Assert.Equal({"M7", "M7", "M1", " "}, walls.Take(4).Select(mach).ToArray())
    End Sub

    ' A face with only the newer set does not hide the faces of the older set after it.
    <Fact>
    Public Sub GroupBHFacesOfTheOlderSetAreFoundAfterOneOfTheNewer()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        Dim walls() As Face2 = Nothing
        Dim group As Feature = GroupBH(app, doc, walls)
        ' The first wall has only the newer set, with C1. The second has only the older set, with
        ' C2.
        AddAttribute(app, doc, walls(0), CommonFunctions.ATTSET_GROUPBHNew, "GroupBH1", "HoleCavityID", "C1", "HoleFootprintID", "{FP1}", "HoleMachiningID", "M1")
        Dim older As SolidWorks.Interop.sldworks.Attribute = AddAttribute(app, doc, walls(1), CommonFunctions.ATTSET_GROUPBH, "GroupBH2", "HoleCavityID", "C2", "HoleFootprintID", "{FP1}", "HoleMachiningID", "M1")

        ' C2 is still found through the older set, even though a newer-set face comes before it.
        Assert.Same(walls(1), CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(app, group)("C2"))
        Assert.Equal({walls(1)}, CommonFunctions.GetAllCavityFacesOfBHFromGroupBHFeature(app, group, "C2").Cast(Of Face2).ToArray())
        Dim bhFace As Face2 = Nothing
        CommonFunctions.GetBHCavityFaceFromGroupBHFeature(app, group, "C2", bhFace)
        Assert.Same(walls(1), bhFace)
        CommonFunctions.UpdateBHMachIDForGroupBH(app, group, "M7", "C2")
        ' The update reaches the older-set attribute, which is read through the instance
        ' AddAttribute returned.
        Assert.Equal("M7", older.GetParameter("HoleMachiningID").GetStringValue())
    End Sub

    ''' <summary>
    ''' A bubble sort driven by the predicate: neighbours swap only when greater returns True, so
    ''' labels it does not rank apart keep their order. Each pass moves the largest remaining label
    ''' to the end, so each later pass stops one place earlier. Lists of zero or one label skip both
    ''' loops.
    ''' </summary>
    Private Shared Sub SortBy(ByVal labels As List(Of String), ByVal greater As Func(Of String, String, Boolean))
        For i As Integer = 0 To labels.Count - 2
            For j As Integer = 0 To labels.Count - 2 - i
                If greater(labels(j), labels(j + 1)) Then
                    Dim t As String = labels(j) : labels(j) = labels(j + 1) : labels(j + 1) = t
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub LabelsSortNumbersFirstThenTextByItsNumber()
        Dim labels As New List(Of String) From {"P10", "T1", "P2", "10", "9", "P-3", "2AB", "2C"}
        SortBy(labels, AddressOf CommonFunctions.IsGreaterInPosition)
        ' Plain numbers come first in numeric order (9 before 10), followed by prefixed labels
        ' grouped by prefix and ordered by number. "P-3" sorts as 3, and "2C" is placed before
        ' "2AB".
        Assert.Equal({"2C", "2AB", "9", "10", "P2", "P-3", "P10", "T1"}, labels.ToArray())
        labels = New List(Of String) From {"10", "2B", "2A", "9"}
        SortBy(labels, AddressOf CommonFunctions.IsGreaterInPositionForCavityBrowser)
        ' The cavity-browser comparison puts 2A before 2B, then 9 and 10.
        Assert.Equal({"2A", "2B", "9", "10"}, labels.ToArray())
        ' Under naming scheme 2, "3A12" is not greater than "3B", but "3B" is greater than "3A".
        Assert.False(CommonFunctions.IsGreaterInPositionNamingScheme2("3A12", "3B"))
        Assert.True(CommonFunctions.IsGreaterInPositionNamingScheme2("3B", "3A"))
        ' Labels that differ only in case are not greater, so SortBy would not swap them.
        Assert.False(CommonFunctions.IsGreaterInPosition("P2", "p2"))
    End Sub

    <Fact>
    Public Sub SlotAndUndercutDimensionTextsTakeTheCavityValues()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' The slot Cut-Extrude1: 10 mm wide end circles, 6 mm deep (its cut's D1), width 12.5 kept in Circle0Angle.
        SetParameters(doc, "CavityAttribute-Cut1", "Circle0Angle", "12.5")
        ' The slot is read after Circle0Angle is written, so it carries the 12.5 width.
        Dim slot As CavityData = Cavity(app, doc, "Cut-Extrude1")
        ' The text before & is kept as a prefix, the result is upper-cased, and $WIDTH is filled
        ' as 12.5 in "####0.00", giving "W12.50".
        Assert.Equal("W12.50", CommonFunctions.GetSlotDimValues(doc, "w&$width", slot, False, False, False, 1, 2, "####0.00"))
        ' With the first flag set and no format given, $DIA comes out as the bare "10".
        Assert.Equal("10", CommonFunctions.GetSlotDimValues(doc, "$DIA", slot, True, False, False, 0, 1))
        ' With the second flag set, $STEP0 gives the 6 mm depth as "6.00".
        Assert.Equal("6.00", CommonFunctions.GetSlotDimValues(doc, "$STEP0", slot, False, True, False, 1, 2, "####0.00"))
        ' With the third flag set, both placeholders are filled and the " X " between them is
        ' kept.
        Assert.Equal("12.50 X 6.00", CommonFunctions.GetSlotDimValues(doc, "$WIDTH X $DEPTH", slot, False, False, True, 1, 2, "####0.00"))
        ' Two placeholders without multi-parameter support, or none: the template comes back.
        Assert.Equal("$WIDTH X $DEPTH", CommonFunctions.GetSlotDimValues(doc, "$width x $depth", slot, False, False, False, 1, 2))
        ' A blank template returns "".
        Assert.Equal("", CommonFunctions.GetSlotDimValues(doc, " ", slot, False, False, False, 1, 2))

        ' RevCut2 made an undercut 2 mm down and 1.5 mm high in RevCut1, whose top step is 4 mm deep.
        SetParameters(doc, "CavityAttribute-RevCut2", "CavityType", "UNDERCUT", "Circle0Depth", "0.002", "Circle0Angle", "1.5", "Free1", Cavity(app, doc, "RevCut1").CavityID)
        ' The undercut is read after its parameters are written, so Free1 now links it to RevCut1.
        Dim uc As CavityData = Cavity(app, doc, "RevCut2")
        ' The expected 7.50 is the sum 4 + 2 + 1.5: RevCut1's top step, the undercut's drop and
        ' its height.
        Assert.Equal("7.50", CommonFunctions.GetUnderCutDimValues(app, doc, "$DEPTH", uc, False, True, False, 1, 2, swLengthUnit_e.swMM, "####0.00"))
        ' $HEIGHT is filled from Circle0Angle, 1.5, and "H&" adds the prefix.
        Assert.Equal("H1.50", CommonFunctions.GetUnderCutDimValues(app, doc, "H&$HEIGHT", uc, False, False, False, 1, 2, swLengthUnit_e.swMM, "####0.00"))
        Assert.Equal("6.00 X 7.50", CommonFunctions.GetUnderCutDimValues(app, doc, "$DIA X $DEPTH", uc, True, False, True, 1, 2, swLengthUnit_e.swMM, "####0.00"))
        ' Without the third flag, the lower-case two-placeholder template comes back upper-cased
        ' and unfilled.
        Assert.Equal("$DIA X $DEPTH", CommonFunctions.GetUnderCutDimValues(app, doc, "$dia x $depth", uc, True, False, False, 1, 2, swLengthUnit_e.swMM))
    End Sub

    <Fact>
    Public Sub AttributeChecksFindSetsAndParameters()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' The block has the manifold sketch, while the new empty part at the end of this test does
        ' not.
        Assert.True(CommonFunctions.isManifoldBlockSketchExist(doc))
        Assert.True(CommonFunctions.isPartComponentDefAttributeSetExist(doc, CommonFunctions.VESTMDTOOLSBLOCKATTRIBUTESET_1))
        Assert.False(CommonFunctions.isPartComponentDefAttributeSetExist(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET"))
        Dim value As String = "kept"
        ' A found parameter copies its value, "2", into the ByRef argument.
        Assert.True(CommonFunctions.isPartComponentDefAttributeExist(doc, CommonFunctions.VESTMDTOOLSBLOCKATTRIBUTESET_1, "MachiningAllowanceLength", value))
        Assert.Equal("2", value)
        value = "kept"
        Assert.False(CommonFunctions.isPartComponentDefAttributeExist(doc, CommonFunctions.VESTMDTOOLSBLOCKATTRIBUTESET_1, "NoSuchParameter", value))
        Assert.False(CommonFunctions.isPartComponentDefAttributeExist(doc, "Sketch1", "BlockLength", value))
        ' Neither the missing parameter nor "Sketch1", which is not an attribute set, changed
        ' value, so it still reads "kept".
        Assert.Equal("kept", value)
        ' A feature's own attributes (as a table's or a dimension's).
        Assert.True(CommonFunctions.isDrawingAttributeExistForSWTable(Nothing, doc.FeatureByName("RevCut1"), "", "CavityType", value))
        Assert.Equal("PORT", value)
        Assert.False(CommonFunctions.isDrawingAttributeExistForSWDimension(Nothing, doc.FeatureByName("Sketch1"), "", "CavityType", value))

        Dim draw As DrawingDoc = Drawing(app)
        Assert.False(CommonFunctions.isDrawingAttributeSetExist(draw, "VESTDRAWINGDATA"))
        AddAttribute(app, draw, draw, "VESTDRAWINGDATA", "VESTDRAWINGDATA", "SheetFormat", "A3")
        ' The set is found only after AddAttribute has put it on the drawing.
        Assert.True(CommonFunctions.isDrawingAttributeSetExist(draw, "VESTDRAWINGDATA"))
        Assert.True(CommonFunctions.isDrawingAttributeExist(draw, "VESTDRAWINGDATA", "SheetFormat", value))
        Assert.Equal("A3", value)
        ' A parameter the drawing set does not have returns False.
        Assert.False(CommonFunctions.isDrawingAttributeExist(draw, "VESTDRAWINGDATA", "Scale", value))
        Assert.False(CommonFunctions.isManifoldBlockSketchExist(app.NewPart()))
    End Sub

    <Fact>
    Public Sub RedrawShowsWhatChangedWhileTheViewWasFrozen()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = Block(app)
        ' The host is made visible for the list check and hidden again at the end.
        app.Visible = True
        Dim list As ListBox = app.Frame().Controls.OfType(Of ListBox)().First()
        ' Checks whether any list item contains the VESTVIRTUALPART attribute name.
        Dim listed = Function() list.Items.Cast(Of Object).Any(Function(i) i.ToString().Contains("VESTVIRTUALPART"))
        ' With graphics updates frozen, the attribute stored next does not show in the list yet.
        doc.ActiveView.EnableGraphicsUpdate = False
        CommonFunctions.StoreVirtualPartAttribute(app, doc)
        Assert.False(listed())
        ' The redraw makes the new attribute appear, but it leaves graphics updates switched off,
        ' as the last assert checks.
        CommonFunctions.UpdatedSolidworksGraphicRedraw(doc)
        Assert.True(listed())
        Assert.False(doc.ActiveView.EnableGraphicsUpdate)
        app.Visible = False
    End Sub
End Class
