' Resizes a block model in SolidWorks and keeps its cavities in step with the new size.
' UpdateBlockDimensions reads an axis pair and a size pair from two combo boxes. It turns them
' into direct L/W/H entries when drawing a new block, or into add/remove amounts on the up-down
' controls otherwise. RelocateCavities takes per-axis deltas and resize positions, shifts each
' cavity centre lying at or beyond a position, and, when asked, changes the depth of cavities
' whose drilled end crosses the position on their drilling axis. Faces pair up per axis (A/C
' height, B/F width, D/E length): A, B and D are measured from the origin, and C, E and F from
' BlockH, BlockW and BlockL.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Color
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports IxmeMex
Imports Microsoft.VisualBasic
Imports VESTReadCavityData985.Extensions
Imports VESTReadCavityData985.Extensions.classes
Imports VESTReadCavityData985.Extensions.cavity
Imports VESTReadCavityData985.Extensions.search
Imports VESTReadCavityData985.Extensions.property
Imports VeldeRo
Imports FenleVio
Imports System.Windows.Forms

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    ' Declare the active document.

    Public WithEvents ComboDimension As ComboBox

    ''' <summary>
    ''' Deltas are the signed size change per axis, and posL/posW/posH are where each change
    ''' applies; all are compared in LengthUnit against absolute centre coordinates. Each cavity's
    ''' two in-plane coordinates are tested against its face's in-plane positions. The delta of the
    ''' face's drilling axis goes to UpdateCavityLocation as dDim, and UpdateDepth turns on the
    ''' depth pass for that axis.
    ''' </summary>
    Friend Sub RelocateCavities(ByVal deltaL As Double, ByVal deltaW As Double, ByVal deltaH As Double, _
                                ByVal posL As Double, ByVal posW As Double, ByVal posH As Double, _
                                ByVal UpdateDepth As Boolean)
        Dim swFeat As Feature
        Dim loc1 As Double
        Dim loc2 As Double
        Dim loc3 As Double
        Dim swMathPt As MathPoint
        Dim BlockCord(2) As Double
        swFeat = oModel.FirstFeature()

        Dim allCavityData As Collection
        ' LayoutVariables is built fresh from swApp and oModel on each call, so the collection
        ' reflects the model before any cavity here is moved.
        Dim oLayout As New LayoutVariables(swApp, oModel)
        allCavityData = oLayout.GetAllCavityDataCollection(swApp, oModel, LengthUnit)
        Dim oCavityData As CavityData
        For Each oCavityData In allCavityData
            If (UCaseN(oCavityData.CavityType.Trim()) <> UCaseN("undercut")) And (UCaseN(oCavityData.CavityType.Trim()) <> UCaseN("Oring")) Then
                'Bypass undercuts and oring
                Dim sCurrentFace As String = String.Empty
                ' The face letter comes from the stored FaceLocation, or is derived from the
                ' cavity's face with DecideFaceSide when that is empty. Any exception leaves
                ' sCurrentFace empty, and the check below then skips the cavity.
                Try
                    sCurrentFace = oCavityData.FaceLocation
                    If sCurrentFace = String.Empty Then
                        Dim sFace As Face2
                        oCavityData.GetCavityFace(sFace)
                        sCurrentFace = DecideFaceSide(sFace)
                        sFace = Nothing
                    End If
                Catch ex As Exception
                End Try
                If (sCurrentFace <> String.Empty) Then
                    ' Reset per cavity; it is set only by the depth pass, never by the move, and
                    ' decides whether a virtual cavity is updated at the end.
                    Dim bIsCavityLocationModified As Boolean = False
                    ' Trimming and invariant upper-casing make " a " and "A" pick the same branch.
                    ' Letters outside A–F match no Case, so such a cavity is neither moved nor
                    ' re-deepened.
                    Select Case sCurrentFace.Trim().ToUpperInvariant()
                        Case "A", "C"
                            'Location of the cavity will remain same.
                            If oCavityData.CavityCenterModelCord(swMathPt) Then
                                ' For A/C cavities, loc1 (X) and loc3 (Z) are the in-plane
                                ' coordinates, and loc2, along the drilling axis, is not compared.
                                ' If the centre can't be read, no move happens, but the depth pass
                                ' below still runs.
                                GetLocationInCurrentUnit(swMathPt, loc1, loc2, loc3)
                                Dim delLength As Double
                                Dim delWidth As Double
                                Dim delHeight As Double
                                ' Only cavities lying at or beyond the resize position move along
                                ' with it. Both sides are rounded to 6 places so a centre sitting
                                ' on posL, give or take noise, counts as beyond it and is shifted.
                                If (((Math.Round(loc1, 6) >= Math.Round(posL, 6))) And (deltaL <> 0)) Then
                                    delLength = deltaL
                                Else
                                    delLength = 0
                                End If
                                ' Example: posW 40 and deltaW 5. A centre at |Z| 40.0000004 rounds
                                ' to 40 and is moved by 5, while one at 39.99 stays put.
                                If (((Math.Round(loc3, 6) >= Math.Round(posW, 6))) And (deltaW <> 0)) Then
                                    delWidth = deltaW
                                Else
                                    delWidth = 0
                                End If
                                delHeight = 0
                                ' delHeight stays zero because height is the A/C drilling axis.
                                ' deltaH goes in as dDim instead, which shifts a virtual face-C
                                ' cavity with its face wherever posH lies.
                                UpdateCavityLocation(oCavityData, delLength, delWidth, delHeight, sCurrentFace.Trim().ToUpperInvariant(), deltaH)
                            End If
                            ' The Then branch is empty, so nothing happens unless UpdateDepth is
                            ' set and deltaH is non-zero. The test below reads FaceLocation, not
                            ' sCurrentFace, so any value other than A after trimming takes the
                            ' far-face test, including a FaceLocation that was empty and was
                            ' resolved through DecideFaceSide.
                            If Not (UpdateDepth And Not (deltaH = 0)) Then
                            ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "A") Then
                                ' A face-A cavity drills in from the origin side, and its depth
                                ' changes only if its tip passes posH. The last argument is True
                                ' only if the first step (Circle0Depth) is also past posH.
                                ' Example: posH 30 with end 35 and step0 20 passes False; with
                                ' step0 32 it passes True.
                                If (CavityEndLocation(oCavityData) > posH) Then
                                    If (CavityStep0Location(oCavityData) > posH) Then
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaH, LengthUnit, True)
                                        bIsCavityLocationModified = True
                                    Else
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaH, LengthUnit, False)
                                        bIsCavityLocationModified = True
                                    End If
                                End If
                            Else
                                ' Far-face locations are BlockH minus depth, so crossing posH
                                ' means falling below it. Example: BlockH 100 and tip depth 80
                                ' give 20, which is under posH 30, so the depth is updated.
                                If (CavityEndLocation(oCavityData) < posH) Then
                                    If (CavityStep0Location(oCavityData) < posH) Then
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaH, LengthUnit, True)
                                        bIsCavityLocationModified = True
                                    Else
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaH, LengthUnit, False)
                                        bIsCavityLocationModified = True
                                    End If
                                End If
                            End If

                        ' B/F cavities drill along width. loc1 (length) and loc2 (height) are
                        ' tested against posL and posH, deltaW is passed as dDim so face-F
                        ' cavities follow the far width face, and the depth pass compares against
                        ' posW.
                        Case "B", "F"
                            If oCavityData.CavityCenterModelCord(swMathPt) Then
                                GetLocationInCurrentUnit(swMathPt, loc1, loc2, loc3)
                                Dim delLength As Double
                                Dim delWidth As Double
                                Dim delHeight As Double

                                If (((Math.Round(loc1, 6) >= Math.Round(posL, 6))) And (deltaL <> 0)) Then
                                    delLength = deltaL
                                Else
                                    delLength = 0
                                End If
                                If (((Math.Round(loc2, 6) >= Math.Round(posH, 6))) And (deltaH <> 0)) Then
                                    delHeight = deltaH
                                Else
                                    delHeight = 0
                                End If
                                delWidth = 0
                                UpdateCavityLocation(oCavityData, delLength, delWidth, delHeight, sCurrentFace.Trim().ToUpperInvariant(), deltaW)
                            End If
                            ' Same empty-Then guard as the A/C case, keyed on deltaW; only a
                            ' FaceLocation of B is measured from the origin here.
                            If Not (UpdateDepth And Not (deltaW = 0)) Then
                            ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "B") Then
                                If (CavityEndLocation(oCavityData) > posW) Then
                                    If (CavityStep0Location(oCavityData) > posW) Then
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaW, LengthUnit, True)
                                        bIsCavityLocationModified = True
                                    Else
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaW, LengthUnit, False)
                                        bIsCavityLocationModified = True
                                    End If
                                End If
                            Else
                                If (CavityEndLocation(oCavityData) < posW) Then
                                    If (CavityStep0Location(oCavityData) < posW) Then
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaW, LengthUnit, True)
                                        bIsCavityLocationModified = True
                                    Else
                                        FManifoldResize.UpdateCavityDepth(oCavityData, deltaW, LengthUnit, False)
                                        bIsCavityLocationModified = True
                                    End If
                                End If
                            End If
                        ' D/E cavities drill along length. loc3 (width) is tested against posW and
                        ' loc2 (height) against posH, deltaL is passed as dDim so face-E cavities
                        ' follow the far length face, and depths are compared against posL.
                        Case "D", "E"
                            If oCavityData.CavityCenterModelCord(swMathPt) Then
                                GetLocationInCurrentUnit(swMathPt, loc1, loc2, loc3)
                                Dim delLength As Double
                                Dim delWidth As Double
                                Dim delHeight As Double


                                If (((Math.Round(loc3, 6) >= Math.Round(posW, 6))) And (deltaW <> 0)) Then
                                    delWidth = deltaW
                                Else
                                    delWidth = 0
                                End If
                                If (((Math.Round(loc2, 6) >= Math.Round(posH, 6))) And (deltaH <> 0)) Then
                                    delHeight = deltaH
                                Else
                                    delHeight = 0
                                End If
                                delLength = 0
                                UpdateCavityLocation(oCavityData, delLength, delWidth, delHeight, sCurrentFace.Trim().ToUpperInvariant(), deltaL)
                            End If

                            ' Written as a plain If, but the rule matches the other cases: the
                            ' depth changes only when UpdateDepth is set and deltaL is non-zero.
                            If UpdateDepth And Not (deltaL = 0) Then
                                If (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "D") Then
                                    If (CavityEndLocation(oCavityData) > posL) Then
                                        If (CavityStep0Location(oCavityData) > posL) Then
                                            FManifoldResize.UpdateCavityDepth(oCavityData, deltaL, LengthUnit, True)
                                            bIsCavityLocationModified = True
                                        Else
                                            FManifoldResize.UpdateCavityDepth(oCavityData, deltaL, LengthUnit, False)
                                            bIsCavityLocationModified = True
                                        End If
                                    End If
                                Else
                                    ' For E (or any non-D value) the tip location is BlockL minus
                                    ' depth, so the tip crosses posL when it drops below it.
                                    If (CavityEndLocation(oCavityData) < posL) Then
                                        If (CavityStep0Location(oCavityData) < posL) Then
                                            FManifoldResize.UpdateCavityDepth(oCavityData, deltaL, LengthUnit, True)
                                            bIsCavityLocationModified = True
                                        Else
                                            FManifoldResize.UpdateCavityDepth(oCavityData, deltaL, LengthUnit, False)
                                            bIsCavityLocationModified = True
                                        End If
                                    End If
                                End If
                            End If
                            'Location and Depth of the cavity will be changed.
                    End Select
                    ' Only virtual cavities whose depth was changed are rebuilt with
                    ' Update(False), and graphics updating is left switched off around it.
                    If (oCavityData.IsVirtual) And (bIsCavityLocationModified = True) Then
                        oModel.ActiveView.EnableGraphicsUpdate = False
                        oCavityData.Update(False)
                        oModel.ActiveView.EnableGraphicsUpdate = False
                    End If
                End If
            End If
        Next
        oCavityData = Nothing
    End Sub

    ''' <summary>
    ''' Moves one cavity: X gains dL, and Y and Z lose dH and dW. The work is done in LengthUnit,
    ''' rounded to mdlUCS.nDecimalLocation places, then converted back. Non-virtual cavities move by
    ''' editing the first point of their selection sketch; virtual ones move through MoveCavity,
    ''' where dDim also shifts C, E and F cavities. Slots, cavities whose FootPrintID is set and
    ''' differs from CavityID, and virtual cavities with a non-empty Free1 are left alone.
    ''' </summary>
    Private Sub UpdateCavityLocation(ByRef oCavityData As CavityData, _
                                     ByVal dL As Double, _
                                     ByVal dW As Double, _
                                     ByVal dH As Double, _
                                     ByVal FaceName As String, _
                                     ByVal dDim As Double)
        Dim oSketch As Sketch
        Dim oSknPt As SketchPoint
        Dim oMathTransform As MathTransform
        Dim ptOffset As MathPoint
        Dim RelPos(2) As Double
        ' On far faces C, E and F, a non-zero dDim alone is reason to continue, since that face
        ' travels with the block. For A, B and D, only the three in-plane deltas count.
        If (FaceName.ToUpperInvariant().Trim() = "C".ToUpperInvariant()) Or (FaceName.ToUpperInvariant().Trim() = "E".ToUpperInvariant()) Or (FaceName.ToUpperInvariant().Trim() = "F".ToUpperInvariant()) Then
            If ((dL = 0) And (dW = 0) And (dH = 0) And (dDim = 0)) Then
                Exit Sub
            End If
        Else
            If (dL = 0) And (dW = 0) And (dH = 0) Then
                Exit Sub
            End If
        End If

        If (oCavityData.CavityType.ToUpperInvariant() <> "SLOT".ToUpperInvariant()) Then
            If (oCavityData.FootPrintID.Trim() = "") Or (oCavityData.CavityID = oCavityData.FootPrintID) Then
                If oCavityData.IsVirtual = False Then
                    ' This branch offsets by dL, dH and dW only. If no selection sketch is
                    ' returned, nothing is moved.
                    If oCavityData.GetCavitySelectionSketch(oSketch) Then
                        CType(oSketch, Feature).Select2(False, 0)
                        ' The sketch is put into edit mode before its point is changed, and
                        ' InsertSketch2(False) further down ends that edit.
                        oModel.EditSketch()
                        ' Only the first point returned by GetSketchPoints is moved.
                        oSknPt = oSketch.GetSketchPoints()(0)
                        oMathTransform = oSketch.ModelToSketchTransform
                        ' Sketch point coordinates are in sketch space. The point is taken to
                        ' model space with the inverse transform, offset there, then brought back
                        ' with the forward transform before SetCoords.
                        ptOffset = mdlUCS.CreatePoint(swMathUtil, oSknPt.X, oSknPt.Y, oSknPt.Z)
                        'ptOffset is a MathPoint defined in 3D SketchSpace
                        'Convert to ModelSpace
                        ptOffset = ptOffset.MultiplyTransform(oMathTransform.Inverse())
                        ' Example: if the converted X, Y and Z are 50, -20 and -10, then dL 10, dH
                        ' 5 and dW 0 give 60, -25 and -10. Because Y and Z are lowered while
                        ' GetLocationInCurrentUnit compares magnitudes, a positive delta moves a
                        ' negative-coordinate centre further from the origin.
                        RelPos(0) = oUtil.GetValueFromInternalUnit(ptOffset.ArrayData(0), LengthUnit) + dL
                        RelPos(1) = oUtil.GetValueFromInternalUnit(ptOffset.ArrayData(1), LengthUnit) - dH
                        RelPos(2) = oUtil.GetValueFromInternalUnit(ptOffset.ArrayData(2), LengthUnit) - dW
                        ' Rounding in LengthUnit before converting back keeps repeated resizes
                        ' from piling up conversion noise in the stored coordinates.
                        RelPos(0) = oUtil.ChangeValueInInternalUnit(Math.Round(RelPos(0), mdlUCS.nDecimalLocation), LengthUnit)
                        RelPos(1) = oUtil.ChangeValueInInternalUnit(Math.Round(RelPos(1), mdlUCS.nDecimalLocation), LengthUnit)
                        RelPos(2) = oUtil.ChangeValueInInternalUnit(Math.Round(RelPos(2), mdlUCS.nDecimalLocation), LengthUnit)
                        ptOffset = swMathUtil.CreatePoint(RelPos)
                        ptOffset = ptOffset.MultiplyTransform(oMathTransform)
                        oSknPt.SetCoords(ptOffset.ArrayData(0), ptOffset.ArrayData(1), ptOffset.ArrayData(2))
                        oModel.InsertSketch2(False)
                        oSknPt = Nothing : oSketch = Nothing
                        Exit Sub
                    End If
                Else
                    If (oCavityData.Free1 = "") Then
                        oCavityData.CavityCenterModelCord(ptOffset)
                        RelPos(0) = oUtil.GetValueFromInternalUnit(ptOffset.ArrayData(0), LengthUnit) + dL
                        RelPos(1) = oUtil.GetValueFromInternalUnit(ptOffset.ArrayData(1), LengthUnit) - dH
                        RelPos(2) = oUtil.GetValueFromInternalUnit(ptOffset.ArrayData(2), LengthUnit) - dW
                        ' dDim moves the far-face cavity along its own drilling axis: C down on Y,
                        ' F down on Z, and E up on X. Example: a face-E centre at X 100 with
                        ' deltaL 20 ends at 120, plus any dL.
                        If (FaceName.ToUpperInvariant().Trim() = "C".ToUpperInvariant()) Then
                            RelPos(1) = RelPos(1) - dDim
                        ElseIf (FaceName.ToUpperInvariant().Trim() = "E".ToUpperInvariant()) Then
                            RelPos(0) = RelPos(0) + dDim
                        ElseIf (FaceName.ToUpperInvariant().Trim() = "F".ToUpperInvariant()) Then
                            RelPos(2) = RelPos(2) - dDim
                        End If
                        RelPos(0) = oUtil.ChangeValueInInternalUnit(Math.Round(RelPos(0), mdlUCS.nDecimalLocation), LengthUnit)
                        RelPos(1) = oUtil.ChangeValueInInternalUnit(Math.Round(RelPos(1), mdlUCS.nDecimalLocation), LengthUnit)
                        RelPos(2) = oUtil.ChangeValueInInternalUnit(Math.Round(RelPos(2), mdlUCS.nDecimalLocation), LengthUnit)
                        ptOffset = swMathUtil.CreatePoint(RelPos)
                        oCavityData.MoveCavity(ptOffset, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the centre's X, Y and Z as LengthUnit values with their signs dropped.
    ''' RelocateCavities therefore compares distances from the origin on each axis; for example,
    ''' both -30 and 30 become 30.
    ''' </summary>
    Public Sub GetLocationInCurrentUnit(ByVal cavCenter As MathPoint, ByRef LX As Double, _
                                       ByRef LY As Double, ByRef LZ As Double)
        LX = Math.Abs(oUtil.GetValueFromInternalUnit(cavCenter.ArrayData(0), LengthUnit))
        LY = Math.Abs(oUtil.GetValueFromInternalUnit(cavCenter.ArrayData(1), LengthUnit))
        LZ = Math.Abs(oUtil.GetValueFromInternalUnit(cavCenter.ArrayData(2), LengthUnit))
    End Sub

    ''' <summary>
    ''' Gives where the cavity tip lies on its drilling axis, in the same frame as posL/posW/posH.
    ''' It is depth plus cone tip length minus 0.001, measured from the origin for A/B/D and from
    ''' BlockH, BlockL or BlockW for C, E or F. Any other face value returns 0.
    ''' </summary>
    Private Function CavityEndLocation(ByVal oCavityData As CavityData) As Double
        Dim currentLoc As Double
        Dim loc1 As Double
        ' A sun cavity's drill depth is reduced by its OffsetDistance; slots use their first
        ' circle's depth instead of the drill depth.
        If oCavityData.IsSunCavity Then
            loc1 = oCavityData.GetDrillDepth() - EvaluateToDouble(oCavityData.OffsetDistance)
        Else
            If (oCavityData.CavityType.ToUpperInvariant() <> "SLOT".ToUpperInvariant()) Then
                loc1 = oCavityData.GetDrillDepth()
            Else
                loc1 = oCavityData.Circle0Depth
            End If
        End If

        If (oCavityData.CavityType.ToUpperInvariant() <> "SLOT".ToUpperInvariant()) Then
            ' Adds (diameter / 2) / tan(angle), the axial length of a cone of that radius with the
            ' angle as its half-angle. Example: diameter 10 at 45 degrees adds 5, and at 59
            ' degrees about 3.0. An angle of 0 makes tan zero and the result infinite.
            loc1 = loc1 + (EvaluateToDouble(oCavityData.GetDrillDia()) / 2) / Math.Tan(ConvertToRadians(oCavityData.GetCircleAngle(oCavityData.GetDrillIndex())))
        Else
            loc1 = loc1 + (EvaluateToDouble(oCavityData.Circle0Dia) / 2) / Math.Tan(ConvertToRadians(oCavityData.Circle0Angle))
        End If
        ' The 0.001 pull-back means a tip lying within 0.001 past the resize position doesn't
        ' count as crossing it. This holds for both origin faces (tested with >) and far faces,
        ' where it becomes +0.001 against a < test.
        loc1 = loc1 - 0.001
        If (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "A") Or (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "B") Or (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "D") Then
            currentLoc = loc1
        ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "C") Then
            ' Example: BlockH 100 and a depth of 25 from face C give 75 from the origin side.
            currentLoc = BlockH - loc1
        ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "E") Then
            currentLoc = BlockL - loc1
        ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "F") Then
            currentLoc = BlockW - loc1
        End If
        Return currentLoc
    End Function

    ''' <summary>
    ''' Same face mapping as CavityEndLocation, but for Circle0Depth alone, with no tip length or
    ''' tolerance. It tells RelocateCavities whether the first step also lies past the resize
    ''' position.
    ''' </summary>
    Private Function CavityStep0Location(ByVal oCavityData As CavityData) As Double
        Dim currentLoc As Double
        Dim loc1 As Double = EvaluateToDouble(oCavityData.Circle0Depth)
        If (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "A") Or (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "B") Or (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "D") Then
            currentLoc = loc1
        ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "C") Then
            currentLoc = BlockH - loc1
        ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "E") Then
            currentLoc = BlockL - loc1
        ElseIf (oCavityData.FaceLocation.Trim().ToUpperInvariant() = "F") Then
            currentLoc = BlockW - loc1
        End If
        Return currentLoc
    End Function

    ''' <summary>
    ''' Both combos must hold text. Each check shows the same SelectARawXSection message and returns
    ''' before anything is changed.
    ''' </summary>
    Private Sub CmdUpdateDimensions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpdateDimensions.Click
        If ComboMaterialSize.Text.Trim() = "" Then
            MsgBox(resManager.GetString("SelectARawXSection"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return
        End If

        If ComboDimension.Text.Trim() = "" Then
            MsgBox(resManager.GetString("SelectARawXSection"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return
        End If

        UpdateBlockDimensions()
    End Sub

    ''' <summary>
    ''' The first and second parts of ComboDimension name the axes for the first and second sizes in
    ''' ComboMaterialSize. In draw-block mode each size goes straight into txtL/txtW/txtH. Otherwise
    ''' the difference from currentL/W/H, rounded to 4 places, becomes a magnitude on the matching
    ''' NumericUpDown, and its sign picks the add or remove option.
    ''' </summary>
    Sub UpdateBlockDimensions()
        Dim newValue As Double
        Dim RawXSection() As String
        Dim RawXSecHeight As String
        Dim RawXSecWidth As String
        Dim ComboRawXSection() As String
        Dim ComboHeightThickness As String
        Dim ComboWidthThickness As String
        'Delta values for all 3 axes
        Dim deltaL As Double
        Dim deltaW As Double
        Dim deltaH As Double
        Dim posL As Double
        Dim posW As Double
        Dim posH As Double
        Try
            'Prevent screen flickering
            oModel.ActiveView.EnableGraphicsUpdate = False

            'Convert text
            ComboRawXSection = ComboDimension.Text.Split("x")
            ' Split is on lowercase x only. Text without it yields one element, so indexing (1)
            ' throws; the Catch swallows this, no control changes, and the preview and redraw
            ' still run.
            RawXSecHeight = ComboRawXSection(0).Trim()
            RawXSecWidth = ComboRawXSection(1).Trim()

            'Get the dimensions based on current units
            ComboRawXSection = ComboMaterialSize.Text.Split("x")
            ComboHeightThickness = ComboRawXSection(0).Trim()
            ComboWidthThickness = ComboRawXSection(1).Trim()

            ' Axis names are matched against the localized Length/Width/Height strings. A name
            ' matching none leaves that size unused, and if both parts name the same axis, the
            ' second one wins.
            Select Case UCaseN(RawXSecHeight)
                Case UCaseN(resManager.GetString("Length"))
                    If isDrawBlock Then
                        txtL.Text = EvaluateToDouble(ComboHeightThickness)
                    Else
                        ' Example: currentL 100 and size 80 give -20, so NumericUpDownL shows 20
                        ' with optRemoveL checked. A size of 120 shows 20 with optAddL, and an
                        ' equal size shows 0 with optAddL.
                        newValue = Math.Round(EvaluateToDouble(ComboHeightThickness) - currentL, 4)
                        If (newValue < 0) Then
                            'Shorten
                            NumericUpDownL.Value = Math.Abs(newValue)
                            optRemoveL.Checked = True
                        Else
                            ' A Value outside the control's Minimum to Maximum range throws; the
                            ' Catch absorbs it, and controls for the second part stay unset.
                            NumericUpDownL.Value = Math.Abs(newValue)
                            'Deepen
                            optAddL.Checked = True
                        End If
                    End If
                Case UCaseN(resManager.GetString("Width"))
                    If isDrawBlock Then
                        txtW.Text = EvaluateToDouble(ComboHeightThickness)
                    Else
                        newValue = Math.Round(EvaluateToDouble(ComboHeightThickness) - currentW, 4)
                        If (newValue < 0) Then
                            'Shorten
                            NumericUpDownW.Value = Math.Abs(newValue)
                            optRemoveW.Checked = True
                        Else
                            NumericUpDownW.Value = Math.Abs(newValue)
                            'Deepen
                            optAddW.Checked = True
                        End If
                    End If
                Case UCaseN(resManager.GetString("Height"))
                    If isDrawBlock Then
                        txtH.Text = EvaluateToDouble(ComboHeightThickness)
                    Else
                        newValue = Math.Round(EvaluateToDouble(ComboHeightThickness) - currentH, 4)
                        If (newValue < 0) Then
                            'Shorten
                            NumericUpDownH.Value = Math.Abs(newValue)
                            optRemoveH.Checked = True
                        Else
                            NumericUpDownH.Value = Math.Abs(newValue)
                            'Deepen
                            optAddH.Checked = True
                        End If
                    End If
            End Select
            Select Case UCaseN(RawXSecWidth)
                Case UCaseN(resManager.GetString("Length"))
                    If isDrawBlock Then
                        txtL.Text = EvaluateToDouble(ComboWidthThickness)
                    Else
                        newValue = Math.Round(EvaluateToDouble(ComboWidthThickness) - currentL, 4)
                        If (newValue < 0) Then
                            'Shorten
                            NumericUpDownL.Value = Math.Abs(newValue)
                            optRemoveL.Checked = True
                        Else
                            NumericUpDownL.Value = Math.Abs(newValue)
                            'Deepen
                            optAddL.Checked = True
                        End If
                    End If
                Case UCaseN(resManager.GetString("Width"))
                    If isDrawBlock Then
                        txtW.Text = EvaluateToDouble(ComboWidthThickness)
                    Else
                        newValue = Math.Round(EvaluateToDouble(ComboWidthThickness) - currentW, 4)
                        If (newValue < 0) Then
                            'Shorten
                            NumericUpDownW.Value = Math.Abs(newValue)
                            optRemoveW.Checked = True
                        Else
                            NumericUpDownW.Value = Math.Abs(newValue)
                            'Deepen
                            optAddW.Checked = True
                        End If
                    End If
                Case UCaseN(resManager.GetString("Height"))
                    If isDrawBlock Then
                        txtH.Text = EvaluateToDouble(ComboWidthThickness)
                    Else
                        newValue = Math.Round(EvaluateToDouble(ComboWidthThickness) - currentH, 4)
                        If (newValue < 0) Then
                            'Shorten
                            NumericUpDownH.Value = Math.Abs(newValue)
                            optRemoveH.Checked = True
                        Else
                            NumericUpDownH.Value = Math.Abs(newValue)
                            'Deepen
                            optAddH.Checked = True
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Errors are dropped so execution carries on to the preview and to re-enabling
            ' graphics below.
            Err.Clear()
        End Try


        ' Only draw-block mode redraws a preview here; in modify mode only the controls change.
        If isDrawBlock Then
            DrawNewBlockPreview()
        End If

        'Update the screen
        oModel.ActiveView.EnableGraphicsUpdate = True
        ' The redraw comes after graphics updating is switched back on, so changes made while it
        ' was off are shown.
        UpdatedSolidworksGraphicRedraw(oModel)
    End Sub

    ''' <summary>
    ''' Stores the last key code, whether Shift was up, and that a key is down, as form-level state;
    ''' nothing else happens here.
    ''' </summary>
    Private Sub From_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not (e.Shift)
        isKeyDown = True
    End Sub

    ''' <summary>
    ''' Entering the height delta box shows only the H body. Errors from UpdateVisibility are
    ''' ignored.
    ''' </summary>
    Private Sub txtDeltaH_Enter(sender As Object, e As EventArgs)
        Try
            ShowLBody = False
            ShowWBody = False
            ShowHBody = True
            UpdateVisibility()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Length counterpart: only the L body is shown.
    ''' </summary>
    Private Sub txtDeltaL_Enter(sender As Object, e As EventArgs)
        Try
            ShowLBody = True
            ShowWBody = False
            ShowHBody = False
            UpdateVisibility()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Width counterpart: only the W body is shown.
    ''' </summary>
    Private Sub txtDeltaW_Enter(sender As Object, e As EventArgs)
        Try
            ShowLBody = False
            ShowWBody = True
            ShowHBody = False
            UpdateVisibility()
        Catch ex As Exception

        End Try
    End Sub

End Class
