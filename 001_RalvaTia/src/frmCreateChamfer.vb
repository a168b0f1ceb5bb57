' Runs a modeless SolidWorks dialog for chamfering an edge. The user picks one linear edge, can
' choose which adjacent face takes the first distance, and types distances or an angle. A
' translucent preview slab updates as they go, and OK inserts the chamfer feature. Picks arrive
' through the part's NewSelectionNotify event and go to ProcessEdgeSelection or
' ProcessFaceSelection, which fill the shared SelectedEdge and SelectedFace fields; every text or
' mode change then rebuilds the preview through CreatePreview. OK validates the inputs, detaches
' the event source, calls CreateChamfer and stores the entered values in My.Settings by unit and
' mode. GetInstance allows one open dialog at a time, and FormClosed clears that slot and releases
' the held SolidWorks references.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization

Public Class frmCreateChamfer

#Region " *** objects *** "

#Region " Declarations "

    Dim SWApplication As SldWorks
    ''' <summary>
    ''' Declared WithEvents so NewSelectionNotify reaches objPartDoc_NewSelectionNotify; assigning
    ''' Nothing, as btnOK_Click does, stops those notifications.
    ''' </summary>
    Private WithEvents objPartDoc As PartDoc
    ''' <summary>
    ''' Same document as objPartDoc seen as ModelDoc2; used for views, selection, sketches and
    ''' feature calls.
    ''' </summary>
    Dim oModelDoc As ModelDoc2
    ''' <summary>
    ''' Linear edge chosen for the chamfer; Nothing until ProcessEdgeSelection accepts one, and
    ''' every preview and creation path requires it.
    ''' </summary>
    Dim SelectedEdge As Edge
    ''' <summary>
    ''' Adjacent face that takes the first distance. It is cleared when a new edge is taken. It is
    ''' then set either by ProcessFaceSelection or, when no face was chosen, by
    ''' CreatePreviewForChamfer, which picks the edge's second adjacent face.
    ''' </summary>
    Dim SelectedFace As Face2
    Dim swSelMgr As SelectionMgr
    ''' <summary>
    ''' Current preview slab; DeletePreviewBody hides it and resets it to Nothing before each new
    ''' preview, before creation and on close.
    ''' </summary>
    Dim PreviewBody As Body2
    ''' <summary>
    ''' Unit read once in the constructor. A value of 0 (swMM) selects the millimetre settings keys
    ''' and any other value the inch keys. Every distance passes through ChangeValueInInternalUnit
    ''' with this unit before geometry use.
    ''' </summary>
    Dim LengthUnit As swLengthUnit_e
    Dim oUtil As VESTReadCavityData985.Extensions.classes.Utility
    ''' <summary>
    ''' Slot for the single open dialog; filled by GetInstance and reset in FormClosed.
    ''' </summary>
    Private Shared myInstance As frmCreateChamfer
    ''' <summary>
    ''' Shared across instances. SetResourceManager can supply it, the constructor creates one only
    ''' if none is set, and FormClosed drops it.
    ''' </summary>
    Private Shared resManager As ResManager
    
    ''' <summary>
    ''' Returns a new dialog only when none is open. A second call while one exists returns Nothing,
    ''' so callers must test the result before calling showForm.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As ModelDoc2) As frmCreateChamfer
        If myInstance Is Nothing Then
            myInstance = New frmCreateChamfer(Value, oDocument)
            Return myInstance
        End If

        Return Nothing
    End Function

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Localises captions and tooltips first, then stores the SolidWorks references and reads the
    ''' document's length unit through a LayoutVariables helper that is released at once. The
    ''' ModelDoc2 argument is assigned to the PartDoc field, which hooks the selection event and so
    ''' requires a part document.
    ''' </summary>
    Public Sub New(ByVal objSW As SldWorks, ByVal oPDoc As ModelDoc2)
        InitializeComponent()

        If resManager Is Nothing Then
            resManager = New ResManager
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        SWApplication = objSW
        objPartDoc = oPDoc
        oModelDoc = oPDoc
        swSelMgr = oModelDoc.SelectionManager
        Dim oLayoutVariables As New VESTReadCavityData985.Extensions.classes.LayoutVariables(SWApplication, objPartDoc)
        LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(SWApplication, objPartDoc, True)
        oLayoutVariables = Nothing
        oUtil = New VESTReadCavityData985.Extensions.classes.Utility
    End Sub

