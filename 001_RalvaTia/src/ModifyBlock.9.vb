' Adjusts the SolidWorks cavity features of a manifold block after the block is resized. Each face
' letter maps to one block axis: A and C to height, B and F to width, D and E to length.
' ResizeCavityAccordingToBlock loads each listed cavity by GUID and gets its share of the size
' change from its face through GetDeltaValue. It then finds the deepest defined circle of the
' cavity and writes a new depth for that circle back to the model. The helpers read the current
' size along a face's axis, or check whether the user entered a positive change for that axis.
Imports System.Drawing.Drawing2D
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTGraphics985
Imports VESTReadCavityData985
Imports VESTCreateSlot985
Imports VESTCreateSlot985.mdlVESTCreateSlot
Imports RalvaTia.MManifoldResize
Imports swpublished = SolidWorks.Interop.swpublished
Imports VESTDrillGraphics985
Imports VestCheckLockCavity985

Imports VESTReadCavityData985.Extensions.Classes


Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Named axes of the block, numbered 0 to 2.
    ''' </summary>
    Private Enum ManifoldDirection
        AlongLength = 0
        AlongWidth = 1
        AlongHeight = 2
    End Enum


    ''' <summary>
    ''' Writes the block size along the face's axis, minus the matching currentMA value, into the
    ''' ByRef argument. An unknown face letter leaves the argument unchanged.
    ''' </summary>
    Private Sub GetBlockSizeValues(ByVal FaceName As String, ByRef originalDimensionSize As Double)
        Select Case Trim(UCase(FaceName))
            Case "A", "C"
                originalDimensionSize = currentH - currentMAH
            Case "D", "E"
                originalDimensionSize = currentL - currentMAL
            Case "B", "F"
                originalDimensionSize = currentW - currentMAW
        End Select
    End Sub

    ''' <summary>
    ''' Reports whether the spinner for the face's axis holds a value above zero. Zero, a negative
    ''' value or an unknown face letter gives False.
    ''' </summary>
    Private Function CheckValueChangeInThisDim(ByVal FaceName As String) As Boolean
        Dim blnChanged As Boolean = False
        Select Case Trim(UCase(FaceName))
            Case "A", "C"
                If CDbl(NumericUpDownH.Value.ToString) > 0 Then blnChanged = True Else blnChanged = False
            Case "D", "E"
                If CDbl(NumericUpDownL.Value.ToString) > 0 Then blnChanged = True Else blnChanged = False
            Case "B", "F"
                If CDbl(NumericUpDownW.Value.ToString) > 0 Then blnChanged = True Else blnChanged = False
        End Select
        Return blnChanged
    End Function

    ''' <summary>
    ''' Re-deepens each cavity whose GUID is in ThroughCavityCollection to follow the block's size
    ''' change along its face axis. After each depth change it calls UpdateData and reads
    ''' IsCavityThrough again, so the model is asked whether the hole still breaks out. An empty
    ''' collection does nothing and skips the rebuild.
    ''' </summary>
    Private Sub ResizeCavityAccordingToBlock(ByVal ThroughCavityCollection As Collection, ByVal DeltaL As Double, ByVal DeltaW As Double, ByVal DeltaH As Double)
        Dim RemCavity As CavityData
        Dim index As Integer, deltaDrillDepth As Double, AdditionalDepth As Double, LayoutDetails As LayoutVariables
        If ThroughCavityCollection.Count > 0 Then
            ' The model is rebuilt once, before the loop, so the cavity lookups read geometry at
            ' the new block size.
            oModel.EditRebuild3()
            LayoutDetails = New LayoutVariables(swApp, oModel)
            For Each RemCavityGUID As String In ThroughCavityCollection
                ' Reset for each cavity, so a cavity with no positive diameter is edited on circle
                ' 0 with no extra delta left over.
                index = 0
                deltaDrillDepth = 0
                RemCavity = New CavityData(swApp, LayoutDetails.GetCavityWithGUID(swApp, RemCavityGUID), oModel, LengthUnit)
                ' A cavity that cannot be prepared for reading is skipped and only released.
                If RemCavity.PrepareCavityForRead Then
                    deltaDrillDepth = GetDeltaValue(RemCavity.ApparentFaceLocation, DeltaL, DeltaW, DeltaH)
                    GetManifoldUpdatedDimension(RemCavity.ApparentFaceLocation, deltaDrillDepth)
                    Dim vAxisVectorDim As MathVector
                    RemCavity.CavityAxis(vAxisVectorDim)
                    ' Scans from circle 12 down and stops at the first positive diameter, which is
                    ' the highest-numbered circle in use. If none is found, index stays 0.
                    For circleIndex As Integer = 12 To 0 Step -1
                        Dim strDimension As String = RemCavity.GetCircleDia(CShort(circleIndex))
                        If evaluateCircleDia(strDimension) > 0 Then
                            index = circleIndex
                            Exit For
                        End If
                    Next
                    ' A cavity in OppThroughCavityCollection takes only half the delta, so a delta
                    ' of 4 adds 2 to its depth.
                    If OppThroughCavityCollection.Contains(RemCavity.CavityID) Then
                        If CheckOrthoGonalCavity(vAxisVectorDim) Then
                            ' The depth change is stretched by the cosine of the axis inclination.
                            ' With a delta of 2 and an inclination of 60° (cos 0.5), the change
                            ' becomes 4, then halved to 2.
                            Dim InceasedAngleDepth As Double = deltaDrillDepth / Math.Cos(GetCavityInclination(swApp, RemCavity.ApparentFaceLocation.ToUpperInvariant.Trim, vAxisVectorDim))
                            RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + (InceasedAngleDepth / 2), mdlUCS.nDecimalDepth))
                        Else
                            RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + (deltaDrillDepth / 2), mdlUCS.nDecimalDepth))
                        End If
                        UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                    Else
                        AdditionalDepth = IncDepthForThroughCavity(swApp, oModel, RemCavity, deltaDrillDepth, LengthUnit)
                        ' A cavity that already goes through is only changed when the delta is
                        ' zero or negative. A growing block leaves its depth as it is.
                        If IsCavityThrough(swApp, RemCavity) Then
                            If deltaDrillDepth <= 0 Then
                                If EvaluateToDouble(RemCavity.AngleBeta) = 0 Then
                                    If CheckOrthoGonalCavity(vAxisVectorDim) And Not RemCavity.IsSunCavity Then
                                        Dim InceasedAngleDepth As Double = deltaDrillDepth / Math.Cos(GetCavityInclination(swApp, RemCavity.ApparentFaceLocation.ToUpperInvariant.Trim, vAxisVectorDim))
                                        RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + InceasedAngleDepth, mdlUCS.nDecimalDepth))
                                        UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                        ' If the shortened cavity no longer breaks out, the same
                                        ' amount is added back. A depth of 20 with an increment of
                                        ' -3 becomes 17, then returns to 20.
                                        If Not IsCavityThrough(swApp, RemCavity) Then
                                            ' Make cavity throught by increasing Depth
                                            RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + Math.Abs(InceasedAngleDepth), mdlUCS.nDecimalDepth))
                                            UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                        End If
                                    Else
                                        ' A cavity that is both sun and virtual keeps its depth,
                                        ' apart from rounding.
                                        If (RemCavity.IsSunCavity And RemCavity.IsVirtual) Then
                                            deltaDrillDepth = 0
                                        End If
                                        RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + deltaDrillDepth, mdlUCS.nDecimalDepth))
                                        UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                        If Not IsCavityThrough(swApp, RemCavity) Then
                                            ' Make cavity throught by increasing Depth
                                            AdditionalDepth = IncDepthForThroughCavity(swApp, oModel, RemCavity, deltaDrillDepth, LengthUnit)
                                            RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + AdditionalDepth, mdlUCS.nDecimalDepth))
                                            UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                        End If
                                    End If
                                Else
                                    ' When the beta angle is not zero, a through cavity always
                                    ' uses the inclination-scaled change, whether or not its axis
                                    ' is orthogonal.
                                    Dim InceasedAngleDepth As Double = deltaDrillDepth / Math.Cos(GetCavityInclination(swApp, RemCavity.ApparentFaceLocation.ToUpperInvariant.Trim, vAxisVectorDim))
                                    RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + InceasedAngleDepth, mdlUCS.nDecimalDepth))
                                    UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                    If Not IsCavityThrough(swApp, RemCavity) Then
                                        ' Make cavity throught by increasing Depth
                                        RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + Math.Abs(InceasedAngleDepth), mdlUCS.nDecimalDepth))
                                        UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                    End If
                                End If
                            End If
                        Else
                            ' Cavities that are not through follow the same face delta. Their
                            ' branch depends on the beta angle and on whether the axis is
                            ' orthogonal.
                            If EvaluateToDouble(RemCavity.AngleBeta) = 0 Then
                                If CheckOrthoGonalCavity(vAxisVectorDim) Then
                                    Dim InceasedAngleDepth As Double = deltaDrillDepth / Math.Cos(GetCavityInclination(swApp, RemCavity.ApparentFaceLocation.ToUpperInvariant.Trim, vAxisVectorDim))
                                    RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + InceasedAngleDepth, mdlUCS.nDecimalDepth))
                                    UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                Else
                                    ' The new depth is clamped to GetMinDrillDepth. A depth of 5
                                    ' with a delta of -3 gives 2, which is not above a minimum of
                                    ' 4, so the depth is set to 4.
                                    If Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + deltaDrillDepth, mdlUCS.nDecimalDepth) > RemCavity.GetMinDrillDepth Then
                                        RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + deltaDrillDepth, mdlUCS.nDecimalDepth))
                                        UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                    Else
                                        RemCavity.SetCircleDepth(CShort(index), Math.Round(RemCavity.GetMinDrillDepth, mdlUCS.nDecimalDepth))
                                        UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                    End If
                                End If
                            Else
                                If CheckOrthoGonalCavity(vAxisVectorDim) Then
                                    Dim InceasedAngleDepth As Double = deltaDrillDepth / Math.Cos(GetCavityInclination(swApp, RemCavity.ApparentFaceLocation.ToUpperInvariant.Trim, vAxisVectorDim))
                                    RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + InceasedAngleDepth, mdlUCS.nDecimalDepth))
                                    UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                Else
                                    ' The beta angle is held in degrees and converted to radians
                                    ' for Math.Cos. At 60°, a delta of 2 becomes 4.
                                    Dim InceasedAngleDepth As Double = deltaDrillDepth / Math.Cos(CDbl(RemCavity.AngleBeta) * (Math.PI / 180))
                                    RemCavity.SetCircleDepth(CShort(index), Math.Round(EvaluateToDouble(RemCavity.GetCircleDepth(CShort(index))) + InceasedAngleDepth, mdlUCS.nDecimalDepth))
                                    UpdateData(RemCavity, swApp, oModel, LayoutDetails, LengthUnit)
                                End If
                            End If
                        End If
                    End If
                End If

                RemCavity = Nothing
            Next
        End If
        ThroughCavityCollection = Nothing
    End Sub

    ''' <summary>
    ''' Returns the block size along the face's axis minus the matching currentMA value, plus Delta.
    ''' For example, L 100, MAL 10 and Delta 5 on face D give 95. The face letter is upper-cased but
    ''' not trimmed, an unknown letter returns 0, and a null FaceLoc throws.
    ''' </summary>
    Public Function GetManifoldUpdatedDimension(FaceLoc As String, ByVal Delta As Double) As Double
        Select Case FaceLoc.ToUpperInvariant()
            Case "A", "C"
                Return currentH - currentMAH + Delta
            Case "B", "F"
                Return currentW - currentMAW + Delta
            Case "D", "E"
                Return currentL - currentMAL + Delta
        End Select
        Return 0
    End Function


End Class
