' Supports resizing a manifold block from this form by working out which cavities must follow the
' block and then changing their depths after the resize. StoreCavityDataBeforeUpdate scans every
' cavity and records IDs in ThroughCavityCollection, and also keys opposite-through blind holes in
' OppThroughCavityCollection. ResizeCavityAccordingToBlock then reopens each recorded cavity by
' ID, picks its last defined circle and adds the face's size change to that circle's depth,
' writing it back with UpdateData. Face letters map to axes throughout: A/C to height, B/F to
' width, D/E to length. The combo handlers and CmdUpdateDimensionsV2_Click keep allowances, block
' sizes and the add/remove up-down boxes in step with each other.
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Collection
Imports RenneRo

Imports System.Math
Imports WelveRen.mdlGlobals
Imports ZALRARIO.mdlUCS

Imports FenleVio.MCreateSlot

Imports VESTReadCavityData985.Extensions.classes
Imports IxmeMex.MVESTDATABasecommand
Imports RalvaTia.MManifoldResize

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

#Region "Class member variables"

#End Region

#Region " Function and Sub Procedures"

    ''----------------------------------------------------------------
    ''Name: StoreCavityDataBeforeUpdate
    ''Inputs: None
    ''Output : None
    ''Remarks:  Collects the through cavities within the block
    ''H019 5/28/2013: Found FAs pointed in +X direction were not able to process if depth is 0.000000000001
    ''Modified on 4/29/2013 to reject footprint cavities
    ''-----------------------------------------------------------------
    Private Sub StoreCavityDataBeforeUpdate()

        ' Fills ThroughCavityCollection with the IDs of cavities whose depths follow the resize.
        ' It compares against the old sizes initialH, initialW and initialL (currentH, currentW and
        ' currentL already hold the new ones).
        Dim objCavity As CavityData
        ' Old block size along the cavity's face axis. It stays 0 for an unknown face letter, so
        ' the drill-depth test below passes for any such through cavity whose evaluated depth is
        ' not negative.
        Dim sizeOfRawstock As Double

        Dim objLayoutVariables As New LayoutVariables(swApp, oModel)
        Dim collCavityToProcess As Collection

        ' The same collection is later passed to IsOppositeCavityThrough, so each BH cavity is
        ' checked against the other cavities of this scan.
        collCavityToProcess = objLayoutVariables.GetCavitiesOnlyCollection(swApp, oModel, LengthUnit, False)

        For Each objCavity In collCavityToProcess
            Try
                ' A cavity that cannot be prepared for reading is skipped without any message.
                If objCavity.PrepareCavityForRead = True Then

                    ' One cavity below version 2 ends the whole scan with a message, but IDs
                    ' already added to the collections stay there.
                    If objCavity.CavityVersion < 2 Then
                        MsgBox(resManager.GetString("OldVersionCavities") & vbNewLine & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If

                    ' The face letter is trimmed and upper-cased before matching, so " c" also
                    ' maps to the old height.
                    Select Case Trim(objCavity.ApparentFaceLocation).ToUpperInvariant
                        Case "A".ToUpperInvariant, "C".ToUpperInvariant
                            sizeOfRawstock = CDbl(initialH)
                        Case "B".ToUpperInvariant, "F".ToUpperInvariant
                            sizeOfRawstock = CDbl(initialW)
                        Case "D".ToUpperInvariant, "E".ToUpperInvariant
                            sizeOfRawstock = CDbl(initialL)
                        Case Else
                            sizeOfRawstock = 0
                    End Select


                    ' An opposite-through BH cavity goes into both collections, and the True entry
                    ' is keyed by its ID. A duplicate ID makes Collection.Add throw, and the empty
                    ' Catch then skips this cavity silently.
                    If Trim(objCavity.CavityType) = Trim("BH") AndAlso IsOppositeCavityThrough(swApp, objCavity, collCavityToProcess, sizeOfRawstock) = True Then
                        OppThroughCavityCollection.Add(True, objCavity.CavityID)
                        ThroughCavityCollection.Add(objCavity.CavityID)
                        objCavity = Nothing
                        Continue For
                    End If

                    ' A through cavity qualifies only if its drill depth reaches the old size
                    ' along its axis, for example depth 60 against an old height of 60.
                    If IsCavityThrough(swApp, objCavity) = True AndAlso evaluateCircleDia(objCavity.GetDrillDepth) >= sizeOfRawstock Then

                        ThroughCavityCollection.Add(objCavity.CavityID)

                    ElseIf objCavity.IsFootPrint = False And objCavity.CavityType.ToUpperInvariant = "BH" AndAlso GetThreadInfo(objCavity).Trim = "" AndAlso CheckValueChangeInThisDim(objCavity.ApparentFaceLocation) = True Then

                        ' Freshly declared as 0, so it stays 0 when GetBlockSizeValues does not
                        ' know the face letter.
                        Dim originalDimensionSize As Double
                        GetBlockSizeValues(CStr(objCavity.ApparentFaceLocation), originalDimensionSize)

                        ' CheckHeightGraterThanValuePerc makes the final decision, comparing the
                        ' cavity against the block size without allowance.
                        If CheckHeightGraterThanValuePerc(objCavity, originalDimensionSize) = True Then
                            ThroughCavityCollection.Add(objCavity.CavityID)
                        End If

                    End If

                End If

            Catch ex As Exception

            End Try

            objCavity = Nothing
        Next

        objCavity = Nothing
    End Sub


    ''--------------------------------------------------------------------------------
    '' Name: GetBlockSizeValues
    ''Inputs: FaceName
    ''Outputs: originalDimensionSize As Double
    '' Created on Apr/29/2013   Modified on June/11/2015
    ''Remarks: Get the actual Dimension of the Block Size
    ''Exception:
    ''
    ''H037 5/6/2013: Resize didn't pickup overturn situation
    ''---------------------------------------------------------------------------------
    Private Sub GetBlockSizeValues(ByVal FaceName As String, ByRef originalDimensionSize As Double)

        ' Returns through the ByRef argument the current size minus the allowance on that axis,
        ' for example currentH 100 and currentMAH 5 give 95. An unknown face leaves the caller's
        ' value unchanged.
        Select Case Trim(UCase(FaceName))
            Case "A", "C"
                originalDimensionSize = currentH - currentMAH
            Case "D", "E"
                originalDimensionSize = currentL - currentMAL
            Case "B", "F"
                originalDimensionSize = currentW - currentMAW
            Case Else
        End Select
    End Sub

    ''------------------------------------------------------------------------
    '' Name: CheckValueChangeInThisDim
    '' Input: Face
    '' Returns:True if a value is registered for the current face
    '' False if no value is changed or the face is not Chosen by user
    ''------------------------------------------------------------------------
    Private Function CheckValueChangeInThisDim(ByVal FaceName As String) As Boolean
        ' True only when the up-down box for the face's axis holds a value above zero. The box
        ' holds only the size of the change and the add/remove option holds its direction, so both
        ' growing and shrinking count. Unknown faces return False.
        CheckValueChangeInThisDim = False
        Select Case Trim(UCase(FaceName))
            Case "A", "C"
                If CDbl(NumericUpDownH.Value.ToString) > 0 Then
                    CheckValueChangeInThisDim = True
                Else
                    CheckValueChangeInThisDim = False
                End If

            Case "D", "E"
                If CDbl(NumericUpDownL.Value.ToString) > 0 Then
                    CheckValueChangeInThisDim = True
                Else
                    CheckValueChangeInThisDim = False
                End If
            Case "B", "F"
                If CDbl(NumericUpDownW.Value.ToString) > 0 Then
                    CheckValueChangeInThisDim = True
                Else
                    CheckValueChangeInThisDim = False
                End If
            Case Else
        End Select

    End Function

    ''' <summary>
    ''' Changes the depth of each listed cavity by the block change on its face axis. Halving is
    ''' applied for opposite pairs, 1/cos of the inclination for angled axes, and a drill-depth
    ''' floor on every path.
    ''' </summary>
    Private Sub ResizeCavityAccordingToBlock(ByVal ThroughCavityCollection As Collection, ByVal DeltaL As Double, ByVal DeltaW As Double, ByVal DeltaH As Double)
        Dim Iteration As Integer
        Dim objLayoutVariables As LayoutVariables
        Dim objCavity As CavityData

        Dim DeltaofL As Double
        Dim Updateableheight As Double
        Dim InckedDepth As Double
        Dim IncrementDepth As Double
        Dim CavityID As String

        ' Minimum drill depth used as a floor. When a new depth would fall below it, and the
        ' circle index is above 0, the depth becomes this value instead: with floor 12, depth 20
        ' and delta -10, 10 is below 12 so 12 is written.
        Dim cacheDrillDepth As Double

        ' An empty collection does nothing, not even a rebuild.
        If ThroughCavityCollection.Count > 0 Then

            ' Rebuilds the model so that the through tests below run against the resized geometry.
            oModel.EditRebuild3()

            objLayoutVariables = New LayoutVariables(swApp, oModel)

            For Each CavityID In ThroughCavityCollection

                ' Iteration and InckedDepth are reset for each cavity. Iteration stays 0 if no
                ' circle has a positive diameter.
                Iteration = 0
                InckedDepth = 0

                ' Each cavity is rebuilt from its stored ID through the LayoutVariables created
                ' after the rebuild.
                objCavity = New CavityData(swApp, objLayoutVariables.GetCavityWithGUID(swApp, CavityID), oModel, LengthUnit)

                If (objCavity.PrepareCavityForRead = True) Then

                    If Trim(objCavity.Circle12Dia) <> "" Then
                        cacheDrillDepth = objCavity.GetMinDrillDepth2
                    Else
                        cacheDrillDepth = objCavity.GetMinDrillDepth2
                    End If

                    ' DeltaofL is what GetDeltaValue returns for this face from DeltaL, DeltaW and
                    ' DeltaH, and every depth change below is based on it.
                    DeltaofL = GetDeltaValue(objCavity.ApparentFaceLocation, DeltaL, DeltaW, DeltaH)
                    Updateableheight = GetManifoldUpdatedDimension(objCavity.ApparentFaceLocation, DeltaofL)

                    Dim objLinePt As MathVector
                    ' objLinePt receives the cavity axis from CavityAxis and serves for the
                    ' orthogonality check and the inclination angle.
                    objCavity.CavityAxis(objLinePt)

                    ' Scans from circle 12 down to 0 for the last circle with a non-empty,
                    ' positive diameter, and only that circle's depth is changed. If circles 0 to
                    ' 3 are defined, Iteration becomes 3.
                    For i As Integer = 12 To 0 Step -1
                        Dim tmpstr As String = objCavity.GetCircleDia(CShort(i))
                        If tmpstr <> "" AndAlso evaluateCircleDia(objCavity.GetCircleDia(CShort(i))) > 0 Then
                            Iteration = i
                            Exit For
                        End If
                    Next

                    ' Each cavity of an opposite pair takes half the change. With DeltaofL 10 on
                    ' an axis at 0° inclination, cos is 1 and the depth grows by 5, unless the
                    ' floor is larger.
                    If OppThroughCavityCollection.Contains(objCavity.CavityID) Then
                        If CheckOrthoGonalCavity(objLinePt) Then
                            Dim tmpUpdateDepth As Double
                            ' Dividing by the cosine turns the block change into a change along
                            ' the inclined axis. At 60°, cos is 0.5, so a change of 10 becomes 20.
                            ' Cos works in radians.
                            tmpUpdateDepth = DeltaofL / Cos(GetCavityInclination(swApp, objCavity.ApparentFaceLocation.ToUpperInvariant.Trim, objLinePt))
                            If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth / 2 And Iteration > 0 Then
                                objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                            Else
                                objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth / 2, nDecimalDepth))
                            End If
                        Else
                            If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL / 2 And Iteration > 0 Then
                                objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                            Else
                                objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL / 2, nDecimalDepth))
                            End If
                        End If
                        UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                    Else
                        IncrementDepth = IncDepthForThroughCavity(swApp, oModel, objCavity, DeltaofL, LengthUnit)
                        ' A cavity that is still through under both tests changes only when the
                        ' block shrinks. For a growing block (DeltaofL > 0) no depth is changed
                        ' here.
                        If IsCavityThrough(swApp, objCavity) And IsCavityThroughV2(swApp, objCavity, LengthUnit) Then
                            If DeltaofL <= 0 Then
                                If EvaluateToDouble(objCavity.AngleBeta) = 0 Then
                                    ' For an orthogonal cavity that is not a sun cavity, the
                                    ' inclined shrink is applied and the model is rebuilt. If that
                                    ' stops the cavity being through, the change is added back:
                                    ' depth 50 with delta -10 becomes 40, then returns to 50.
                                    If CheckOrthoGonalCavity(objLinePt) And Not objCavity.IsSunCavity Then
                                        Dim tmpUpdateDepth As Double
                                        tmpUpdateDepth = DeltaofL / Cos(GetCavityInclination(swApp, objCavity.ApparentFaceLocation.ToUpperInvariant.Trim, objLinePt))
                                        If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth And Iteration > 0 Then
                                            objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                        Else
                                            objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth, nDecimalDepth))
                                        End If
                                        UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                        ' Virtual cavities are not rebuilt before the through test
                                        ' is repeated.
                                        If objCavity.IsVirtual = False Then
                                            oModel.EditRebuild3()
                                        End If
                                        If IsCavityThrough(swApp, objCavity) = False Then
                                            If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + Abs(tmpUpdateDepth) And Iteration > 0 Then
                                                objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                            Else
                                                objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + Abs(tmpUpdateDepth), nDecimalDepth))
                                            End If
                                            UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                        End If
                                    Else
                                        ' A virtual sun cavity keeps its depth, because the change
                                        ' is cleared.
                                        If objCavity.IsSunCavity And objCavity.IsVirtual Then
                                            DeltaofL = 0
                                        End If
                                        ' The depth before the shrink is kept so that it can be
                                        ' restored if the cavity no longer passes both through
                                        ' tests.
                                        Dim existingDepth As Double = EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration)))
                                        If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL And Iteration > 0 Then
                                            objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                        Else
                                            objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL, nDecimalDepth))
                                        End If
                                        UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                        If objCavity.IsVirtual = False Then
                                            oModel.EditRebuild3()
                                        End If

                                        ' If the shrink leaves the cavity failing either through
                                        ' test, the circle returns to its earlier depth, or to the
                                        ' floor when that is larger.
                                        If IsCavityThrough(swApp, objCavity) = False Or (Not IsCavityThroughV2(swApp, objCavity, LengthUnit)) Then
                                            IncrementDepth = 0
                                            If IncrementDepth = 0 Then
                                                If cacheDrillDepth > existingDepth And Iteration > 0 Then
                                                    objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                                Else
                                                    objCavity.SetCircleDepth(CShort(Iteration), Round(existingDepth, nDecimalDepth))
                                                End If
                                            Else
                                                If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + IncrementDepth And Iteration > 0 Then
                                                    objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                                Else
                                                    objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + IncrementDepth, nDecimalDepth))
                                                End If
                                            End If
                                            UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                        End If
                                    End If
                                Else
                                    ' A nonzero AngleBeta takes the same inclined shrink as the
                                    ' orthogonal path, with the same add-back if the cavity stops
                                    ' being through.
                                    Dim tmpUpdateDepth As Double
                                    tmpUpdateDepth = DeltaofL / Cos(GetCavityInclination(swApp, objCavity.ApparentFaceLocation.ToUpperInvariant.Trim, objLinePt))
                                    If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth And Iteration > 0 Then
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                    Else
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth, nDecimalDepth))
                                    End If
                                    UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                    If objCavity.IsVirtual = False Then
                                        oModel.EditRebuild3()
                                    End If
                                    If IsCavityThrough(swApp, objCavity) = False Then
                                        If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + Abs(tmpUpdateDepth) And Iteration > 0 Then
                                            objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                        Else
                                            objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + Abs(tmpUpdateDepth), nDecimalDepth))
                                        End If
                                        UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                    End If
                                End If
                            End If
                        Else
                            ' Cavities that are not through under both tests follow the change in
                            ' both directions.
                            If EvaluateToDouble(objCavity.AngleBeta) = 0 Then
                                If CheckOrthoGonalCavity(objLinePt) Then
                                    Dim tmpUpdateDepth As Double
                                    tmpUpdateDepth = DeltaofL / Cos(GetCavityInclination(swApp, objCavity.ApparentFaceLocation.ToUpperInvariant.Trim, objLinePt))
                                    If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth And Iteration > 0 Then
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                    Else
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth, nDecimalDepth))
                                    End If
                                    UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                ElseIf Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL, nDecimalDepth) > objCavity.GetMinDrillDepth Then
                                    If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL And Iteration > 0 Then
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                    Else
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + DeltaofL, nDecimalDepth))
                                    End If
                                    UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                Else
                                    objCavity.SetCircleDepth(CShort(Iteration), Round(objCavity.GetMinDrillDepth(), nDecimalDepth))
                                    UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                End If
                            Else
                                If CheckOrthoGonalCavity(objLinePt) Then
                                    Dim tmpUpdateDepth As Double
                                    tmpUpdateDepth = DeltaofL / Cos(GetCavityInclination(swApp, objCavity.ApparentFaceLocation.ToUpperInvariant.Trim, objLinePt))
                                    If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth And Iteration > 0 Then
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                    Else
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth, nDecimalDepth))
                                    End If
                                    UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                Else
                                    Dim tmpUpdateDepth As Double
                                    ' AngleBeta is in degrees and is converted to radians. With
                                    ' beta 30, cos is about 0.866, so a change of 10 becomes about
                                    ' 11.55.
                                    tmpUpdateDepth = DeltaofL / Cos(CDbl(objCavity.AngleBeta) * Pi / 180)
                                    If cacheDrillDepth > EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth And Iteration > 0 Then
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(cacheDrillDepth, nDecimalDepth))
                                    Else
                                        objCavity.SetCircleDepth(CShort(Iteration), Round(EvaluateToDouble(objCavity.GetCircleDepth(CShort(Iteration))) + tmpUpdateDepth, nDecimalDepth))
                                    End If
                                    UpdateData(objCavity, swApp, oModel, objLayoutVariables, LengthUnit)
                                End If
                            End If

                        End If
                    End If
                End If
                objCavity = Nothing
            Next
        End If
        ' The parameter is passed ByVal, so this clears only the local reference and not the
        ' caller's collection.
        ThroughCavityCollection = Nothing
    End Sub

    ''' <summary>
    ''' Current size minus allowance plus delta on the face's axis: H 100, MAH 5 and delta 10 give
    ''' 105. The face letter is upper-cased but not trimmed, and an unknown letter returns 0.
    ''' </summary>
    Public Function GetManifoldUpdatedDimension(ByVal FaceLoc As String, ByVal Delta As Double) As Double

        Select Case FaceLoc.ToUpperInvariant
            Case "A", "C"
                Return currentH - CDbl(currentMAH) + Delta
            Case "B", "F"
                Return currentW - CDbl(currentMAW) + Delta
            Case "D", "E"
                Return currentL - CDbl(currentMAL) + Delta
        End Select

    End Function

#End Region

#Region "  Events Handlers "

    Private Sub ComboMaterialSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMaterialSize.SelectedIndexChanged
        ' Tag holds the last material text that was handled, so choosing the same text again only
        ' re-enables the dimension combo.
        If ComboMaterialSize.Tag IsNot Nothing AndAlso ComboMaterialSize.Tag.ToString = ComboMaterialSize.Text Then
            ComboDimension.Enabled = True
            Exit Sub
        Else
            ComboDimension.Enabled = True
            IsAllowanceFromLibrary = True
            ' Only while FormLoad is set: allowances are cleared and one block dimension is reset
            ' to its initial size.
            If FormLoad Then


                initialMAH = 0
                initialMAL = 0
                initialMAW = 0

                ' The ElseIf chain resets at most one axis, the first of Length, Width and Height
                ' that the dimension text does not name. Since the allowance was just cleared, the
                ' text box shows the full initial size.
                If Not ComboDimension.Text.Trim.Contains("Length") Then
                    If txtL.Text <> "" Then
                        txtL.Text = CStr(initialL - initialMAL)
                    End If
                    BlockL = initialL - initialMAL
                ElseIf Not ComboDimension.Text.Trim.Contains("Width") Then
                    If txtW.Text <> "" Then
                        txtW.Text = CStr(initialW - initialMAW)
                    End If
                    BlockW = initialW - initialMAW
                ElseIf Not ComboDimension.Text.Trim.Contains("Height") Then
                    If txtH.Text <> "" Then
                        txtH.Text = CStr(initialH - initialMAH)
                    End If
                    BlockH = initialH - initialMAH
                End If

                ' Once the dimension combo has been handled (its Tag is set), its handler is
                ' called directly. Otherwise selecting index 0 raises the handler when the index
                ' actually changes.
                If ComboDimension.Tag IsNot Nothing Then
                    Call ComboDimension_SelectedIndexChanged_1(Nothing, Nothing)
                Else
                    ComboDimension.SelectedIndex = 0
                End If
                lbRawStockValue.Text = getRawStackLabel()
            End If
        End If

        ' Stores the handled text so the shortcut at the top works on the next selection.
        ComboMaterialSize.Tag = ComboMaterialSize.Text
    End Sub

    Private Sub ComboDimension_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDimension.SelectedIndexChanged
        ' Toskip lets code change the combo without running this handler, and the handler does
        ' nothing until FormLoad is set.
        If Toskip = True Then Exit Sub
        If Not FormLoad Then Exit Sub

        ' Allowances are kept only when they came from the material library, which the material
        ' combo handler signals.
        If IsAllowanceFromLibrary = False Then
            initialMAH = 0
            initialMAL = 0
            initialMAW = 0
        End If

        ' Both combos need text before the block dimensions are recalculated.
        If ComboDimension.Text <> "" And ComboMaterialSize.Text.Trim <> "" Then
            Call UpdateBlockDimensions_V2()
            ' The label is checked against the Tag before the Tag is set, so the first selection
            ' does not refresh the label here.
            If ComboDimension.Tag IsNot Nothing Then
                lbRawStockValue.Text = getRawStackLabel()
            End If
            ComboDimension.Tag = ComboDimension.SelectedItem
        End If
    End Sub

    ''----------------------------------------------------------------------------
    ''Name: CmdUpdateDimensionsV2_Click
    ''Inputs:
    ''    None
    ''Output : None
    ''Remarks: Selects the valued updated dimension
    ''Modified on dec09/2012: Optimization 1409 - AM
    ''Modified: 12/14/2012
    ''----------------------------------------------------------------------------'
    '' R0.1 - 02/11/2014 - H063: When you re-size successively the manifold the Ra callout is reducing.
    ''------------------------------------------------------------------------------
    Friend Sub CmdUpdateDimensionsV2_Click()

        ' Every box starts at its minimum, so an axis whose difference is exactly 0 keeps the
        ' minimum and leaves its add/remove options unchanged.
        NumericUpDownL.Value = NumericUpDownL.Minimum
        NumericUpDownH.Value = NumericUpDownH.Minimum
        NumericUpDownW.Value = NumericUpDownW.Minimum

        '' To set the Raw stock - Block size values in UP/ DOWN BOX
        If CDbl(currentH - (BlockH + initialMAH)) > 0 Then
            optAddH.Checked = True
            NumericUpDownH.Value = CDec(Abs(currentH - (BlockH + initialMAH)))
        ElseIf CDbl(currentH - (BlockH + initialMAH)) < 0 Then
            optRemoveH.Checked = True
            NumericUpDownH.Value = CDec(Abs(currentH - (BlockH + initialMAH)))
        End If

        ' Same rule for length, using BlockL and initialMAL.
        If CDbl(currentL - (BlockL + initialMAL)) > 0 Then
            optAddL.Checked = True
            NumericUpDownL.Value = CDec(Abs(currentL - (BlockL + initialMAL)))
        ElseIf CDbl(currentL - (BlockL + initialMAL)) < 0 Then
            optRemoveL.Checked = True
            NumericUpDownL.Value = CDec(Abs(currentL - (BlockL + initialMAL)))
        End If
        ' Same rule for width, using BlockW and initialMAW.
        If CDbl(currentW - (BlockW + initialMAW)) > 0 Then
            optAddW.Checked = True
            NumericUpDownW.Value = CDec(Abs(currentW - (BlockW + initialMAW)))
        ElseIf CDbl(currentW - (BlockW + initialMAW)) < 0 Then
            optRemoveW.Checked = True
            NumericUpDownW.Value = CDec(Abs(currentW - (BlockW + initialMAW)))
        End If
    End Sub

#End Region

End Class
