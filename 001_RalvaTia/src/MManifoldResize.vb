' Supports a SolidWorks block-resize tool with several groups of helpers. Keypress filters and
' validators guard numeric text boxes, and parsers turn decimal, fractional (3/4) and compound
' (1-1/2) entries into Double. Small plane and vector routines work on SolidWorks math objects.
' Cavity tests cast rays through the model to decide whether a cavity passes through the block,
' how far to deepen it and whether it meets a cavity from the opposite face; each prepares the
' cavity, nudges its centre off the face, packs point, axis and radius into a seven-element array,
' selects faces by ray and sorts the hits by feature name. Face letters A to F link
' GetVectorAccToFace, GetDeltaValue and the ray offsets, and module-level state includes
' resManager, the captions built from it and the reused oUtil.
#Region "Imports Section"

Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports System.Math
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData985.Extensions

#End Region

''' <summary>
''' Declared as a Module, so every member is shared and can be called without qualification from the
''' rest of the project.
''' </summary>
Module MManifoldResize

#Region "Constants Section"

    Public Const DIALOGBOXCAPTION As String = "MDTools"
    Public Const VESTMDTOOLSBLOCKATTRIBUTESET As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET"
    Public Const VESTMDTOOLSBLOCKATTRIBUTESETPUnitType As String = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
    Public Const VESTFIELDSEPERATORVEST As String = "VESTFIELDSEPERATORVEST"

    ''' <summary>
    ''' Absolute values strictly below this threshold are treated as zero by IsTendsToZero.
    ''' </summary>
    Public Const IsTendsToZeroConst As Double = 0.00000507695699642333

    ''' <summary>
    ''' Face letters of the block. GetVectorAccToFace gives them the directions A (0,-1,0), B
    ''' (0,0,-1), C (0,1,0), D (1,0,0), E (-1,0,0) and F (0,0,1), so A/C, B/F and D/E are opposite
    ''' pairs, which IsOppositeCavityThrough relies on.
    ''' </summary>
    Public Const FACE_A As String = "A"
    Public Const FACE_B As String = "B"
    Public Const FACE_C As String = "C"
    Public Const FACE_D As String = "D"
    Public Const FACE_E As String = "E"
    Public Const FACE_F As String = "F"

    Public Const CAVITYTYPE_BH As String = "BH"
    Public Const CAVITYTYPE_LP As String = "LP"
    Public Const CAVITYTYPE_ORING As String = "ORING"

    Public Const BlockLength As String = "BlockLength"
    Public Const BlockWidth As String = "BlockWidth"
    Public Const BlockHeight As String = "BlockHeight"

    Public Const BLOCKTAPERANGLE As String = "BlockTaperAngle"

    Public Const MACHININGALLOWANCELENGTH As String = "MachiningAllowanceLength"
    Public Const MACHININGALLOWANCEWIDTH As String = "MachiningAllowanceWidth"
    Public Const MACHININGALLOWANCEHEIGHT As String = "MachiningAllowanceHeight"
    Public Const MATERIALOPTION As String = "MaterialOption"

    ''' <summary>
    ''' Both library names hold the same file name, so inch and millimetre settings open the same
    ''' database.
    ''' </summary>
    Public Const INCHMATERIALLIBRARYNAME As String = "VESTMDToolsMaterialLibrary.mdb"
    Public Const MMMATERIALLIBRARYNAME As String = "VESTMDToolsMaterialLibrary.mdb"

    Public Const MountingFace As String = "MountingFace"
    Public Const MATERIALCROSS_SECTION As String = "MATERIALCROSS_SECTION"
    Public Const MATERIALCROSS_SECTIONVALUES As String = "MATERIALCROSS_SECTIONVALUES"
    Public Const ISMACHAllOWANCEFROMLIBRARY As String = "MachiningAllowanceFromLibrary"
    Public Const MATERIAL_TYPE As String = "MaterialType"
    Public Const PARTPRESSUREUNIT As String = "PartPressureUnit"
    '_____________________________________________________________________________________________________________________________'
    Public Const PIE As Double = 3.14159265358979
    ''' <summary>
    ''' PIE divided by 180: multiplying degrees by it gives radians, e.g. 90 * 0.0174532925199433 =
    ''' 1.5707963, a quarter turn.
    ''' </summary>
    Public Const PIEBY180 As Double = 0.0174532925199433

