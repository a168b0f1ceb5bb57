' Keeps a manifold block resize form in step with the model: it shifts cavity step depths when a
' block face moves, previews the resized block as a translucent box, measures how deep a stepped
' cavity's chosen step must reach, and checks the increment and machining-allowance boxes.
' UpdateCavityForDrillDepth picks the size change for a cavity's face from the Left check boxes
' and hands it to UpdateCavityDepth, which clamps, rounds and stores the new depths and then
' re-derives the drill depth. DrawBlockLines reads the new sizes from the delta labels and
' measures them against the BlockDelta fields. Each preview replaces the previous one in
' PreviewBody, so one preview is visible at a time.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VESTCreateSlot985.SlotData
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData985.Extensions.classes


Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Block width, height and length before resizing, in LengthUnit. DrawBlockLines subtracts them
    ''' from the delta labels to get the growth along each axis and uses them as the base box size.
    ''' </summary>
    Dim BlockDeltaW#, BlockDeltaH#, BlockDeltaL#

    ''' <summary>
    ''' Moves a cavity's step depths by DeltaX. Slots move only step 0. Other cavities move step 12
    ''' if it has a diameter, and then also step 0 when Free1 is set and UpdateStep0 is True.
    ''' Otherwise step 0 moves only when steps 1 to 11 are all blank. Each moved depth is clamped to
    ''' a floor, rounded to nDecimalDepth places and stored, and then the drill depth is recomputed
    ''' from the updated data. Cavities that match none of these cases are left unchanged.
    ''' </summary>
    Public Shared Sub UpdateCavityDepth(ByRef oCavityData As VESTReadCavityData985.Extensions.classes.CavityData, ByVal DeltaX As Double, ByVal LengthUnit As swLengthUnit_e, Optional ByVal UpdateStep0 As Boolean = True)
        Dim oUtil As VESTReadCavityData985.Extensions.classes.Utility
        Dim MinCavityDepth As Double, CdDepth As Double, ValExtra As Double
        Dim oCreateSlot As VESTCreateSlot985.SlotData

        ' Cavities of these four types never have their depth changed by a resize.
        If UCaseN(Trim(oCavityData.CavityType)) = UCaseN("BH") Or UCaseN(Trim(oCavityData.CavityType)) = UCaseN("LP") Or UCaseN(Trim(oCavityData.CavityType)) = UCaseN("ORING") Or UCaseN(Trim(oCavityData.CavityType)) = UCaseN("Undercut") Then Exit Sub
        ' A zero change leaves everything as it is and skips creating the utility object.
        If DeltaX = 0 Then Exit Sub

        ' The utility is used only to round the recomputed drill depth to the drawing precision.
        oUtil = New VESTReadCavityData985.Extensions.classes.Utility(MManifoldResize.SWApplication, MManifoldResize.SWApplication.ActiveDoc)

        'Set Precision
        If LengthUnit = swLengthUnit_e.swINCHES Then
            ' ValExtra is the margin kept above each depth floor: 0.05 in inches and 1 in any
            ' other unit. A step is never pushed to within less than this of its floor.
            ValExtra = 0.05
        Else
            ValExtra = 1
        End If

        'Determine Max cavity Depth
        If oCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Then
            ' A slot without a step-0 diameter falls through to End Sub with nothing changed.
            If Trim(oCavityData.Circle0Dia) <> "" Then

                MinCavityDepth = 0 + ValExtra
                ' Clamp rule, worked in mm with floor 1: depth 5 and DeltaX -6 gives -1, which is
                ' at or below 1, and 5 is above 1, so the depth becomes 1. Depth 0.5 and DeltaX -2
                ' keeps 0.5, so a step already below the floor is never pushed deeper below it.
                ' Depth 5 and DeltaX 3 gives 8.
                If oCavityData.Circle0Depth + DeltaX <= MinCavityDepth Then
                    If oCavityData.Circle0Depth <= MinCavityDepth Then
                        CdDepth = oCavityData.Circle0Depth
                    Else
                        CdDepth = MinCavityDepth
                    End If
                Else
                    CdDepth = CDbl(oCavityData.Circle0Depth) + DeltaX
                End If

                'Perform round function according to Length unit
                If LengthUnit = swLengthUnit_e.swINCHES Then
                    ' Both unit branches round to the same nDecimalDepth places.
                    CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                Else
                    CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                End If

                ' A real slot also gets a SlotData bound to its feature, so the new step-0 depth
                ' reaches the model feature. A virtual slot only has its data updated.
                If Not oCavityData.IsVirtual Then
                    oCreateSlot = New VESTCreateSlot985.SlotData(MManifoldResize.SWApplication, oCavityData.swFeature, MManifoldResize.SWApplication.ActiveDoc, LengthUnit)
                    oCreateSlot.Circle0Depth = CdDepth
                    ' The drill depth set below is read from oCavityData, which must hold the new depth too.
                    oCavityData.Circle0Depth = CdDepth
                Else
                    oCavityData.Circle0Depth = CdDepth
                End If

                ' This runs after the step depth is stored, so the drill depth is taken from the
                ' updated data. It is then rounded by GetDrillDepthAccToPrecision using the drill
                ' diameter and the angle of the circle at the drill index.
                oCavityData.SetDrillDepth(CDbl(oUtil.GetDrillDepthAccToPrecision((MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDepth)), (MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDia)), (MManifoldResize.EvaluateToDouble(oCavityData.GetCircleAngle(oCavityData.GetDrillIndex))), VESTCreateSlot985.mdlUCS.nDecimalDepth)))
                Exit Sub
            End If
        Else
            If Trim(oCavityData.Circle12Dia) <> "" Then
                ' For step 12 the floor is the cavity's own minimum drill depth plus ValExtra, not
                ' zero.
                MinCavityDepth = oCavityData.GetMinDrillDepth + ValExtra

                If oCavityData.Circle12Depth + DeltaX <= MinCavityDepth Then
                    If oCavityData.Circle12Depth <= MinCavityDepth Then
                        CdDepth = oCavityData.Circle12Depth
                    Else
                        CdDepth = MinCavityDepth
                    End If
                Else
                    CdDepth = CDbl(oCavityData.Circle12Depth) + DeltaX
                End If

                'Perform round function according to Length unit
                If LengthUnit = swLengthUnit_e.swINCHES Then
                    CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                Else
                    CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                End If

                ' Step 12 is stored before the drill depth is re-derived. That ordering holds on
                ' every path in this method.
                oCavityData.Circle12Depth = CdDepth
                oCavityData.SetDrillDepth(CDbl(oUtil.GetDrillDepthAccToPrecision((MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDepth)), (MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDia)), (MManifoldResize.EvaluateToDouble(oCavityData.GetCircleAngle(oCavityData.GetDrillIndex))), VESTCreateSlot985.mdlUCS.nDecimalDepth)))

                ' When Free1 is non-empty and the caller allows it, step 0 moves by the same
                ' DeltaX with a floor of ValExtra, and the drill depth is then derived again. With
                ' Free1 blank, or with UpdateStep0 False, only step 12 moves.
                If Trim(oCavityData.Free1) <> "" And UpdateStep0 = True Then

                    If Trim(oCavityData.Circle0Dia) <> "" Then

                        MinCavityDepth = 0 + ValExtra
                        If oCavityData.Circle0Depth + DeltaX <= MinCavityDepth Then
                            If oCavityData.Circle0Depth <= MinCavityDepth Then
                                CdDepth = oCavityData.Circle0Depth
                            Else
                                CdDepth = MinCavityDepth
                            End If
                        Else
                            CdDepth = CDbl(oCavityData.Circle0Depth) + DeltaX
                        End If

                        'Perform round function according to Length unit
                        If LengthUnit = swLengthUnit_e.swINCHES Then
                            CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                        Else
                            CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                        End If

                        oCavityData.Circle0Depth = CdDepth
                    End If

                    ' This recompute runs even when step 0 has no diameter, so the drill depth
                    ' always reflects the final state of this branch.
                    oCavityData.SetDrillDepth(CDbl(oUtil.GetDrillDepthAccToPrecision((MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDepth)), (MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDia)), (MManifoldResize.EvaluateToDouble(oCavityData.GetCircleAngle(oCavityData.GetDrillIndex))), VESTCreateSlot985.mdlUCS.nDecimalDepth)))

                    Exit Sub
                End If
            ElseIf Trim(oCavityData.Circle1Dia) = "" And Trim(oCavityData.Circle2Dia) = "" And Trim(oCavityData.Circle3Dia) = "" And Trim(oCavityData.Circle4Dia) = "" And Trim(oCavityData.Circle5Dia) = "" And Trim(oCavityData.Circle6Dia) = "" And Trim(oCavityData.Circle7Dia) = "" And Trim(oCavityData.Circle8Dia) = "" And Trim(oCavityData.Circle9Dia) = "" And Trim(oCavityData.Circle10Dia) = "" And Trim(oCavityData.Circle11Dia) = "" Then
                If Trim(oCavityData.Circle0Dia) <> "" Then
                    MinCavityDepth = 0 + ValExtra

                    If oCavityData.Circle0Depth + DeltaX <= MinCavityDepth Then
                        If oCavityData.Circle0Depth <= MinCavityDepth Then
                            CdDepth = oCavityData.Circle0Depth
                        Else
                            CdDepth = MinCavityDepth
                        End If
                    Else
                        CdDepth = CDbl(oCavityData.Circle0Depth) + DeltaX
                    End If

                    'Perform round function according to Length unit
                    If LengthUnit = swLengthUnit_e.swINCHES Then
                        CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                    Else
                        CdDepth = Math.Round(CdDepth, VESTCreateSlot985.mdlUCS.nDecimalDepth)
                    End If

                    oCavityData.Circle0Depth = CdDepth
                End If
                ' The drill depth is recomputed here even when Circle0Dia is blank.
                oCavityData.SetDrillDepth(CDbl(oUtil.GetDrillDepthAccToPrecision((MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDepth)), (MManifoldResize.EvaluateToDouble(oCavityData.GetDrillDia)), (MManifoldResize.EvaluateToDouble(oCavityData.GetCircleAngle(oCavityData.GetDrillIndex))), VESTCreateSlot985.mdlUCS.nDecimalDepth)))
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deepens a cavity on the face the block grows from by that size change (YOffset for H, XOffset
    ''' for L, ZOffset for W, in LengthUnit), as StretchManifold does for the stretched face: faces A,
    ''' D and B when the Left boxes are checked, C, E and F otherwise. An inclined cavity gets the
    ''' change divided by the cosine of its beta angle.
    ''' </summary>
    Private Sub UpdateCavityForDrillDepth(ByRef oCavityData As VESTReadCavityData985.Extensions.classes.CavityData, ByVal YOffset As Double, ByVal XOffset As Double, ByVal ZOffset As Double)
        Dim DeltaDimension As Double
        Select Case UCaseN(Trim(oCavityData.FaceLocation))
            ' The Case labels are evaluated at run time, so the face that matches flips with each
            ' check box. For example, with HLeft checked a cavity on face C reaches Case Else and
            ' is not deepened.
            Case If(CheckHLeft.CheckState = CheckState.Checked, "A", "C") : DeltaDimension = YOffset
            Case If(CheckLLeft.CheckState = CheckState.Checked, "D", "E") : DeltaDimension = XOffset
            Case If(CheckWLeft.CheckState = CheckState.Checked, "B", "F") : DeltaDimension = ZOffset
            Case Else : Exit Sub
        End Select
        ' Worked example: beta 60° and an offset of 2 gives 2 / cos 60° = 2 / 0.5 = 4 along the
        ' cavity axis. A beta that Val reads as 0, including non-numeric text, leaves the offset
        ' unchanged.
        If Val(oCavityData.AngleBeta) <> 0 Then DeltaDimension = DeltaDimension / Math.Cos(Val(oCavityData.AngleBeta) * Math.PI / 180)
        ' UpdateStep0 is True here, so cavities with Free1 set also have step 0 shifted.
        UpdateCavityDepth(oCavityData, DeltaDimension, LengthUnit, True)
        ' Virtual and advance-hole cavities have no SlotData pushed in UpdateCavityDepth, so their
        ' data is refreshed here with Update(False).
        If oCavityData.IsVirtual Or oCavityData.IsAdvanceHoleCavity Then oCavityData.Update(False)
    End Sub

    ''' <summary>
    ''' Builds a temporary box body the size of the block after resizing and shows it as a pale,
    ''' translucent overlay. The box grows on the sides chosen by the Left check boxes.
    ''' </summary>
    Private Sub DrawBlockLines()
        Dim dy As Double = 0, dx As Double = 0, dz As Double = 0, sBlockH As String = "", sBlockL As String = "", sBlockW As String = ""
        Dim dblBlockH As Double = 0, dblBlocKL As Double = 0, dblBlockW As Double = 0
        Dim coord(8) As Double

        Dim swModeler As Modeler

        ' A new block has no prior size to measure changes against, so no preview is drawn.
        If IsBlockNew Then Exit Sub
        ' The previous preview is hidden first and the reference is dropped, so repeated calls
        ' leave only one preview on screen. A temporary body is hidden through the model, and a
        ' regular body is hidden with HideBody.
        If Not PreviewBody Is Nothing Then
            If PreviewBody.IsTemporaryBody Then
                PreviewBody.Hide(oModel)
            Else
                PreviewBody.HideBody(True)
            End If
            PreviewBody = Nothing
        End If


        ' The labels hold the new block sizes in LengthUnit. A blank label counts as 0, and CDbl
        ' parses any other text.
        sBlockW = Trim(LabelDeltaW.Text)
        sBlockH = Trim(LabelDeltaH.Text)
        sBlockL = Trim(LabelDeltaL.Text)


        If sBlockW <> "" Then
            dblBlockW = CDbl(sBlockW)
        Else
            dblBlockW = 0
        End If
        If sBlockH <> "" Then
            dblBlockH = CDbl(sBlockH)
        Else
            dblBlockH = 0
        End If
        If sBlockL <> "" Then
            dblBlocKL = CDbl(sBlockL)
        Else
            dblBlocKL = 0
        End If

        ' The growth along each axis is the new size minus the stored base size. It is converted
        ' to internal units together with the base sizes, because the modeler works in internal
        ' units.
        dy = dblBlockH - BlockDeltaH
        dx = dblBlocKL - BlockDeltaL
        dz = dblBlockW - BlockDeltaW
        Dim iBoxDeltaW As Double = oUtil.ChangeValueInInternalUnit(BlockDeltaL, LengthUnit)
        Dim iBlockWidth As Double = oUtil.ChangeValueInInternalUnit(BlockDeltaW, LengthUnit)
        Dim iBlockHeight As Double = oUtil.ChangeValueInInternalUnit(BlockDeltaH, LengthUnit)
        dy = oUtil.ChangeValueInInternalUnit(dy, LengthUnit)
        dx = oUtil.ChangeValueInInternalUnit(dx, LengthUnit)
        dz = oUtil.ChangeValueInInternalUnit(dz, LengthUnit)
        ' With height H and growth dy, the checked case puts the centre at (-H+dy)/2 and the
        ' unchecked case at -(H+dy)/2. That is a shift of +dy/2 or -dy/2 from -H/2, so the added
        ' height lands on opposite sides of the box.
        If CheckHLeft.CheckState = 1 Then
            coord(1) = (-iBlockHeight + dy) / 2
        Else
            coord(1) = -(iBlockHeight + dy) / 2
        End If

        ' This works the same way for length: the centre moves by -dx/2 when checked and by +dx/2
        ' when unchecked.
        If CheckLLeft.CheckState = 1 Then
            coord(0) = (iBoxDeltaW - dx) / 2
        Else
            coord(0) = (iBoxDeltaW + dx) / 2
        End If
        ' The box extends from its base face along the -Z normal set at index 5 below. Example
        ' with W 0.1 and dz 0.01: when checked the base sits at 0.01 and the box reaches -0.1, so
        ' the far side stays put. When unchecked the base stays at 0 and the box reaches -0.11.
        If CheckWLeft.CheckState = 1 Then
            coord(2) = dz
            coord(8) = iBlockWidth + dz
        Else
            coord(2) = 0
            coord(8) = iBlockWidth + dz
        End If

        ' Indices 3 to 5 are the base-face normal for CreateBodyFromBox. Indices 6 to 8 are the
        ' three box sizes, each being the base size plus its growth.
        coord(5) = -1
        coord(3) = 0
        coord(4) = 0

        coord(6) = iBoxDeltaW + dx
        coord(7) = iBlockHeight + dy

        swModeler = swApp.GetModeler()
        PreviewBody = swModeler.CreateBodyFromBox(coord)
        If Not PreviewBody Is Nothing Then
            ' MaterialPropertyValues2 is read back, edited and reassigned as a whole array. Index
            ' 7 is the transparency, set to 0.85 here so the model stays visible through the
            ' preview.
            Call PreviewBody.Display2(oModel, RGB(252, 254, 192), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            Dim MaterialValues As Object = PreviewBody.MaterialPropertyValues2
            MaterialValues(7) = 0.85
            PreviewBody.MaterialPropertyValues2 = MaterialValues
        End If
        ' Forces a redraw so the temporary body appears without waiting for the next regeneration.
        Call UpdatedSolidworksGraphicRedraw(oModel)
        swModeler = Nothing

    End Sub

    ''' <summary>
    ''' Walks circles 0 to 12 in order and stops after the step ForStepNo, returning the minimum
    ''' depth computed for that step. A circle whose converted diameter is zero is skipped. If the
    ''' requested step is blank, the walk continues and the value from the last non-blank circle is
    ''' returned. If every circle is blank, the result is 0. For step 0 the result is simply its
    ''' depth.
    ''' </summary>
    Public Shared Function GetMinDepthCavity(ByVal oCavityData As CavityData, ByVal ForStepNo As Short) As Double

        Dim MinIterateDepth As Double, MinCavityDepth As Double
        Dim Depth As Double, Dia As Double, Angle As Double
        Dim PrevMinDimRadius As Double, PrevDepth As Double, PrevDia As Double, PrevAngle As Double
        Dim Depth0 As String, Dia0 As String, Angle0 As String

        Dim Radius As Double, ChangeDepth As Double, AngleR As Double
        Dim CurrentCircleRadius As Double

        Dia0 = oCavityData.Circle0Dia
        Depth0 = oCavityData.Circle0Depth
        Angle0 = oCavityData.Circle0Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)

        ' PrevDepth is set only here. Every later step's running depth is this step-0 depth plus
        ' that step's own depth, not a cumulative sum.
        If Dia Then
            Radius = Dia / 2
            MinIterateDepth = 0
            PrevDepth = Depth
            PrevDia = Dia
            PrevAngle = Angle
            PrevMinDimRadius = Depth
            MinCavityDepth = Depth
            If ForStepNo = 0 Then GoTo Step1AndStep2
        End If


        ' Steps 1 to 11 below repeat the same block. Each one measures the new step against the
        ' previous step's diameter and angle, then makes the current step the previous one for the
        ' next iteration.
        Dia0 = oCavityData.Circle1Dia
        Depth0 = oCavityData.Circle1Depth
        Angle0 = oCavityData.Circle1Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)
        If Dia Then

            CurrentCircleRadius = (Dia / 2)

            ' A previous angle of about 90° is a square shoulder, so there is no taper and the
            ' minimum is just the running depth.
            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ' The taper adds the radius drop times the cotangent of the previous angle.
                ' Example: previous diameter 20, depth 5, angle 45°, and current diameter 10 gives
                ' 5 + (10 - 5) × 1 = 10.
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            ' The running depth for the next step is the step-0 depth plus this step's depth. The
            ' value returned is the one computed before this line.
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth

            ' Jumps to the return once the requested step has been measured. Later steps are never
            ' read.
            If ForStepNo = 1 Then GoTo Step1AndStep2
        End If

        Dia0 = oCavityData.Circle2Dia
        Depth0 = oCavityData.Circle2Depth
        Angle0 = oCavityData.Circle2Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)

        If Dia Then

            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 2 Then GoTo Step1AndStep2
        End If

        Dia0 = oCavityData.Circle3Dia
        Depth0 = oCavityData.Circle3Depth
        Angle0 = oCavityData.Circle3Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)

        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If


            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 3 Then GoTo Step1AndStep2

        End If

        Dia0 = oCavityData.Circle4Dia
        Depth0 = oCavityData.Circle4Depth
        Angle0 = oCavityData.Circle4Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)

        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 4 Then GoTo Step1AndStep2

        End If

        Dia0 = oCavityData.Circle5Dia
        Depth0 = oCavityData.Circle5Depth
        Angle0 = oCavityData.Circle5Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)


        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If


            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 5 Then GoTo Step1AndStep2

        End If


        Dia0 = oCavityData.Circle6Dia
        Depth0 = oCavityData.Circle6Depth
        Angle0 = oCavityData.Circle6Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)

        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 6 Then GoTo Step1AndStep2

        End If

        Dia0 = oCavityData.Circle7Dia
        Depth0 = oCavityData.Circle7Depth
        Angle0 = oCavityData.Circle7Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)


        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 7 Then GoTo Step1AndStep2

        End If

        Dia0 = oCavityData.Circle8Dia
        Depth0 = oCavityData.Circle8Depth
        Angle0 = oCavityData.Circle8Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)

        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 8 Then GoTo Step1AndStep2


        End If


        Dia0 = oCavityData.Circle9Dia
        Depth0 = oCavityData.Circle9Depth
        Angle0 = oCavityData.Circle9Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)


        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If
            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 9 Then GoTo Step1AndStep2


        End If

        Dia0 = oCavityData.Circle10Dia
        Depth0 = oCavityData.Circle10Depth
        Angle0 = oCavityData.Circle10Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)


        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If


            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 10 Then GoTo Step1AndStep2

        End If

        Dia0 = oCavityData.Circle11Dia
        Depth0 = oCavityData.Circle11Depth
        Angle0 = oCavityData.Circle11Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)


        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If

            PrevDia = Dia
            PrevAngle = Angle
            MinCavityDepth = PrevDepth + Depth
            PrevMinDimRadius = MinIterateDepth
            If ForStepNo = 11 Then GoTo Step1AndStep2

        End If

        ' Step 12 is the last step, so no previous-step values are carried forward, and control
        ' falls straight through to the return.
        Dia0 = oCavityData.Circle12Dia
        Depth0 = oCavityData.Circle12Depth
        Angle0 = oCavityData.Circle12Angle

        'Changing Dia, Depth, Angle to Double value
        ConvertDiaDepthAngleToDouble(Dia, Depth, Angle, Dia0, Depth0, Angle0)


        If Dia Then


            CurrentCircleRadius = (Dia / 2)

            If IsTendsToZero(PrevAngle - 90) Then
                Radius = (Dia / 2)
                MinIterateDepth = MinCavityDepth
            Else
                ChangeDepth = (PrevDia / 2) - CurrentCircleRadius
                AngleR = PrevAngle * (Math.PI / 180)
                MinIterateDepth = MinCavityDepth + (ChangeDepth * Math.Cos(AngleR) / Math.Sin(AngleR))
            End If


            PrevMinDimRadius = MinIterateDepth
            MinCavityDepth = Depth

        End If

