' Wraps a clsSelectCavity pick for COM callers, passing options and results through module-level
' fields. The constructor stores the application, document and length unit and resets those shared
' fields. SelectObject copies the caller's arguments into the fields and runs a face or cavity
' pick. It copies the results back through ByRef parameters, then clears the document selection
' and the structure fields.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure985
Imports VestLocalization
Imports System.Windows.Forms

<ComClass()> _
<Runtime.InteropServices.ProgId("Utility_NET.Utility")> _
Public Class Utility
    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private LengthUnit As swLengthUnit_e
    Private oResManager As ResManager = New ResManager()
    Public Enum SelectionObject
        Face = 1
        Cavity = 2
    End Enum


    ''' <summary>
    ''' The ByRef parameters double as outputs: oPoint for a face pick, and CheckBoxStatus and
    ''' strRotationAn for a cavity pick.
    ''' </summary>
    Function SelectObject(ObjectType As SelectionObject, _
                          Optional ByRef oPoint As MathPoint = Nothing, _
                          Optional ByRef showFPCheckBox As Boolean = False, _
                          Optional ByRef showTextBoxOption As Boolean = False, _
                          Optional ByRef CheckBoxStatus As Boolean = False, _
                          Optional ByRef strRotationAn As String = "", _
                          Optional ByRef Command_Renamed As Short = 0, _
                          Optional ByRef oCavityStruct As CCavityStructure = Nothing, _
                          Optional ByRef oFPStruct As CCavityStructs = Nothing _
                          ) As Object
        On Error Resume Next
        Dim oSelect As clsSelectCavity = New clsSelectCavity(oApp, Model, LengthUnit)
        CommandIndex = Command_Renamed

        If ObjectType = SelectionObject.Face Then
            ' The structures reach the pick only through the module fields oCavityS and oFPS,
            ' which are reset to Nothing after the pick.
            oCavityS = oCavityStruct
            oFPS = oFPStruct
            '--------------------------
            SelectObject = oSelect.PickFace
            oPoint = oSelect.PickedPoint
        ElseIf ObjectType = SelectionObject.Cavity Then
            showOptionForFP = showFPCheckBox
            showTextBox = showTextBoxOption
            ' These are cleared first so values from an earlier call cannot be copied back to this
            ' caller.
            CheckBoxChecked = False
            strRotationAn = ""
            strRotationAngle = ""
            SelectObject = oSelect.PickCavity
            CheckBoxStatus = CheckBoxChecked
            strRotationAn = strRotationAngle
        Else
            ' An unknown type shows an error and returns Nothing before the selection clearing
            ' below.
            MessageBox.Show(oResManager.GetString("Selectionforthisobjectisnotimplementedyet"), MSG_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            oSelect = Nothing
            SelectObject = Nothing
            Exit Function
        End If

        Model.ClearSelection2(True)

        oCavityS = Nothing
        oFPS = Nothing
        oSelect = Nothing

        ' Because of On Error Resume Next, any failure is cleared here, and the caller gets
        ' whatever SelectObject held, possibly Nothing.
        If (Err.Number <> 0) Then
            Err.Clear()
        End If


    End Function

    ''' <summary>
    ''' The reset flags are module fields, so creating an instance changes them for every Utility
    ''' instance.
    ''' </summary>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        oApp = value
        Model = oDocument
        LengthUnit = nLengthUnit
        showOptionForFP = False
        showTextBox = False
        CheckBoxChecked = False
        strRotationAngle = ""
        IsMultipleSelectionAllowed = False
    End Sub

    '---------------------End interface implementation-------------------------

End Class