#End Region

    Public ToggleInputDimValueOnCreate As Boolean
    ''' <summary>
    ''' Field initializers in a module run in declaration order, so resManager has to stay above the
    ''' caption fields on the next lines and above CavityLimitMsgTitle further down; moved below
    ''' them it would still be Nothing when GetString is called during module initialisation.
    ''' </summary>
    Dim resManager As New ResManager
    ''' <summary>
    ''' Caption used by all three validation message boxes in this module.
    ''' </summary>
    Public DIALOGBOXCAPTION1 As String = resManager.GetString("CreateResizeBlock")
    Public DIALOGBOXCAPTION2 As String = resManager.GetString("EditMaterialLibrary")

    ''' <summary>
    ''' Turns a value into a single-quoted SQL string literal: each ' is doubled, then the whole is
    ''' wrapped in quotes, so it's becomes 'it''s'. The argument is an Object, so Replace converts
    ''' it to String first; CompareMethod.Binary matches the quote character exactly.
    ''' </summary>
    Public Function addquotes(ByRef str_Renamed As Object) As String

        Dim strTemp As String
        strTemp = Replace(str_Renamed, "'", "''", , , CompareMethod.Binary)
        strTemp = "'" & strTemp & "'"
        addquotes = strTemp

    End Function

    Friend SWApplication As SldWorks

    ''' <summary>
    ''' Finds the point of a planar face nearest to (X, Y, Z). It first projects the point onto the
    ''' face's infinite plane; if that projection lies inside the face's bounding box it is returned
    ''' as a new MathPoint, otherwise SolidWorks' GetClosestPointOn supplies the point on the face.
    ''' </summary>
    Function GetNearestPointOnFace(ByRef swMathUtil As MathUtility, ByRef oface As Face2, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint
        '
        '   Comments    : Function to get the nearest point on a selected face to the
        '                 point provided as input. If the provided point lies within
        '                 the face boundary, the function returns this input point as
        '                 an output point.
        '   Name        : GetNearestPointOnFace
        '
        '*************************************************************************
        Dim Facebox As Object

        Dim PlaneParams As Object

        Dim nearestMathPoint As MathPoint

        ' GetBox returns the axis-aligned bounding box as xmin, ymin, zmin, xmax, ymax, zmax,
        ' indexed in that order by the test below.
        Facebox = oface.GetBox()

        ' PlaneParams holds the plane normal in elements 0 to 2 and a point on the plane in 3 to
        ' 5; the projection below treats the face as this plane.
        PlaneParams = oface.GetSurface.PlaneParams

        Dim FaceParams(3) As Double 'Define plane in terms of an origin (which is also coplanar with the plane) and a normal vector 
        FaceParams(0) = PlaneParams(0)
        FaceParams(1) = PlaneParams(1)
        FaceParams(2) = PlaneParams(2)
        ' Fourth coefficient d = -(n . p0), giving the plane equation n . x + d = 0. Example:
        ' normal (0,0,1) through the point (0,0,2) gives d = -2.
        FaceParams(3) = -((PlaneParams(0) * PlaneParams(3)) + (PlaneParams(1) * PlaneParams(4)) + (PlaneParams(2) * PlaneParams(5)))

        Dim PointOnPlane(2) As Double 'Get projection of point onto plane
        ' Orthogonal projection p - n (n . p + d), exact when the normal has unit length.
        ' Continuing the example, (1,1,5) has n . p + d = 3, so its projection is (1,1,2).
        PointOnPlane(0) = X - FaceParams(0) * ((FaceParams(0) * X) + (FaceParams(1) * Y) + (FaceParams(2) * Z) + (FaceParams(3)))
        PointOnPlane(1) = Y - FaceParams(1) * ((FaceParams(0) * X) + (FaceParams(1) * Y) + (FaceParams(2) * Z) + (FaceParams(3)))
        PointOnPlane(2) = Z - FaceParams(2) * ((FaceParams(0) * X) + (FaceParams(1) * Y) + (FaceParams(2) * Z) + (FaceParams(3)))

        ' Bounding-box test on all three axes: a projection inside the box is accepted as the
        ' nearest point; otherwise the face itself is asked for its closest point to the original
        ' input.
        If PointOnPlane(0) >= Facebox(0) And PointOnPlane(0) <= Facebox(3) And PointOnPlane(1) >= Facebox(1) And PointOnPlane(1) <= Facebox(4) And PointOnPlane(2) >= Facebox(2) And PointOnPlane(2) <= Facebox(5) Then
            'Point lie within the face
            nearestMathPoint = swMathUtil.CreatePoint(PointOnPlane)
        Else
            'Point lies outside the face
            Dim nearestPoint
            nearestPoint = oface.GetClosestPointOn(X, Y, Z)
            nearestMathPoint = CreatePoint(swMathUtil, nearestPoint(0), nearestPoint(1), nearestPoint(2))
        End If

        GetNearestPointOnFace = nearestMathPoint
        nearestMathPoint = Nothing

    End Function

    ''' <summary>
    ''' Win32 SetParent with window handles passed as 32-bit Integers; ShowFormOnTop uses it to make
    ''' a WinForms window a child of the SolidWorks frame.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer

    ''' <summary>
    ''' Windows message identifiers. WM_KEYFIRST shares &amp;H100 with WM_KEYDOWN and
    ''' WM_WININICHANGE shares &amp;H1A with WM_SETTINGCHANGE, so a Select Case over these values
    ''' matches whichever of a duplicate pair is listed first.
    ''' </summary>
    Friend Enum Messages
        WM_ACTIVATE = &H6
        WM_ACTIVATEAPP = &H1C
        WM_CANCELMODE = &H1F
        WM_CHAR = &H102
        WM_CHILDACTIVATE = &H22
        WM_CLOSE = &H10
        WM_COMMAND = &H111
        WM_CREATE = &H1
        WM_DEADCHAR = &H103
        WM_DESTROY = &H2
        WM_DEVMODECHANGE = &H1B
        WM_ENABLE = &HA
        WM_ERASEBKGND = &H14
        WM_FONTCHANGE = &H1D
        WM_GETMINMAXINFO = &H24
        WM_GETTEXT = &HD
        WM_GETTEXTLENGTH = &HE
        WM_KEYDOWN = &H100
        WM_KEYFIRST = &H100
        WM_KEYUP = &H101
        WM_KILLFOCUS = &H8
        WM_LBUTTONDOWN = &H201
        WM_LBUTTONUP = &H202
        WM_MOUSEACTIVATE = &H21
        WM_MOUSEMOVE = &H200
        WM_MOVE = &H3
        WM_NOTIFY = &H4E
        WM_NULL = &H0
        WM_PAINT = &HF
        WM_QUEUESYNC = &H23
        WM_QUIT = &H12
        WM_SELECT = &H139E
        WM_SETCURSOR = &H20
        WM_SETFOCUS = &H7
        WM_SETREDRAW = &HB
        WM_SETTEXT = &HC
        WM_SETTINGCHANGE = &H1A
        WM_SHOWWINDOW = &H18
        WM_SIZE = &H5
        WM_SYSCHAR = &H106
        WM_SYSCOLORCHANGE = &H15
        WM_SYSDEADCHAR = &H107
        WM_SYSKEYDOWN = &H104
        WM_SYSKEYUP = &H105
        WM_TIMECHANGE = &H1E
        WM_WININICHANGE = &H1A
    End Enum

    ''' <summary>
    ''' Selects the whole text, so the next keystroke replaces the entry instead of adding to it.
    ''' </summary>
    Public Sub selectTextInFormField(ByRef argTextBox As System.Windows.Forms.TextBox)
        argTextBox.Select(0, argTextBox.Text.Length)

    End Sub

    ''' <summary>
    ''' Reparents the form's window under the SolidWorks main frame window obtained from
    ''' Frame.GetHWnd, so the form stays over SolidWorks. Reading ChildW.Handle creates the window
    ''' handle if the form has none yet.
    ''' </summary>
    Public Sub ShowFormOnTop(ByRef ChildW As System.Windows.Forms.Form, ByRef ParentW As SldWorks)
        SetParent(ChildW.Handle.ToInt32, ParentW.Frame.GetHWnd())
    End Sub

    'Used to validate control(Numeric Feild) keypress event
    Public Sub FloatFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)
        ' Rejects a key by setting KeyAscii to 0; the caller passes its key code by reference and
        ' must discard the character when it comes back as 0. Digits, one period, one leading
        ' minus and the listed control codes pass unchanged.
        Dim str As String = Nothing

        '**************************************************************************'
        ' This procedure checks the key pressed is proper or not. Acceptable Key are
        '   '.'(46), '0'(48), '1'(49), '2'(50) '3'(51), '4'(52), '5'(53), '6'(54), '7'(55),
        '   '8'(56), '9'(57), BACKSPACE(8), CTRL+C (3), CTRL+V (22), CTRL+X (24), CTRL+Z (26)
        '   - Hyphen(45)
        ' As soon as the value entered matches with the upper key value key press is
        ' allowed. All other values are rejected.
        '**************************************************************************'

        str = Trim(textBoxFeild.Text)

        ' Test for one Period (.) 
        Select Case KeyAscii
            ' Key values 48 to 57 and 46 needs to be validated
            Case 48 To 57, 46 'All numbers and period key
                ' Test for one Period (.) and presence of more
                ' than one period (.) is not allowed
                If Chr(KeyAscii) = "." Then
                    ' A second period is refused unless the whole text is selected, because the
                    ' keystroke then replaces everything and the result still holds one period.
                    If (InStr(str, Chr(KeyAscii)) > 0) Then
                        If (textBoxFeild.SelectedText <> textBoxFeild.Text) Then
                            KeyAscii = 0
                        End If
                    Else
                        ' First time that period is being typed in the textbox.
                        If (Trim(textBoxFeild.Text) = "") Then
                        End If
                    End If
                End If
            ' Backspace and the clipboard and undo control codes are accepted without any check.
            Case 8, 22, 3, 24, 26 'Backspace and Ctrl+C, Ctrl+V, Ctrl+X, Ctrl+Z
            Case 45
                ' Test for hyphen(-)
                If Chr(KeyAscii) = "-" Then
                    ' Same rule as for the period: a second hyphen is refused unless the whole
                    ' text is selected.
                    If (InStr(str, Chr(KeyAscii)) > 0) Then
                        If (textBoxFeild.SelectedText <> textBoxFeild.Text) Then
                            KeyAscii = 0
                        End If
                    Else
                        ' check whether the hyphen(-) sign is typed for the first time
                        ' into a non empty text box. If yes, put it in front of the
                        ' existing string.
                        If (Trim(textBoxFeild.Text) <> "") Then
                            ' When only part of the text is selected, or nothing is, the typed
                            ' hyphen is swallowed and a minus is prefixed to the trimmed text
                            ' instead, so typing - anywhere in 12.5 gives -12.5. With everything
                            ' selected the hyphen passes and replaces the selection.
                            If (textBoxFeild.SelectedText <> textBoxFeild.Text) Then
                                KeyAscii = 0
                                textBoxFeild.Text = "-" & Trim(textBoxFeild.Text)
                            End If
                        End If
                    End If
                End If
            ' Any other key, including letters, space and Enter, is refused.
            Case Else
                KeyAscii = 0
        End Select

    End Sub

    ''' <summary>
    ''' Positive-decimal variant: digits and one period only. There is no case for the hyphen or for
    ''' codes 8, 3, 22, 24 and 26, so those are zeroed by Case Else as well.
    ''' </summary>
    Public Sub FloatPositiveFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)
        Dim str As String = Nothing

        '**************************************************************************'
        ' This procedure checks the key pressed is proper or not. Acceptable Key are
        '   '.'(46), '0'(48), '1'(49), '2'(50) '3'(51), '4'(52), '5'(53), '6'(54), '7'(55),
        '   '8'(56), '9'(57)
        ' As soon as the value entered matches with the upper key value key press is
        ' allowed. All other values are rejected.
        '**************************************************************************'

        str = Trim(textBoxFeild.Text)

        ' Test for one Period (.) 
        Select Case KeyAscii
            ' Key values 48 to 57 and 46 needs to be validated
            Case 48 To 57, 46 'All numbers and period key
                ' Test for one Period (.) and presence of more
                ' than one period (.) is not allowed
                If Chr(KeyAscii) = "." Then
                    ' A second period is refused unless the whole text is selected and about to be
                    ' replaced.
                    If (InStr(str, Chr(KeyAscii)) > 0) Then
                        If (textBoxFeild.SelectedText <> textBoxFeild.Text) Then
                            KeyAscii = 0
                        End If
                    End If
                End If

            Case Else
                KeyAscii = 0

        End Select

    End Sub

    ''' <summary>
    ''' Integer variant: only codes 48 to 57 survive. The text box is not consulted, so neither
    ''' leading zeros nor length are limited.
    ''' </summary>
    Public Sub IntFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)

        '***********************************************************'
        ' This procedure checks the key pressed is proper or not. Acceptable Key are
        ' 0(48), 1(49), 2(50) 3(51), 4(52), 5(53), 6(54), 7(55),
        ' 8(56), 9(57)
        ' As soon as the value entered matches with the upper key value key press is
        ' allowed. All other values are rejected.

        ' Allow only Integer
        Select Case KeyAscii
            Case 48 To 57
            Case Else
                KeyAscii = 0
        End Select

    End Sub

    ''' <summary>
    ''' Refills the material combo from frm.oMaterialLib. The list is cleared first so repeated
    ''' calls do not duplicate names, GetMaterialList fills namearr by reference, and each name is
    ''' trimmed before it is added. If the library hands back no array the combo stays empty.
    ''' </summary>
    Public Sub PopulateMaterialNameList(ByRef frm As FManifoldResize)
        frm.ComboMaterialName.Items.Clear()
        Dim namearr() As String

        frm.oMaterialLib.GetMaterialList(namearr)
        If Not namearr Is Nothing Then
            Dim loopCnt As Integer
            For loopCnt = LBound(namearr) To UBound(namearr)
                frm.ComboMaterialName.Items.Add(Trim(namearr(loopCnt)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Validates a string value: empty text passes, while non-numeric text and negative numbers
    ''' show a message and set Cancel. Cancel is set to True here but never reset, so the caller's
    ''' starting value stands for valid text. Zero is accepted because the test is &lt; 0.
    ''' </summary>
    Public Sub NumericField_Validate_Allowance(ByRef Cancel As Boolean, ByRef argTextBox As String)
        If argTextBox <> "" Then
            If Not IsNumeric(argTextBox) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
            ElseIf evaluateCircleDia(argTextBox) < 0 Then
                MsgBox(resManager.GetString("PleaseEnterPositiveValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as NumericField_Validate_Allowance, applied to a text box, but the box's text is
    ''' trimmed in place first, so surrounding spaces are removed even when the value is then
    ''' rejected.
    ''' </summary>
    Public Sub BlockDimensionAllowance_Validate(ByRef Cancel As Boolean, ByRef argTextBox As System.Windows.Forms.TextBox)
        argTextBox.Text = Trim(argTextBox.Text)
        If argTextBox.Text <> "" Then
            If Not IsNumeric(argTextBox.Text) Then
                MsgBox(resManager.GetString("MachiningAllowanceShouldBeNumeric"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
            ElseIf evaluateCircleDia(argTextBox.Text) < 0 Then
                MsgBox(resManager.GetString("MachiningAllowanceShouldBePositiveValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Trims the box and rejects non-numeric text; negative and zero dimensions pass this check.
    ''' </summary>
    Public Sub BlockDimension_Validate(ByRef Cancel As Boolean, ByRef argTextBox As System.Windows.Forms.TextBox)

        argTextBox.Text = Trim(argTextBox.Text)
        If argTextBox.Text <> "" Then
            If Not IsNumeric(argTextBox.Text) Then
                MsgBox(resManager.GetString("BlockDimensionShouldBeNumeric"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects Item by setting the combo's Text. Each entry is trimmed before the = comparison, but
    ''' Item itself is not. With no match the first entry is shown instead, and an empty list leaves
    ''' the text as it was.
    ''' </summary>
    Public Sub SelectItemInTheList(ByRef oComboBox As System.Windows.Forms.ComboBox, ByRef Item As String)
        'Whether list is combobox or listbox it makes no difference.
        Dim iLoopCnt As Integer
        For iLoopCnt = 0 To oComboBox.Items.Count - 1
            If Trim(oComboBox.Items(iLoopCnt)) = Item Then
                oComboBox.Text = Item
                Exit Sub
            End If
        Next iLoopCnt
        If oComboBox.Items.Count > 0 Then
            oComboBox.Text = Trim(oComboBox.Items(0))
        End If
    End Sub

    ''' <summary>
    ''' Formats expression with NoOfDigits decimals, rounding in both branches, so 1.23456 becomes
    ''' 1.235. With DigitsAfterDecimalIfZero False the formatted text is parsed back by CDbl and
    ''' returned as a String again, which drops trailing zeros: 2.5 gives 2.500 with the flag set
    ''' and 2.5 without it.
    ''' </summary>
    Public Function FormatNumberVal(ByVal expression As Double, Optional ByVal NoOfDigits As Short = 3, Optional ByVal DigitsAfterDecimalIfZero As Boolean = False) As String

        If DigitsAfterDecimalIfZero Then
            FormatNumberVal = FormatNumber(expression, NoOfDigits)
        Else
            FormatNumberVal = CDbl(FormatNumber(expression, NoOfDigits))
        End If

    End Function

    ''' <summary>
    ''' Strict comparison on the absolute value, so tiny negative and positive values both count as
    ''' zero, while a value equal to the threshold does not.
    ''' </summary>
    Public Function IsTendsToZero(ByVal val_Renamed As Double) As Boolean
        '
        '   Comments    : Function to compare a value with a constant.
        '                 If value is not zero but is very small and slightly different
        '                 from zero then this function treats the value as zero.
        '                 It returns the value as zero.
        '                 This function is used to differenciate values which are really
        '                 small but are not zero.
        '   Name        : IsTendsToZero
        '                                                                           
        '*************************************************************************
        If Abs(val_Renamed) < IsTendsToZeroConst Then
            IsTendsToZero = True
        Else
            IsTendsToZero = False
        End If

    End Function

    ''' <summary>
    ''' Fills the three ByRef Doubles from their text forms; blank or whitespace text gives 0. The
    ''' diameter goes through evaluateCircleDia and so accepts fractions like 1-1/2, while depth and
    ''' angle use plain String-to-Double conversion, which throws InvalidCastException for text such
    ''' as 3/4.
    ''' </summary>
    Public Sub ConvertDiaDepthAngleToDouble(ByRef dia As Double, ByRef depth As Double, ByRef angle As Double, ByRef CircleDia As String, ByRef CircleDepth As String, ByRef CircleAngle As String)
        '--------------------------------------------------------------------
        '   Name       : ConvertDiaDepthAngleToDouble
        '   Comments   : Converts the Fractional Dimension to Decimal value 
        '
        '--------------------------------------------------------------------
        If (Trim(CircleDia) <> "") Then
            dia = evaluateCircleDia(CircleDia)
        Else
            dia = 0
        End If

        If (Trim(CircleDepth) <> "") Then
            depth = CircleDepth
        Else
            depth = 0
        End If

        If (Trim(CircleAngle) <> "") Then
            angle = CircleAngle
        Else
            angle = 0
        End If

    End Sub

    ''' <summary>
    ''' Parses a diameter entry to Double. The accepted shapes, in order, are blank (0), numeric
    ''' text (its value), a compound whole-and-fraction such as 1-1/2, and a plain fraction such as
    ''' 3/4. Any other shape leaves through Exit Function with the default 0, so an invalid entry
    ''' and a zero entry both return 0. The parameter is untyped; Trim converts whatever is passed.
    ''' </summary>
    Public Function evaluateCircleDia(ByVal val_Renamed) As Double
        '------------------------------------------------------
        '  Comments:  This function check each character in the 
        '             Value typed in by the user.
        '             It checks if the value is correct for
        '             Integer and Fractional Inputs as display string.
        '-----------------------------------------------------------

        Dim wholeNumber As String
        Dim numer As String
        Dim denom As String

        ' Check for Blank Input or Not ?
        Dim val1 As String
        val1 = Trim(val_Renamed)
        If (val1 = "") Then
            evaluateCircleDia = 0
            Exit Function
        End If

        ' Check for Numeric values or Integer values
        If (IsNumeric(val1)) Then
            ' Numeric text such as -2.5 is returned at once through implicit conversion, before
            ' the hyphen and slash parsing, so a plain negative number never reaches the split
            ' below.
            evaluateCircleDia = val1
            Exit Function
        End If

        ' Check for the Decimal Feet or Compound Number Input.
        ' Check for the terms seperated by the character '-' 
        Dim arrList() As String
        arrList = Split(val1, "-")
        ' Exactly one hyphen splits the entry into a whole number and a fraction; no hyphen or
        ' more than one hyphen falls to the plain-fraction branch.
        If UBound(arrList) = 1 Then
            ' Compound Number
            If (Not IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                Exit Function
            ElseIf (IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                wholeNumber = Trim(arrList(0))
                arrList = Split(arrList(1), "/")
                If UBound(arrList) = 1 Then
                    If (Not IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                        Exit Function
                    ElseIf (IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                        Exit Function
                    ElseIf (Not IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                        Exit Function
                    ElseIf (IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                        numer = Trim(arrList(0))
                        Dim temp As String
                        temp = Trim(arrList(1))
                        ' Whole number plus fraction over a common denominator: 1-1/2 gives (1 * 2
                        ' + 1) / 2 = 1.5. A denominator of 0 follows Double division and yields
                        ' Infinity or NaN rather than an error.
                        evaluateCircleDia = (CDbl(wholeNumber) * CDbl(temp) + CDbl(numer)) / CDbl(temp)
                        Exit Function
                    End If
                Else
                    Exit Function
                End If
            ElseIf (Not IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                Exit Function
            ElseIf (IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                ' Two plain numbers around the hyphen, e.g. 1-2, are not an accepted shape and
                ' return 0.
                Exit Function
            End If
        Else
            ' Check for Fractional Input
            arrList = Split(val1, "/")
            ' Exactly one slash with numeric parts on both sides is a plain fraction; 3/4 gives
            ' 0.75.
            If UBound(arrList) = 1 Then
                ' Fractional Input
                If (Not IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                    Exit Function
                ElseIf (IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                    Exit Function
                ElseIf (Not IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                    Exit Function
                ElseIf (IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                    numer = Trim(arrList(0))
                    denom = Trim(arrList(1))
                    evaluateCircleDia = CDbl(numer) / CDbl(denom)
                    Exit Function
                End If
            Else
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' Colours the box black for numeric text and red otherwise; the text itself is left untouched.
    ''' </summary>
    Public Sub ValidateNumericData(ByVal textBoxFeild As System.Windows.Forms.TextBox)
        '
        '---------------------------------------------------------
        '   Comments   : Validates the NumericData
        '   Name       : ValidateNumericData
        '   Parameter  : vField Text box control.
        '
        '---------------------------------------------------------
        If IsNumeric(textBoxFeild.Text) Then
            textBoxFeild.ForeColor = Color.Black
        Else
            textBoxFeild.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Like ValidateNumericData but through validateCircleDia, so fractional entries count as valid
    ''' and the box's text may be rewritten to its normalised form as a side effect.
    ''' </summary>
    Public Sub ValidateDiaNumericData(ByVal textBoxFeild As System.Windows.Forms.TextBox)
        '
        '---------------------------------------------------------
        '   Comments   : Validates the DiaNumericData
        '   Name       : ValidateDiaNumericData
        '   Parameter  : vField Text box control.
        '
        '---------------------------------------------------------
        If (validateCircleDia(textBoxFeild)) Then
            textBoxFeild.ForeColor = Color.Black
        Else
            textBoxFeild.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Converts an entry to Double. Empty text gives 0 and numeric text its value. Non-numeric text
    ''' with no hyphen, including a plain fraction like 3/4, gives 0 here, whereas evaluateCircleDia
    ''' returns 0.75 for it. One hyphen is read as whole-numerator/denominator; two or more make it
    ''' split the whole text on the slash instead.
    ''' </summary>
    Public Function EvaluateToDouble(ByVal CDia As String) As Double
        ' Check for the Decimal Feet or Compound Number Input.
        ' Check for the terms seperated by the character '-' 

        Dim Num, wholeNumber, numer, denom As String
        Num = CStr(CDia)
        Dim arrList() As String


        Select Case Num
            Case ""
                EvaluateToDouble = 0

            Case Else


                If IsNumeric(Num) Then
                    EvaluateToDouble = CDbl(Num)
                    Exit Function
                ElseIf Not IsNumeric(Num) Then

                    arrList = Split(Num, "-")

                    If UBound(arrList) = 0 Then
                        EvaluateToDouble = 0

                    ElseIf UBound(arrList) = 1 Then
                        wholeNumber = arrList(0)
                        arrList = Split(arrList(1), "/")
                        numer = arrList(0)
                        denom = arrList(1)

                        ' Arithmetic through implicit conversion: numer / denom converts both
                        ' strings to Double, and adding wholeNumber converts it too, so 2-3/8
                        ' gives 2 + 0.375 = 2.375. The part after the hyphen must contain a slash;
                        ' without one, reading arrList(1) throws.
                        EvaluateToDouble = wholeNumber + numer / denom

                    ElseIf UBound(arrList) > 1 Then
                        ' Check for Fractional Input
                        arrList = Split(Num, "/")
                        numer = arrList(0)
                        denom = arrList(1)
                        EvaluateToDouble = CDbl(numer) / CDbl(denom)


                    End If

                End If
        End Select

    End Function

    ''' <summary>
    ''' Degrees times pi over 180 using Math.PI: 180 gives pi and 45 gives about 0.7854.
    ''' </summary>
    Public Function ConvertToRadians(ByVal degreeVal As Double) As Double
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Converts Degree to Radian
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ConvertToRadians = degreeVal * PI / 180
    End Function

    ''' <summary>
    ''' Checks an entry and normalises the text box in place. Blank text is cleared and rejected,
    ''' numeric text is kept with leading spaces removed, and a valid compound or fraction is
    ''' rewritten with its parts trimmed. Rejected entries leave the box text exactly as typed.
    ''' Returns whether the entry was accepted.
    ''' </summary>
    Public Function validateCircleDia(ByRef vField As System.Windows.Forms.TextBox) As Boolean
        '------------------------------------------------------
        '  Comments:  This function check each character in the 
        '             Value typed in by the user.
        '             It checks if the value is correct for
        '             Integer and Fractional Inputs as display string.
        '-----------------------------------------------------------
        Dim wholeNumber As String
        Dim numer As String
        Dim denom As String
        Dim val1 As String
        Dim arrList() As String
        Dim isValid As Boolean

        ' Check for Blank Input or Not ?
        val1 = LTrim(vField.Text)
        isValid = False

        If (val1 = "") Then
            isValid = False
            validateCircleDia = isValid
            vField.Text = ""
            Exit Function
        End If

        ' Check for Numeric values or Integer values
        If (IsNumeric(val1)) Then
            isValid = True
            validateCircleDia = isValid
            vField.Text = val1
            Exit Function
        End If

        ' Check for the Decimal Feet or Compound Number Input.
        ' Check for the terms seperated by the character '-' 
        arrList = Split(val1, "-")
        If UBound(arrList) = 1 Then
            ' Compound Number
            If (Not IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                isValid = False
            ElseIf (IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                wholeNumber = Trim(arrList(0))
                arrList = Split(arrList(1), "/")
                If UBound(arrList) = 1 Then
                    If (Not IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                        isValid = False
                    ElseIf (IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                        isValid = False
                    ElseIf (Not IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                        isValid = False
                    ElseIf (IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                        numer = Trim(arrList(0))
                        denom = Trim(arrList(1))
                        ' Rebuilds the entry from trimmed parts, so 2 - 3 / 8 becomes 2-3/8.
                        vField.Text = wholeNumber & "-" & numer & "/" & denom
                        isValid = True
                    End If
                Else
                    isValid = False
                End If
            ElseIf (Not IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                isValid = False
            ElseIf (IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                isValid = False
            End If
        Else
            ' Check for Fractional Input
            arrList = Split(val1, "/")
            If UBound(arrList) = 1 Then
                ' Fractional Input
                If (Not IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                    isValid = False
                ElseIf (IsNumeric(arrList(0)) And Not IsNumeric(arrList(1))) Then
                    isValid = False
                ElseIf (Not IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                    isValid = False
                ElseIf (IsNumeric(arrList(0)) And IsNumeric(arrList(1))) Then
                    numer = Trim(arrList(0))
                    denom = Trim(arrList(1))
                    vField.Text = numer & "/" & denom
                    isValid = True
                End If
            Else
                isValid = False
            End If
        End If

        validateCircleDia = isValid

    End Function

    '-------------------------------------------------------------------------------------------------------------------------'
    'Function is used to check whether the utility is enabled or not
    '-------------------------------------------------------------------------------------------------------------------------'
    Public Function IsOperationAllowed(ByRef swApp As SldWorks, ByVal AccessCode As String) As Boolean
        '-------------------------------------------------------------------------------------------------------------
        'Method checks if the product can be run or not
        'Returns TRUE if the product is enabled by the administrator
        'Returns FALSE if the product is disabled
        '-------------------------------------------------------------------------------------------------------------
        Dim IsEnabled As Boolean = False

        ' Access code 1000, after CommonFunctions.UCaseN on both sides, enables the operation
        ' without a lock check; any other code is decided by CLockCheck.CheckAccess for the VDM
        ' access type, which receives CavityLimitMsgTitle and the SolidWorks application.
        If (CommonFunctions.UCaseN(AccessCode) = CommonFunctions.UCaseN("1000")) Then 'eval version
            IsEnabled = True
        Else 'regular version
            Dim oLock As New VESTLockCheck985.CLockCheck()
            If oLock.CheckAccess(VESTLockCheck985.CLockCheck.AccessType.VDM, CavityLimitMsgTitle, swApp) Then
                IsEnabled = True
            Else
                IsEnabled = False
            End If
        End If
        Return IsEnabled
    End Function

    ''' <summary>
    ''' Euclidean distance between two MathPoints from their ArrayData; the Abs calls do not change
    ''' the result because each term is squared. (0,0,0) to (3,4,0) gives 5.
    ''' </summary>
    Public Function GetDistanceBetween2Points(Val1 As MathPoint, Val2 As MathPoint) As Double
        Return Sqrt(Math.Abs(Val1.ArrayData(0) - Val2.ArrayData(0)) ^ 2 + Math.Abs(Val1.ArrayData(1) - Val2.ArrayData(1)) ^ 2 + Math.Abs(Val1.ArrayData(2) - Val2.ArrayData(2)) ^ 2)
    End Function
    ''' <summary>
    ''' Built from resManager during module initialisation; it is declared after resManager, which
    ''' keeps it valid under declaration-order initialisation.
    ''' </summary>
    Private CavityLimitMsgTitle As String = "MDTools" & resManager.GetString("EvalVersion")

    ''' <summary>
    ''' Angle in radians between the face's direction from GetVectorAccToFace and the cavity axis,
    ''' from their dot product; it is the true angle when CavityAxis has unit length. Face D (1,0,0)
    ''' with axis (1,0,0) gives 0, and with axis (-1,0,0) it gives pi. A Nothing face vector gives
    ''' 0.
    ''' </summary>
    Public Function GetCavityInclination(swapp As SldWorks, CavityFace As String, CavityAxis As MathVector) As Double
        Dim FaceVector As MathVector = GetVectorAccToFace(swapp, CavityFace)
        If (Not FaceVector Is Nothing) Then
            GetCavityInclination = ArcCos(FaceVector.Dot(CavityAxis))
        Else
            GetCavityInclination = 0
        End If
    End Function
    Public Function ArcCos(ByVal X As Double) As Double
        ' Arccosine from Atan: acos(x) = atan(-x / sqrt(1 - x^2)) + pi/2, with 2 * Atan(1) = pi/2.
        ' At x = 1 the division by zero gives -Infinity, Atan returns -pi/2 and the result is 0;
        ' at x = -1 it is pi. Inputs just outside -1..1, which rounding can produce, make Sqrt
        ' return NaN.
        ArcCos = Atan(-X / Sqrt(-X * X + 1)) + 2 * Atan(1)
    End Function
    ''' <summary>
    ''' Maps a face letter to a fixed unit direction in model axes. The letter is matched exactly,
    ''' so lowercase or unknown letters leave arrData at zeros and yield a zero vector, which
    ''' GetCavityInclination turns into pi/2. Any exception is swallowed and the function returns
    ''' Nothing.
    ''' </summary>
    Private Function GetVectorAccToFace(swapp As SldWorks, CavityFace As String) As MathVector
        Dim util As MathUtility = swapp.GetMathUtility()
        Dim arrData(2) As Double
        Try
            Select Case CavityFace
                Case FACE_A
                    arrData(0) = 0
                    arrData(1) = -1
                    arrData(2) = 0
                Case FACE_B
                    arrData(0) = 0
                    arrData(1) = 0
                    arrData(2) = -1
                Case FACE_C
                    arrData(0) = 0
                    arrData(1) = 1
                    arrData(2) = 0
                Case FACE_D
                    arrData(0) = 1
                    arrData(1) = 0
                    arrData(2) = 0
                Case FACE_E
                    arrData(0) = -1
                    arrData(1) = 0
                    arrData(2) = 0
                Case FACE_F
                    arrData(0) = 0
                    arrData(1) = 0
                    arrData(2) = 1
            End Select
            GetVectorAccToFace = util.CreateVector(arrData)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Picks which block dimension change applies to a face: A and C (the Y faces) take the height
    ''' delta, B and F (Z) the width delta, and D and E (X) the length delta, each rounded to 6
    ''' decimals. The letter is upper-cased first; any other letter returns 0.
    ''' </summary>
    Public Function GetDeltaValue(ByVal FaceLoc As String, ByVal DeltaL As Double, ByVal DeltaW As Double, ByVal DeltaH As Double) As Double
        Select Case FaceLoc.ToUpperInvariant
            Case FACE_A, FACE_C
                GetDeltaValue = Round(DeltaH, 6)
            Case FACE_B, FACE_F
                GetDeltaValue = Round(DeltaW, 6)
            Case FACE_D, FACE_E
                GetDeltaValue = Round(DeltaL, 6)
        End Select
    End Function

    ''' <summary>
    ''' Concatenates the eight thread fields with no separator into one string for the cavity's
    ''' thread description; a Nothing cavity gives an empty string.
    ''' </summary>
    Public Function GetThreadInfo(ByVal oCavityData As VESTReadCavityData985.Extensions.classes.CavityData) As String
        If Not oCavityData Is Nothing Then
            GetThreadInfo = oCavityData.ThreadClass & oCavityData.ThreadPitch & oCavityData.ThreadSize & oCavityData.ThreadCircle & oCavityData.ThreadClass1 & oCavityData.ThreadPitch1 & oCavityData.ThreadSize1 & oCavityData.ThreadCircle1
        Else
            GetThreadInfo = ""
        End If
    End Function

    ''' <summary>
    ''' Finds the deepest used circle by scanning indices 12 down to 0 for the first diameter above
    ''' 0 and takes its depth; for an index strictly between 0 and 12, circle 0's depth is added.
    ''' Returns True when this height exceeds 40% of ValueToCheck. Example: ValueToCheck 10, circle
    ''' 5 depth 3 and circle 0 depth 1.5 give 4.5 &gt; 4, so True.
    ''' </summary>
    Public Function CheckHeightGraterThanValuePerc(oCavityData As VESTReadCavityData985.Extensions.classes.CavityData, ValueToCheck As Double) As Boolean
        Dim CavityHeight As Double
        Dim nLoopCnt As Integer
        For nLoopCnt = 12 To 0 Step -1
            If Not evaluateCircleDia(oCavityData.GetCircleDia(nLoopCnt)) > 0 Then
                Continue For
            End If
            CavityHeight = EvaluateToDouble(oCavityData.GetCircleDepth(nLoopCnt))
            Exit For
        Next nLoopCnt
        ' When no circle has a diameter the loop ends with nLoopCnt = -1, which also passes this
        ' test, so the height becomes circle 0's depth.
        If nLoopCnt <> 12 And nLoopCnt <> 0 Then
            CavityHeight = CavityHeight + EvaluateToDouble(oCavityData.GetCircleDepth(0))
        End If

        If (CavityHeight > (ValueToCheck * 0.4)) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns False when any axis component, rounded to 4 decimals, has magnitude 1, meaning the
    ''' axis lies along X, Y or Z; every other direction returns True. (0, -0.99999, 0) gives False,
    ''' while (0.7071, 0.7071, 0) gives True.
    ''' </summary>
    Public Function CheckOrthoGonalCavity(ByVal CavityAxis As MathVector) As Boolean
        If Abs(Round(CavityAxis.ArrayData(0), 4)) = 1 Then
            Return False
        End If

        If Abs(Round(CavityAxis.ArrayData(1), 4)) = 1 Then
            Return False
        End If

        If Abs(Round(CavityAxis.ArrayData(2), 4)) = 1 Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Decides whether a cavity passes through the block by casting a ray from just beside its
    ''' centre along its axis. For virtual cavities every face on the ray is collected and walked in
    ''' selection order; other cavities count as through when SelectByRay finds no face. The result
    ''' is False when the cavity cannot be prepared for reading or any call throws.
    ''' </summary>
    Public Function IsCavityThrough(swapp As SldWorks, CavityData As classes.CavityData) As Boolean
        Dim oModelDoc As ModelDoc2
        Dim swFace As Face2
        Dim swselmgr As SelectionMgr
        Dim swFeat As Feature
        Dim bIsCavityThroug As Boolean
        Dim bIsFirstBlockFace As Boolean = True
        Dim bIsWallEncountered As Boolean
        Dim CavityFace As String
        ' Small step that moves the ray's start point off the mounting face before the ray is
        ' cast.
        Dim RayOfst As Double = 0.00001
        Dim points(6) As Double

        ' Offset for the point to be projected 
        Dim RayOfstVect As Double
        ' Radius for the ray, passed as the seventh array element to SelectByRay and
        ' MultiSelectByRay.
        RayOfstVect = 0.0045

        Dim posMathVect As MathVector
        Dim posMathPt As MathPoint


        If (CavityData.PrepareCavityForRead = True) Then
            Try
                oModelDoc = swapp.ActiveDoc
                swselmgr = oModelDoc.SelectionManager
                CavityData.GetCavityFace(swFace)
                CavityFace = CommonFunctions.DecideFaceSide(swFace)

                CavityData.CavityAxis(posMathVect)
                CavityData.CavityCenterModelCord(posMathPt)

                ' Check the cavity orientation , then subtract a SMALL value 
                ' from the appropriate Dir. of the Centre coordinates
                ' If it is face E, SUBTRACT from X Coord.
                ' If it is face B, SUBTRACT from Z Coord.
                ' If it is face C, ADD to Y Coord.
                ' If it is face D,  ADD to X Coord.
                ' If it is face F ADD  to Z Coord. (not feasible)


                points(0) = posMathPt.ArrayData(0)
                points(1) = posMathPt.ArrayData(1)
                points(2) = posMathPt.ArrayData(2)

                ' The step follows the face's direction as GetVectorAccToFace defines it,
                ' including face A, which moves along -Y.
                If Trim(CavityFace).ToUpperInvariant = FACE_A.ToUpperInvariant Then

                    points(1) = posMathPt.ArrayData(1) - RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_B.ToUpperInvariant Then

                    points(2) = posMathPt.ArrayData(2) - RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_C.ToUpperInvariant Then

                    points(1) = posMathPt.ArrayData(1) + RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_D.ToUpperInvariant Then

                    points(0) = posMathPt.ArrayData(0) + RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_E.ToUpperInvariant Then

                    points(0) = posMathPt.ArrayData(0) - RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_F.ToUpperInvariant Then

                    points(2) = posMathPt.ArrayData(2) + RayOfst

                End If

                'Let the point be offset along the cavity vector

                points(3) = posMathVect.ArrayData(0)
                points(4) = posMathVect.ArrayData(1)
                points(5) = posMathVect.ArrayData(2)
                ' Completes the ray array the selection calls expect: start point in 0 to 2,
                ' direction (the cavity axis) in 3 to 5 and radius in 6.
                points(6) = RayOfstVect

                'Now check what entities are touched if the ray(3D Point) is projected
                ' through the cavity in the direction of the cavity vector

                oModelDoc.ClearSelection2(True)

                ' Virtual cavities: MultiSelectByRay with type 2 (faces) appends every face the
                ' ray crosses, which are then read back from the selection manager by 1-based
                ' index.
                If (CavityData.IsVirtual) Then
                    If (oModelDoc.MultiSelectByRay(points, 2, True)) Then

                        Dim nObjCount As Integer
                        Dim nLoopObj As Integer

                        nObjCount = swselmgr.GetSelectedObjectCount()
                        For nLoopObj = 1 To nObjCount
                            swFace = swselmgr.GetSelectedObject5(nLoopObj)
                            If Not swFace Is Nothing Then
                                swFeat = swFace.GetFeature()
                            End If
                            If Not swFeat Is Nothing Then
                                Dim C_Name As String
                                C_Name = swFeat.Name

                                ' Faces of block features (Boss-Extrude1 exactly, or names
                                ' containing Cut-Extrude, Chamfer or Wrap, compared upper-cased)
                                ' mark the block. The first such face is the entry face; a later
                                ' one sets False if a cavity wall came before it, True otherwise.
                                ' Trace: block, wall, block ends False; block, block ends True;
                                ' block, wall ends True.
                                If Trim(C_Name).ToUpperInvariant = "Boss-Extrude1".ToUpperInvariant Or Trim(C_Name).ToUpperInvariant().Contains("Cut-Extrude".ToUpperInvariant) Or Trim(C_Name).ToUpperInvariant().Contains("Chamfer".ToUpperInvariant) Or Trim(C_Name).ToUpperInvariant().Contains("Wrap".ToUpperInvariant) Then
                                    If bIsFirstBlockFace = True Then
                                        bIsFirstBlockFace = False
                                    ElseIf bIsWallEncountered = True Then
                                        bIsCavityThroug = False
                                    Else
                                        bIsCavityThroug = True

                                    End If
                                ElseIf CavityData.IsFootPrint = True Then
                                    ' Footprint cavities name their wall feature
                                    ' ComponentID-PortApplicationName, others use ComponentID. A
                                    ' wall hit counts only after the entry face has been seen, and
                                    ' it sets the result True.
                                    If (Trim(C_Name).ToUpperInvariant = Trim(CavityData.ComponentID & "-" & CavityData.PortApplicationName).ToUpperInvariant And bIsFirstBlockFace = False) Then
                                        bIsWallEncountered = True
                                        bIsCavityThroug = True

                                    End If
                                ElseIf Trim(C_Name).ToUpperInvariant = Trim(CavityData.ComponentID).ToUpperInvariant And bIsFirstBlockFace = False Then
                                    bIsWallEncountered = True
                                    bIsCavityThroug = True

                                End If
                            End If
                        Next nLoopObj
                    End If
                Else
                    ' Non-virtual cavities: if the ray picks no face the cavity is taken as
                    ' through.
                    If Not oModelDoc.SelectByRay(points, 2) Then
                        bIsCavityThroug = True
                    End If
                End If


                ' Clears the faces the ray selected so they do not remain selected in the
                ' document.
                oModelDoc.ClearSelection2(True)

            Catch ex As Exception
            End Try

        End If

        oModelDoc = Nothing
        swselmgr = Nothing
        Return bIsCavityThroug
    End Function
    ''' <summary>
    ''' Same test as IsCavityThrough except for the start point, which is moved across the cavity by
    ''' nearly its radius. The diameter comes from circle 12 and is converted to internal units with
    ''' LengthUnit. Example: a converted diameter of 0.0127 gives RayOfst = 0.00635 - 0.00002 =
    ''' 0.00633.
    ''' </summary>
    Public Function IsCavityThroughV2(swapp As SldWorks, CavityData As classes.CavityData, LengthUnit As swLengthUnit_e) As Boolean
        Dim oModelDoc As ModelDoc2
        Dim swFace As Face2
        Dim swselmgr As SelectionMgr
        Dim swFeat As Feature
        Dim bIsCavityThroug As Boolean
        Dim bIsFirstBlockFace As Boolean = True
        Dim bIsWallEncountered As Boolean
        Dim CavityFace As String
        Dim RayOfst As Double = 0.00001
        Dim points(6) As Double

        ' Offset for the point to be projected 
        Dim RayOfstVect As Double
        RayOfstVect = 0.0045

        Dim posMathVect As MathVector
        Dim posMathPt As MathPoint


        If (CavityData.PrepareCavityForRead = True) Then
            Try
                oModelDoc = swapp.ActiveDoc
                swselmgr = oModelDoc.SelectionManager
                CavityData.GetCavityFace(swFace)
                CavityFace = CommonFunctions.DecideFaceSide(swFace)

                CavityData.CavityAxis(posMathVect)
                CavityData.CavityCenterModelCord(posMathPt)

                ' Check the cavity orientation , then move the point by nearly the
                ' radius of the cavity along the appropriate Dir. of the Centre coordinates

                RayOfst = ((New classes.Utility).ChangeValueInInternalUnit((evaluateCircleDia(CavityData.GetCircleDia(12))), LengthUnit) / 2) - 0.00002
                points(0) = posMathPt.ArrayData(0)
                points(1) = posMathPt.ArrayData(1)
                points(2) = posMathPt.ArrayData(2)

                ' Here the step is perpendicular to each face's direction: A moves along -X, B
                ' along -Y, C along +X, D along +Y, E along -Y and F along +Y.
                If Trim(CavityFace).ToUpperInvariant = FACE_A.ToUpperInvariant Then

                    points(0) = posMathPt.ArrayData(0) - RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_B.ToUpperInvariant Then

                    points(1) = posMathPt.ArrayData(1) - RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_C.ToUpperInvariant Then

                    points(0) = posMathPt.ArrayData(0) + RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_D.ToUpperInvariant Then

                    points(1) = posMathPt.ArrayData(1) + RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_E.ToUpperInvariant Then

                    points(1) = posMathPt.ArrayData(1) - RayOfst

                ElseIf Trim(CavityFace).ToUpperInvariant = FACE_F.ToUpperInvariant Then

                    points(1) = posMathPt.ArrayData(1) + RayOfst
                End If

                'Let the point be offset along the cavity vector

                points(3) = posMathVect.ArrayData(0)
                points(4) = posMathVect.ArrayData(1)
                points(5) = posMathVect.ArrayData(2)
                points(6) = RayOfstVect

                'Now check what entities are touched if the ray(3D Point) is projected
                ' through the cavity in the direction of the cavity vector

                oModelDoc.ClearSelection2(True)

                ' Face classification is identical to IsCavityThrough; the traces given there
                ' apply.
                If (CavityData.IsVirtual) Then
                    If (oModelDoc.MultiSelectByRay(points, 2, True)) Then

                        Dim nObjCount As Integer
                        Dim nLoopObj As Integer

                        nObjCount = swselmgr.GetSelectedObjectCount()
                        For nLoopObj = 1 To nObjCount
                            swFace = swselmgr.GetSelectedObject5(nLoopObj)
                            If Not swFace Is Nothing Then
                                swFeat = swFace.GetFeature()
                            End If
                            If Not swFeat Is Nothing Then
                                Dim C_Name As String
                                C_Name = swFeat.Name

                                If Trim(C_Name).ToUpperInvariant = "Boss-Extrude1".ToUpperInvariant Or Trim(C_Name).ToUpperInvariant().Contains("Cut-Extrude".ToUpperInvariant) Or Trim(C_Name).ToUpperInvariant().Contains("Chamfer".ToUpperInvariant) Or Trim(C_Name).ToUpperInvariant().Contains("Wrap".ToUpperInvariant) Then
                                    If bIsFirstBlockFace = True Then
                                        bIsFirstBlockFace = False
                                    ElseIf bIsWallEncountered = True Then
                                        bIsCavityThroug = False
                                    Else
                                        bIsCavityThroug = True

                                    End If
                                ElseIf CavityData.IsFootPrint = True Then
                                    If (Trim(C_Name).ToUpperInvariant = Trim(CavityData.ComponentID & "-" & CavityData.PortApplicationName).ToUpperInvariant And bIsFirstBlockFace = False) Then
                                        bIsWallEncountered = True
                                        bIsCavityThroug = True

                                    End If
                                ElseIf Trim(C_Name).ToUpperInvariant = Trim(CavityData.ComponentID).ToUpperInvariant And bIsFirstBlockFace = False Then
                                    bIsWallEncountered = True
                                    bIsCavityThroug = True

                                End If
                            End If
                        Next nLoopObj
                    End If
                Else
                    If Not oModelDoc.SelectByRay(points, 2) Then
                        bIsCavityThroug = True
                    End If
                End If


                oModelDoc.ClearSelection2(True)

            Catch ex As Exception
            End Try

        End If

        oModelDoc = Nothing
        swselmgr = Nothing
        Return bIsCavityThroug
    End Function
    ''' <summary>
    ''' Pushes edited cavity values into the model. Virtual cavities get a precision-adjusted drill
    ''' depth from GetDrillDepthAccToPrecision, are updated, and CavData is replaced by a new object
    ''' built from the feature found by the saved ID. Advance-hole cavities get the same depth step
    ''' between two AttachSWEvents calls. Any other cavity triggers EditRebuild3. Exceptions are
    ''' swallowed.
    ''' </summary>
    Public Sub UpdateData(ByRef CavData As VESTReadCavityData985.Extensions.classes.CavityData, swapp As SldWorks, oModelDoc As ModelDoc2, oLayoutVariables As VESTReadCavityData985.Extensions.classes.LayoutVariables, LengthUnit As swLengthUnit_e)


        Try
            If CavData.IsVirtual Then
                ' The ID is read before Update because the feature is looked up by it afterwards
                ' and CavData is then replaced.
                Dim strCavityId As String = CavData.CavityID
                CavData.SetDrillDepth(oLayoutVariables.GetDrillDepthAccToPrecision(EvaluateToDouble(CavData.GetDrillDepth), EvaluateToDouble(CavData.GetDrillDia), EvaluateToDouble(CavData.GetCircleAngle(CavData.GetDrillIndex)), nDecimalDepth))
                CavData.Update(True)
                Dim swFeat As Feature = oLayoutVariables.GetCavityWithGUID(swapp, strCavityId)
                ' CavData is ByRef, so the caller receives this new object, prepared for reading
                ' on the next line.
                CavData = New classes.CavityData(swapp, swFeat, swapp.ActiveDoc, LengthUnit)
                If CavData.PrepareCavityForRead = True Then
                End If
            ElseIf CavData.IsAdvanceHoleCavity = True Then
                If oUtil Is Nothing Then
                    oUtil = New classes.Utility
                End If
                ' The two AttachSWEvents calls bracket the depth change and Update on the same
                ' document: 1 before, 0 after.
                oUtil.AttachSWEvents(oModelDoc, 1)
                CavData.SetDrillDepth(oLayoutVariables.GetDrillDepthAccToPrecision(EvaluateToDouble(CavData.GetDrillDepth), EvaluateToDouble(CavData.GetDrillDia), EvaluateToDouble(CavData.GetCircleAngle(CavData.GetDrillIndex)), nDecimalDepth))
                CavData.Update(True)
                oUtil.AttachSWEvents(oModelDoc, 0)
            Else
                oModelDoc.EditRebuild3()
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Utility instance reused across UpdateData calls; UpdateData creates it on first use.
    ''' </summary>
    Dim oUtil As classes.Utility
    ''' <summary>
    ''' Measures how far a through cavity must be deepened. A ray from just beside the cavity centre
    ''' runs along the axis; for each block face hit (Boss-Extrude1, or a name with Cut-Extrude),
    ''' the distance from the cavity's current bottom point to that face is measured. The smallest
    ''' distance, rounded to 5 decimals, is converted to LengthUnit. MinDistance stays 0 when no
    ''' block face is hit, and a thrown call gives 0.
    ''' </summary>
    Public Function IncDepthForThroughCavity(swapp As SldWorks, oModelDoc As ModelDoc2, oCavity As VESTReadCavityData985.Extensions.classes.CavityData, DeltaValue As Double, LengthUnit As swLengthUnit_e) As Double
        Dim swselmgr As SelectionMgr
        swselmgr = oModelDoc.SelectionManager
        Dim MathPoint As MathPoint
        Dim MathVector As MathVector
        Dim Point(6) As Double
        Dim CavityFace As String
        Dim RayOfst As Double = 0.00001
        Dim swFace As Face2
        Dim swFeat As Feature
        Dim swMathUtili As MathUtility = swapp.GetMathUtility
        Dim swUtility As New classes.Utility
        Dim arrPointLoc() As Double
        Dim arrPointGlo(2) As Double
        Dim NewMathPoint As MathPoint
        Dim currentDis As Double
        Dim MinDistance As Double
        ' Offset for the point to be projected 
        Dim RayOfstVect As Double
        RayOfstVect = 0.0045
        Dim CavDiaLow As Short

        Try
            ' The oModelDoc argument is replaced by the active document, and its selection manager
            ' is fetched again from it.
            oModelDoc = swapp.ActiveDoc
            swselmgr = oModelDoc.SelectionManager()
            oCavity.GetCavityFace(swFace)
            CavityFace = CommonFunctions.DecideFaceSide(swFace)
            oCavity.CavityAxis(MathVector)
            oCavity.CavityCenterModelCord(MathPoint)

            Point(0) = MathPoint.ArrayData(0)
            Point(1) = MathPoint.ArrayData(1)
            Point(2) = MathPoint.ArrayData(2)

            ' Same outward step per face as in IsCavityThrough.
            If Trim(CavityFace).ToUpperInvariant = FACE_A.ToUpperInvariant Then

                Point(1) = MathPoint.ArrayData(1) - RayOfst

            ElseIf Trim(CavityFace).ToUpperInvariant = FACE_B.ToUpperInvariant Then

                Point(2) = MathPoint.ArrayData(2) - RayOfst

            ElseIf Trim(CavityFace).ToUpperInvariant = FACE_C.ToUpperInvariant Then

                Point(1) = MathPoint.ArrayData(1) + RayOfst

            ElseIf Trim(CavityFace).ToUpperInvariant = FACE_D.ToUpperInvariant Then

                Point(0) = MathPoint.ArrayData(0) + RayOfst

            ElseIf Trim(CavityFace).ToUpperInvariant = FACE_E.ToUpperInvariant Then

                Point(0) = MathPoint.ArrayData(0) - RayOfst

            ElseIf Trim(CavityFace).ToUpperInvariant = FACE_F.ToUpperInvariant Then

                Point(2) = MathPoint.ArrayData(2) + RayOfst

            End If


            Point(3) = MathVector.ArrayData(0)
            Point(4) = MathVector.ArrayData(1)
            Point(5) = MathVector.ArrayData(2)
            Point(6) = RayOfstVect
            Dim newPoint(2) As Double

            '----------------------------------------------
            Dim nCnt As Integer
            ' Deepest used circle: the highest index with a diameter above 0; CavDiaLow stays 0 if
            ' none has one.
            For nCnt = 12 To 0 Step -1
                If evaluateCircleDia(oCavity.GetCircleDia(nCnt)) > 0 Then
                    CavDiaLow = CShort(nCnt)
                    Exit For
                End If
            Next nCnt
            Dim Height As Double
            ' As in CheckHeightGraterThanValuePerc, a middle circle's depth is measured on top of
            ' circle 0's depth, while indices 0 and 12 stand alone. Example: circle 4 depth 12 and
            ' circle 0 depth 3 give Height 15.
            If (CavDiaLow <> 0) And (CavDiaLow <> 12) Then
                Height = CStr(EvaluateToDouble(oCavity.GetCircleDepth(CavDiaLow)) + EvaluateToDouble(oCavity.GetCircleDepth(0)))
            Else
                Height = CStr(EvaluateToDouble(oCavity.GetCircleDepth(CavDiaLow)))
            End If
            '-------------------------------------------------

            oModelDoc.ClearSelection2(True)
            If oModelDoc.MultiSelectByRay(Point, 2, True) Then
                Dim count As Short
                count = 0
                For nObjCount As Integer = 1 To swselmgr.GetSelectedObjectCount
                    swFace = swselmgr.GetSelectedObject5(nObjCount)
                    If Not swFace Is Nothing Then
                        swFeat = swFace.GetFeature
                        If Not swFeat Is Nothing Then
                            Dim C_Name As String
                            C_Name = swFeat.Name
                            If Trim(C_Name).ToUpperInvariant = "Boss-Extrude1".ToUpperInvariant Or Trim(C_Name).ToUpperInvariant().Contains("Cut-Extrude".ToUpperInvariant) Then
                                ' Current bottom of the cavity: centre plus Height (converted to
                                ' internal units) times the axis. With centre (0,0,0), axis
                                ' (0,-1,0) and a converted height of 0.02, this is (0,-0.02,0).
                                arrPointGlo(0) = MathPoint.ArrayData(0) + swUtility.ChangeValueInInternalUnit(Height, LengthUnit) * MathVector.ArrayData(0)
                                arrPointGlo(1) = MathPoint.ArrayData(1) + swUtility.ChangeValueInInternalUnit(Height, LengthUnit) * MathVector.ArrayData(1)
                                arrPointGlo(2) = MathPoint.ArrayData(2) + swUtility.ChangeValueInInternalUnit(Height, LengthUnit) * MathVector.ArrayData(2)
                                NewMathPoint = swMathUtili.CreatePoint(arrPointGlo)
                                ' Closest point on this block face to the bottom point; its
                                ' distance is the extra depth needed to reach that face.
                                arrPointLoc = swFace.GetClosestPointOn(NewMathPoint.ArrayData(0), NewMathPoint.ArrayData(1), NewMathPoint.ArrayData(2))
                                newPoint(0) = arrPointLoc(0)
                                newPoint(1) = arrPointLoc(1)
                                newPoint(2) = arrPointLoc(2)
                                currentDis = GetDistanceBetween2Points(swMathUtili.CreatePoint(newPoint), NewMathPoint)
                                ' The first hit seeds MinDistance and later hits keep the smaller
                                ' value.
                                If count = 0 Then
                                    MinDistance = currentDis
                                Else
                                    If MinDistance > currentDis Then
                                        MinDistance = currentDis
                                    End If
                                End If
                                count = count + 1
                            End If
                        End If
                    End If
                Next nObjCount
            End If
            ' Rounded to 5 decimals in internal units, then converted back to LengthUnit.
            IncDepthForThroughCavity = CDbl(swUtility.GetValueFromInternalUnit(Round(MinDistance, 5), LengthUnit))
            ' Results within 0.01 of DeltaValue snap to DeltaValue: 2.004 against 2.0 returns 2.0,
            ' while 2.02 is kept.
            If Abs(IncDepthForThroughCavity - DeltaValue) < 0.01 Then
                IncDepthForThroughCavity = DeltaValue
            End If
            oModelDoc.ClearSelection2(True)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Tells whether this cavity meets a matching cavity drilled from the opposite face. Candidates
    ''' share CavityType and sit on the opposite apparent face (A/C, B/F, D/E). A candidate counts
    ''' when the unit direction from this centre to its centre equals this cavity's unit axis within
    ''' 1e-6 per component, and both drill depths plus both tip depths reach OldDimesion. With no
    ''' match the loop ends and False, the Boolean default, is returned.
    ''' </summary>
    Public Function IsOppositeCavityThrough(swapp As SldWorks, CavData As classes.CavityData, AllCavityCollections As Collection, OldDimesion As Double) As Boolean
        Dim ApparentFace As String = CavData.ApparentFaceLocation
        Dim OppositeApparentFace As String
        Dim swMathPtInstance As MathPoint
        Dim swVectInstance As MathVector
        Dim swOppMathPtInstance As MathPoint
        Dim swOppVectInstance As MathVector
        Dim CompVect As Double = 0.000001
        Dim swMathUtili As MathUtility = swapp.GetMathUtility
        Select Case Trim(ApparentFace).ToUpperInvariant
            Case "A".ToUpperInvariant
                OppositeApparentFace = "C"
            Case "B".ToUpperInvariant
                OppositeApparentFace = "F"
            Case "C".ToUpperInvariant
                OppositeApparentFace = "A"
            Case "D".ToUpperInvariant
                OppositeApparentFace = "E"
            Case "E".ToUpperInvariant
                OppositeApparentFace = "D"
            Case "F"
                OppositeApparentFace = "B"
        End Select
        For Each CavityData As classes.CavityData In AllCavityCollections
            If CavityData.PrepareCavityForRead = True Then
                If Trim(CavityData.CavityType).ToUpperInvariant = Trim(CavData.CavityType).ToUpperInvariant AndAlso Trim(CavityData.ApparentFaceLocation.ToUpperInvariant) = Trim(OppositeApparentFace.ToUpperInvariant) Then
                    CavData.CavityCenterModelCord(swMathPtInstance)
                    CavityData.CavityCenterModelCord(swOppMathPtInstance)
                    If Not swMathPtInstance Is Nothing And Not swOppMathPtInstance Is Nothing Then
                        ' Unit vector from this cavity's centre to the candidate's centre; if it
                        ' matches the axis, the candidate lies straight ahead on this cavity's
                        ' line.
                        swOppVectInstance = (CreateVector(swMathUtili, swOppMathPtInstance.ArrayData(0) - swMathPtInstance.ArrayData(0), swOppMathPtInstance.ArrayData(1) - swMathPtInstance.ArrayData(1), swOppMathPtInstance.ArrayData(2) - swMathPtInstance.ArrayData(2))).Normalise()
                    End If
                    CavData.CavityAxis(swVectInstance)
                    If Not swVectInstance Is Nothing Then
                        Dim Vect As MathVector = swVectInstance.Normalise()
                        Dim swDiffVector As MathVector = swOppVectInstance.Subtract(Vect)
                        ' Component-wise comparison after rounding each difference to 6 decimals,
                        ' with tolerance CompVect.
                        If Math.Abs(Round(swDiffVector.ArrayData(0), 6)) <= CompVect And Math.Abs(Round(swDiffVector.ArrayData(1), 6)) <= CompVect And Math.Abs(Round(swDiffVector.ArrayData(2), 6)) <= CompVect Then
                            ' The depths meet across the block: drill depths 18 and 17 with tip
                            ' depths 3 and 3 sum to 41, which reaches an OldDimesion of 40, so
                            ' True.
                            If evaluateCircleDia(CavData.GetDrillDepth()) + GetCavTipDepth(CavData) + evaluateCircleDia(CavityData.GetDrillDepth()) + GetCavTipDepth(CavityData) >= OldDimesion Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Length of the drill tip at the chosen circle: radius divided by tan(angle in degrees), the
    ''' radius itself when the angle is 0, and 0 when it is 90. Example: diameter 10 and angle 45
    ''' give 5 / tan(45°) = 5.
    ''' </summary>
    Private Function GetCavTipDepth(ByRef oCavData As classes.CavityData) As Double
        Dim nLoopCnt As Integer
        Dim cavHeight As Integer
        ' Scans all 13 circles and keeps the highest index whose depth is not zero. With
        ' none, index 0 is used.
        For nLoopCnt = 0 To 12
            If oCavData.GetCircleDepth(nLoopCnt) <> 0 Then
                cavHeight = nLoopCnt
            End If
        Next
        Dim angle As Double = evaluateCircleDia(oCavData.GetCircleAngle(cavHeight))
        Dim dia As Double = evaluateCircleDia(oCavData.GetCircleDia(cavHeight)) / 2
        If angle <> 0 And angle <> 90 Then
            Return dia / Tan(angle * (Math.PI / 180))
        ElseIf angle = 0 Then
            Return dia
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Collects emboss sketches whose cavity link is broken. For each attribute
    ''' VESTATTRIBUTEEMBOSS1..n, with n from GetNumberOfEmbossings, it reads the owning sketch and
    ''' finds the text segment whose ID matches VESTPARAM_1. It adds an entry when VESTPARAM_2 is
    ''' missing or names a cavity GetCavityWithGUID cannot find. Entries are keyed by sketch name
    ''' and hold the sketch's first child feature, or the sketch when it has none.
    ''' </summary>
    Public Sub GetUnAttachedEmbossFeature(ByRef UnAttachedEmbossTextColl As Dictionary(Of String, Feature), oApp As SldWorks, oPartDoc As ModelDoc2)

        Dim swEmbossAttrFeat As Feature
        Dim swParentFeat As Feature = Nothing
        Dim swOwnerFeat As Feature = Nothing
        Dim swSketchFeature As Sketch = Nothing
        Dim swParam As Parameter = Nothing
        Dim swAttributeDef As Attribute = Nothing
        Dim swEmbossTextFeat As Feature = Nothing

        Dim vSegArr As Object 'Array of sketch segments objects
        Dim oSketchPointSeg As SketchSegment
        Dim vSkSegID As Object 'SketchSegment ID
        Dim strGuid As String 'String containing the Guid to access component/cavity
        Dim nLoopCnt As Integer = 0
        Dim oLayoutVariables As New VESTReadCavityData985.Extensions.classes.LayoutVariables(oApp, oPartDoc)
        Dim nEmbossings As Short
        Dim k As Short
        Dim swSkptform As Feature 'Sketchpoint feature
        nEmbossings = GetNumberOfEmbossings(oPartDoc)
        For k = 1 To nEmbossings
            swSkptform = Nothing
            swParentFeat = Nothing

            Try

                ' Errors while handling one attribute are caught by the outer Try, so processing
                ' moves on to the next k.
                swEmbossAttrFeat = oPartDoc.FeatureByName("VESTATTRIBUTEEMBOSS" & k)

                If Not swEmbossAttrFeat Is Nothing Then

                    'Get the attribute feature object
                    swAttributeDef = swEmbossAttrFeat.GetSpecificFeature2()

                    'Get the parent feature object that belongs to the attr feat                   
                    swEmbossAttrFeat = swEmbossAttrFeat.GetOwnerFeature()
                    ' An owner feature without parents is skipped.
                    If IsNothing(swEmbossAttrFeat.GetParents()) = True Then
                    Else
                        swOwnerFeat = swEmbossAttrFeat
                        If swOwnerFeat.GetTypeName = "ProfileFeature" Then
                            swSketchFeature = swOwnerFeat.GetSpecificFeature2
                            Try
                                swSkptform = swSketchFeature
                                Try
                                    ' The sketch's first child is the feature built from it; if
                                    ' there is none the exception is ignored and swParentFeat
                                    ' stays Nothing.
                                    swParentFeat = swSkptform.GetChildren()(0)
                                Catch ex1 As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                            vSegArr = swSketchFeature.GetSketchSegments()
                            ' Exit Try jumps to the end of the outer Try, which moves on to the
                            ' next attribute.
                            If vSegArr Is Nothing Then Exit Try
                            Dim u As Object
                            Dim segmentscount As Short = 0
                            For u = LBound(vSegArr) To UBound(vSegArr)

                                oSketchPointSeg = vSegArr(u)
                                If (oSketchPointSeg.GetType = 4) Then
                                    segmentscount = segmentscount + 1
                                End If
                            Next
                            For Each oSketchPointSeg In vSegArr
                                ' Segment type 4 is a sketch text segment (swSketchTEXT), the kind
                                ' whose Text is read below.
                                If oSketchPointSeg.GetType = 4 Then
                                    vSkSegID = oSketchPointSeg.GetID()
                                    swParam = swAttributeDef.GetParameter("VESTPARAM_1")
                                    If Not swParam Is Nothing Then
                                        strGuid = swParam.GetStringValue
                                        swParam = Nothing
                                        ' The attribute stores the segment's two ID parts
                                        ' concatenated; a match ties the attribute to this text
                                        ' segment.
                                        If strGuid = vSkSegID(0) & "" & vSkSegID(1) Then
                                            swParam = swAttributeDef.GetParameter("VESTPARAM_2")
                                            If swParam Is Nothing Then
                                                If swParentFeat Is Nothing Then
                                                    ' Dictionary.Add throws ArgumentException for a name
                                                    ' already present; here the outer Try catches it and
                                                    ' the current attribute ends.
                                                    UnAttachedEmbossTextColl.Add(swSkptform.Name, swSkptform)
                                                Else
                                                    UnAttachedEmbossTextColl.Add(swSkptform.Name, swParentFeat)
                                                End If
                                            Else
                                                strGuid = swParam.GetStringValue
                                                swParam = Nothing
                                                Dim strText As String = oSketchPointSeg.Text
                                                nLoopCnt = nLoopCnt + 1
                                                swEmbossTextFeat = Nothing
                                                Try
                                                    ' A blank cavity GUID skips the lookup and leaves
                                                    ' swEmbossTextFeat Nothing, so the sketch counts as
                                                    ' unattached.
                                                    If Not strGuid.Trim() = String.Empty Then
                                                        swEmbossTextFeat = oLayoutVariables.GetCavityWithGUID(oApp, strGuid)
                                                    End If
                                                    If swEmbossTextFeat Is Nothing Then
                                                        If swParentFeat Is Nothing Then
                                                            UnAttachedEmbossTextColl.Add(swSkptform.Name, swSkptform)
                                                        Else
                                                            UnAttachedEmbossTextColl.Add(swSkptform.Name, swParentFeat)
                                                        End If
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        swOwnerFeat = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try
        Next

        oLayoutVariables = Nothing
        swSketchFeature = Nothing
        oSketchPointSeg = Nothing
        swEmbossAttrFeat = Nothing
        swSketchFeature = Nothing
        oSketchPointSeg = Nothing
        swAttributeDef = Nothing
        swOwnerFeat = Nothing
        swParam = Nothing
        swEmbossTextFeat = Nothing

    End Sub

    ''' <summary>
    ''' Reads the emboss count stored as text in VESTEMPOSSVALUEPARAM_1 of the
    ''' VESTEMBOSSATTRIBUTECOUNTNUMBER feature; Val parses its leading digits, so 3 gives 3. A
    ''' missing feature gives 0, and On Error Resume Next makes failures in the calls below continue
    ''' to the next statement instead of raising.
    ''' </summary>
    Public Function GetNumberOfEmbossings(ByRef oPartDoc As ModelDoc2) As Short
        On Error Resume Next
        Dim swEmbossCountAttr As Feature
        Dim swEmbossCountAttrDef As Attribute
        Dim swEmbossCountParam As Parameter
        Dim nEmbossCount As Short
        Dim strEmbossCount As String

        swEmbossCountAttr = oPartDoc.FeatureByName("VESTEMBOSSATTRIBUTECOUNTNUMBER")

        If Not swEmbossCountAttr Is Nothing Then
            swEmbossCountAttrDef = swEmbossCountAttr.GetSpecificFeature2()
            swEmbossCountParam = swEmbossCountAttrDef.GetParameter("VESTEMPOSSVALUEPARAM_1")
            strEmbossCount = swEmbossCountParam.GetStringValue
            nEmbossCount = Val(strEmbossCount)
            ' Clears the error left by Resume Next so it does not stay in the caller's Err object.
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        Else
            nEmbossCount = 0
        End If
        GetNumberOfEmbossings = nEmbossCount

        swEmbossCountAttr = Nothing
        swEmbossCountAttrDef = Nothing
        swEmbossCountParam = Nothing
    End Function

    ''' <summary>
    ''' Returns the face letter of the face or plane a wrap's sketch is drawn on, and hands back
    ''' that sketch and its segments through the ByRef arguments. A sketch passed in is used
    ''' directly; otherwise the feature's first parent is used. A non-sketch result returns an empty
    ''' string and leaves the ByRef arguments unchanged.
    ''' </summary>
    Public Function GetFaceName(ByVal wrapFeature As Feature, ByRef otempSkSegVariantArr As Object, ByRef otempSketch As Sketch) As String
        'This will give the face apparentlocation on which wrap feature is applied on
        Dim swParentFeat As Feature
        If wrapFeature.GetTypeName2.ToLowerInvariant = "ProfileFeature".ToLowerInvariant Then
            swParentFeat = wrapFeature
        Else
            swParentFeat = wrapFeature
            Dim objParentFeature = swParentFeat.GetParents()
            If Not IsNothing(objParentFeature) Then
                swParentFeat = objParentFeature(0)
            End If
        End If
        If swParentFeat.GetTypeName = "ProfileFeature" Then
            otempSketch = swParentFeat.GetSpecificFeature2
            otempSkSegVariantArr = otempSketch.GetSketchSegments()
            Dim swSketchEnt As Entity
            ' GetReferenceEntity gives the entity the sketch lies on; faces go to DecideFaceSide
            ' and anything else to DecideFaceSideFromRefPlane.
            swSketchEnt = otempSketch.GetReferenceEntity(2)
            If swSketchEnt.GetType = swSelectType_e.swSelFACES Then
                Return CommonFunctions.DecideFaceSide(swSketchEnt)
            Else
                Return CommonFunctions.DecideFaceSideFromRefPlane(swSketchEnt)
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The location of an engraving is the first point of its sketch, in model coordinates, as the
    ''' cavity selection sketches are read. SheetOrPlane (the sketch's segments) is not needed for it.
    ''' </summary>
    Public Function GetLocation(ByVal swApp As SldWorks, ByRef SheetOrPlane As Object, ByRef Sketch As Sketch) As MathPoint
        ' The first point returned by GetSketchPoints defines the location; a sketch without
        ' points makes this indexing throw.
        Dim oSkPoint As SketchPoint = Sketch.GetSketchPoints()(0)
        GetLocation = mdlUCS.CreatePoint(swApp.GetMathUtility, oSkPoint.X, oSkPoint.Y, oSkPoint.Z)
        ' ModelToSketchTransform maps model to sketch coordinates, so its inverse carries the
        ' sketch point into model space.
        GetLocation = GetLocation.MultiplyTransform(Sketch.ModelToSketchTransform.Inverse())
    End Function

    ''' <summary>
    ''' Moves the engraving so that its location (see GetLocation) becomes Point: every point of its
    ''' sketch is shifted by the same offset. Feature is the engraving's sketch or a feature made
    ''' from it, as GetUnAttachedEmbossFeature returns.
    ''' </summary>
    Public Sub UpdateLocation(ByVal swApp As SldWorks, ByVal Model As ModelDoc2, ByVal Feature As Feature, ByVal Point As MathPoint)
        Dim swSketchFeat As Feature = Feature
        ' A feature built from the sketch is resolved back to its first parent, the sketch.
        If Feature.GetTypeName <> "ProfileFeature" Then swSketchFeat = Feature.GetParents()(0)
        Dim oSketch As Sketch = swSketchFeat.GetSpecificFeature2
        Dim oXform As MathTransform = oSketch.ModelToSketchTransform
        ' The old location and the target are both taken into sketch space, so the difference
        ' below is an offset in sketch coordinates, the space SetCoords works in.
        Dim oOld As MathPoint = GetLocation(swApp, Nothing, oSketch).MultiplyTransform(oXform)
        Point = Point.MultiplyTransform(oXform)
        ' Selecting the sketch and calling EditSketch opens it for editing before its points move;
        ' InsertSketch2(False) closes the edit afterwards.
        swSketchFeat.Select2(False, 0)
        Model.EditSketch()
        For Each oSkPoint As SketchPoint In oSketch.GetSketchPoints()
            ' Every point moves by the same offset: old location (1,2,0) and target (4,2,0) shift
            ' each point by +3 along X.
            oSkPoint.SetCoords(oSkPoint.X + Point.ArrayData(0) - oOld.ArrayData(0), oSkPoint.Y + Point.ArrayData(1) - oOld.ArrayData(1), oSkPoint.Z + Point.ArrayData(2) - oOld.ArrayData(2))
        Next
        Model.InsertSketch2(False)
    End Sub

End Module