#End Region

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Shows the dialog modeless, owned by the window wrapped from the SolidWorks frame handle.
    ''' </summary>
    Public Sub showForm()
        Me.Show(New SolidWorksWindow(SWApplication.Frame().GetHWnd()))
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Builds a temporary yellow slab lying on the future chamfer face and returns it, or returns
    ''' Nothing when either distance is not positive or an error occurs. Dist1 is laid off across
    ''' the first face and Dist2 across the second. With FirstFace Nothing, the second entry of
    ''' GetTwoAdjacentFaces2 is used as the first face and is stored in SelectedFace as the default
    ''' choice.
    ''' </summary>
    Private Function CreatePreviewForChamfer(ByVal swEdge As Edge, ByVal Dist1 As Double, ByVal Dist2 As Double, ByVal FirstFace As Face2) As Body2

        ' Graphics updates stay off while the body is built and are switched back on both in the
        ' Catch and after it, so no path leaves the view frozen.
        oModelDoc.ActiveView.EnableGraphicsUpdate = False
        Dim PPBody As Body2
        Try
            ' Zero or negative distances give no preview; PPBody then stays Nothing and the
            ' caller's PreviewBody ends up cleared.
            If Dist1 > 0 And Dist2 > 0 Then
                Dist1 = oUtil.ChangeValueInInternalUnit(Dist1, LengthUnit)
                Dist2 = oUtil.ChangeValueInInternalUnit(Dist2, LengthUnit)
                Dim swModeler As Modeler = SWApplication.GetModeler()
                Dim swMathUtil As MathUtility = SWApplication.GetMathUtility
                Dim swCoordinateSystem As New VESTCavityGraphics985.CoordinateSystem(SWApplication, CType(objPartDoc, ModelDoc2))
                Dim oArray(2) As Double

                ' An edge of Nothing skips all geometry and also yields Nothing.
                If swEdge IsNot Nothing Then
                    ' ''//First Point

                    Dim swCurve As Curve = swEdge.GetCurve
                    ' GetCurveParams2 packs the start point in entries 0 to 2, the end point in 3
                    ' to 5 and the start and end curve parameters in 6 and 7, in metres.
                    Dim vEdgeParameters As Object = swEdge.GetCurveParams2
                    oArray = New Double(2) {vEdgeParameters(0), vEdgeParameters(1), vEdgeParameters(2)}
                    Dim EndPt1 As MathPoint = swMathUtil.CreatePoint(oArray)
                    oArray = Nothing

                    '//Second Point
                    oArray = New Double(2) {vEdgeParameters(3), vEdgeParameters(4), vEdgeParameters(5)}
                    Dim EndPt2 As MathPoint = swMathUtil.CreatePoint(oArray)
                    oArray = Nothing

                    Dim vFaces As Object
                    vFaces = swEdge.GetTwoAdjacentFaces2
                    ' The default order takes the second adjacent face as face 1.
                    ' CreateChamferFeature uses the same default, so the face the user picks gets
                    ' Dist1 in both the preview and the feature.
                    Dim swFace1 As Face2 = vFaces(1)
                    Dim swFace2 As Face2 = vFaces(0)

                    If FirstFace IsNot Nothing Then
                        If swFace1.IsSame(FirstFace) = False Then
                            swFace1 = vFaces(0)
                            swFace2 = vFaces(1)
                        End If
                    Else
                        swFace1 = vFaces(1)
                        swFace2 = vFaces(0)
                        SelectedFace = swFace1

                    End If
                    ' Unit vector along the edge from its start to its end; it becomes the slab's
                    ' X axis and the shared factor of both cross products below.
                    Dim FaceVector1 As MathVector = EndPt2.Subtract(EndPt1)

                    FaceVector1 = FaceVector1.Normalise()

                    Dim FaceVector2 As MathVector = swMathUtil.CreateVector(swFace1.Normal)
                    Dim FaceVector3 As MathVector = swMathUtil.CreateVector(swFace2.Normal)

                    ' Crossing the edge direction with a face normal gives a direction lying in
                    ' that face and square to the edge. The sign is reversed when the edge runs in
                    ' the face's sense, which decides on which side of the edge the offset goes.
                    FaceVector2 = FaceVector1.Cross(FaceVector2)
                    If swEdge.IEdgeInFaceSense2(swFace1) = True Then
                        FaceVector2 = FaceVector2.IScale(-1)
                    End If

                    FaceVector2 = FaceVector2.Normalise()

                    FaceVector3 = FaceVector1.Cross(FaceVector3)
                    If swEdge.IEdgeInFaceSense2(swFace2) = True Then
                        FaceVector3 = FaceVector3.IScale(-1)
                    End If

                    FaceVector3 = FaceVector3.Normalise()

                    ' Corner points of the chamfer face. The LK points sit at the edge start and
                    ' the LB points at its end; index 1 lies on face 1 at Dist1 and index 2 on
                    ' face 2 at Dist2. E.g. start (0,0,0) with offsets (0,0.002,0) and (0,0,0.002)
                    ' gives LKPt1 (0,0.002,0) and LKPt2 (0,0,0.002).
                    Dim LKPt1 As MathPoint = EndPt1.AddVector(FaceVector2.IScale(Dist1))
                    Dim LKPt2 As MathPoint = EndPt1.AddVector(FaceVector3.IScale(Dist2))
                    Dim LBPt1 As MathPoint = EndPt2.AddVector(FaceVector2.IScale(Dist1))
                    Dim LBPt2 As MathPoint = EndPt2.AddVector(FaceVector3.IScale(Dist2))

                    ' The midpoint of the diagonal from LKPt1 to LBPt2 is the centre of that
                    ' four-corner rectangle, so the centred box lands on the chamfer face. With
                    ' the corners above and the edge ending at (0.01,0,0), LBPt2 is (0.01,0,0.002)
                    ' and the origin is (0.005,0.001,0.001).
                    oArray = New Double(2) {(LKPt1.ArrayData(0) + LBPt2.ArrayData(0)) / 2, (LKPt1.ArrayData(1) + LBPt2.ArrayData(1)) / 2, (LKPt1.ArrayData(2) + LBPt2.ArrayData(2)) / 2}
                    Dim NewOriginPoint As MathPoint = swMathUtil.CreatePoint(oArray)
                    oArray = Nothing

                    ' Z is the chamfer face normal: the face-width direction crossed with the edge
                    ' direction. Y is X crossed with Z, so all three axes are mutually square.
                    Dim VectorZAxis As MathVector = LKPt2.Subtract(LKPt1)
                    VectorZAxis = VectorZAxis.Cross(FaceVector1)
                    VectorZAxis = VectorZAxis.Normalise()
                    Dim VectorYAxis As MathVector = FaceVector1.Cross(VectorZAxis)

                    swCoordinateSystem.Origin = NewOriginPoint
                    swCoordinateSystem.XAxis = FaceVector1
                    swCoordinateSystem.YAxis = VectorYAxis
                    swCoordinateSystem.ZAxis = VectorZAxis

                    ' CreateBodyFromBox takes a centre (entries 0 to 2), an axis direction (3 to
                    ' 5) and three sizes (6 to 8). Here the box is centred at the origin along Z,
                    ' sized by the edge length, the face width |LKPt1−LKPt2| and a 0.00001 m
                    ' thickness. E.g. 2 mm offsets on square faces give a width of about 0.00283
                    ' m.
                    Dim MinPoint(8) As Double

                    MinPoint(0) = (0.0#)
                    MinPoint(1) = (0.0#)
                    MinPoint(2) = (0.0#)

                    MinPoint(3) = (0.0#)
                    MinPoint(4) = (0.0#)
                    MinPoint(5) = (1.0#)

                    MinPoint(6) = swCurve.GetLength(vEdgeParameters(6), vEdgeParameters(7))
                    MinPoint(7) = LKPt1.Subtract(LKPt2).GetLength
                    MinPoint(8) = 0.00001

                    PPBody = swModeler.CreateBodyFromBox(MinPoint)

                    ' GetTransformation of the coordinate system filled above moves the box from
                    ' the world origin into the chamfer frame before it is displayed.
                    PPBody.ApplyTransform(swCoordinateSystem.GetTransformation)
                    PPBody.Display2(SWApplication.ActiveDoc, RGB(255, 255, 0), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim IsTranspValue As Object
                    IsTranspValue = PPBody.MaterialPropertyValues2

                    ' Entry 7 of the material array is transparency; 0.75 keeps the model visible
                    ' through the slab.
                    IsTranspValue(7) = (0.75)
                    PPBody.MaterialPropertyValues2 = IsTranspValue

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            oModelDoc.ActiveView.EnableGraphicsUpdate = True
        End Try

        oModelDoc.ActiveView.EnableGraphicsUpdate = True

        ' A redraw is requested after graphics updates resume, so the slab displayed while updates
        ' were off actually appears.
        CommonFunctions.UpdatedSolidworksGraphicRedraw(SWApplication.ActiveDoc)

        Return PPBody

    End Function

    ''' <summary>
    ''' Fixed path that takes the second edge of the first face of the feature named Boss-Extrude1.
    ''' It runs the equal-distance creation with the first text box value, bypassing selection and
    ''' validation.
    ''' </summary>
    Private Sub Test()
        Dim oEdge As Edge
        oEdge = CType(CType(oModelDoc.FeatureByName("Boss-Extrude1"), Feature).GetFaces()(0), Face2).GetEdges()(1)
        DeletePreviewBody()
        Dim oDist As Double = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
        CreateChamferFeature(swChamferType_e.swChamferEqualDistance, oEdge, oDist, oDist, 0, Nothing)
    End Sub

    ''' <summary>
    ''' Validates the inputs, then creates the chamfer and stores them. Param2 is checked only while
    ''' visible, so equal-distance mode needs only Param1. On a bad value, focus returns to the
    ''' offending box.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If SelectedEdge Is Nothing Then
                MsgBox(resManager.GetString("SelectAnEdgeToCreateChamfer"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            End If
            If (txtChamferParam1.Visible = True) And (MManifoldResize.EvaluateToDouble(txtChamferParam1.Text) <= 0) Then
                MsgBox(resManager.GetString("EnterAValidValueFor") & " " & lblChamferParam1.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtChamferParam1.Focus()
                Exit Sub
            End If
            If (txtChamferParam2.Visible = True) And (MManifoldResize.EvaluateToDouble(txtChamferParam2.Text) <= 0) Then
                MsgBox(resManager.GetString("EnterAValidValueFor") & " " & lblChamferParam2.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtChamferParam2.Focus()
                Exit Sub
            End If
            ' Together with the check above, the angle must lie strictly between 0 and 90 degrees;
            ' 90 or 0 is refused.
            If (rdDA.Checked = True) And (MManifoldResize.EvaluateToDouble(txtChamferParam2.Text) >= 90) Then
                MsgBox(resManager.GetString("EnterAValidValueFor") & " " & lblChamferParam2.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtChamferParam2.Focus()
                Exit Sub
            End If
            Try
                ' Dropping the WithEvents document stops further NewSelectionNotify calls, so
                ' selections made while building the feature are not handled as user picks.
                ' Unchecking both boxes resets the selection filters.
                objPartDoc = Nothing
                chkEdge.Checked = False
                chkFace.Checked = False
            Catch ex As Exception
            End Try

            ' Makes on the chosen face the same True highlight call used before a new pick and on
            ' close, before the feature is inserted.
            If SelectedFace IsNot Nothing Then
                CommonFunctions.HighLightFace(SWApplication, SelectedFace, True)
            End If
            CreateChamfer()
            Try
                ' CreateChamferFeature reports its own failures, so settings are saved even when
                ' no feature results. CreateChamferOption is 0 for equal distance, 1 for
                ' distance-angle and 2 for two distances, and the unit picks the MM or Inch keys.
                ' Equal distance saves only D1, leaving the stored D2 and angle untouched.
                If LengthUnit = 0 Then
                    If rdDD.Checked = True Then
                        My.Settings.CreateChamferOption = 0
                        My.Settings.ChamferD1MM = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                    ElseIf rdDA.Checked = True Then
                        My.Settings.CreateChamferOption = 1
                        My.Settings.ChamferD1MM = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                        My.Settings.ChamferAngle = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
                    Else
                        My.Settings.CreateChamferOption = 2
                        My.Settings.ChamferD1MM = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                        My.Settings.ChamferD2MM = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
                    End If
                    My.Settings.Save()

                Else

                    If rdDD.Checked = True Then
                        My.Settings.CreateChamferOption = 0
                        My.Settings.ChamferD1Inch = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                    ElseIf rdDA.Checked = True Then
                        My.Settings.CreateChamferOption = 1
                        My.Settings.ChamferD1Inch = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                        My.Settings.ChamferAngle = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
                    Else
                        My.Settings.CreateChamferOption = 2
                        My.Settings.ChamferD1Inch = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                        My.Settings.ChamferD2Inch = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
                    End If
                    My.Settings.Save()
                End If
            Catch ex As Exception
            End Try

            ' Closing raises FormClosed, which removes the preview and releases the references.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Edge and face picking exclude each other. Checking one box unchecks the other, sets the
    ''' SolidWorks selection filter and enters pick mode; unchecking resets the filters.
    ''' </summary>
    Private Sub chkEdge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEdge.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkEdge)
        If chkEdge.Checked Then
            chkFace.Checked = False
            CommonFunctions.SetEdgeSelectionFilters(SWApplication)
            oModelDoc.SetPickMode()
        Else
            CommonFunctions.ResetSelectionFilters(SWApplication)
        End If
    End Sub

    ''' <summary>
    ''' Face-pick counterpart of chkEdge; the face box is visible only in distance-angle and
    ''' two-distance modes.
    ''' </summary>
    Private Sub chkFace_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFace.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkFace)
        If chkFace.Checked Then
            chkEdge.Checked = False
            CommonFunctions.SetFaceSelectionFilters(SWApplication, False)
            oModelDoc.SetPickMode()
        Else
            CommonFunctions.ResetSelectionFilters(SWApplication)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every new selection in the part, but only the mode whose box is checked handles it.
    ''' After a successful pick that box is unchecked, the preview is rebuilt, and SelectedFace gets
    ''' the False highlight call. After an edge pick SelectedFace is Nothing, so with positive
    ''' distances CreatePreview fills in the default face before the test. Equal-distance mode marks
    ''' no face because the face choice is hidden. The return value stays 0.
    ''' </summary>
    Private Function objPartDoc_NewSelectionNotify() As Integer Handles objPartDoc.NewSelectionNotify
        If chkEdge.Checked = True Then
            If SelectedFace IsNot Nothing Then CommonFunctions.HighLightFace(SWApplication, SelectedFace, True)
            If ProcessEdgeSelection() = True Then
                chkEdge.Checked = False
                CreatePreview()
                If (SelectedFace IsNot Nothing) And (rdDD.Checked = False) Then
                    CommonFunctions.HighLightFace(SWApplication, SelectedFace, False)
                End If
            End If
        ElseIf chkFace.Checked = True Then
            If SelectedFace IsNot Nothing Then CommonFunctions.HighLightFace(SWApplication, SelectedFace, True)
            If ProcessFaceSelection() = True Then
                chkFace.Checked = False
                CreatePreview()
                If SelectedFace IsNot Nothing Then
                    CommonFunctions.HighLightFace(SWApplication, SelectedFace, False)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts the latest selection only when it is an edge whose curve is a line; it then becomes
    ''' SelectedEdge, the selection is cleared and any chosen face is forgotten. Other object types
    ''' are cleared silently. A curved edge stays selected and a message asks for a linear one.
    ''' Returns True only on acceptance.
    ''' </summary>
    Private Function ProcessEdgeSelection() As Boolean
        Dim retval As Boolean = False
        Try
            ' Selection indices start at 1, so the count is also the index of the last pick.
            If swSelMgr.GetSelectedObjectCount > 0 Then
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelEDGES Then
                    Dim swEdge As Edge = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    If swEdge.GetCurve.IsLine Then
                        SelectedEdge = swEdge
                        retval = True
                        objPartDoc.ClearSelection2(True)
                        SelectedFace = Nothing
                    Else
                        MsgBox(resManager.GetString("SelectALinearEdge"), MsgBoxStyle.Information, "MDTools")
                    End If
                Else
                    objPartDoc.ClearSelection2(True)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Takes the last selected object as the chamfer's first face. It must be one of the two faces
    ''' of the selected edge; any other pick is cleared silently.
    ''' </summary>
    Private Function ProcessFaceSelection() As Boolean
        Dim retval As Boolean = False
        Try
            If swSelMgr.GetSelectedObjectCount > 0 Then
                ' Type 2 is a face; none is taken before an edge is.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES And SelectedEdge IsNot Nothing Then
                    Dim swFace As Face2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    Dim vFaces As Object = SelectedEdge.GetTwoAdjacentFaces2
                    If swFace.IsSame(vFaces(0)) Or swFace.IsSame(vFaces(1)) Then
                        SelectedFace = swFace
                        retval = True
                    End If
                End If
                objPartDoc.ClearSelection2(True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Rebuilds the preview from the current mode and text boxes; without an edge nothing changes.
    ''' Angle mode turns the angle into the second distance: 2 at 30 degrees gives 2 × tan 30° ≈
    ''' 1.155. Equal distance passes no face, so CreatePreviewForChamfer chooses and stores the
    ''' default. Exceptions are swallowed, so live typing never raises a message here.
    ''' </summary>
    Private Sub CreatePreview()
        Try
            Dim oDist As Double
            Dim oDist2 As Double
            If (rdDD.Checked = True) And SelectedEdge IsNot Nothing Then
                DeletePreviewBody()
                oDist = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                PreviewBody = CreatePreviewForChamfer(SelectedEdge, oDist, oDist, Nothing)
            ElseIf (rdDA.Checked = True) And SelectedEdge IsNot Nothing Then
                DeletePreviewBody()
                oDist = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                oDist2 = oDist * Math.Tan(MManifoldResize.EvaluateToDouble(txtChamferParam2.Text) * Math.PI / 180)
                PreviewBody = CreatePreviewForChamfer(SelectedEdge, oDist, oDist2, SelectedFace)
            ElseIf (rdD1D2.Checked = True) And SelectedEdge IsNot Nothing Then
                DeletePreviewBody()
                oDist = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
                oDist2 = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
                PreviewBody = CreatePreviewForChamfer(SelectedEdge, oDist, oDist2, SelectedFace)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the mode to a chamfer type and calls CreateChamferFeature after removing the preview.
    ''' In angle mode the second distance is 0 and the angle goes through in degrees, to be
    ''' converted there.
    ''' </summary>
    Private Sub CreateChamfer()
        Dim oDist As Double
        Dim oDist2 As Double
        If (rdDD.Checked = True) And SelectedEdge IsNot Nothing Then
            DeletePreviewBody()
            oDist = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
            CreateChamferFeature(swChamferType_e.swChamferEqualDistance, SelectedEdge, oDist, oDist, 0, Nothing)
        ElseIf (rdDA.Checked = True) And SelectedEdge IsNot Nothing Then
            DeletePreviewBody()
            oDist = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
            oDist2 = 0
            Dim oDAngle As Double = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
            CreateChamferFeature(swChamferType_e.swChamferAngleDistance, SelectedEdge, oDist, oDist2, oDAngle, SelectedFace)
        ElseIf (rdD1D2.Checked = True) And SelectedEdge IsNot Nothing Then
            DeletePreviewBody()
            oDist = MManifoldResize.EvaluateToDouble(txtChamferParam1.Text)
            oDist2 = MManifoldResize.EvaluateToDouble(txtChamferParam2.Text)
            CreateChamferFeature(swChamferType_e.swChamferDistanceDistance, SelectedEdge, oDist, oDist2, 0, SelectedFace)
        End If
    End Sub

    ''' <summary>
    ''' A temporary body, as the preview is, is hidden from the document; any other body is hidden
    ''' with HideBody. The field is then cleared, so a repeated call does nothing.
    ''' </summary>
    Private Sub DeletePreviewBody()
        If PreviewBody IsNot Nothing Then
            If PreviewBody.IsTemporaryBody = True Then
                PreviewBody.Hide(oModelDoc)
            Else
                PreviewBody.HideBody(True)
            End If
            PreviewBody = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Selects the whole text on entry so typing replaces the value; sender is used late-bound.
    ''' </summary>
    Private Sub txtChamferParam1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtChamferParam1.Enter
        sender.Select(0, Len(sender.Text))
    End Sub

    ''' <summary>
    ''' Numeric key filtering is delegated to CommonFunctions; the same applies to the second box.
    ''' </summary>
    Private Sub txtChamferParam1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtChamferParam1.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValue(sender, e, False)
    End Sub

    ''' <summary>
    ''' Every edit rebuilds the preview, so the slab follows the typed value.
    ''' </summary>
    Private Sub txtChamferParam1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChamferParam1.TextChanged
        CreatePreview()
    End Sub

    Private Sub txtChamferParam2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtChamferParam2.Enter
        sender.Select(0, Len(sender.Text))
    End Sub

    Private Sub txtChamferParam2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtChamferParam2.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValue(sender, e, False)
    End Sub

    Private Sub txtChamferParam2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChamferParam2.TextChanged
        CreatePreview()
    End Sub

    ''' <summary>
    ''' Frees the single-instance slot first, so GetInstance can open a new dialog even if the
    ''' cleanup below fails. It then removes the preview, makes the True highlight call on the
    ''' chosen face and releases the references, including the shared resource manager.
    ''' </summary>
    Private Sub frmCreateChamfer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            myInstance = Nothing
        Catch ex As Exception
        End Try


        Try
            DeletePreviewBody()
            If SelectedFace IsNot Nothing Then CommonFunctions.HighLightFace(SWApplication, SelectedFace, True)
            SelectedEdge = Nothing
            SelectedFace = Nothing
            oUtil = Nothing
            swSelMgr = Nothing
            objPartDoc = Nothing
            oModelDoc = Nothing
            SWApplication = Nothing
            resManager = Nothing
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads the key stored by From_KeyDown, which fires first. Return clicks OK, Escape clicks
    ''' Cancel, and Tab moves focus forward, or backward with Shift held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If CommonFunctions.KeyPressKeyCode = Keys.Return Then
            e.Handled = True
            btnOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            btnCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Stores the key and the Shift state in shared CommonFunctions fields for From_KeyPress to
    ''' read.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Builds a chamfer as a cut instead. It sketches the triangle between the edge start and the
    ''' two offset points on a plane through that point, dimensions both legs, and cuts along the
    ''' edge with up to three FeatureCut attempts. The document is locked and the steps are recorded
    ''' as one undo object named after the dialog. Returns the cut or Nothing.
    ''' </summary>
    Private Function CreateChamferFeatureAsExtrudeCut(ByVal swEdge As Edge, ByVal Dist1 As Double, ByVal Dist2 As Double, ByVal FirstFace As Face2) As Feature
        Dim swFeat As Feature
        oModelDoc.Lock()
        Dim swFeatMgr As FeatureManager = oModelDoc.FeatureManager
        ' Recording starts before any change, so the plane, sketch and cut undo as one step.
        oModelDoc.Extension.StartRecordingUndoObject()
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        ' SetAddToDB(True) adds sketch entities straight to the database, without snapping, and
        ' SetDisplayWhenAdded(False) keeps them from being drawn one by one.
        oModelDoc.SetAddToDB(True)
        oModelDoc.SetDisplayWhenAdded(False)
        swFeatMgr.EnableFeatureTree = False
        swFeatMgr.EnableFeatureTreeWindow = False
        oModelDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            Dist1 = oUtil.ChangeValueInInternalUnit(Dist1, LengthUnit)
            Dist2 = oUtil.ChangeValueInInternalUnit(Dist2, LengthUnit)
            Dim swMathUtil As MathUtility = SWApplication.GetMathUtility
            Dim oArray(2) As Double

            If swEdge IsNot Nothing Then
                ' ''//First Point

                Dim swCurve As Curve = swEdge.GetCurve
                Dim vEdgeParameters As Object = swEdge.GetCurveParams2
                oArray = New Double(2) {vEdgeParameters(0), vEdgeParameters(1), vEdgeParameters(2)}
                Dim EndPt1 As MathPoint = swMathUtil.CreatePoint(oArray)
                oArray = Nothing

                '//Second Point
                oArray = New Double(2) {vEdgeParameters(3), vEdgeParameters(4), vEdgeParameters(5)}
                Dim EndPt2 As MathPoint = swMathUtil.CreatePoint(oArray)
                oArray = Nothing
                Dim dblLength As Double
                dblLength = swCurve.GetLength(vEdgeParameters(6), vEdgeParameters(7))
                Dim vFaces As Object
                vFaces = swEdge.GetTwoAdjacentFaces2
                Dim swFace1 As Face2 = vFaces(0)
                Dim swFace2 As Face2 = vFaces(1)
                If FirstFace IsNot Nothing Then
                    If swFace1.IsSame(FirstFace) = False Then
                        swFace1 = vFaces(1)
                        swFace2 = vFaces(0)
                    End If
                End If

                ' Here the edge direction runs from end to start and the sign flips when the sense
                ' is False. The two reversals cancel, so the offsets match the preview's for the
                ' same face. Face 1 defaults to the first adjacent face here, unlike the preview's
                ' second.
                Dim FaceVector1 As MathVector = EndPt1.Subtract(EndPt2)

                FaceVector1 = FaceVector1.Normalise()

                Dim FaceVector2 As MathVector = swMathUtil.CreateVector(swFace1.Normal)
                Dim FaceVector3 As MathVector = swMathUtil.CreateVector(swFace2.Normal)

                FaceVector2 = FaceVector1.Cross(FaceVector2)
                If swEdge.IEdgeInFaceSense2(swFace1) = False Then
                    FaceVector2 = FaceVector2.IScale(-1)
                End If

                FaceVector2 = FaceVector2.Normalise()

                FaceVector3 = FaceVector1.Cross(FaceVector3)
                If swEdge.IEdgeInFaceSense2(swFace2) = False Then
                    FaceVector3 = FaceVector3.IScale(-1)
                End If

                FaceVector3 = FaceVector3.Normalise()

                Dim LKPt1 As MathPoint = EndPt1.AddVector(FaceVector2.IScale(Dist1))
                Dim LKPt2 As MathPoint = EndPt1.AddVector(FaceVector3.IScale(Dist2))

                'Plane perpendicular to the edge through its first end point
                oModelDoc.ClearSelection2(True)
                ' Selecting the edge, then the vertex at EndPt1 with mark 1, supplies the
                ' references InsertRefPlane uses.
                CType(swEdge, Entity).Select2(False, 0)
                oModelDoc.Extension.SelectByID2("", "VERTEX", EndPt1.ArrayData(0), EndPt1.ArrayData(1), EndPt1.ArrayData(2), True, 1, Nothing, 0)
                Dim swRefPlane As RefPlane = oModelDoc.FeatureManager.InsertRefPlane(2, 0, 4, 0, 0, 0)
                Dim swRefFeat As Feature = oModelDoc.Extension.GetLastFeatureAdded()
                swRefFeat.SetUIState(1, True)
                oModelDoc.ClearSelection2(True) : swRefFeat.Select2(False, 0)
                oModelDoc.InsertSketch2(False)
                ' The sketch is opened only to read its transform and place a point at its origin,
                ' then closed. Translating the closed sketch by EndPt1's sketch coordinates moves
                ' that point onto the edge start. The transform is read again from the feature
                ' before the sketch is reopened.
                Dim oSketch As Sketch = oModelDoc.GetActiveSketch2
                Dim oSketchRelMgr As SketchRelationManager
                oSketchRelMgr = oSketch.RelationManager
                Dim ReqdXform As MathTransform
                ReqdXform = oSketch.ModelToSketchTransform

                Dim NewEndPt1 As MathPoint = EndPt1.MultiplyTransform(ReqdXform)
                Dim swTempSkPt As SketchPoint = oModelDoc.CreatePoint2(0, 0, 0)
                oModelDoc.InsertSketch2(False)
                swRefFeat = oModelDoc.Extension.GetLastFeatureAdded()
                swRefFeat.Select2(False, 0)
                oModelDoc.SketchModifyTranslate(0, 0, NewEndPt1.ArrayData(0), NewEndPt1.ArrayData(1))

                oSketch = swRefFeat.GetSpecificFeature2
                ReqdXform = oSketch.ModelToSketchTransform
                oModelDoc.EditSketch()

                ' LKPt1 and LKPt2 are mapped into sketch space. Both legs start at the sketch
                ' origin, and the third line closes the triangle between their outer ends.
                NewEndPt1 = Nothing : NewEndPt1 = LKPt1.MultiplyTransform(ReqdXform)


                Dim swSky1Line As SketchSegment
                Dim swSketchLineEnd1 As SketchPoint
                swSky1Line = oModelDoc.CreateLine2(0, 0, 0, NewEndPt1.ArrayData(0), NewEndPt1.ArrayData(1), 0)
                Dim NewEndPt2 As MathPoint

                NewEndPt2 = Nothing
                NewEndPt2 = LKPt2.MultiplyTransform(ReqdXform)

                Dim swSky2Line As SketchSegment
                Dim swSketchLineEndA As SketchPoint
                Dim swSketchLineEndB As SketchPoint

                swSky2Line = oModelDoc.CreateLine2(0, 0, 0, NewEndPt2.ArrayData(0), NewEndPt2.ArrayData(1), 0)
                Dim swLineConnectSKY2Sky1 As SketchSegment = oModelDoc.CreateLine2(NewEndPt1.ArrayData(0), NewEndPt1.ArrayData(1), 0.0, NewEndPt2.ArrayData(0), NewEndPt2.ArrayData(1), 0.0)
                ' Coincident relations tie both leg starts to the temporary point and the ends of
                ' the closing line to the leg ends, keeping the triangle closed with its apex on
                ' that point.
                swSketchLineEnd1 = swSky1Line.GetStartPoint2 : swSketchLineEndA = swSky2Line.GetStartPoint2
                swTempSkPt.Select4(False, Nothing) : swSketchLineEnd1.Select4(True, Nothing) : oModelDoc.SketchAddConstraints("sgCOINCIDENT")
                swTempSkPt.Select4(False, Nothing) : swSketchLineEndA.Select4(True, Nothing) : oModelDoc.SketchAddConstraints("sgCOINCIDENT")
                swSketchLineEnd1 = swSky2Line.GetEndPoint2 : swSketchLineEndA = swLineConnectSKY2Sky1.GetEndPoint2
                swSketchLineEnd1.Select4(False, Nothing) : swSketchLineEndA.Select4(True, Nothing) : oModelDoc.SketchAddConstraints("sgCOINCIDENT")
                swSketchLineEnd1 = swSky1Line.GetEndPoint2 : swSketchLineEndA = swLineConnectSKY2Sky1.GetStartPoint2
                swSketchLineEnd1.Select4(False, Nothing) : swSketchLineEndA.Select4(True, Nothing) : oModelDoc.SketchAddConstraints("sgCOINCIDENT")
                swSketchLineEnd1 = swSky2Line.GetEndPoint2 : swSketchLineEndA = swLineConnectSKY2Sky1.GetEndPoint2
                swSketchLineEnd1.Select4(False, Nothing) : swSketchLineEndA.Select4(True, Nothing) : oModelDoc.SketchAddConstraints("sgCOINCIDENT")
                swSketchLineEndA = swSky1Line.GetStartPoint2 : swSketchLineEndB = swSky1Line.GetEndPoint2


                ' Each dimension is placed at its leg's midpoint, taken back to model space by the
                ' inverse of ReqdXform, and renamed Dist1 or Dist2. If no dimension is returned,
                ' the chained GetDimension throws; the outer Catch reports it and the cut is
                ' skipped.
                Dim dx1 As Double = (swSketchLineEndA.X + swSketchLineEndB.X) / 2.0
                Dim dy1 As Double = (swSketchLineEndA.Y + swSketchLineEndB.Y) / 2.0
                Dim dz1 As Double = 0
                Dim IsHorz As Boolean = False

                CreateDimensionNew(swSketchLineEndA, swSketchLineEndB, dx1, dy1, dz1, ReqdXform.Inverse, IsHorz).GetDimension.Name = "Dist1"
                swSketchLineEndA = swSky2Line.GetStartPoint2 : swSketchLineEndB = swSky2Line.GetEndPoint2
                dx1 = (swSketchLineEndA.X + swSketchLineEndB.X) / 2.0
                dy1 = (swSketchLineEndA.Y + swSketchLineEndB.Y) / 2.0
                IsHorz = False
                CreateDimensionNew(swSketchLineEndA, swSketchLineEndB, dx1, dy1, dz1, ReqdXform.Inverse, IsHorz).GetDimension.Name = "Dist2"
                oModelDoc.InsertSketch2(False)
                oModelDoc.ClearSelection2(True)

                ' IstrueKK is False only when the unit edge direction matches, within 1e-6 per
                ' component, the unit vector (0,0,1) taken through ModelToSketchTransform. It is
                ' passed as FeatureCut's third argument. E.g. an edge direction of (0,0,1) against
                ' a mapped (0,0,1) gives False.
                Dim NormVector1 As MathVector
                Dim oArray2(2) As Double
                oArray2 = New Double(2) {0.0#, 0.0#, 1.0#}
                NormVector1 = swMathUtil.CreateVector(oArray2)
                NormVector1 = NormVector1.MultiplyTransform(oSketch.ModelToSketchTransform)
                NormVector1 = NormVector1.Normalise
                FaceVector1 = FaceVector1.Normalise
                Dim IstrueKK As Boolean
                If Math.Abs(FaceVector1.ArrayData(0) - NormVector1.ArrayData(0)) < 0.000001 And Math.Abs(FaceVector1.ArrayData(1) - NormVector1.ArrayData(1)) < 0.000001 And Math.Abs(FaceVector1.ArrayData(2) - NormVector1.ArrayData(2)) < 0.000001 Then
                    IstrueKK = False
                Else
                    IstrueKK = True
                End If
                ' Depths are 1.1 and 0.1 times the edge length: a 0.02 m edge gives 0.022 and
                ' 0.002. They are passed together with through-next end conditions in both
                ' directions.
                Dim Dist11 As Double = dblLength * 1.1
                Dim Dist22 As Double = dblLength * 0.1

                ' Failed features are allowed, so a failing cut still returns an object whose
                ' error code can be read; the flag is reset after the attempts.
                SWApplication.AllowFailedFeatureCreation(True)
                oModelDoc.Extension.SelectByID2(oSketch.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                Dim IstrueFailed As Boolean = False
                Try
                    swFeat = CType(oModelDoc.FeatureManager, IFeatureManager).FeatureCut(False, False, IstrueKK, swEndConditions_e.swEndCondThroughNext, swEndConditions_e.swEndCondThroughNext, Dist11, Dist22, False, False, False, False, 1 / 180 * Math.PI, 1 / 180 * Math.PI, False, False, False, False, False, True, True)
                Catch e As Exception

                End Try
                ' A cut counts as failed when none is returned, or when GetErrorCode2 gives a
                ' nonzero code not flagged as a warning. A failed cut is deleted before the next
                ' try; a warning keeps the feature.
                If swFeat Is Nothing Then
                    IstrueFailed = True
                    Application.DoEvents()
                Else
                    Dim arrErrors As Boolean = True
                    If swFeat.GetErrorCode2(arrErrors) <> 0 Then
                        If arrErrors = False Then
                            IstrueFailed = True
                            Application.DoEvents()
                            oModelDoc.ClearSelection2(True) : swFeat.Select2(False, 0)
                            oModelDoc.EditDelete()
                            Application.DoEvents()
                        End If

                    End If
                End If

                ' The second attempt passes True as the first FeatureCut argument, and the third
                ' also inverts the direction flag. The third result is returned without a check.
                If IstrueFailed = True Then
                    IstrueFailed = False
                    Try
                        swFeat = Nothing
                        oModelDoc.ClearSelection2(True)
                        oModelDoc.Extension.SelectByID2(oSketch.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        swFeat = CType(oModelDoc.FeatureManager, IFeatureManager).FeatureCut(True, False, IstrueKK, swEndConditions_e.swEndCondThroughNext, swEndConditions_e.swEndCondThroughNext, Dist11, Dist22, False, False, False, False, 1 / 180 * Math.PI, 1 / 180 * Math.PI, False, False, False, False, False, True, True)
                    Catch e As Exception
                    End Try

                    If swFeat Is Nothing Then
                        IstrueFailed = True
                        Application.DoEvents()
                    Else
                        Dim arrErrors As Boolean = True
                        If swFeat.GetErrorCode2(arrErrors) <> 0 Then
                            If arrErrors = False Then
                                IstrueFailed = True
                                Application.DoEvents()
                                oModelDoc.ClearSelection2(True) : swFeat.Select2(False, 0)
                                oModelDoc.EditDelete()
                                Application.DoEvents()
                            End If

                        End If
                    End If

                    If IstrueFailed = True Then
                        Try
                            swFeat = Nothing
                            oModelDoc.ClearSelection2(True)
                            oModelDoc.Extension.SelectByID2(oSketch.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                            swFeat = CType(oModelDoc.FeatureManager, IFeatureManager).FeatureCut(True, False, Not (IstrueKK), swEndConditions_e.swEndCondThroughNext, swEndConditions_e.swEndCondThroughNext, Dist11, Dist22, False, False, False, False, 1 / 180 * Math.PI, 1 / 180 * Math.PI, False, False, False, False, False, True, True)
                        Catch e As Exception
                        End Try
                    End If

                End If
                SWApplication.AllowFailedFeatureCreation(False)

            End If

        Catch er As Exception
            MsgBox(er.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        ' These resets run after the Try, so any failure still unlocks the document, restores the
        ' tree and resumes graphics; the rebuild comes before graphics resume.
        oModelDoc.UnLock()
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
        oModelDoc.SetAddToDB(False)
        oModelDoc.SetDisplayWhenAdded(True)
        swFeatMgr.EnableFeatureTree = True
        swFeatMgr.EnableFeatureTreeWindow = True
        oModelDoc.EditRebuild3()

        oModelDoc.ActiveView.EnableGraphicsUpdate = True
        oModelDoc.Extension.FinishRecordingUndoObject(Me.Text)
        Return swFeat
    End Function

    ''' <summary>
    ''' Inserts a native chamfer on swEdge, tags it with a uniquely named attribute holding a new
    ''' GUID, and returns it or Nothing. Distances are converted with LengthUnit and the angle from
    ''' degrees to radians first. Like the cut, it locks the document, records one undo object and
    ''' restores every switch after the Try.
    ''' </summary>
    Private Function CreateChamferFeature(ByVal SWChamferType As swChamferType_e, ByVal swEdge As Edge, ByVal Dist1 As Double, ByVal Dist2 As Double, ByVal dAngle As Double, ByVal FirstFace As Face2) As Feature
        Dim swFeat As Feature
        Dim swFeatMgr As FeatureManager = oModelDoc.FeatureManager
        oModelDoc.Lock()
        oModelDoc.Extension.StartRecordingUndoObject()
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        oModelDoc.SetAddToDB(True)
        oModelDoc.SetDisplayWhenAdded(False)
        swFeatMgr.EnableFeatureTree = False
        swFeatMgr.EnableFeatureTreeWindow = False
        oModelDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            Dist1 = oUtil.ChangeValueInInternalUnit(Dist1, LengthUnit)
            Dist2 = oUtil.ChangeValueInInternalUnit(Dist2, LengthUnit)
            dAngle = dAngle * Math.PI / 180
            Dim swMathUtil As MathUtility = SWApplication.GetMathUtility
            Dim oArray(2) As Double

            If swEdge IsNot Nothing Then
                ' ''//First Point

                Dim swCurve As Curve = swEdge.GetCurve
                Dim vEdgeParameters As Object = swEdge.GetCurveParams2
                oArray = New Double(2) {vEdgeParameters(0), vEdgeParameters(1), vEdgeParameters(2)}
                Dim EndPt1 As MathPoint = swMathUtil.CreatePoint(oArray)
                oArray = Nothing

                '//Second Point
                oArray = New Double(2) {vEdgeParameters(3), vEdgeParameters(4), vEdgeParameters(5)}
                Dim EndPt2 As MathPoint = swMathUtil.CreatePoint(oArray)
                oArray = Nothing
                Dim dblLength As Double
                dblLength = swCurve.GetLength(vEdgeParameters(6), vEdgeParameters(7))
                Dim vFaces As Object
                vFaces = swEdge.GetTwoAdjacentFaces2
                Dim swFace1 As Face2 = vFaces(1)
                Dim swFace2 As Face2 = vFaces(0)
                ' The first distance belongs to the second adjacent face, as in the preview; when
                ' FirstFace is the other face the values are swapped. In angle mode the chamfer is
                ' restated from the other face. E.g. 2 at 30° becomes 2·tan 30° ≈ 1.155 at 60°,
                ' whose other leg is 1.155·tan 60° = 2: the same chamfer.
                If FirstFace IsNot Nothing Then
                    If swFace1.IsSame(FirstFace) = False Then
                        If SWChamferType = swChamferType_e.swChamferDistanceDistance Then
                            Dim dTemp As Double = Dist1
                            Dist1 = Dist2
                            Dist2 = dTemp
                        ElseIf SWChamferType = swChamferType_e.swChamferAngleDistance Then
                            Dist2 = Dist1 * Math.Tan(dAngle)
                            Dim dTemp As Double = Dist1
                            Dist1 = Dist2
                            Dist2 = dTemp
                            dAngle = Math.Abs((Math.PI / 2) - dAngle)
                        End If
                    End If
                End If
                ' The edge must be the only selection, since InsertFeatureChamfer works on the
                ' selected entities.
                oModelDoc.ClearSelection2(True)
                CType(swEdge, Entity).Select2(False, 0)
                ' Equal distance passes Dist1 for both distances; the literal type codes sit under
                ' their matching enum cases.
                Select Case SWChamferType
                    Case swChamferType_e.swChamferAngleDistance
                        swFeat = swFeatMgr.InsertFeatureChamfer(2, 1, Dist1, dAngle, 0, 0, 0, 0)
                    Case swChamferType_e.swChamferDistanceDistance
                        swFeat = swFeatMgr.InsertFeatureChamfer(2, 2, Dist1, 0, Dist2, 0, 0, 0)
                    Case swChamferType_e.swChamferEqualDistance
                        swFeat = swFeatMgr.InsertFeatureChamfer(2, 18, Dist1, 0, Dist1, 0, 0, 0)
                End Select
                ' The feature gets a nine-value material array, with the first three entries set
                ' to 192 and the rest to 1, in all configurations. Attribute errors are ignored,
                ' so a created chamfer is still returned.
                If swFeat IsNot Nothing Then
                    Dim MatPropValues(8) As Double
                    MatPropValues(0) = 192 : MatPropValues(1) = 192 : MatPropValues(2) = 192
                    MatPropValues(3) = 1 : MatPropValues(4) = 1 : MatPropValues(5) = 1
                    MatPropValues(6) = 1 : MatPropValues(7) = 1 : MatPropValues(8) = 1

                    swFeat.SetMaterialPropertyValues2(MatPropValues, swInConfigurationOpts_e.swAllConfiguration, "")
                    Try

                        Dim sCorner As String = "VEST_Chamfer"
                        CreateAttribute(swFeat, sCorner)
                    Catch ex As Exception

                    End Try
                Else
                    MsgBox(resManager.GetString("UnableToCreateChamferWithSpecifiedParameters"), MsgBoxStyle.Critical, "MDTools")
                End If
            End If
        Catch er As Exception
            MsgBox(er.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        ' Rebuilds once before the switches are restored and again after, then resumes graphics
        ' and closes the undo record.
        oModelDoc.EditRebuild3()
        SWApplication.AllowFailedFeatureCreation(False)
        oModelDoc.UnLock()
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
        oModelDoc.SetAddToDB(False)
        oModelDoc.SetDisplayWhenAdded(True)
        swFeatMgr.EnableFeatureTree = True
        swFeatMgr.EnableFeatureTreeWindow = True
        oModelDoc.EditRebuild3()

        oModelDoc.ActiveView.EnableGraphicsUpdate = True
        oModelDoc.Extension.FinishRecordingUndoObject(Me.Text)


        Return swFeat
    End Function

    ''' <summary>
    ''' Attaches an instance of the MDToolsNonRectFeatureAttributes definition to the feature. It
    ''' uses the first free name Attname-1, Attname-2 and so on, and writes that name back through
    ''' the ByRef argument. Any instance returned before the parameter is added and registered is
    ''' deleted at once. The instance made after Register stores a fresh GUID as FeatureID in all
    ''' configurations.
    ''' </summary>
    Private Sub CreateAttribute(ByRef swFeature As Feature, ByRef Attname As String)
        Dim swAttribDef As AttributeDef
        Dim swAttrib As SolidWorks.Interop.sldworks.Attribute
        Dim swstra(6) As String

        swAttribDef = SWApplication.DefineAttribute("MDToolsNonRectFeatureAttributes")

        Dim Counter2 As Short = 1
        Dim AttNameTemp As String = Attname & "-" & Counter2
        Counter2 += 1
        ' E.g. if VEST_Chamfer-1 is taken, the loop tries VEST_Chamfer-2; Counter2 always holds
        ' the next number to try.
        While (oModelDoc.FeatureManager.IsNameUsed(1, AttNameTemp))
            AttNameTemp = Attname & "-" & Counter2
            Counter2 += 1
        End While
        Attname = AttNameTemp

        swAttrib = swAttribDef.CreateInstance5(oModelDoc, swFeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
        If swAttrib IsNot Nothing Then
            swAttrib.Delete(True)
        End If

        swAttribDef.AddParameter("FeatureID", swParamType_e.swParamTypeString, 0, 0)
        swAttribDef.Register()
        swAttrib = swAttribDef.CreateInstance5(oModelDoc, swFeature, Attname, 1, swInConfigurationOpts_e.swThisConfiguration)
        swAttrib.GetParameter("FeatureID").SetStringValue2(Guid.NewGuid.ToString, swInConfigurationOpts_e.swAllConfiguration, "")
    End Sub

    ''' <summary>
    ''' Selects both points and maps the placement point to model space with the given transform. It
    ''' then calls AddDimension2, or AddHorizontalDimension2 when IsHorizontal is True, and sets the
    ''' last text format to 10 points.
    ''' </summary>
    Private Function CreateDimensionNew(ByRef oObj1 As SketchPoint, ByRef oObj2 As SketchPoint, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        'X, Y, Z: location to place the dimension relative to the sketch 
        'otherwise zero(0.0) for all returns nothing.

        Dim minusZERO(2) As Double
        Dim swMathUtil As MathUtility = SWApplication.GetMathUtility
        oObj1.Select4(False, Nothing)
        oObj2.Select4(True, Nothing)
        minusZERO(0) = X : minusZERO(1) = Y : minusZERO(2) = Z
        Dim swMathPt As MathPoint = swMathUtil.CreatePoint(minusZERO)
        swMathPt = swMathPt.MultiplyTransform(sketchToModeltransform)

        Dim swDispDim As DisplayDimension
        Dim newTextFormat As TextFormat
        If Not IsHorizontal Then
            swDispDim = CType(oModelDoc.AddDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2)), DisplayDimension)
        Else
            swDispDim = CType(oModelDoc.AddHorizontalDimension2(swMathPt.ArrayData(0), swMathPt.ArrayData(1), swMathPt.ArrayData(2)), DisplayDimension)
        End If
        If swDispDim IsNot Nothing Then
            Dim swAnno As Annotation = swDispDim.GetAnnotation()
            newTextFormat = swAnno.GetTextFormat((swAnno.GetTextFormatCount))
            newTextFormat.CharHeightInPts = 10
            swAnno.SetTextFormat(swAnno.GetTextFormatCount, False, newTextFormat)
            CreateDimensionNew = swDispDim
        End If
        swDispDim = Nothing : newTextFormat = Nothing
        swMathPt = Nothing
    End Function

    ''' <summary>
    ''' Positions the dialog and restores the last values for the current unit and mode. Option 0
    ''' copies the first distance into the hidden second box, 1 loads the angle, and any other value
    ''' selects two distances. The radio and text events fired here build no preview because no edge
    ''' is set yet. Checking chkEdge last starts edge picking at once, and errors are ignored so the
    ''' dialog still opens.
    ''' </summary>
    Private Sub frmCreateChamfer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            CommonFunctions.SetDialogPosition(Me, SWApplication, False, False)

            Dim oDist1 As Double
            Dim oDist2 As Double
            If LengthUnit = 0 Then
                oDist1 = My.Settings.ChamferD1MM
                oDist2 = My.Settings.ChamferD2MM
            Else
                oDist1 = My.Settings.ChamferD1Inch
                oDist2 = My.Settings.ChamferD2Inch
            End If
            txtChamferParam1.Text = oDist1

            If My.Settings.CreateChamferOption = 0 Then
                txtChamferParam2.Text = oDist1
                rdDD.Checked = True
            ElseIf My.Settings.CreateChamferOption = 1 Then
                txtChamferParam2.Text = My.Settings.ChamferAngle
                rdDA.Checked = True
            Else
                rdD1D2.Checked = True
                txtChamferParam2.Text = oDist2
            End If
            chkEdge.Focus()
            chkEdge.Checked = True

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Equal-distance mode shows one distance and hides the second box and the face chooser.
    ''' Checked is read late-bound on sender, so only the newly checked button acts.
    ''' </summary>
    Private Sub rdDD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdDD.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(rdDD)
        If sender.checked Then
            lblChamferParam1.Text = resManager.GetString("Distance")
            lblChamferParam2.Visible = False
            txtChamferParam2.Visible = False
            chkFace.Visible = False
            lblFace.Visible = False
            CreatePreview()
        End If
    End Sub

    ''' <summary>
    ''' Loading the saved angle already rebuilds the preview through TextChanged, before the
    ''' explicit call below.
    ''' </summary>
    Private Sub rdDA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdDA.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(rdDA)
        If sender.checked Then
            lblChamferParam1.Text = resManager.GetString("Distance")
            lblChamferParam2.Text = resManager.GetString("Angle")
            lblChamferParam2.Visible = True
            txtChamferParam2.Visible = True
            chkFace.Visible = True
            lblFace.Visible = True
            txtChamferParam2.Text = My.Settings.ChamferAngle
            CreatePreview()
        End If

    End Sub

    ''' <summary>
    ''' Loads the saved second distance for the current unit; the first box keeps its value.
    ''' </summary>
    Private Sub rdD1D2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdD1D2.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(rdD1D2)
        If sender.checked Then
            lblChamferParam1.Text = resManager.GetString("Distance1")
            lblChamferParam2.Text = resManager.GetString("Distance2")
            lblChamferParam2.Visible = True
            txtChamferParam2.Visible = True
            If LengthUnit = 0 Then
                txtChamferParam2.Text = My.Settings.ChamferD2MM
            Else
                txtChamferParam2.Text = My.Settings.ChamferD2Inch
            End If

            chkFace.Visible = True
            lblFace.Visible = True
            CreatePreview()
        End If
    End Sub

    ''' <summary>
    ''' Lets callers supply the resource manager before a dialog is created; the constructor then
    ''' keeps it instead of making its own.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' On each layout the DPI scale is measured from a temporary Graphics. At or above
    ''' HighScaleFactor, the check and radio controls get the high-resolution images. Failures are
    ''' ignored, leaving the standard images.
    ''' </summary>
    Private Sub frmCreateChamfer_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        Try
            Dim g As Graphics = Me.CreateGraphics()
            Dim uiScale As Single = g.DpiX / VESTReadCavityData985._4kUtils.StandardDpi
            g.Dispose()
            If uiScale >= VESTReadCavityData985._4kUtils.HighScaleFactor Then
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkEdge, My.Resources.chkCavity_high)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkFace, My.Resources.chkCavity_high)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(rdDD, My.Resources.rdDD_4k)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(rdDA, My.Resources.rdDA_4k)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(rdD1D2, My.Resources.rdD1D2_4k)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
