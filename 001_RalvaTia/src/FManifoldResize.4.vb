' Resizes a manifold block in the active SolidWorks part using the dimensions on this form, then
' moves existing revolved-cut cavities to match the change. The OK handler validates the inputs.
' It then calls DrawManifoldBlock inside a single undo object with graphics updates off. For an
' existing block it hands over to RelocateCavities, which shifts each cavity's selection sketch
' point by the difference between the new and stored block deltas. Shared state such as oModel,
' swApp, LengthUnit, BlockDeltaH/L/W, PreviewBody and oManip links these steps. Two shared helpers
' check for sketches and pick out the reference planes.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VestLocalization

Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form

	'Module level variable to store SolidWorks Model document object

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click

        ' Validate is handed to each validation helper in turn, and whenever it comes back True
        ' the handler stops before any model change.
        Dim Validate As Boolean

        ' FromOKButton is raised before any check, so it stays set even when validation exits
        ' early.
        FromOKButton = True

        ' A blank max-dimension field is allowed; only non-blank text must be numeric, and focus
        ' returns to the first bad field.
        If Trim(txtMAL.Text) <> "" Then
            If Not IsNumeric(Trim(txtMAL.Text)) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAL.Focus()
                Exit Sub
            End If
        End If

        If Trim(txtMAW.Text) <> "" Then
            If Not IsNumeric(Trim(txtMAW.Text)) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAW.Focus()
                Exit Sub
            End If
        End If

        If Trim(txtMAH.Text) <> "" Then
            If Not IsNumeric(Trim(txtMAH.Text)) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAH.Focus()
                Exit Sub
            End If
        End If

        ' The checks run in order H, L, W, then the MAL, MAW and MAH handlers; the first one that
        ' leaves Validate True ends the click.
        H_Validate(Validate)
        If Validate = True Then Exit Sub

        L_Validate(Validate)
        If Validate = True Then Exit Sub

        W_Validate(Validate)
        If Validate = True Then Exit Sub

        txtMAL_Validating(Validate)
        If Validate = True Then Exit Sub

        txtMAW_Validating(Validate)
        If Validate = True Then Exit Sub

        txtMAH_Validating(Validate)
        If Validate = True Then Exit Sub

        Dim TMpHeigth As Double
        Dim TMpLength As Double
        Dim TMpWidth As Double

        ' The deltas are read from the labels, not the text boxes; with Option Strict Off the
        ' trimmed string converts implicitly to Double, and blank text counts as 0 so it fails the
        ' positive check below.
        If Trim(LabelDeltaH.Text) <> "" Then
            TMpHeigth = Trim(LabelDeltaH.Text)
        Else
            TMpHeigth = 0
        End If

        ' A zero or negative height is refused and focus moves to the matching input box; length
        ' and width follow the same rule.
        If TMpHeigth <= 0 Then
            MsgBox(resManager.GetString("BlockHeight2") & resManager.GetString("ShouldBeGreaterThan") & resManager.GetString("A0") & ".", MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtDeltaH.Focus()
            Exit Sub
        End If


        If Trim(LabelDeltaL.Text) <> "" Then
            TMpLength = Trim(LabelDeltaL.Text)
        Else
            TMpLength = 0
        End If

        If TMpLength <= 0 Then
            MsgBox(resManager.GetString("BlockLength2") & resManager.GetString("ShouldBeGreaterThan") & resManager.GetString("A0") & ".", MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtDeltaL.Focus()
            Exit Sub
        End If

        If Trim(LabelDeltaW.Text) <> "" Then
            TMpWidth = Trim(LabelDeltaW.Text)
        Else
            TMpWidth = 0
        End If

        If TMpWidth <= 0 Then
            MsgBox(resManager.GetString("BlockWidth2") & resManager.GetString("ShouldBeGreaterThan") & resManager.GetString("A0") & ".", MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtDeltaW.Focus()
            Exit Sub
        End If

        ' Disabling the form and its buttons blocks a second click while the model is rebuilt, and
        ' DoCPURelax lets the status text paint first.
        Me.Cursor = Cursors.WaitCursor

        Me.Enabled = False
        CmdOk.Enabled = False
        CmdShowNearestXSection.Enabled = False
        CmdCancel.Enabled = False

        LabelStatus1.Text = resManager.GetString("Inprogress")
        DoCPURelax()


        ' Everything up to FinishRecordingUndoObject is grouped into one undo step, named
        ' DrawBlock or ModifyBlock according to IsBlockNew.
        oModel.Extension.StartRecordingUndoObject()

        swFeatMngr = oModel.FeatureManager

        oModel.ActiveView.EnableGraphicsUpdate = False
        ' Entities drawn by DrawManifoldBlock are added straight to the database and not displayed
        ' as they are added, so they do not snap to existing geometry or redraw one by one; both
        ' settings are reset right after.
        oModel.SetAddToDB(True)
        oModel.SetDisplayWhenAdded(False)

        DrawManifoldBlock()

        oModel.SetDisplayWhenAdded(True)
        oModel.SetAddToDB(False)

        ' A new block only needs a rebuild, while an existing one has its cavities shifted to fit
        ' the new size.
        If IsBlockNew Then
            oModel.EditRebuild3()
        Else
            RelocateCavities()
            DoCPURelax()
        End If

        ' The increment is stored for the current unit system; a non-numeric entry makes CDbl
        ' throw, and the setting is then left as it was.
        Try
            If LengthUnit = swLengthUnit_e.swMM Then
                My.Settings.IncrementValueMM = CDbl(TextIncreamentValue.Text)
            Else
                My.Settings.IncrementValueInch = CDbl(TextIncreamentValue.Text)
            End If
        Catch ex As Exception
        End Try

        LabelStatus1.Text = resManager.GetString("completed")

        ' Mono ignores Close on a disabled form, so the form is enabled again before it closes.
        Me.Enabled = True
        CmdOk.Enabled = True
        CmdShowNearestXSection.Enabled = True
        CmdCancel.Enabled = True

        ' Temporary bodies and real bodies are hidden through different calls, and the reference
        ' is cleared either way.
        If Not PreviewBody Is Nothing Then
            If PreviewBody.IsTemporaryBody = True Then
                PreviewBody.Hide(oModel)
            Else
                PreviewBody.HideBody(True)
            End If
            PreviewBody = Nothing
        End If

        Call CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)
        oModel.ActiveView.EnableGraphicsUpdate = True

        If IsBlockNew Then
            oModel.Extension.FinishRecordingUndoObject("DrawBlock")
        Else
            oModel.Extension.FinishRecordingUndoObject("ModifyBlock")
        End If

        oModel.ActiveView.FrameState = swWindowState_e.swWindowMaximized
        ' Restores the input-dimension-on-create preference to the value kept in
        ' ToggleInputDimValueOnCreate.
        swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimValueOnCreate)
        oModel.EditRebuild3()

        oModel.ShowNamedView2("*Isometric", 7)

        oModel.ViewZoomtofit2()

        oModel.ClearSelection2(True)

        ' The manipulator is removed from the view before the form closes, and a missing
        ' manipulator is tolerated.
        If Not oManip Is Nothing Then oManip.Remove()
        oManip = Nothing

        Me.Close()

    End Sub

    ''' <summary>
    ''' Two DoEvents passes flush pending window messages so label changes and repaints show during
    ''' long model work.
    ''' </summary>
    Public Shared Sub DoCPURelax()
        Application.DoEvents()
        Application.DoEvents()
    End Sub
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        ' ocancel is set before Close, so it is already True while the form is closing.
        ocancel = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Moves each cavity by how much the block grew or shrank. Each offset is the new delta minus
    ''' the stored BlockDelta for that axis, in the user's length unit. For example, LabelDeltaH 120
    ''' with BlockDeltaH 100 gives a YOffset of 20.
    ''' </summary>
    Private Sub RelocateCavities()

        Dim TMpWidth As String
        Dim TmpHeight As String

        Dim ZOffset As Double
        Dim TMpLength As String


        Dim YOffset As Double

        Dim XOffset As Double

        Dim NewCavityDepthH As Double


        Dim FeatItem As Feature
        Dim RevSubFeat As Feature

        Dim CavityData As VESTReadCavityData985.Extensions.classes.CavityData

        Dim CavityCount As Integer

        Dim SelectionSketch As Sketch
        Dim ModifySketchPoint As SketchPoint
        Dim TmpTransformation As MathTransform
        Dim TMpPoint As MathPoint

        TMpWidth = Trim(LabelDeltaW.Text)
        TmpHeight = Trim(LabelDeltaH.Text)
        TMpLength = Trim(LabelDeltaL.Text)

        Dim TMpWidth1 As Double
        Dim TMpLength1 As Double

        TMpWidth1 = CDbl(TMpWidth)
        NewCavityDepthH = CDbl(TmpHeight)

        TMpLength1 = CDbl(TMpLength)

        YOffset = NewCavityDepthH - BlockDeltaH

        XOffset = TMpLength1 - BlockDeltaL

        ZOffset = TMpWidth1 - BlockDeltaW

        FeatItem = oModel.FirstFeature

        ' Only RevCut features with at least two sub-features are treated as cavities; the second
        ' sub-feature is only tested for existence.
        While Not FeatItem Is Nothing

            If FeatItem.GetTypeName = "RevCut" Then

                RevSubFeat = FeatItem.GetFirstSubFeature

                If Not RevSubFeat Is Nothing Then
                    RevSubFeat = RevSubFeat.GetNextSubFeature

                    If Not RevSubFeat Is Nothing Then
                        CavityCount = CavityCount + 1

                        CavityData = New VESTReadCavityData985.Extensions.classes.CavityData(swApp, FeatItem, oModel, LengthUnit)

                        If CavityData.PrepareCavityForRead = True Then
                            ' A cavity older than version 2 aborts the whole method through
                            ' Return. The final rebuild and recoloring are then skipped, and
                            ' cavities already moved stay moved.
                            If (CavityData.CavityVersion < 2) Then
                                MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                                Return
                            End If
                            ' Events are attached only around the depth update, then detached
                            ' again before the position step attaches them once more.
                            If CheckCavityDepth.CheckState = CheckState.Checked Then
                                oUtil.AttachSWEvents(oModel, 1)
                                UpdateCavityForDrillDepth(CavityData, YOffset, XOffset, ZOffset)
                                oUtil.AttachSWEvents(oModel, 0)
                            End If

                            oUtil.AttachSWEvents(oModel, 1)

                            If CheckLLeft.CheckState = CheckState.Checked Or CheckWLeft.CheckState = CheckState.Checked Or CheckHLeft.CheckState = CheckState.Checked Then
                                ' Cavities whose FootPrintID names a different cavity are left
                                ' where they are.
                                If (CavityData.FootPrintID = "" Or CavityData.CavityID = CavityData.FootPrintID) Then

                                    If CavityData.GetCavitySelectionSketch(SelectionSketch) = True Then

                                        ' The sketch is reached through the Feature variable so
                                        ' Select2 can select it before EditSketch opens it.
                                        RevSubFeat = SelectionSketch
                                        RevSubFeat.Select2(False, 0)
                                        oModel.EditSketch()

                                        ' Only the first point returned by the selection sketch is
                                        ' moved.
                                        ModifySketchPoint = SelectionSketch.GetSketchPoints()(0)

                                        TmpTransformation = SelectionSketch.ModelToSketchTransform

                                        Dim TmpMathUtil As MathUtility

                                        TmpMathUtil = swApp.GetMathUtility

                                        TMpPoint = CreatePoint(TmpMathUtil, ModifySketchPoint.X, ModifySketchPoint.Y, ModifySketchPoint.Z)

                                        ' Applying the inverse of ModelToSketchTransform puts the
                                        ' point in model coordinates, where Y, X and Z are shifted
                                        ' by the height, length and width offsets.
                                        TMpPoint = TMpPoint.MultiplyTransform(TmpTransformation.Inverse)

                                        Dim NewPointArray(2) As Double

                                        ' Each checked side moves its coordinate: Y and Z go down
                                        ' by the height and width offsets, and X goes up by the
                                        ' length offset. For example, if height grows by 20 with
                                        ' CheckHLeft set, Y drops by 20 converted to internal
                                        ' units. Unchecked axes keep their value.
                                        If CheckHLeft.CheckState = CheckState.Checked Then
                                            NewPointArray(1) = TMpPoint.ArrayData(1) - oUtil.ChangeValueInInternalUnit(YOffset, LengthUnit)
                                        Else
                                            NewPointArray(1) = TMpPoint.ArrayData(1)
                                        End If

                                        If CheckLLeft.CheckState = CheckState.Checked Then
                                            NewPointArray(0) = TMpPoint.ArrayData(0) + oUtil.ChangeValueInInternalUnit(XOffset, LengthUnit)
                                        Else
                                            NewPointArray(0) = TMpPoint.ArrayData(0)
                                        End If

                                        If CheckWLeft.CheckState = CheckState.Checked Then
                                            NewPointArray(2) = TMpPoint.ArrayData(2) - oUtil.ChangeValueInInternalUnit(ZOffset, LengthUnit)
                                        Else
                                            NewPointArray(2) = TMpPoint.ArrayData(2)
                                        End If

                                        ' The shifted model point is turned back into sketch space
                                        ' before SetCoords, and InsertSketch2(False) then leaves
                                        ' sketch edit mode.
                                        TMpPoint = TmpMathUtil.CreatePoint(NewPointArray)
                                        TMpPoint = TMpPoint.MultiplyTransform(TmpTransformation)
                                        ModifySketchPoint.SetCoords(TMpPoint.ArrayData(0), TMpPoint.ArrayData(1), TMpPoint.ArrayData(2))
                                        oModel.InsertSketch2(False)
                                        ModifySketchPoint = Nothing

                                        SelectionSketch = Nothing

                                    End If

                                End If
                            End If

                            oUtil.AttachSWEvents(oModel, 0)

                        End If

                        CavityData = Nothing

                    End If

                End If

            End If
            FeatItem = FeatItem.GetNextFeature

        End While

        ' A single rebuild after the loop applies all the moved points together.
        oModel.EditRebuild3()

        ModifySketchPoint = Nothing
        SelectionSketch = Nothing
        TMpPoint = Nothing
        TmpTransformation = Nothing
        FeatItem = Nothing
        RevSubFeat = Nothing
        CavityData = Nothing
        Try
            ' Constructing the coloring object is the whole call, and any exception is swallowed
            ' so the resize still completes.
            Dim TMpColoringObj As New VESTColorCavity985.Coloring(swApp, oModel, LengthUnit)
        Catch ex As Exception
        End Try

    End Sub

    'Function to check whether these is any sketch exists in the part
    'Input      : oModel [ModelDoc2] SW modelDoc2
    'Output     : True / False
    Public Shared Function IsSomeSketchExistsInPart(ByRef oModel As ModelDoc2) As Boolean

		' Walks the feature tree until the first ProfileFeature. Finding one sets ftrcount to
		' False, which ends the loop and makes the result True. An empty tree returns False.
		Dim feat As Feature
		feat = oModel.FirstFeature()
		Dim ftrcount As Boolean = True


		Do While Not feat Is Nothing And ftrcount = True
			If feat.GetTypeName = "ProfileFeature" Then
				ftrcount = False
			End If
			feat = feat.GetNextFeature
		Loop

		If ftrcount = True Then
			IsSomeSketchExistsInPart = False
		Else
			IsSomeSketchExistsInPart = True
		End If
		feat = Nothing
	End Function
	Private Sub CreateAxisPlanes()

		' Expects a RefPlane somewhere in the tree. The first one found becomes XYPlane, and the
		' next two features, unchecked, become ZXPlane and YZPlane, so the three planes must be
		' consecutive.
		Dim FeatItem As SolidWorks.Interop.sldworks.Feature
		FeatItem = oModel.FirstFeature
		Do While Not FeatItem.GetTypeName = "RefPlane"
			FeatItem = FeatItem.GetNextFeature
		Loop

		XYPlane = FeatItem

		FeatItem = FeatItem.GetNextFeature

		ZXPlane = FeatItem

		FeatItem = FeatItem.GetNextFeature

		YZPlane = FeatItem

		FeatItem = Nothing


	End Sub
End Class
