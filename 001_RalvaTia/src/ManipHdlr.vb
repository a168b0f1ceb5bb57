' Supplies the callback object that SolidWorks calls for manipulator events. Every Boolean
' callback returns True without looking at its arguments, and every Sub has an empty body. As a
' result, drags, handle selections, flips and value edits cause no action in this class.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swpublished

''' <summary>
''' The ProgId gives the class a fixed COM name under which it can be created and passed to
''' SolidWorks.
''' </summary>
<ProgId("ManipHdlr_NET.ManipHdlr")> Public Class ManipHdlr
    Implements SwManipulatorHandler

    Function ISwManipulatorHandler_OnDelete(ByVal pManipulator As Object) As Boolean Implements ISwManipulatorHandler.OnDelete
        Return True
    End Function

    Sub ISwManipulatorHandler_OnDirectionFlipped(ByVal pManipulator As Object) Implements ISwManipulatorHandler.OnDirectionFlipped

    End Sub

    ''' <summary>
    ''' Value is passed ByRef but left untouched, so the caller's number comes back unchanged.
    ''' </summary>
    Function ISwManipulatorHandler_OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean Implements ISwManipulatorHandler.OnDoubleValueChanged
        Return True
    End Function

    Sub ISwManipulatorHandler_OnEndDrag(ByVal pManipulator As Object) Implements ISwManipulatorHandler.OnEndDrag

    End Sub

    Sub ISwManipulatorHandler_OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements ISwManipulatorHandler.OnEndNoDrag

    End Sub

    Sub ISwManipulatorHandler_OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements ISwManipulatorHandler.OnHandleRmbSelected

    End Sub

    Sub ISwManipulatorHandler_OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements ISwManipulatorHandler.OnHandleSelected

    End Sub

    Sub ISwManipulatorHandler_OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer) Implements ISwManipulatorHandler.OnItemSetFocus

    End Sub

    Function ISwManipulatorHandler_OnLmbSelected(ByVal pManipulator As Object) As Boolean Implements ISwManipulatorHandler.OnLmbSelected
        Return True
    End Function

    Function ISwManipulatorHandler_OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean Implements ISwManipulatorHandler.OnStringValueChanged
        Return True
    End Function

    ''' <summary>
    ''' The new position in newPosMathPt is ignored, so dragging a handle moves nothing through this
    ''' handler.
    ''' </summary>
    Sub ISwManipulatorHandler_OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object) Implements ISwManipulatorHandler.OnUpdateDrag

    End Sub
End Class
