Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTColorCavity985
Imports VestLocalization
Imports System.Runtime.InteropServices
Imports VESTReadCavityData985
Imports VESTReadCavityData985.Extensions.GlobalVariables
Imports VESTReadCavityData985.Extensions.classes


Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    '====== Solid works variables

    'this property is set true if100% only properties are updated and graphics is not to be change

    'this variable used in case of modify block is selected. It stores the cavities which pass through the blocks.

    ' if through cavity is resized and depth control is applied
    ' this variable is used to store the feature name, which have been passed to recoloring program.
    ' This used when block is modified


#End Region

#Region "Form Events"

    ''' <summary>
    ''' main procedure which initiates Modify/draw Block process
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        If (swApp Is Nothing = False) Then
            ' A user preference toggle is switched off before any geometry is created. Near the
            ' end, swInputDimValOnCreate is set back from ToggleInputDimValueOnCreate.
            swApp.SetUserPreferenceToggle(CType(97, swUserPreferenceToggle_e), False)

            If (isDrawBlock) Then 'Code executed at the time of Drawing new blocks

                ' Key preview is off during validation and turned back on in both outcomes, so a
                ' rejected entry leaves the dialog usable.
                Me.KeyPreview = False
                Dim isValid As Boolean = ValidateForNewBlock()
                If isValid = False Then
                    Me.KeyPreview = True
                    Exit Sub
                End If

                Me.KeyPreview = True


                'Saving the New block information as current setting.
                Try
                    My.Settings.NewBlockMaterial = ComboMaterialName.Text
                    My.Settings.NewBlockMounting = ComboMountingFace.Text
                    My.Settings.Save()
                Catch ex As Exception

                End Try

            Else ' code executed at the time of Modifying the block
                Me.KeyPreview = False
                Dim isValid As Boolean = ValidateForModifyBlock()
                If isValid = False Then
                    Me.KeyPreview = True
                    Exit Sub
                End If
                Me.KeyPreview = True

                SaveSettings()

            End If


            ' Deleting the preview bodies
            Try
                DeleteBody(PreviewBody)
                DeleteBody(deltaLBody)
                DeleteBody(deltaWBody)
                DeleteBody(deltaHBody)
                If oManip Is Nothing = False Then
                    oManip.Remove()
                End If
                ' The manipulator is cleared so it is never removed twice.
                oManip = Nothing

            Catch ex As Exception
                ' this is blank no need to bother
            End Try

            ' In this section if the block dimensions are not modified for the
            ' case of modifying block nothing is done.
            ' Actually in some cases the height delta can be +/0 ie (0.005 - 0.005 = 0). In that case height parameter never comes 0 and block need to be modified
            ' hence there is an additional flag updateProperty which shows that modify is to be done in case at least one dimension of block is changed
            If isDrawBlock = False _
                AndAlso Convert.ToDouble(Me.NumericUpDownL.Value) = 0 And Convert.ToDouble(Me.NumericUpDownW.Value) = 0 _
                    And Convert.ToDouble(Me.NumericUpDownH.Value) = 0 And Not updateProperty Then

                oModel.ShowNamedView2("*Isometric", 7)
                oModel.ViewZoomtofit2()
                oModel.ClearSelection2(True)
                Me.Close()
                Exit Sub
            End If


            Me.Cursor = Cursors.WaitCursor
            ' The form is disabled so the user cannot change inputs while the model is being
            ' changed.
            Me.Enabled = False
            ' This is read before the undo record starts. It decides the undo call used and
            ' whether recolouring runs.
            Dim isVirtualComps As Boolean = LayoutVariables.IsVirtualMode(swApp, oModel, True)

            CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)
            ' From here on, every path must finish the undo record, so the whole operation stays
            ' one undo step. The draw-failure branch below also finishes it.
            oModel.Extension.StartRecordingUndoObject()

            swFeatMngr = oModel.FeatureManager

            ' shut down graphics updates of model
            oModel.ActiveView.EnableGraphicsUpdate = False

            ' Entities are added straight to the database and not displayed while being created.
            ' Both settings are reversed before each rebuild.
            oModel.SetAddToDB(True)
            oModel.SetDisplayWhenAdded(False)


            ' This is recreated on every OK click, so suppressed cavities from an earlier run are
            ' not carried over.
            oSuppressedCavityColl = New Dictionary(Of String, Feature)

            ' added on 18 Jan 2010 for draw block
            If DrawManifoldBlock() = False Then
                CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)
                'to avoid error when user deletes the block circular feature:
                oModel.SetDisplayWhenAdded(True)
                oModel.SetAddToDB(False)
                oModel.ActiveView.EnableGraphicsUpdate = True
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimValueOnCreate)
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                If (isDrawBlock) Then

                    oModel.Extension.FinishRecordingUndoObject(resManager.GetString("DrawBlock"))
                Else
                    oModel.Extension.FinishRecordingUndoObject(resManager.GetString("ModifyBlock"))
                End If
                Exit Sub
            End If

            oModel.SetDisplayWhenAdded(True)
            oModel.SetAddToDB(False)

            ' The rebuild gives the new block geometry before cavities are relocated against it.
            oModel.EditRebuild3() ' rebuild model


            ' It is added on 19 Aug 2010
            ' the underlined code prevent the cavity on the boundary of the block, not aligned to the boundary of manifold
            ' Relocation of cavity has to be done, in case of Modification of block, before calling the coloring.
            ' because coloring display the color according to the position of cavity on block.
            If (isDrawBlock = False) Then

                oModel.ActiveView.EnableGraphicsUpdate = False
                oModel.SetAddToDB(True)
                oModel.SetDisplayWhenAdded(False)
                If (Not objMDToolsBrowser Is Nothing) Then
                    ' This defers browser updates while many features change. It is reset and
                    ' followed by one UpdateBrowser call once all changes are done.
                    objMDToolsBrowser.differUpdate = True
                End If
                Try
                    ' Each delta is the entered amount multiplied by GetMultiplier for its option.
                    ' The same three products go to cavities, engravings and through cavities so
                    ' they move together. Each step has its own Try, so one failure does not skip
                    ' the others.
                    RelocateCavities(Convert.ToDouble(Me.NumericUpDownL.Value) * GetMultiplier(optAddL), _
                                    Convert.ToDouble(Me.NumericUpDownW.Value) * GetMultiplier(optAddW), _
                                     Convert.ToDouble(Me.NumericUpDownH.Value) * GetMultiplier(optAddH), _
                                     EvaluateToDouble(txtPosL.Text), EvaluateToDouble(txtPosW.Text), EvaluateToDouble(txtPosH.Text), chkDepth.Checked)
                Catch ex As Exception

                End Try

                ' Changed To change engraving on 16-03-2012.
                Try
                    RelocateUnAttachedEngarving(swApp, oModel, LengthUnit, _
                        Convert.ToDouble(Me.NumericUpDownL.Value) * GetMultiplier(optAddL), _
                                Convert.ToDouble(Me.NumericUpDownW.Value) * GetMultiplier(optAddW), _
                                Convert.ToDouble(Me.NumericUpDownH.Value) * GetMultiplier(optAddH), _
                                EvaluateToDouble(txtPosL.Text), EvaluateToDouble(txtPosW.Text), EvaluateToDouble(txtPosH.Text))

                Catch ex As Exception

                End Try

                ' Changed to change Through Cavity on 10 feb 2012
                Try
                    ResizeCavityAccordingToBlock(ThroughCavityCollection, Convert.ToDouble(Me.NumericUpDownL.Value) * GetMultiplier(optAddL), _
                                                                    Convert.ToDouble(Me.NumericUpDownW.Value) * GetMultiplier(optAddW), _
                                                                     Convert.ToDouble(Me.NumericUpDownH.Value) * GetMultiplier(optAddH))
                Catch ex As Exception

                End Try

                ' Function that stores a unique id for each part in part document.
                ' This is used to display the blockdrawing marker in cavity drawing view
                DrawingAnnotations.StoreChangeIdentifier(swApp, oModel, DrawingAnnotations.eChangeInPart.ModifyBlock, False, False, False, False, False, False, False, False)

                If (Not objMDToolsBrowser Is Nothing) Then

                    objMDToolsBrowser.differUpdate = False
                End If
                If (Not objMDToolsBrowser Is Nothing) Then

                    objMDToolsBrowser.UpdateBrowser()
                End If

                oModel.SetDisplayWhenAdded(True)
                oModel.SetAddToDB(False)
                ' Graphics updates stay off through recolouring and are only turned back on just
                ' before the form closes.
                oModel.ActiveView.EnableGraphicsUpdate = False
                oModel.EditRebuild3()
                ' End Code added on 19 Aug 2010

                If (isVirtualComps = False) Then
                    Try

                        Dim ObjColor As Coloring = New Coloring(swApp, oModel, LengthUnit)
                        Dim oFeat As Feature
                        ' Each name is looked up again after the rebuild. A name that cannot be
                        ' resolved is logged, and the remaining features are still recoloured.
                        If (Not ChangedFeatureName Is Nothing And ChangedFeatureName.Count > 0) Then


                            For Each sAction As String In ChangedFeatureName
                                Try
                                    oFeat = oModel.FeatureByName(sAction)

                                    ObjColor.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True)
                                Catch ex As Exception
                                    My.Application.Log.WriteEntry("Unable to find feature by name")
                                End Try
                            Next
                        End If

                        ' This is cleared so the next run starts with an empty set.
                        ChangedFeatureName = Nothing
                        ObjColor = Nothing
                    Catch ex As Exception

                    End Try
                End If

            End If 'End code added on 19 Aug 2010

            ' In virtual mode the undo record is finished and then the undo list is cleared, so no
            ' undo step is left behind.
            If (isVirtualComps) Then
                If (isDrawBlock) Then

                    oModel.Extension.FinishRecordingUndoObject2(resManager.GetString("DrawBlock"), True)
                Else
                    oModel.Extension.FinishRecordingUndoObject2(resManager.GetString("ModifyBlock"), True)
                End If
                oModel.ClearUndoList()
            Else
                If (isDrawBlock) Then

                    oModel.Extension.FinishRecordingUndoObject(resManager.GetString("DrawBlock"))
                Else
                    oModel.Extension.FinishRecordingUndoObject(resManager.GetString("ModifyBlock"))
                End If

            End If


            oModel.ActiveView.FrameState = swWindowState_e.swWindowMaximized

            swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimValueOnCreate)

            oModel.ShowNamedView2("*Isometric", 7)
            oModel.ViewZoomtofit2()

            oModel.ClearSelection2(True)
            oModel.ActiveView.EnableGraphicsUpdate = True
            CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)
            ' Enabled again first: a disabled form ignores Close under Mono.
            Me.Enabled = True
            Me.Close()
            Exit Sub

        End If
    End Sub

#End Region

#Region "Controls"

#End Region

End Class
