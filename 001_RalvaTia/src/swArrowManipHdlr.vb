' Handles SolidWorks drag-arrow manipulator events for the StretchManifold form, turning an arrow
' drag into a new value in the form's final-dimension box. Only the double-value callback does
' real work. It projects the drag onto the face normal, converts it from metres to the document
' unit and writes the result through the form. Around that write it sets the form's
' UpdateManipulator and UpdateDisplay flags. objFrm must be assigned before any drag, because the
' callback reads its origin, face normal and old dimension.
#Region "Imports"
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports System.Windows.Forms
#End Region

<System.Runtime.InteropServices.ComVisible(True)>
Public Class swArrowManipHdlr
    Implements SwManipulatorHandler2

    Private swApp As SldWorks
    Private swModel As ModelDoc2
    Private swMathUtil As MathUtility
    Private LengthUnit As swLengthUnit_e
    Friend objFrm As StretchManifold

    ''' <summary>
    ''' 0.0254 for inches and 0.001 for millimetres; any other unit leaves it at 0.
    ''' </summary>
    Private oUnitMultiplier As Double 'Multiplier from handler to SW units
    Private doneonce As Integer
    Private Const lenFact As Integer = 1   ' Meter
    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        Me.swApp = value
        Me.swModel = oDocument
        Me.swMathUtil = Me.swApp.GetMathUtility
        Me.LengthUnit = nLengthUnit
        If Me.LengthUnit = swLengthUnit_e.swINCHES Then
            oUnitMultiplier = 0.0254
        ElseIf Me.LengthUnit = swLengthUnit_e.swMM Then
            oUnitMultiplier = 0.001
        End If
    End Sub

    Private Function OnHandleLmbSelected(ByVal pManipulator As Object) As Boolean Implements SwManipulatorHandler2.OnHandleLmbSelected

    End Function

    Private Function OnDelete(ByVal pManipulator As Object) As Boolean Implements SwManipulatorHandler2.OnDelete

    End Function

    Private Sub OnDirectionFlipped(ByVal pManipulator As Object) Implements SwManipulatorHandler2.OnDirectionFlipped

    End Sub

    ''' <summary>
    ''' Value is the distance dragged along the arrow, so the origin is moved by Value along the
    ''' unit direction to get the dragged point. The pull is the distance from the form's
    ''' ManipulatorOrigin minus 0.001, times the cosine between the drag and the face normal. It is
    ''' divided by oUnitMultiplier and added to oldDimension. Example in mm: with old 100 and a
    ''' 0.021 drag along the normal, (0.021 − 0.001) × 1 / 0.001 = 20, giving 120 before
    ''' GetNextXSection.
    ''' </summary>
    Private Function OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean Implements SwManipulatorHandler2.OnDoubleValueChanged
        Dim arrowManip As DragArrowManipulator = pManipulator
        Dim startPt As MathPoint = arrowManip.Origin
        Dim startPtArr As Object = startPt.ArrayData

        startPtArr(0) = startPtArr(0) + (Value * arrowManip.Direction.Normalise.ArrayData(0))
        startPtArr(1) = startPtArr(1) + (Value * arrowManip.Direction.Normalise.ArrayData(1))
        startPtArr(2) = startPtArr(2) + (Value * arrowManip.Direction.Normalise.ArrayData(2))

        startPt.ArrayData = startPtArr

        ' If faces aren't perfectly orthogonal then pull is not just distance
        ' between planes.
        swModel.ActiveView.EnableGraphicsUpdate = False
        ' Errors are swallowed. Finally restores the form's flags to UpdateDisplay True and
        ' UpdateAll before graphics updates are re-enabled.
        Try
            Dim dragVector As MathVector = startPt.Subtract(objFrm.ManipulatorOrigin)
            Dim unitPullDistance As Double = dragVector.GetLength - 0.001   'changes for precision
            Dim cosAlpha As Double = dragVector.Normalise.Dot(objFrm.faceNormal.Normalise)
            Dim finalDimension As Double = Math.Round(objFrm.oldDimension + ((unitPullDistance * cosAlpha) / oUnitMultiplier), 3)

            finalDimension = objFrm.GetNextXSection(finalDimension)

            ' A negative result clamps the box to 0 with display and manipulator updates held
            ' back. The arrow length is then fixed at the old dimension in metres plus the same
            ' 0.001 offset, so the arrow stops at zero.
            If finalDimension < 0 Then
                objFrm.UpdateManipulator = StretchManifold.eUpdateManip.DoNotUpdate
                objFrm.UpdateDisplay = False
                objFrm.txtFinalDimension.Text = 0
                objFrm.UpdateManipulator = StretchManifold.eUpdateManip.UpdateAll
                swModel.ActiveView.EnableGraphicsUpdate = False
                arrowManip.Length = (Math.Abs(objFrm.oldDimension) * oUnitMultiplier) + 0.001
                swModel.ActiveView.EnableGraphicsUpdate = False
                arrowManip.FixedLength = True

                arrowManip.Update()
            Else
                objFrm.UpdateManipulator = StretchManifold.eUpdateManip.UpdateLengthOnly
                arrowManip.FixedLength = False

                ' Setting Text to its present value raises no TextChanged, so the handler is
                ' called directly to still refresh.
                If Math.Round(EvaluateToDouble(objFrm.txtFinalDimension.Text), 3) = finalDimension Then
                    objFrm.txtFinalDimension_TextChanged(objFrm.txtFinalDimension, Nothing)
                Else
                    objFrm.txtFinalDimension.Text = Math.Round(finalDimension, 3)
                End If
            End If

        Catch
        Finally
            objFrm.UpdateDisplay = True
            objFrm.UpdateManipulator = StretchManifold.eUpdateManip.UpdateAll
        End Try
        swModel.ActiveView.EnableGraphicsUpdate = True
        Return True
    End Function

    Private Sub OnEndDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnEndDrag

    End Sub

    Private Sub OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnEndNoDrag

    End Sub

    Private Sub OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnHandleRmbSelected

    End Sub

    Private Sub OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnHandleSelected

    End Sub

    Private Sub OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer) Implements SwManipulatorHandler2.OnItemSetFocus

    End Sub

    Private Function OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean Implements SwManipulatorHandler2.OnStringValueChanged
        ' Only pumps pending messages, and returns False.
        Application.DoEvents()
    End Function

    Private Sub OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object) Implements SwManipulatorHandler2.OnUpdateDrag

    End Sub

End Class