' All early exits land here, so the returned value is always the one from the last step measured.
Step1AndStep2:
        Return PrevMinDimRadius

    End Function

    Private Sub TextIncreamentValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextIncreamentValue.TextChanged
        ' The text is checked for numeric content on every keystroke.
        ValidateNumericData(TextIncreamentValue)
    End Sub

    Private Sub TextIncreamentValue_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextIncreamentValue.Enter
        ' The whole text is selected when the box gains focus, so typing replaces the old value.
        selectTextInFormField(TextIncreamentValue)
    End Sub

    ''' <summary>
    ''' Blank or non-numeric text is replaced with 0. Cancel is written back unchanged, so focus is
    ''' never held in this box.
    ''' </summary>
    Private Sub TextIncreamentValue_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TextIncreamentValue.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim str As String
        str = Trim(TextIncreamentValue.Text)

        If str <> "" Then
            If Not IsNumeric(str) Then
                TextIncreamentValue.Text = 0
            End If
        Else
            TextIncreamentValue.Text = 0
        End If

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtMAH_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAH.Leave
        ' Leaving the box toward the Cancel button passes True, which skips validation so the form
        ' can still be cancelled.
        If Not CmdCancel.Focused Then
            ocancel = False
            txtMAH_Validated(ocancel)
        Else
            ocancel = True
            txtMAH_Validated(ocancel)
        End If
    End Sub

    Private Sub txtMAH_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMAH.TextChanged
        ValidateNumericData(txtMAH)
    End Sub

    Private Sub txtMAH_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMAH.Enter
        SetFocusAppropriateTextBox(txtMAH)
    End Sub

    ''' <summary>
    ''' Called from the Leave handler rather than wired to an event. When not cancelling, an
    ''' allowance rejected by BlockDimensionAllowance_Validate gets focus back with its text
    ''' selected.
    ''' </summary>
    Private Sub txtMAH_Validated(ByRef ocancel As Boolean)
        If ocancel = False Then
            Dim Cancel As Boolean
            BlockDimensionAllowance_Validate(Cancel, txtMAH)

            If Cancel = True Then
                txtMAH.Focus()
                txtMAH.Select(0, txtMAH.Text.Length)
            Else
                ' The allowance must be smaller than the stock height. Example: stock 50 with
                ' allowance 50 gives 0, which shows the message. Both values 0 are allowed with no
                ' message. Here the message only informs, and focus is not held.
                Dim dblSbh As Double, dblSbH0 As Double
                If Trim(txtRStockH.Text) <> "" Then
                    dblSbh = CDbl(Trim(txtRStockH.Text))
                Else
                    dblSbh = 0
                End If

                If Trim(txtMAH.Text) <> "" Then
                    dblSbH0 = CDbl(Trim(txtMAH.Text))
                Else
                    ' A blank allowance is written back to the box as 0.
                    txtMAH.Text = 0
                    dblSbH0 = 0
                End If

                If Not (dblSbh = 0 And dblSbH0 = 0) Then
                    If (dblSbh - dblSbH0) <= 0 Then
                        MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same checks as txtMAH_Validated but reports failure through Cancel instead of
    ''' refocusing. That includes the allowance-versus-stock rule, which here also sets Cancel.
    ''' </summary>
    Private Sub txtMAH_Validating(ByRef Cancel As Boolean)
        BlockDimensionAllowance_Validate(Cancel, txtMAH)

        If Cancel = False Then
            Dim dblSbh As Double, dblSbH0 As Double
            If Trim(txtRStockH.Text) <> "" Then
                dblSbh = CDbl(Trim(txtRStockH.Text))
            Else
                dblSbh = 0
            End If

            If Trim(txtMAH.Text) <> "" Then
                dblSbH0 = CDbl(Trim(txtMAH.Text))
            Else
                txtMAH.Text = 0
                dblSbH0 = 0
            End If

            If Not (dblSbh = 0 And dblSbH0 = 0) Then
                If (dblSbh - dblSbH0) <= 0 Then
                    MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    Cancel = True
                End If
            End If
        End If
    End Sub

End Class
