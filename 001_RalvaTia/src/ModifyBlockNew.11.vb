' Moves a block's cavities and engravings after the block is resized, and measures how far a
' cavity reaches into the block. UpdateCavityLocation finds a cavity's model-space center in one
' of three ways: from the cavity's own data, from its parent cavity, or from the first point of
' its selection sketch. It converts that center to the current length unit, shifts it by dL along
' X and by minus dH along Y and minus dW along Z, converts it back and passes it to
' MoveCavityStretchAndModifyBlock. Virtual inactive cavities are recorded by feature name in
' oSuppressedCavityColl. Inactive footprints are unsuppressed and recorded in
' oSuppressedInclinedFPParentColl. UpdateEngravingLocation applies the same shift to a wrap
' feature's point, rounding it by face, and CavityEndLocation gives a cavity's end position
' measured along its drilling axis.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports RalvaTia.Extensions.classes
Imports VESTReadCavityData985.Extensions.classes

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' oCavityData is passed ByRef but is only read and asked to move itself here. FaceName selects
    ''' which axis also receives the extra dDim shift, and EmbossTextColl is passed unchanged to the
    ''' move call.
    ''' </summary>
    Private Sub UpdateCavityLocation(ByRef oCavityData As CavityData, ByVal dL As Double, ByVal dW As Double, ByVal dH As Double, _
                                     ByVal FaceName As String, ByVal dDim As Double, _
                                     ByVal EmbossTextColl As Collection)
        Dim oSketch As Sketch
        Dim oSkPoint As SketchPoint
        Dim oMftran As MathTransform
        Dim oMPoint As MathPoint
        Dim X(2) As Double

        ' This registration runs before the zero-offset exit below, so a virtual inactive cavity
        ' is collected even when nothing moves. BH, LP and SLOT cavities are left out of the
        ' collection here.
        If oCavityData.IsVirtual Then
            If Not oCavityData.IsActiveCavity Then
                If (Not oSuppressedCavityColl Is Nothing) Then
                    If oCavityData.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant And
                        oCavityData.CavityType.ToUpperInvariant <> "LP".ToUpperInvariant And
                        oCavityData.CavityType.ToUpperInvariant <> "SLOT".ToUpperInvariant Then
                        ' An empty collection skips the key lookup. Otherwise the ContainsKey
                        ' check keeps one feature name from being added twice.
                        If oSuppressedCavityColl.Count = 0 Then
                            oSuppressedCavityColl.Add(oCavityData.swFeature.Name, oCavityData.swFeature)
                        Else
                            If Not oSuppressedCavityColl.ContainsKey(oCavityData.swFeature.Name) Then
                                oSuppressedCavityColl.Add(oCavityData.swFeature.Name, oCavityData.swFeature)
                            End If
                        End If
                    End If

                End If
            End If
        End If

        ' Faces C, E and F also count dDim, so a call with only dDim set still moves the cavity.
        ' For other faces dDim is ignored, so a face " a " with dL, dW and dH all zero and dDim =
        ' 5 exits at once.
        If FaceName.ToUpperInvariant.Trim = "C".ToUpperInvariant Or FaceName.ToUpperInvariant.Trim = "E".ToUpperInvariant Or _
            FaceName.ToUpperInvariant.Trim = "F".ToUpperInvariant Then
            If dL = 0# And dW = 0# And dH = 0# And dDim = 0# Then Exit Sub
        Else
            If dL = 0# And dW = 0# And dH = 0# Then Exit Sub
        End If

        ' Slot cavities are never moved or re-registered by this method. Only cavities with a
        ' blank FootPrintID, or that are their own footprint, go further.
        If oCavityData.CavityType.ToUpperInvariant <> "SLOT".ToUpperInvariant Then
            If oCavityData.FootPrintID.Trim = "" Or oCavityData.CavityID = oCavityData.FootPrintID Then
                If Not oCavityData.IsVirtual Then
                    ' For an advance-hole footprint, an active cavity supplies its own center. An
                    ' inactive one takes the center of its parent cavity through swApp.
                    If oCavityData.IsFootPrint And oCavityData.IsAdvanceHoleCavity = True Then
                        If oCavityData.IsActiveCavity = True Then
                            oCavityData.CavityCenterModelCord(oMPoint)
                        Else
                            oCavityData.GetParentCavityCenterPointV1(swApp, oMPoint)
                        End If

                        ' Example: if LengthUnit turns the internal point into (10, 20, 30), then
                        ' dL = 5, dH = 2 and dW = 1 give (15, 18, 29). Face C with dDim = 3 then
                        ' lowers Y to 15.
                        X(0) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(0), LengthUnit) + dL
                        X(1) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(1), LengthUnit) - dH
                        X(2) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(2), LengthUnit) - dW
                        If FaceName.ToUpperInvariant.Trim = "C".ToUpperInvariant Then
                            X(1) = X(1) - dDim
                        ElseIf FaceName.ToUpperInvariant.Trim = "E".ToUpperInvariant Then
                            X(0) = X(0) + dDim
                        ElseIf FaceName.ToUpperInvariant.Trim = "F".ToUpperInvariant Then
                            X(2) = X(2) - dDim
                        End If
                        Try
                            ' Every recognised ApparentFaceLocation converts all three coordinates
                            ' back to internal units. For any other letter, X stays in the current
                            ' unit when the point is built.
                            If oCavityData.ApparentFaceLocation.ToUpperInvariant = "A".ToUpperInvariant Or _
                                    oCavityData.ApparentFaceLocation.ToUpperInvariant = "C".ToUpperInvariant Then
                                X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                                X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                                X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                            ElseIf oCavityData.ApparentFaceLocation.ToUpperInvariant = "B".ToUpperInvariant Or _
                                    oCavityData.ApparentFaceLocation.ToUpperInvariant = "F".ToUpperInvariant Then
                                X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                                X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                                X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                            ElseIf oCavityData.ApparentFaceLocation.ToUpperInvariant = "D".ToUpperInvariant Or _
                                    oCavityData.ApparentFaceLocation.ToUpperInvariant = "E".ToUpperInvariant Then
                                X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                                X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                                X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                            End If
                        Catch ex As Exception

                        End Try

                        ' The move is bracketed by AttachSWEvents(oModel) and
                        ' AttachSWEvents(oModel, 0), in that order. Any change to the move call
                        ' should keep it between the two calls.
                        oMPoint = swMathUtil.CreatePoint(X)
                        oUtil.AttachSWEvents(oModel)
                        oCavityData.MoveCavityStretchAndModifyBlock(oMPoint, EmbossTextColl, False)
                        oUtil.AttachSWEvents(oModel, 0)
                    ElseIf oCavityData.GetCavitySelectionSketch(oSketch) Then
                        ' For sun advance-hole cavities, the sketch is replaced by the sketch of a
                        ' ProfileFeature parent. If several parents qualify, the last one in the
                        ' list is used.
                        If oCavityData.IsSunCavity = True And oCavityData.IsAdvanceHoleCavity = True Then
                            Dim obj As Object() = CType(CType(oSketch, Feature).GetParents, Object())
                            Dim oFeat As Feature
                            For Each oFeat In obj
                                If oFeat.GetTypeName.ToUpperInvariant = "ProfileFeature".ToUpperInvariant Then
                                    oSketch = oFeat.GetSpecificFeature2()
                                End If
                            Next
                        End If

                        ' The first sketch point is in sketch coordinates. Multiplying it by the
                        ' inverse of ModelToSketchTransform returns it to model coordinates before
                        ' it is shifted.
                        oSkPoint = oSketch.GetSketchPoints()(0)
                        oMftran = oSketch.ModelToSketchTransform
                        oMPoint = mdlUCS.CreatePoint(swMathUtil, oSkPoint.X, oSkPoint.Y, oSkPoint.Z)
                        oMPoint = oMPoint.MultiplyTransform(oMftran.Inverse())
                        X(0) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(0), LengthUnit) + dL
                        X(1) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(1), LengthUnit) - dH
                        X(2) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(2), LengthUnit) - dW
                        X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                        X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                        X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                        oMPoint = swMathUtil.CreatePoint(X)
                        oUtil.AttachSWEvents(oModel)
                        oCavityData.MoveCavityStretchAndModifyBlock(oMPoint, EmbossTextColl, False)
                        oUtil.AttachSWEvents(oModel, 0)
                        oSkPoint = Nothing
                        oSketch = Nothing
                    End If

                    ' An inactive footprint is found again by name and unsuppressed. The selection
                    ' is cleared first so that Select2 with Append = False leaves only this
                    ' feature selected for EditUnsuppress2.
                    If oCavityData.IsFootPrint Then
                        If Not oCavityData.IsActiveCavity Then
                            Dim swFeat As Feature = oModel.FeatureByName(oCavityData.swFeature.Name)
                            Try
                                oModel.ClearSelection2(True)
                                If swFeat.Select2(False, 0) Then
                                    oModel.EditUnsuppress2()
                                    ' Footprints unsuppressed here are recorded by name. A failed
                                    ' selection or lookup is caught and leaves the collection
                                    ' unchanged.
                                    If Not oSuppressedInclinedFPParentColl Is Nothing Then
                                        If Not oSuppressedInclinedFPParentColl.ContainsKey(swFeat.Name) Then
                                            oSuppressedInclinedFPParentColl.Add(swFeat.Name, swFeat)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                ElseIf oCavityData.Free1 = "" Then
                    ' Virtual cavities with an empty Free1 get the same shift as the footprint
                    ' path, including dDim. The move here is not wrapped in the AttachSWEvents
                    ' calls.
                    oCavityData.CavityCenterModelCord(oMPoint)
                    X(0) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(0), LengthUnit) + dL
                    X(1) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(1), LengthUnit) - dH
                    X(2) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(2), LengthUnit) - dW
                    If FaceName.ToUpperInvariant.Trim = "C".ToUpperInvariant Then
                        X(1) = X(1) - dDim
                    ElseIf FaceName.ToUpperInvariant.Trim = "E".ToUpperInvariant Then
                        X(0) = X(0) + dDim
                    ElseIf FaceName.ToUpperInvariant.Trim = "F".ToUpperInvariant Then
                        X(2) = X(2) - dDim
                    End If
                    Try
                        If oCavityData.ApparentFaceLocation.ToUpperInvariant = "A".ToUpperInvariant Or _
                                oCavityData.ApparentFaceLocation.ToUpperInvariant = "C".ToUpperInvariant Then
                            X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                            X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                            X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                        ElseIf oCavityData.ApparentFaceLocation.ToUpperInvariant = "B".ToUpperInvariant Or _
                                oCavityData.ApparentFaceLocation.ToUpperInvariant = "F".ToUpperInvariant Then
                            X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                            X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                            X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                        ElseIf oCavityData.ApparentFaceLocation.ToUpperInvariant = "D".ToUpperInvariant Or _
                                oCavityData.ApparentFaceLocation.ToUpperInvariant = "E".ToUpperInvariant Then
                            X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                            X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                            X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
                        End If
                    Catch ex As Exception

                    End Try

                    oMPoint = swMathUtil.CreatePoint(X)
                    oCavityData.MoveCavityStretchAndModifyBlock(oMPoint, EmbossTextColl, False)
                End If
            End If

            ' This repeats the registration made before the zero-offset exit, but without the SLOT
            ' exclusion, since slots never reach this point. If the first block already added the
            ' name, the key check makes this a no-op.
            If oCavityData.IsVirtual Then
                If Not oCavityData.IsActiveCavity Then
                    If (Not oSuppressedCavityColl Is Nothing) Then
                        If oCavityData.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant And
                         oCavityData.CavityType.ToUpperInvariant <> "LP".ToUpperInvariant Then
                            If oSuppressedCavityColl.Count = 0 Then
                                oSuppressedCavityColl.Add(oCavityData.swFeature.Name, oCavityData.swFeature)
                            Else
                                If Not oSuppressedCavityColl.ContainsKey(oCavityData.swFeature.Name) Then
                                    oSuppressedCavityColl.Add(oCavityData.swFeature.Name, oCavityData.swFeature)
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The point to move arrives as oMPoint, and the same zero-offset exit and axis shifts as in
    ''' UpdateCavityLocation are applied to it. FaceName here is the engraving's own face, not a
    ''' cavity's apparent face.
    ''' </summary>
    Private Sub UpdateEngravingLocation(ByVal SWApplication As SldWorks, _
                                        ByVal oModelDoc As ModelDoc2, _
                                        ByVal WrapFeature As Feature, _
                                        ByVal oMPoint As MathPoint, _
                                        ByVal dL As Double, _
                                        ByVal dW As Double, _
                                        ByVal dH As Double, _
                                        ByVal FaceName As String, _
                                        ByVal dDim As Double)
        Dim X(2) As Double
        If FaceName.ToUpperInvariant.Trim = "C".ToUpperInvariant Or FaceName.ToUpperInvariant.Trim = "E".ToUpperInvariant Or _
          FaceName.ToUpperInvariant.Trim = "F".ToUpperInvariant Then
            If dL = 0# And dW = 0# And dH = 0# And dDim = 0# Then Exit Sub
        Else
            If dL = 0# And dW = 0# And dH = 0# Then Exit Sub
        End If

        X(0) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(0), LengthUnit) + dL
        X(1) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(1), LengthUnit) - dH
        X(2) = oUtil.GetValueFromInternalUnit(oMPoint.ArrayData(2), LengthUnit) - dW
        If FaceName.ToUpperInvariant.Trim = "C".ToUpperInvariant Then
            X(1) = X(1) - dDim
        ElseIf FaceName.ToUpperInvariant.Trim = "E".ToUpperInvariant Then
            X(0) = X(0) + dDim
        ElseIf FaceName.ToUpperInvariant.Trim = "F".ToUpperInvariant Then
            X(2) = X(2) - dDim
        End If
        ' FaceName is trimmed before rounding is chosen. The two coordinates that lie in the face
        ' plane are rounded to mdlUCS.nDecimalLocation places: X and Z for A/C, X and Y for B/F, Y
        ' and Z for D/E. For example, with 2 places, 12.3456 becomes 12.35. The coordinate normal
        ' to the face is converted unrounded.
        FaceName = FaceName.Trim
        Try
            If FaceName.ToUpperInvariant = "A".ToUpperInvariant Or _
              FaceName.ToUpperInvariant = "C".ToUpperInvariant Then
                X(0) = oUtil.ChangeValueInInternalUnit(Math.Round(X(0), mdlUCS.nDecimalLocation), LengthUnit)
                X(1) = oUtil.ChangeValueInInternalUnit(X(1), LengthUnit)
                X(2) = oUtil.ChangeValueInInternalUnit(Math.Round(X(2), mdlUCS.nDecimalLocation), LengthUnit)
            ElseIf FaceName.ToUpperInvariant = "B".ToUpperInvariant Or _
              FaceName.ToUpperInvariant = "F".ToUpperInvariant Then
                X(0) = oUtil.ChangeValueInInternalUnit(Math.Round(X(0), mdlUCS.nDecimalLocation), LengthUnit)
                X(1) = oUtil.ChangeValueInInternalUnit(Math.Round(X(1), mdlUCS.nDecimalLocation), LengthUnit)
                X(2) = oUtil.ChangeValueInInternalUnit(X(2), LengthUnit)
            ElseIf FaceName.ToUpperInvariant = "D".ToUpperInvariant Or _
                FaceName.ToUpperInvariant = "E".ToUpperInvariant Then
                X(0) = oUtil.ChangeValueInInternalUnit(X(0), LengthUnit)
                X(1) = oUtil.ChangeValueInInternalUnit(Math.Round(X(1), mdlUCS.nDecimalLocation), LengthUnit)
                X(2) = oUtil.ChangeValueInInternalUnit(Math.Round(X(2), mdlUCS.nDecimalLocation), LengthUnit)
            End If
        Catch ex As Exception

        End Try
        ' oMPoint is ByVal, so the new point replaces only the local reference. Errors from
        ' MManifoldResize.UpdateLocation are caught and the method returns normally.
        oMPoint = swMathUtil.CreatePoint(X)
        Try
            MManifoldResize.UpdateLocation(SWApplication, oModelDoc, WrapFeature, oMPoint)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each coordinate is converted to the current length unit and its sign is dropped. For
    ''' example, a converted value of -15 is returned as 15, so callers cannot tell which side of
    ''' the origin a point lies on.
    ''' </summary>
    Public Sub GetLocationInCurrentUnit(ByVal cavCenter As MathPoint, ByRef LX As Double, ByRef LY As Double, ByRef LZ As Double)
        LX = Math.Abs(oUtil.GetValueFromInternalUnit(cavCenter.ArrayData(0), LengthUnit))
        LY = Math.Abs(oUtil.GetValueFromInternalUnit(cavCenter.ArrayData(1), LengthUnit))
        LZ = Math.Abs(oUtil.GetValueFromInternalUnit(cavCenter.ArrayData(2), LengthUnit))
    End Sub

    ''' <summary>
    ''' The result is in the same units as the drill depth and the Block dimensions it is combined
    ''' with. A FaceLocation other than A to F falls through all branches and returns the default 0.
    ''' </summary>
    Private Function CavityEndLocation(ByVal oCavityData As CavityData) As Double
        Dim dCavDepth As Double
        ' Sun cavities subtract their evaluated OffsetDistance from the drill depth. Slots use
        ' Circle0Depth instead of a drill depth.
        If oCavityData.IsSunCavity Then
            dCavDepth = CDbl(oCavityData.GetDrillDepth()) - MManifoldResize.EvaluateToDouble(oCavityData.OffsetDistance)
        Else
            If oCavityData.CavityType.ToUpperInvariant <> "SLOT".ToUpperInvariant Then
                dCavDepth = CDbl(oCavityData.GetDrillDepth())
            Else
                dCavDepth = oCavityData.Circle0Depth
            End If

        End If

        If oCavityData.CavityType.ToUpperInvariant <> "SLOT".ToUpperInvariant Then
            ' This adds the length of the conical tip, radius / tan(angle). For example, a
            ' diameter of 10 with an angle that converts to 60 degrees adds 5 / 1.732 ≈ 2.887.
            dCavDepth = dCavDepth + MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDia) / 2 / Math.Tan(MManifoldResize.ConvertToRadians(oCavityData.GetCircleAngle(oCavityData.GetDrillIndex)))
        Else
            dCavDepth = dCavDepth + MManifoldResize.EvaluateToDouble(oCavityData.Circle0Dia) / 2 / Math.Tan(MManifoldResize.ConvertToRadians(oCavityData.Circle0Angle))
        End If
        ' The returned position is 0.001 short of the computed tip.
        dCavDepth = dCavDepth - 0.001

        ' For faces A, B and D the depth is the position itself. For C, E and F it is measured
        ' back from the opposite side; for example, BlockH = 50 with a depth of 12 returns 38.
        If oCavityData.FaceLocation.Trim.ToUpperInvariant = "A" Or oCavityData.FaceLocation.Trim.ToUpperInvariant = "B" Or _
            oCavityData.FaceLocation.Trim.ToUpperInvariant = "D" Then
            Return dCavDepth
        ElseIf oCavityData.FaceLocation.Trim.ToUpperInvariant = "C" Then
            Return (BlockH - dCavDepth)
        ElseIf oCavityData.FaceLocation.Trim.ToUpperInvariant = "E" Then
            Return (BlockL - dCavDepth)
        ElseIf oCavityData.FaceLocation.Trim.ToUpperInvariant = "F" Then
            Return (BlockW - dCavDepth)
        End If
    End Function
End Class
