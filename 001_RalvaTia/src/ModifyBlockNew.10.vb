' Moves cavities, footprints and unattached engravings of a SolidWorks part after the block has
' been resized along length, width or height. RelocateCavities reads every cavity through
' LayoutVariables and finds the face letter of each one. It then picks which of the three deltas
' apply by comparing the cavity center with the cut positions posL, posW and posH, and passes the
' result to UpdateCavityLocation and, when asked, to FManifoldResize.UpdateCavityDepth. Each
' touched feature name is recorded in ChangedFeatureName. After the loop it suppresses the
' features gathered in oSuppressedCavityColl and oSuppressedInclinedFPParentColl and releases both
' collections. RelocateUnAttachedEngarving applies the same face-based choice of deltas to emboss
' features that belong to no cavity.
Option Strict Off
Imports System.Collections.Generic
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes
Imports VESTReadCavityData985.Extensions

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

#Region "Member Variables"
#End Region
#Region "Relocate Cavities"

    ''' <summary>
    ''' The deltas are the size changes, and the pos values are the cut positions on each axis. A
    ''' center at or beyond a cut position gets that axis's delta; a center before it gets 0.
    ''' Coordinates are rounded to 6 decimals first, so for example posL = 50 and a center at L =
    ''' 50.0000004 both round to 50, the test "not less than" holds, and the cavity shifts by
    ''' deltaL. UpdateDepth enables the depth pass, which uses the delta along the face normal.
    ''' </summary>
    Friend Sub RelocateCavities(ByVal deltaL As Double, ByVal deltaW As Double, ByVal deltaH As Double, ByVal posL As Double, ByVal posW As Double, _
                 ByVal posH As Double, ByVal UpdateDepth As Boolean)
        Dim CenterPoint As MathPoint
        Dim Location(2) As Double
        Dim Location_L As Double
        Dim Location_W As Double
        Dim Location_H As Double
        Dim oFeature As Feature = oModel.FirstFeature
        Dim CurrentcavityData As CavityData
        Dim SizeLength As Double
        Dim SizeWidth As Double
        Dim SizeHeight As Double
        ' One LayoutVariables instance supplies the cavity collection and the emboss text
        ' collection, both in LengthUnit. It is also used in the suppression pass after the loop.
        Dim oLayoutVariables As New LayoutVariables(Me.swApp, oModel)
        Dim CavityDataColl As Collection = oLayoutVariables.GetAllCavityDataCollection(Me.swApp, oModel, LengthUnit)
        Dim oEmbossFPTextColl As New Collection
        oEmbossFPTextColl = oLayoutVariables.GetEmbossTextCollection(Me.swApp, oModel, LengthUnit)

        ' The dictionary is recreated empty here, so at the end of this call only entries added
        ' after this point are selected and suppressed.
        oSuppressedInclinedFPParentColl = New Dictionary(Of String, Feature)

        Dim oFP_SketchFeat As SolidWorks.Interop.sldworks.Feature
        Dim FP_FeatureNAme As String
        ' This is set only when a virtual cavity had its depth changed and was regenerated. It
        ' gates the oSuppressedCavityColl pass after the loop.
        Dim blnIsFPModify As Boolean = False
        For Each CurrentcavityData In CavityDataColl
            ' UNDERCUT and ORING cavities fall into the empty Then branch and are left untouched.
            ' Both sides of each comparison go through UCaseN, so case does not matter.
            If CommonFunctions.UCaseN(CurrentcavityData.CavityType.Trim) = CommonFunctions.UCaseN("UNDERCUT") Or CommonFunctions.UCaseN(CurrentcavityData.CavityType.Trim) = CommonFunctions.UCaseN("ORING") Then
            Else
                If CommonFunctions.UCaseN(CurrentcavityData.CavityType.Trim) = "SLOT" Then
                    ' A virtual slot is rebuilt from the feature of the same name in the active
                    ' document, constructed in meters. Everything below then works on this new
                    ' CavityData object instead of the one from the collection.
                    If CurrentcavityData.IsVirtual = True Then
                        FP_FeatureNAme = CurrentcavityData.swFeature.Name
                        oFP_SketchFeat = CType(MManifoldResize.SWApplication.ActiveDoc.FeatureByName(FP_FeatureNAme), Feature)
                        CurrentcavityData = New CavityData(MManifoldResize.SWApplication, oFP_SketchFeat, Nothing, swLengthUnit_e.swMETER)
                    End If
                End If

                ' The face letter comes from the cached FaceLocation. If that is empty, it is
                ' derived from the cavity face through DecideFaceSide. Any exception leaves the
                ' letter empty, and the check below then skips the cavity.
                Dim TempFaceLocation As String = String.Empty
                Try
                    TempFaceLocation = CurrentcavityData.FaceLocation
                    If TempFaceLocation = String.Empty Then
                        Dim facelocation As Face2
                        CurrentcavityData.GetCavityFace(facelocation)
                        TempFaceLocation = CommonFunctions.DecideFaceSide(facelocation)
                        facelocation = Nothing
                    End If
                Catch ex As Exception
                End Try

                If TempFaceLocation <> String.Empty Then
                    Dim IsModifyFlag As Boolean = False
                    Dim IsParentFPFlag As Boolean = False
                    ' A footprint member that is neither the active cavity nor virtual takes the
                    ' center of its parent cavity. Every such member therefore moves by the same
                    ' rule as its parent. Other cavities use their own center. The returned flag
                    ' gates the move for faces A/C and B/F.
                    If CurrentcavityData.IsFootPrint = True And CurrentcavityData.IsActiveCavity = False And CurrentcavityData.IsVirtual = False Then
                        IsParentFPFlag = CurrentcavityData.GetParentCavityCenterPointV1(MManifoldResize.SWApplication, CenterPoint)
                    Else
                        IsParentFPFlag = CurrentcavityData.CavityCenterModelCord(CenterPoint)
                    End If
                    ' The faces come in pairs. A/C use deltaH as the depth along their normal, B/F
                    ' use deltaW, and D/E use deltaL. The other two deltas become in-plane shifts.
                    ' Letters outside these six get neither a move nor a depth update.
                    Select Case TempFaceLocation.Trim.ToUpperInvariant()
                        Case "A", "C"
                            If IsParentFPFlag Then
                                GetLocationInCurrentUnit(CenterPoint, Location_L, Location_W, Location_H)
                                ' For A/C the L coordinate is tested against posL, and the H
                                ' coordinate against posW. For example, posL = 100, center L = 120
                                ' and deltaL = 10 give SizeLength = 10. Center H = 30 with posW =
                                ' 40 gives SizeWidth = 0.
                                If Not Math.Round(Location_L, 6) < Math.Round(posL, 6) And deltaL <> 0 Then
                                    SizeLength = deltaL
                                Else
                                    SizeLength = 0
                                End If
                                If Not Math.Round(Location_H, 6) < Math.Round(posW, 6) And deltaW <> 0 Then
                                    SizeWidth = deltaW
                                Else
                                    SizeWidth = 0
                                End If
                                SizeHeight = 0

                                ' The normal-direction delta and the emboss text collection go to
                                ' UpdateCavityLocation with the in-plane sizes. The name is
                                ' recorded whenever deltaH is nonzero, even if both in-plane sizes
                                ' are 0. The same name can be added again by the depth pass.
                                UpdateCavityLocation(CurrentcavityData, SizeLength, SizeWidth, SizeHeight, TempFaceLocation.Trim.ToUpperInvariant(), deltaH, oEmbossFPTextColl)
                                If deltaH <> 0 Then
                                    Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                End If
                            End If
                            ' Face A changes depth only when the cavity end lies above posH, and
                            ' face C only when it lies below. The last argument is True when step
                            ' 0 is also on that side, and False otherwise. For example, on face A
                            ' with posH = 40, end = 55 and step 0 = 30, the call passes False.
                            ' These tests are not rounded.
                            If UpdateDepth Then
                                If deltaH <> 0 Then
                                    If TempFaceLocation.Trim.ToUpperInvariant() = "A" Then
                                        If CavityEndLocation(CurrentcavityData) > posH Then
                                            If CavityStep0Location(CurrentcavityData) > posH Then
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaH, LengthUnit, True)
                                                IsModifyFlag = True
                                            Else
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaH, LengthUnit, False)
                                                IsModifyFlag = True
                                            End If
                                            Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                        End If
                                    Else
                                        If CavityEndLocation(CurrentcavityData) < posH Then
                                            If CavityStep0Location(CurrentcavityData) < posH Then
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaH, LengthUnit, True)
                                                IsModifyFlag = True
                                            Else
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaH, LengthUnit, False)
                                                IsModifyFlag = True
                                            End If
                                            Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                        End If
                                    End If
                                End If
                            End If
                        ' For B/F, length is tested against posL and the W coordinate against posH
                        ' to give SizeHeight. Width is not shifted here because deltaW is the
                        ' depth along this pair's normal.
                        Case "B", "F"
                            If IsParentFPFlag Then
                                GetLocationInCurrentUnit(CenterPoint, Location_L, Location_W, Location_H)
                                If Not Math.Round(Location_L, 6) < Math.Round(posL, 6) And deltaL <> 0 Then
                                    SizeLength = deltaL
                                Else
                                    SizeLength = 0
                                End If
                                If Not Math.Round(Location_W, 6) < Math.Round(posH, 6) And deltaH <> 0 Then
                                    SizeHeight = deltaH
                                Else
                                    SizeHeight = 0
                                End If
                                SizeWidth = 0

                                UpdateCavityLocation(CurrentcavityData, SizeLength, SizeWidth, SizeHeight, TempFaceLocation.Trim.ToUpperInvariant(), deltaW, oEmbossFPTextColl)
                                If deltaW <> 0 Then
                                    Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                End If
                            End If
                            ' The depth rule matches A/C but uses posW and deltaW. Face B needs
                            ' the cavity end greater than posW, and face F needs it less.
                            If UpdateDepth Then
                                If deltaW <> 0 Then
                                    If TempFaceLocation.Trim.ToUpperInvariant() = "B" Then
                                        If CavityEndLocation(CurrentcavityData) > posW Then
                                            If CavityStep0Location(CurrentcavityData) > posW Then
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaW, LengthUnit, True)
                                                IsModifyFlag = True
                                            Else
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaW, LengthUnit, False)
                                                IsModifyFlag = True
                                            End If
                                            Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                        End If
                                    Else
                                        If CavityEndLocation(CurrentcavityData) < posW Then
                                            If CavityStep0Location(CurrentcavityData) < posW Then
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaW, LengthUnit, True)
                                                IsModifyFlag = True
                                            Else
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaW, LengthUnit, False)
                                                IsModifyFlag = True
                                            End If
                                            Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                        End If
                                    End If
                                End If
                            End If
                        ' D/E call CavityCenterModelCord directly, so footprint members use their
                        ' own center here, not the parent's. The result overwrites the center
                        ' taken above.
                        Case "D", "E"
                            If CurrentcavityData.CavityCenterModelCord(CenterPoint) Then
                                GetLocationInCurrentUnit(CenterPoint, Location_L, Location_W, Location_H)
                                ' Width comes from the H coordinate against posW, and height from
                                ' the W coordinate against posH. Length stays 0 because deltaL is
                                ' this pair's depth.
                                If Not Math.Round(Location_H, 6) < Math.Round(posW, 6) And deltaW <> 0 Then
                                    SizeWidth = deltaW
                                Else
                                    SizeWidth = 0
                                End If
                                If Not Math.Round(Location_W, 6) < Math.Round(posH, 6) And deltaH <> 0 Then
                                    SizeHeight = deltaH
                                Else
                                    SizeHeight = 0
                                End If
                                SizeLength = 0
                                UpdateCavityLocation(CurrentcavityData, SizeLength, SizeWidth, SizeHeight, TempFaceLocation.Trim.ToUpperInvariant(), deltaL, oEmbossFPTextColl)
                                If deltaL <> 0 Then
                                    Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                End If
                            End If
                            ' Face D changes depth when the cavity end is greater than posL, and
                            ' face E when it is less. Step 0 on the same side again selects True.
                            If UpdateDepth Then
                                If deltaL <> 0 Then
                                    If TempFaceLocation.Trim.ToUpperInvariant() = "D" Then
                                        If CavityEndLocation(CurrentcavityData) > posL Then
                                            If CavityStep0Location(CurrentcavityData) > posL Then
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaL, LengthUnit, True)
                                                IsModifyFlag = True
                                            Else
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaL, LengthUnit, False)
                                                IsModifyFlag = True
                                            End If
                                            Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                        End If
                                    Else
                                        If CavityEndLocation(CurrentcavityData) < posL Then
                                            If CavityStep0Location(CurrentcavityData) < posL Then
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaL, LengthUnit, True)
                                                IsModifyFlag = True
                                            Else
                                                FManifoldResize.UpdateCavityDepth(CurrentcavityData, deltaL, LengthUnit, False)
                                                IsModifyFlag = True
                                            End If
                                            Me.ChangedFeatureName.Add(CurrentcavityData.swFeature.Name)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                    ' After a depth change, virtual cavities are regenerated with Update(False)
                    ' while graphics updates are off, and they enable the later suppression pass.
                    ' Advance-hole cavities are regenerated the same way but do not set that flag.
                    If CurrentcavityData.IsVirtual = True And IsModifyFlag = True Then
                        oModel.ActiveView.EnableGraphicsUpdate = False
                        CurrentcavityData.Update(False)
                        oModel.ActiveView.EnableGraphicsUpdate = False
                        blnIsFPModify = True
                    ElseIf CurrentcavityData.IsAdvanceHoleCavity = True And IsModifyFlag = True Then
                        oModel.ActiveView.EnableGraphicsUpdate = False
                        ' Update runs between AttachSWEvents with swDocPART and AttachSWEvents
                        ' with swDocNONE. The same pairing surrounds each engraving move below.
                        oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocPART)
                        CurrentcavityData.Update(False)
                        oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocNONE)
                        oModel.ActiveView.EnableGraphicsUpdate = False
                    End If
                End If
            End If
        Next
        'Code to Suppress Whole footprint which is added as a patch to reset hole center 
        Try
            ' The suppression pass runs only when a virtual cavity was modified and
            ' oSuppressedCavityColl holds entries keyed by feature name. Names no longer found in
            ' the model are skipped.
            If blnIsFPModify = True Then
                If Not oSuppressedCavityColl Is Nothing Then
                    If oSuppressedCavityColl.Count > 0 Then
                        ' This records footprint IDs already found to be wholly suppressed. Later
                        ' features with the same ID skip the whole block, including the suppress
                        ' call.
                        Dim CalculatedIDs As New Collection
                        Try

                            Dim FeatureName As String
                            Dim oFeat As Feature
                            Dim FackCavityData As CavityData
                            For Each FeatureName In oSuppressedCavityColl.Keys
                                oFeat = oModel.FeatureByName(FeatureName)
                                If oFeat IsNot Nothing Then
                                    FackCavityData = New CavityData(MManifoldResize.SWApplication, oFeat, Nothing, LengthUnit)
                                    Dim strFpID As String = ""
                                    ' AndAlso ensures that IsFootPrint and FootPrintID are read
                                    ' only after PrepareCavityForRead succeeds. A failed
                                    ' preparation leaves the ID empty.
                                    If FackCavityData.PrepareCavityForRead AndAlso FackCavityData.IsFootPrint Then
                                        strFpID = FackCavityData.FootPrintID
                                    End If
                                    If strFpID = "" OrElse Not CalculatedIDs.Contains(strFpID) Then
                                        ' The whole-footprint check runs only when there is a
                                        ' footprint ID. Features without one always pass False to
                                        ' SuppressUnSuppressCavityOrFP.
                                        Dim blnWholefp As Boolean = If(strFpID <> "", CommonFunctions.IsWholeFootprintSuppressed(swApp, LengthUnit, oFeat, oSuppressedCavityColl), False)
                                        If blnWholefp Then
                                            ' Collection.Add with a key throws on a duplicate key.
                                            ' The Contains test above rules that out.
                                            CalculatedIDs.Add(strFpID, strFpID)
                                        End If
                                        Dim blnSuppress As Boolean = blnWholefp
                                        Try
                                            ' IsSuppressed2 returns one state per configuration
                                            ' name as an Object. Option Strict Off allows the
                                            ' late-bound indexing below. The call is made only
                                            ' when the last entry is not suppressed. Errors for
                                            ' one feature are ignored, and the loop moves on.
                                            Dim SuppressedStates As Object = oFeat.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames())
                                            If SuppressedStates(UBound(SuppressedStates)) = False Then
                                                oLayoutVariables.SuppressUnSuppressCavityOrFP(MManifoldResize.SWApplication, oFeat, blnSuppress)
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                            Next
                        Finally
                            ' Finally clears both collections even after an error, so one fill of
                            ' oSuppressedCavityColl is processed by at most one call.
                            CalculatedIDs = Nothing
                            oSuppressedCavityColl = Nothing
                        End Try
                    End If
                End If
            End If
            ' Select2 with append True adds each parent feature to the current selection. One
            ' EditSuppress2 then acts on the whole selection in a single step. Missing features
            ' and failed selections are skipped.
            If oSuppressedInclinedFPParentColl IsNot Nothing Then
                If oSuppressedInclinedFPParentColl.Count > 0 Then
                    Try
                        Dim FeatureName As String
                        Dim oFeat As Feature
                        For Each FeatureName In oSuppressedInclinedFPParentColl.Keys
                            oFeat = oModel.FeatureByName(FeatureName)
                            If oFeat IsNot Nothing Then
                                Try
                                    oFeat.Select2(True, 0)
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                        oModel.EditSuppress2()
                    Finally
                        ' Clearing the dictionary here leaves it Nothing until the next call
                        ' recreates it at the start of RelocateCavities.
                        oSuppressedInclinedFPParentColl = Nothing
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
        CurrentcavityData = Nothing
        oEmbossFPTextColl = Nothing
    End Sub
    ''' <summary>
    ''' Handles emboss features that no cavity owns, collected by GetUnAttachedEmbossFeature into a
    ''' dictionary keyed by name. Location(0), Location(1) and Location(2) hold the length, width
    ''' and height shifts. They are filled with the same face rules and rounding as in
    ''' RelocateCavities. The normal-direction delta is passed separately to
    ''' UpdateEngravingLocation.
    ''' </summary>
    Private Sub RelocateUnAttachedEngarving(ByVal SWApplication As SolidWorks.Interop.sldworks.SldWorks, _
                                            ByVal oModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, _
                ByVal deltaL As Double, ByVal deltaW As Double, ByVal deltaH As Double, ByVal posL As Double, ByVal posW As Double, _
                ByVal posH As Double)
        Dim dictUnAttachEngraving As New Dictionary(Of String, Feature)
        Dim CenterPoint As MathPoint
        Dim Location(2) As Double
        Dim Location_L As Double
        Dim Location_W As Double
        Dim Location_H As Double
        Dim FaceLocation As String
        Dim oSketchPlane As Object = Nothing
        Dim oSketch As Sketch = Nothing
        MManifoldResize.GetUnAttachedEmbossFeature(dictUnAttachEngraving, SWApplication, oModelDoc)
        For Each kvp As KeyValuePair(Of String, Feature) In dictUnAttachEngraving
            ' The plane and sketch are reset on each pass so that values from the previous feature
            ' cannot reach GetFaceName or GetLocation.
            oSketchPlane = Nothing
            oSketch = Nothing
            ' The face letter, plane and sketch come from the emboss feature, and its center is
            ' computed from that plane and sketch instead of from a cavity.
            FaceLocation = MManifoldResize.GetFaceName(kvp.Value, oSketchPlane, oSketch)
            CenterPoint = MManifoldResize.GetLocation(SWApplication, oSketchPlane, oSketch)
            Select Case FaceLocation.Trim.ToUpperInvariant()
                Case "A", "C"
                    GetLocationInCurrentUnit(CenterPoint, Location_L, Location_W, Location_H)
                    ' For A/C the L coordinate is tested against posL and H against posW, with
                    ' height left at 0. For example, posW = 40, center H = 45 and deltaW = 5 give
                    ' Location(1) = 5.
                    If Not Math.Round(Location_L, 6) < Math.Round(posL, 6) And deltaL <> 0 Then
                        Location(0) = deltaL
                    Else
                        Location(0) = 0
                    End If
                    If Not Math.Round(Location_H, 6) < Math.Round(posW, 6) And deltaW <> 0 Then
                        Location(1) = deltaW
                    Else
                        Location(1) = 0
                    End If
                    Location(2) = 0
                    ' Events are attached to Me.oModel, not to the oModelDoc argument, around each
                    ' move, and detached with swDocNONE afterwards.
                    oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocPART)
                    UpdateEngravingLocation(SWApplication, oModelDoc, kvp.Value, CenterPoint, Location(0), Location(1), Location(2), FaceLocation.ToUpperInvariant(), deltaH)
                    oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocNONE)
                Case "B", "F"
                    GetLocationInCurrentUnit(CenterPoint, Location_L, Location_W, Location_H)
                    ' For B/F the L coordinate is tested against posL and W against posH. Width
                    ' stays 0 because deltaW is passed as the normal delta.
                    If Not Math.Round(Location_L, 6) < Math.Round(posL, 6) And deltaL <> 0 Then
                        Location(0) = deltaL
                    Else
                        Location(0) = 0
                    End If
                    If Not Math.Round(Location_W, 6) < Math.Round(posH, 6) And deltaH <> 0 Then
                        Location(2) = deltaH
                    Else
                        Location(2) = 0
                    End If
                    Location(1) = 0
                    oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocPART)
                    UpdateEngravingLocation(SWApplication, oModelDoc, kvp.Value, CenterPoint, Location(0), Location(1), Location(2), FaceLocation.ToUpperInvariant(), deltaW)
                    oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocNONE)
                Case "D", "E"
                    GetLocationInCurrentUnit(CenterPoint, Location_L, Location_W, Location_H)
                    ' For D/E the H coordinate is tested against posW and W against posH. Length
                    ' stays 0 because deltaL is passed as the normal delta.
                    If Not Math.Round(Location_H, 6) < Math.Round(posW, 6) And deltaW <> 0 Then
                        Location(1) = deltaW
                    Else
                        Location(1) = 0
                    End If
                    If Not Math.Round(Location_W, 6) < Math.Round(posH, 6) And deltaH <> 0 Then
                        Location(2) = deltaH
                    Else
                        Location(2) = 0
                    End If
                    Location(0) = 0
                    oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocPART)
                    UpdateEngravingLocation(SWApplication, oModelDoc, kvp.Value, CenterPoint, Location(0), Location(1), Location(2), FaceLocation.ToUpperInvariant(), deltaL)
                    oUtil.AttachSWEvents(Me.oModel, swDocumentTypes_e.swDocNONE)
            End Select
            ' The center is released after each feature. GetLocation sets it again for the next
            ' one.
            CenterPoint = Nothing
        Next
        dictUnAttachEngraving = Nothing
    End Sub

#End Region
End Class
