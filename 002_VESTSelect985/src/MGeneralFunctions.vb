Imports System.Globalization
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure985
Imports VESTCavityGraphics985
Imports VESTReadCavityData985
Imports VestLocalization
Imports System.Windows.Forms

Module MGeneralFunctions
    Public Function UCaseN(ByVal Input As String) As String
        ' Uses a fixed culture instead of the thread's current culture, so the result does not
        ' change with the user's locale settings.
        UCaseN = Input.ToUpper(New CultureInfo(1))
    End Function

    ''' <summary>
    ''' Places the form by the visible graphics area. By default Left is 10 pixels left of the
    ''' visible box, so visible left 200 gives Left 190.
    ''' </summary>
    Public Sub SetDialogPosition(ByRef FormObj As Form, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        Dim arPos As Object

        If FormObj IsNot Nothing And SWAppObj IsNot Nothing Then
            'Get the visible part of the active graphics view
            arPos = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox

            ' This flag is checked first, so it wins when both flags are True.
            If positionTopOnly = True Then
                If SWAppObj.FrameState = 0 Then
                    FormObj.Left = SWAppObj.FrameLeft 'If SW window is not maximized
                Else
                    FormObj.Left = 0 'If SW window is maximized
                End If
                FormObj.Top = arPos(1)
                Exit Sub
            End If

            If positionFromTop = True Then
                'Position the dialog a bit from the top
                If SWAppObj.FrameState = 0 Then
                    FormObj.Left = SWAppObj.FrameLeft 'If SW window is not maximized
                    FormObj.Top = SWAppObj.FrameTop + 30
                Else
                    FormObj.Top = 30
                    FormObj.Left = 0 'If SW window is maximized
                End If
                Exit Sub
            End If

            If arPos(0) > 0 Then 'Is the left hand side not shown ?
                If SWAppObj.FrameState = 0 Then 'If SW window is not maximized
                    ' Clamping keeps the form from starting left of the window frame.
                    If arPos(0) - 10 < SWAppObj.FrameLeft Then
                        FormObj.Left = SWAppObj.FrameLeft
                    Else
                        FormObj.Left = arPos(0) - 10
                    End If
                Else 'If SW window is maximized
                    ' Below 10 the subtraction would go negative (9 gives -1), so 0 is used.
                    If arPos(0) > 9 Then
                        FormObj.Left = arPos(0) - 10
                    Else
                        FormObj.Left = 0
                    End If
                End If
            Else
                FormObj.Left = 0
            End If
            FormObj.Top = arPos(1) 'Is the top not shown ?
        ElseIf FormObj IsNot Nothing Then
            FormObj.Left = 0
            FormObj.Top = 30
        End If
    End Sub

    ''' <summary>
    ''' Module fields are shared by the whole process. SelectObject sets them before a pick and
    ''' reads them after, so overlapping selections would overwrite each other.
    ''' </summary>
    Public showOptionForFP As Boolean
    Public showTextBox As Boolean
    Public CommandIndex As Short
    Public CheckBoxChecked As Boolean
    Public strRotationAngle As String

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hwndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public bCurrentSelectionFilterStatus As Boolean = False
    Public Const MSG_CAPTION As String = "MDTools"
    Public oCavityS As CCavityStructure
    Public oFPS As CCavityStructs
    Public oSelFace As Face2
    Public oSelPt As MathPoint 'stores a point coresponding to the picking location
    Public NumberOfPorts As Short
    Public LastPortNumber As Short
    Public IsMultipleSelectionAllowed As Boolean
    Public vCurrentSelectionFilter As Object
End Module
