' Shared helpers for a SolidWorks add-in, holding attribute and feature-name constants, unit
' labels, drawing-view checks, selection-filter switching and edge-highlight removal. Most
' Set...SelectionFilters routines save the user's current filter state in module-level fields,
' then leave only their own entity types selectable. ResetSelectionFilters puts back whatever
' state those fields last held, so a saving setter should run before it.
' SetTempCavitySelectionFilters saves nothing. The edge, face-edge, sketch and cavity-and-sketch
' setters save only the see-through toggle, so a reset after them reuses the filter list and apply
' flag from an earlier saving call. GetMDToolsViewName1 names a drawing view by the model axis it
' faces, and IsDimensionExistsInDrawing uses it while looking for cavity dimensions.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTDataManager
Imports VestLocalization
Imports VESTDimensionTextFilter
Imports VESTCavityParameters985
Imports VESTLogUtility
Partial Public Module CommonFunctions

#Region "Variable Declarations"
    Public Const VESTMDTOOLSBLOCKATTRIBUTESET_1 As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET_1"

    'Virtual Attributes
    Public Const ATTB_VESTDESIGNMODE As String = "Virtual"
    Public Const strVirtualMode As String = "Virtual"
    Public Const strFeatureMode As String = "Feature"
    Public Const EMBOSSATTRIBUTENAME As String = "VESTATTRIBUTEEMBOSS"
    Public Const EMBOSSATTRIBUTEPARAMNAME1 = "VESTPARAM_1"
    Public Const EMBOSSATTRIBUTEPARAMNAME2 = "VESTPARAM_2"
    Public Const EMBOSSATTRIBUTEPARAMNAME3 = "VESTPARAM_3"
    Public Const EMBOSSATTRIBUTECOUNTDEF As String = "VESTEMBOSSATTRIBUTECOUNT1"
    Public Const EMBOSSPRTATTRIBUTENO As String = "VESTEMBOSSATTRIBUTECOUNTNUMBER"
    Public Const EMBOSSEMPOSSVALUEPARAM As String = "VESTEMPOSSVALUEPARAM_1"
    Public Const ATTB_VESTSUUPPRESSEDCIRCLE = "VESTSuppressCircle"

    'Advance Hole
    Public Const CalloutBodyName As String = "MDToolsCalloutBody"
    Public Const AdvHoleFeatName As String = "AdvHoleWzd"
    Public Const ATTB_FEATURECAVITYSTRUCTURE As String = "FeatureCavityStructure"
    Public Const ATTB_ADVCAVITYNORMAL As String = "AdvanceHoleCavityNormal"

    Public Const ATTSET_CREATECAVITY As String = "MDToolsS / WCCavityAttributes5_1"
    Public Const ATTSET_REVOLVE As String = "MDToolsS / WCCavityAttributes6_1"
    Public Const ATTSET_GROUPBH As String = "MDToolsGroupBH"
    Public Const ATTSET_GROUPBHNew As String = "MDToolsGroupBH1"
    Public Const GROUPBHNAME As String = "BHGroup"

    Public KeyPressKeyCode As Windows.Forms.Keys
    ''' <summary>
    ''' Win32 call that brings the window with the given handle to the front; the handle is passed
    ''' as an Integer.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As IntPtr
    Public swAppFrameHwnd As IntPtr
    ''' <summary>
    ''' Win32 call that fills the RECT with the window's screen bounds; it returns nonzero on
    ''' success.
    ''' </summary>
    Public Declare Function GetWindowRect Lib "user32" (ByVal HWND As Integer, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' Filter list saved by the saving setters and re-enabled by ResetSelectionFilters.
    ''' </summary>
    Public vCurrentSelectionFilter As Object
    ''' <summary>
    ''' Saved on/off state of filter application, restored by ResetSelectionFilters.
    ''' </summary>
    Public bCurrentSelectionFilterStatus As Boolean
    ''' <summary>
    ''' Saved select-through-transparency toggle; every setter except SetTempCavitySelectionFilters
    ''' overwrites it.
    ''' </summary>
    Public bEnableSelectionThruTransparency As Boolean
    Public FaceLocation As String
    Public AprentFaceLocation As String
    Public notShift As Boolean = True
    Public IsEqualIncluded As Boolean = False
    Public Sub Main()

    End Sub
    ''' <summary>
    ''' Returns "gpm" when ImperialUnit is True, otherwise "lpm".
    ''' </summary>
    Public Function EEUnitFlow(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit = True Then
            Return "gpm"
        Else
            Return "lpm"
        End If
    End Function
    ''' <summary>
    ''' Returns True as soon as one drawing view named A to F holds an annotation on the
    ''' CavityDimension layer that can be selected. The layer name is compared case-insensitively.
    ''' The result is False when no view matches.
    ''' </summary>
    Public Function IsDimensionExistsInDrawing(ByVal SWAppObj As SldWorks, ByVal oDDoc As DrawingDoc, ByVal PartDocumentObj As ModelDoc2) As Boolean
        ' Clears the part's selection so later Select3 calls are not mixed with earlier picks.
        PartDocumentObj.ClearSelection2(True)
        Const strCavityDimLayer_1 As String = "CavityDimension"

        Dim oView As View

        ' Starts from the view after the first one, since SolidWorks returns the sheet itself as
        ' the first view.
        oView = oDDoc.GetFirstView.GetNextView


        While Not oView Is Nothing
            If UCaseN(oView.Name) = UCaseN("A") Or UCaseN(oView.Name) = UCaseN("B") Or UCaseN(oView.Name) = UCaseN("C") Or UCaseN(oView.Name) = UCaseN("D") Or UCaseN(oView.Name) = UCaseN("E") Or UCaseN(oView.Name) = UCaseN("F") Then

                If GetMDToolsViewName1(SWAppObj, oView) Is String.Empty Then
                    Continue While
                End If

                Try
                    If (oView.GetAnnotationCount) > 0 Then
                        Dim objAnnotations As Object
                        Dim myAnnotation As Annotation
                        Dim bDoneWithSearch As Boolean = False
                        ' The view is activated before its annotations are read and selected.
                        oDDoc.ActivateView(oView.GetName2)
                        objAnnotations = oView.GetAnnotations()


                        ' Selection is cleared so that a successful Select3 is the only item
                        ' selected.
                        oDDoc.ClearSelection2(True)
                        For i As Integer = LBound(objAnnotations) To UBound(objAnnotations)
                            myAnnotation = objAnnotations(i)
                            If (myAnnotation.Layer.ToUpperInvariant = strCavityDimLayer_1.ToUpperInvariant) Then
                                ' Select3 with append False replaces the selection; the search
                                ' stops at the first annotation that selects.
                                If myAnnotation.Select3(False, Nothing) Then bDoneWithSearch = True
                            End If
                            If bDoneWithSearch Then Exit For
                        Next
                        If bDoneWithSearch Then
                            ' The selection made only for the test is cleared before returning
                            ' True.
                            oDDoc.ClearSelection2(True)
                            Return True
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            oView = oView.GetNextView
        End While
        Return False
    End Function
    ''' <summary>
    ''' Starts with the view's own name as the result, or empty if it cannot be read. It then maps
    ''' the view's outward normal in model space to a letter. The normal is the cross product of the
    ''' view's X and Y axes, each carried into model space by the inverse of the model-to-view
    ''' transform. For example, a normal of (0, 0.999999, 0) rounds to (0, 1, 0) and gives "A". A
    ''' normal that is not axis-aligned after rounding keeps the view name.
    ''' </summary>
    Public Function GetMDToolsViewName1(ByVal SWApp As SldWorks, ByVal oView As SolidWorks.Interop.sldworks.View) As String
        Dim oMathTransform As MathTransform
        Dim oMathVector As MathVector
        Dim oMathVectorTrans As MathVector
        Dim Vector(2) As Double
        Dim ZVector As MathVector
        Dim XVector As MathVector
        Dim YVector As MathVector
        Dim XDirection As Double
        Dim YDirection As Double
        Dim ZDirection As Double
        Dim swMathUtility As SolidWorks.Interop.sldworks.MathUtility

        Try
            GetMDToolsViewName1 = oView.Name
        Catch ex As Exception
            GetMDToolsViewName1 = String.Empty
        End Try

        Try
            oMathTransform = oView.ModelToViewTransform

            Vector(0) = 1
            swMathUtility = SWApp.GetMathUtility
            oMathVector = swMathUtility.CreateVector(Vector)

            ' The inverse transform carries the view's X axis, (1, 0, 0), back into model
            ' coordinates.
            oMathVectorTrans = oMathVector.MultiplyTransform(oMathTransform.IInverse)
            XVector = oMathVectorTrans.Normalise
            Vector = Nothing


            Vector = New Double(2) {}
            Vector(1) = 1
            YVector = swMathUtility.CreateVector(Vector)
            YVector = YVector.MultiplyTransform(oMathTransform.IInverse)
            YVector = YVector.Normalise
            Vector = Nothing

            Vector = New Double(2) {}
            Vector(2) = 1
            ' X cross Y gives the view's Z axis, the direction facing the viewer, in model
            ' coordinates.
            ZVector = XVector.Cross(YVector)
            ZVector = ZVector.Normalise
            Vector = Nothing

            ' Rounding to 5 decimals lets small floating-point error still match exactly 1 or -1.
            XDirection = Math.Round(ZVector.ArrayData(0), 5)
            YDirection = Math.Round(ZVector.ArrayData(1), 5)
            ZDirection = Math.Round(ZVector.ArrayData(2), 5)

            ' Tests run in X, Y, Z order: +X is E, -X is D, +Y is A, -Y is C, +Z is B and -Z is F.
            If XDirection = 1 Then
                GetMDToolsViewName1 = "E"
            ElseIf XDirection = -1 Then
                GetMDToolsViewName1 = "D"
            ElseIf YDirection = 1 Then
                GetMDToolsViewName1 = "A"
            ElseIf YDirection = -1 Then
                GetMDToolsViewName1 = "C"
            ElseIf ZDirection = 1 Then
                GetMDToolsViewName1 = "B"
            ElseIf ZDirection = -1 Then
                GetMDToolsViewName1 = "F"
            End If

            oMathTransform = Nothing
            YVector = Nothing
            ZVector = Nothing


        Catch ex As Exception
            ' On error a message box is shown and the function returns whatever was assigned
            ' before the failure, normally the view name.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetMDToolsViewName")
        End Try
    End Function
    ''' <summary>
    ''' Returns "ft/s" when ImperialUnit is True, otherwise "m/s".
    ''' </summary>
    Public Function EEUnitVelocity(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit = True Then
            Return "ft/s"
        Else
            Return "m/s"
        End If
    End Function

    ''' <summary>
    ''' Rounds a numeric string to 5 decimals, so "12.3456789" becomes "12.34568", and returns a
    ''' non-numeric string unchanged. The input must not be Nothing, because Trim is called on it.
    ''' </summary>
    Public Function GetRoundedOffDia(ByVal input As String) As String
        If IsNumeric(input.Trim) = True Then
            Return Math.Round(CDbl(input), 5).ToString
        Else
            Return input
        End If
    End Function


    ''' <summary>
    ''' Saves the toggle, filter list and apply flag, then limits selection to faces with
    ''' select-through-transparency on.
    ''' </summary>
    Public Sub SetCavitySelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            ' Turning off all currently active filters first leaves only the new list enabled by
            ' the next SetSelectionFilters call.
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            Dim FilterList(0) As Integer
            FilterList(0) = swSelectType_e.swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves the full state, then limits selection to swSelARROWS with select-through-transparency
    ''' on.
    ''' </summary>
    Public Sub SetVertexSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            Dim FilterList(0) As Integer
            FilterList(0) = swSelectType_e.swSelARROWS
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves the full state, then allows faces and body features with select-through-transparency
    ''' on.
    ''' </summary>
    Public Sub SetFeatureSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            Dim FilterList(1) As Integer
            FilterList(0) = swSelectType_e.swSelFACES
            FilterList(1) = swSelectType_e.swSelBODYFEATURES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Limits selection to faces with see-through on but saves no state, so a following reset
    ''' restores what an earlier saving setter stored.
    ''' </summary>
    Public Sub SetTempCavitySelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            Dim FilterList(0) As Integer
            FilterList(0) = swSelectType_e.swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves only the see-through toggle, then allows edges with select-through-transparency turned
    ''' off.
    ''' </summary>
    Public Sub SetEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            Dim FilterList() As Integer
            ReDim FilterList(0)
            FilterList(0) = swSelectType_e.swSelEDGES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, False)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves only the see-through toggle, then allows edges and faces with
    ''' select-through-transparency on.
    ''' </summary>
    Public Sub SetFaceEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            Dim FilterList(1) As Integer
            FilterList(0) = swSelectType_e.swSelEDGES
            FilterList(1) = swSelectType_e.swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves the full state, then allows faces, plus sketches when AllowSketch is True, with
    ''' select-through-transparency off.
    ''' </summary>
    Public Sub SetFaceSelectionFilters(ByVal swAppObj As SldWorks, Optional AllowSketch As Boolean = False)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            Dim FilterList() As Integer
            ReDim FilterList(0)
            FilterList(0) = swSelectType_e.swSelFACES
            If AllowSketch Then
                ' Preserve keeps the faces entry while the array grows to two entries.
                ReDim Preserve FilterList(1)
                FilterList(1) = swSelectType_e.swSelSKETCHES
            End If
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, False)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves only the see-through toggle, then allows sketches with select-through-transparency on.
    ''' </summary>
    Public Sub SetSketchSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            Dim FilterList(0) As Integer
            FilterList(0) = swSelectType_e.swSelSKETCHES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves only the see-through toggle, then allows sketches and faces with
    ''' select-through-transparency on.
    ''' </summary>
    Public Sub SetCavityAndSketchSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            Dim FilterList(1) As Integer
            FilterList(0) = swSelectType_e.swSelSKETCHES
            FilterList(1) = swSelectType_e.swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, True)
            swAppObj.SetSelectionFilters(FilterList, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub


    ''' <summary>
    ''' Restores the see-through toggle, turns off the filters now active, re-enables the saved list
    ''' and restores the saved apply flag, all from the module fields.
    ''' </summary>
    Public Sub ResetSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySelectionThrough, bEnableSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, True)
            swAppObj.SetApplySelectionFilter(bCurrentSelectionFilterStatus)
        End If
    End Sub

    ''' <summary>
    ''' A Nothing collection is a no-op; VB Collection items are 1-based, so the loop runs from 1 to
    ''' Count.
    ''' </summary>
    Public Sub RemoveHighLightFromCavities(ByVal oSelectedCavities As Collection)
        If oSelectedCavities Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 1 To oSelectedCavities.Count
            Try
                ' A failure on one cavity is ignored so the rest are still processed.
                RemoveHighLightFromCavity(oSelectedCavities(i))
            Catch ex As Exception

            End Try
        Next
    End Sub

    '------- To remove all type of highlight from the selected cavity
    Public Sub RemoveHighLightFromCavity(ByVal oFeature As Feature)
        ' For every face of the feature, every edge is redrawn through Display with its show
        ' argument False, which removes edge highlighting. Any exception, such as a feature whose
        ' faces cannot be read, silently ends the pass.
        Try
            Dim oFace As Object
            Dim oEdge As Object
            Dim faceIndex As Short
            Dim edgeIndex As Short
            oFace = oFeature.GetFaces
            For faceIndex = LBound(oFace) To UBound(oFace)
                oEdge = CType(oFace(faceIndex), Face2).GetEdges
                For edgeIndex = LBound(oEdge) To UBound(oEdge)
                    CType(oEdge(edgeIndex), Edge).Display(0, 0.0, 0.0, 0.0, False)
                Next edgeIndex
            Next faceIndex
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Module
