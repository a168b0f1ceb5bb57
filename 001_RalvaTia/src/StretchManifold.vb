' Runs a dialog that stretches a manifold block along one axis from a picked face. The face is
' mapped to a letter A–F, which sets the edited dimension (D/E length along X, B/F width along Z,
' A/C height along Y), the arrow manipulator's origin and direction, and the preview box. Edits to
' txtFinalDimension go through TextChanged into UpdateManipulatorPosition and UpdatePreview, and
' the value can snap to stock cross-sections from the material library held in XsectionList. On
' OK, through cavities are classified against the old size; then UpdateBlock writes the new
' dimensions inside one undo record and moves cavities and unattached engravings, and
' ResizeCavityAccordingToBlock adjusts drill depths. Sizes are kept in model units and converted
' to metres with mFactor for every geometry call, and GetInstance hands out at most one dialog at
' a time.
Imports System.Math
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports VESTDatabaseutility985
Imports VestLocalization

Imports VESTCavityGraphics985
Imports VESTReadCavityData985
Imports VESTReadCavityData985.Extensions
Imports VESTCreateSlot985

''' <summary>
''' Form behind the stretch dialog; its fields hold the old and new block size, the face-derived
''' direction and the cavity bookkeeping used when OK is pressed.
''' </summary>
Public Class StretchManifold

    ''' <summary>
    ''' The part document being stretched; geometry, features and undo recording all go through it,
    ''' and FormClosed drops the reference.
    ''' </summary>
    Private oModelDoc As ModelDoc2
    ''' <summary>
    ''' The face picked by the user; when it is Nothing, InitilizeDataInForm fills nothing and the
    ''' dimension label stays empty.
    ''' </summary>
    Private SelectedFace As Face2
    ''' <summary>
    ''' Temporary preview box rebuilt on every text change; DeleteBody hides the old one before a
    ''' new one replaces it.
    ''' </summary>
    Private PreviewBody As Body2
    ''' <summary>
    ''' Unit reported for the part; swMM selects a factor of 0.001, and any other value is treated
    ''' as inches with 0.0254.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Value of the application toggle numbered 97 captured on Load; btnOK switches the toggle off
    ''' and FormClosed writes this value back.
    ''' </summary>
    Private bCreateNewSketchPart As Boolean

    ''' <summary>
    ''' Unit vector pointing out of the selected face in model axes, e.g. (0,0,-1) for face F;
    ''' reused for the arrow direction and for the cavity axis tests.
    ''' </summary>
    Friend faceNormal As MathVector
    ''' <summary>
    ''' Math utility from the application, used to build the vectors and points for the arrow and
    ''' for cavity moves.
    ''' </summary>
    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility

    ''' <summary>
    ''' Block size read from the part in model units before any stretch; every delta is computed
    ''' against these values.
    ''' </summary>
    Private oldL, oldW, oldH As Double  'Original HWL
    ''' <summary>
    ''' Old value of whichever dimension is being edited, so the text-box delta is the text value
    ''' minus this.
    ''' </summary>
    Friend oldDimension As Double   'Original HWL for selected dimention
    ''' <summary>
    ''' Machining allowances per axis; library cross-sections include them, so they are added to the
    ''' fixed sides and subtracted from snap candidates.
    ''' </summary>
    Private maL, maW, maH As Double 'Machining Allowance wxlxh

    ''' <summary>
    ''' Target size in model units; starts equal to the old size, and only the edited dimension is
    ''' later taken from the text box.
    ''' </summary>
    Private newL, newW, newH As Double  'New HWL
    Private Enum mDimension
        Length
        Width
        Height
    End Enum
    ''' <summary>
    ''' Which of the three dimensions the selected face controls; set once by InitilizeDataInForm.
    ''' </summary>
    Private DimToEdit As mDimension
    ''' <summary>
    ''' Set only when UpdateBlockSize succeeds; btnOK runs the depth resizing only when it is True.
    ''' </summary>
    Private bBlockSizeUpdated As Boolean = False
    ''' <summary>
    ''' Converts model units to metres: 0.001 for mm, 0.0254 for inches. Every coordinate handed to
    ''' the geometry calls is multiplied by it.
    ''' </summary>
    Private mFactor As Double
    ''' <summary>
    ''' Where the arrow starts: the centre of the selected face in metres. For face E of a block
    ''' with L 100, W 50 and H 40 mm this is (0.1, -0.02, -0.025).
    ''' </summary>
    Friend ManipulatorOrigin As MathPoint           'Origin for ararow

    ''' <summary>
    ''' Shared localization manager; the constructor creates one only if SetResourceManager has not
    ''' supplied it, and FormClosed clears it.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    ''' <summary>
    ''' Late-bound browser object; when set, btnOK defers its updates during the stretch and
    ''' refreshes it once afterwards.
    ''' </summary>
    Public objMDToolsBrowser As Object

    Private oUtil As New VESTReadCavityData985.Extensions.classes.Utility

    ''' <summary>
    ''' Names of features moved or re-updated during the stretch; UpdateBlock recolours each one
    ''' after the undo record closes, then drops the set.
    ''' </summary>
    Private changedFeatures As New HashSet(Of String)
#Region "//Animation Variable"

    ''' <summary>
    ''' Manipulator in the model view and its arrow; both are removed and rebuilt whenever the arrow
    ''' must change direction.
    ''' </summary>
    Private swManip As Manipulator
    Private swArrow As DragArrowManipulator
    ''' <summary>
    ''' Drag handler built with the application, document and unit; it receives this form through
    ''' objFrm.
    ''' </summary>
    Private swDragHdlr As swArrowManipHdlr
    ''' <summary>
    ''' Upper-case face letter A–F for SelectedFace; every face-dependent branch below tests it.
    ''' </summary>
    Private strSelectedFace As String

    ''' <summary>
    ''' How far UpdateManipulatorPosition may change the arrow when the text changes.
    ''' </summary>
    Friend Enum eUpdateManip
        DoNotUpdate
        UpdateLengthOnly
        UpdateDirectionOnly
        UpdateAll
    End Enum
    ''' <summary>
    ''' Starts as DoNotUpdate, the first enum member, so the text written during InitilizeDataInForm
    ''' cannot touch an arrow that does not exist yet; Load sets UpdateAll at its end.
    ''' </summary>
    Friend UpdateManipulator As eUpdateManip

    ''' <summary>
    ''' When False, UpdatePreview leaves graphics updating and redraw to the caller.
    ''' </summary>
    Friend UpdateDisplay As Boolean = True

#End Region

    'Material Parameters
    Private strMaterial As String
    ''' <summary>
    ''' Material type from the block attribute, defaulting to Bar; Bar snapping matches both
    ''' cross-section sides, and any other type is treated as plate.
    ''' </summary>
    Private strMaterialType As String
    Private strMaterialCrossSection As String
    ''' <summary>
    ''' Cross-section value split on a lower-case x and trimmed; its first part names the plate
    ''' dimension that IsFaceValidForSnapToPlate tests.
    ''' </summary>
    Private strMaterialXSection() As String

#Region " Common Manifold Variables "

    ''' <summary>
    ''' Returns focus to the SolidWorks frame and saves the snap preference, then removes the
    ''' selection filters, manipulator and preview body and restores toggle 97. The two Try blocks
    ''' keep a failure in the first part from skipping the cleanup, and myInstance is cleared last
    ''' so GetInstance can open a new dialog.
    ''' </summary>
    Private Sub StretchManifold_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            SetForegroundWindow(CInt(MManifoldResize.SWApplication.Frame.GetHwnd))
            ' When a stocked bar matches both other sides, the check box was forced on rather than
            ' read from the setting, so saving it then would overwrite the user's stored choice.
            If XSectionsAsOtherDim = False Then
                If chkSnapXSection.Enabled Then My.Settings.SnapToXSection = chkSnapXSection.Checked
                My.Settings.Save()
            End If
        Catch

        End Try
        Try

            ResetSelectionFilters(MManifoldResize.SWApplication)

            ' Removes the arrow from the model view before the reference is released.
            If Not swManip Is Nothing Then
                swManip.Remove()
                swManip = Nothing
            End If

            Try
                ' Hides the temporary preview; the inner Try keeps a failure here from skipping
                ' the toggle restore below.
                DeleteBody(PreviewBody)
                PreviewBody = Nothing
            Catch

            End Try
            MManifoldResize.SWApplication.SetUserPreferenceToggle(97, bCreateNewSketchPart)
            swArrow = Nothing
            oModelDoc = Nothing
            resManager = Nothing
        Catch

        End Try
        myInstance = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' KeyPress carries no key code, so the code and the Shift state are recorded here for
    ''' StretchManifold_KeyPress to read.
    ''' </summary>
    Private Sub StretchManifold_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Enter confirms, Escape cancels, and Tab moves focus forward or, with Shift held, backward;
    ''' marking the key handled keeps the text box from acting on it as well.
    ''' </summary>
    Private Sub StretchManifold_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            btnOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True

            Return
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            btnCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Fills the dialog from the selected face. It maps the face letter to the edited dimension,
    ''' face normal and arrow origin, reads the material from the block attribute, then builds
    ''' XsectionList of snap targets from the material library. The face centres place the block at
    ''' X 0..L, Y -H..0 and Z -W..0, so faces D, A and B lie on the origin planes and E, C and F on
    ''' the far ones. An unusable material ends the method early with snapping disabled.
    ''' </summary>
    Private Sub InitilizeDataInForm()
        Dim FixedDim1 As Double, FixedDim2 As Double, MachiningAllowance As Double
        If Not SelectedFace Is Nothing Then
            lblUnit1.Text = CStr(IIf(LengthUnit = swLengthUnit_e.swMM, "mm", "in"))
            ' Any unit other than millimetres is treated as inches here.
            If LengthUnit = swLengthUnit_e.swMM Then
                mFactor = 0.001
            Else
                mFactor = 0.0254
            End If

            Dim LayoutVariables As New classes.LayoutVariables(Nothing, Nothing)

            ' Reads the current size and allowances in model units; the cross-section tests below
            ' compare against these, rounded to 3 decimals.
            LayoutVariables.GetManifoldSize(MManifoldResize.SWApplication, oModelDoc, oldL, oldW, oldH, maL, maW, maH)
            Dim strLibPath As String = LayoutVariables.LibraryPath
            ' The attribute feature may carry a _1 suffix, so that name is tried first and the
            ' plain name second.
            Dim swBlockAttributeFeature As Feature = CObj(oModelDoc).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            If swBlockAttributeFeature Is Nothing Then
                swBlockAttributeFeature = CObj(oModelDoc).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            End If
            Dim swBlockAttributes As SolidWorks.Interop.sldworks.Attribute = swBlockAttributeFeature.GetSpecificFeature2 ' Get the attribute values
            swBlockAttributeFeature = Nothing
            Dim swParameter As Parameter
            swParameter = swBlockAttributes.GetParameter("MaterialOption")
            strMaterial = swParameter.GetStringValue
            swParameter = swBlockAttributes.GetParameter("MaterialType")
            If Not swParameter Is Nothing Then strMaterialType = swParameter.GetStringValue
            ' A missing MaterialType parameter leaves the type as Bar; a missing cross-section
            ' parameter leaves strMaterialXSection unset.
            If strMaterialType Is Nothing Then strMaterialType = "Bar"
            swParameter = swBlockAttributes.GetParameter("MATERIALCROSS_SECTIONVALUES")
            If Not swParameter Is Nothing Then
                strMaterialCrossSection = swParameter.GetStringValue
                ' A value with no x gives a one-element array, so trimming index 1 throws, and the
                ' Try ignores that.
                strMaterialXSection = Split(strMaterialCrossSection, "x")
                Try
                    strMaterialXSection(0) = Trim(strMaterialXSection(0))
                    strMaterialXSection(1) = Trim(strMaterialXSection(1))
                Catch

                End Try

            End If
            swParameter = Nothing

            ' The two dimensions not being edited keep their old values for the preview and for
            ' UpdateBlockSize.
            newL = oldL
            newW = oldW
            newH = oldH

            ' DecideFaceSide names the face, and UCaseN normalises it so the comparisons below can
            ' use upper-case letters.
            strSelectedFace = DecideFaceSide(SelectedFace)
            strSelectedFace = UCaseN(strSelectedFace)

            ' Each branch fills PTArray with one unit axis for the normal, then a fresh array for
            ' the face centre. FixedDim1 and FixedDim2 are the other two sides plus their
            ' allowances, rounded to 3 decimals to match the library sizes.
            Dim PTArray(2) As Double
            ' Length faces: D lies on x = 0 with normal -X, and E on x = L with normal +X; both
            ' centres sit at y = -H/2, z = -W/2.
            If strSelectedFace = "D" Or strSelectedFace = "E" Then
                DimToEdit = mDimension.Length
                lblSelectedDim.Text = resManager.GetString("Length")
                oldDimension = oldL
                ' Writing the text fires TextChanged; UpdateManipulator is still DoNotUpdate at
                ' this point, so only the preview path runs.
                txtFinalDimension.Text = CStr(Math.Round(oldL, 3))
                FixedDim1 = Math.Round((oldW + maW), 3)
                FixedDim2 = Math.Round((oldH + maH), 3)
                MachiningAllowance = maL

                If strSelectedFace = "D" Then
                    PTArray(0) = -1
                    faceNormal = CType(swMathUtil.CreateVector(PTArray), MathVector)

                    PTArray = New Double(2) {}
                    PTArray(1) = -(oldH / 2) * mFactor
                    PTArray(2) = -(oldW / 2) * mFactor
                    ManipulatorOrigin = CType(swMathUtil.CreatePoint(PTArray), MathPoint)
                Else
                    PTArray(0) = 1
                    faceNormal = CType(swMathUtil.CreateVector(PTArray), MathVector)

                    PTArray = New Double(2) {}
                    PTArray(0) = oldL * mFactor
                    PTArray(1) = -(oldH / 2) * mFactor
                    PTArray(2) = -(oldW / 2) * mFactor
                    ManipulatorOrigin = CType(swMathUtil.CreatePoint(PTArray), MathPoint)
                End If

            ElseIf strSelectedFace = "B" Or strSelectedFace = "F" Then
                ' Width faces: B lies on z = 0 with normal +Z, and F on z = -W with normal -Z.
                DimToEdit = mDimension.Width
                lblSelectedDim.Text = resManager.GetString("Width")
                oldDimension = oldW
                txtFinalDimension.Text = CStr(Math.Round(oldW, 3))
                FixedDim1 = Math.Round((oldL + maL), 3)
                FixedDim2 = Math.Round((oldH + maH), 3)
                MachiningAllowance = maW

                If strSelectedFace = "F" Then
                    PTArray(2) = -1
                    faceNormal = CType(swMathUtil.CreateVector(PTArray), MathVector)

                    PTArray = New Double(2) {}
                    PTArray(0) = (oldL / 2) * mFactor
                    PTArray(1) = -(oldH / 2) * mFactor
                    PTArray(2) = -oldW * mFactor
                    ManipulatorOrigin = CType(swMathUtil.CreatePoint(PTArray), MathPoint)
                Else
                    PTArray(2) = 1
                    faceNormal = CType(swMathUtil.CreateVector(PTArray), MathVector)

                    PTArray = New Double(2) {}
                    PTArray(0) = (oldL / 2) * mFactor
                    PTArray(1) = -(oldH / 2) * mFactor
                    PTArray(2) = 0
                    ManipulatorOrigin = CType(swMathUtil.CreatePoint(PTArray), MathPoint)
                End If

            ElseIf strSelectedFace = "A" Or strSelectedFace = "C" Then
                ' Height faces: A lies on y = 0 with normal +Y, and C on y = -H with normal -Y.
                ' Here the fixed sides are width first, then length.
                DimToEdit = mDimension.Height
                lblSelectedDim.Text = resManager.GetString("Height")
                oldDimension = oldH
                txtFinalDimension.Text = CStr(Math.Round(oldH, 3))
                FixedDim1 = Math.Round((oldW + maW), 3)
                FixedDim2 = Math.Round((oldL + maL), 3)
                MachiningAllowance = maH

                If strSelectedFace = "C" Then
                    PTArray(1) = -1
                    faceNormal = CType(swMathUtil.CreateVector(PTArray), MathVector)

                    PTArray = New Double(2) {}
                    PTArray(0) = (oldL / 2) * mFactor
                    PTArray(1) = -oldH * mFactor
                    PTArray(2) = -(oldW / 2) * mFactor
                    ManipulatorOrigin = CType(swMathUtil.CreatePoint(PTArray), MathPoint)
                Else
                    PTArray(1) = 1
                    faceNormal = CType(swMathUtil.CreateVector(PTArray), MathVector)

                    PTArray = New Double(2) {}
                    PTArray(0) = (oldL / 2) * mFactor
                    PTArray(1) = 0
                    PTArray(2) = -(oldW / 2) * mFactor
                    ManipulatorOrigin = CType(swMathUtil.CreatePoint(PTArray), MathPoint)
                End If

            End If

            Dim DocPath As String

            ' Library path without a trailing backslash, as passed to MaterialLibrary.
            If Strings.Right(Trim(strLibPath), 1) = "\" Then
                DocPath = Strings.Left(Trim(strLibPath), Len(Trim(strLibPath)) - 1)
            Else
                DocPath = Trim(strLibPath)
            End If

            Dim MatRefObj As MaterialLibrary = Nothing

            '*********For Populating Cross Section List***************
            Try
                ' The library is opened in INCH or MM so its sizes come back in the part's unit.
                ' If opening fails, MatRefObj stays Nothing, the material check and list building
                ' are skipped, and snapping ends up disabled.
                If LengthUnit = swLengthUnit_e.swINCHES Then
                    MatRefObj = New MaterialLibrary(DocPath, "INCH")
                Else
                    MatRefObj = New MaterialLibrary(DocPath, "MM")
                End If

            Catch

            End Try
            ' Reset on each call. Keys and values both hold the candidate size, so the SortedList
            ' acts as an ascending set without duplicates.
            XsectionList = New SortedList(Of Double, Double)
            '*********Checking material existance***************
            Try
                ' Each failed check shows a message, disables snapping, closes the library and
                ' returns before the list is built. An exception inside this block, such as one
                ' from a missing material string, is swallowed and processing carries on.
                If Not strMaterial.Trim = String.Empty Then
                    If Not MatRefObj Is Nothing Then
                        Dim vMatList() As String
                        Dim MatInLib As Boolean = False
                        MatRefObj.GetMaterialList(vMatList)
                        If vMatList Is Nothing Then
                            MsgBox(resManager.GetString("NoMaterialIsAvailableInTheLibrary") & vbCrLf & chkSnapXSection.Text & " " & resManager.GetString("OptionWillNotBeAvailable"), MsgBoxStyle.Information, "MDTools")
                            chkSnapXSection.Checked = False
                            chkSnapXSection.Enabled = False
                            MatRefObj.CloseConn()
                            Return
                        Else
                            ' Linear search for an exact name match in the library's material
                            ' list.
                            For count As Integer = LBound(vMatList) To UBound(vMatList)
                                If vMatList(count) = strMaterial Then
                                    MatInLib = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not MatInLib Then
                            MsgBox(resManager.GetString("Material") & " (" & strMaterial & ") " & resManager.GetString("IsNotAvailableInTheLibrary") & vbCrLf & chkSnapXSection.Text & " " & resManager.GetString("OptionWillNotBeAvailable"), MsgBoxStyle.Critical, "MDTools")
                            chkSnapXSection.Checked = False
                            chkSnapXSection.Enabled = False
                            MatRefObj.CloseConn()
                            Return
                        End If
                    End If
                Else
                    MsgBox(resManager.GetString("MaterialIsNotSpecifiedForTheBlock") & vbCrLf & chkSnapXSection.Text & " " & resManager.GetString("OptionWillNotBeAvailable"), MsgBoxStyle.Information, "MDTools")
                    chkSnapXSection.Checked = False
                    chkSnapXSection.Enabled = False
                    If Not MatRefObj Is Nothing Then MatRefObj.CloseConn()
                    Return
                End If
            Catch

            End Try
            ' Becomes True when a stocked bar matches both other sides of the block, in either
            ' orientation.
            XSectionsAsOtherDim = False
            If Not MatRefObj Is Nothing Then
                Dim vDimArray1() As String, vDimArray2() As String
                Try
                    ' Each entry of vDimArray1 holds sizes separated by semicolons; vDimArray2 is
                    ' not read here. A failure leaves the arrays Nothing and the list empty.
                    MatRefObj.PopulateXSectionList(strMaterial, vDimArray1, vDimArray2)
                Catch

                End Try
                Dim CurDim1, CurDim2 As Double

                If strMaterialType.Trim.ToUpperInvariant = "Bar".ToUpperInvariant Then
                    If Not vDimArray1 Is Nothing Then
                        For count As Integer = LBound(vDimArray1) To UBound(vDimArray1)
                            ' Each side is evaluated and rounded to 3 decimals so it can equal
                            ' FixedDim1 or FixedDim2 exactly.
                            CurDim1 = FormatNumberVal(EvaluateToDouble(Trim(vDimArray1(count).Split(";"c)(0))), 3, True)
                            CurDim2 = FormatNumberVal(EvaluateToDouble(Trim(vDimArray1(count).Split(";"c)(1))), 3, True)
                            If (CurDim1 = FixedDim1 And CurDim2 = FixedDim2) Or (CurDim1 = FixedDim2 And CurDim2 = FixedDim1) Then
                                XSectionsAsOtherDim = True
                            End If
                            ' A bar whose one side equals a fixed side offers its other side, less
                            ' the edited allowance, as a target. Editing height with W+maW = 50
                            ' and maH = 2, row "50;40" adds 38 here, and row "30;50" adds 28
                            ' through the check below.
                            If (CurDim1 = FixedDim1 Or CurDim1 = FixedDim2) Then
                                If XsectionList.ContainsKey(Math.Round(CurDim2 - MachiningAllowance, 3)) = False Then
                                    XsectionList.Add(Math.Round(CurDim2 - MachiningAllowance, 3), Math.Round(CurDim2 - MachiningAllowance, 3))
                                End If
                            End If
                            If (CurDim2 = FixedDim1 Or CurDim2 = FixedDim2) Then
                                If XsectionList.ContainsKey(Math.Round(CurDim1 - MachiningAllowance, 3)) = False Then
                                    XsectionList.Add(Math.Round(CurDim1 - MachiningAllowance, 3), Math.Round(CurDim1 - MachiningAllowance, 3))
                                End If
                            End If
                        Next
                    End If
                Else
                    ' A plate snaps only when the first cross-section part names the dimension
                    ' this face edits; every first-column size, less the allowance, then becomes a
                    ' target.
                    If IsFaceValidForSnapToPlate(strMaterialXSection(0).ToUpperInvariant.Trim, strSelectedFace.ToUpperInvariant.Trim) Then
                        If Not vDimArray1 Is Nothing Then
                            For count As Integer = LBound(vDimArray1) To UBound(vDimArray1)
                                CurDim1 = FormatNumberVal(EvaluateToDouble(Trim(vDimArray1(count).Split(";"c)(0))), 3, True)
                                If XsectionList.ContainsKey(Math.Round(CurDim1 - MachiningAllowance, 3)) = False Then
                                    XsectionList.Add(Math.Round(CurDim1 - MachiningAllowance, 3), Math.Round(CurDim1 - MachiningAllowance, 3))
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' Also absorbs the case where the library never opened and MatRefObj is Nothing.
            Try
                MatRefObj.CloseConn()
                MatRefObj = Nothing
            Catch

            End Try

            ' When targets exist, snapping is forced on if a matching bar was found, and otherwise
            ' the saved preference applies; with no targets the box is cleared and disabled.
            If XsectionList.Count > 0 Then
                If XSectionsAsOtherDim Then
                    chkSnapXSection.Checked = True
                Else
                    chkSnapXSection.Checked = My.Settings.SnapToXSection
                End If
                chkSnapXSection.Enabled = True
            Else
                chkSnapXSection.Checked = False
                chkSnapXSection.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Takes the upper-cased plate dimension name and face letter. Returns True only for LENGTH
    ''' with face D or E, WIDTH with B or F, or HEIGHT with A or C; any other name returns False.
    ''' </summary>
    Private Function IsFaceValidForSnapToPlate(ByVal strPlateDimensionName As String, ByVal SelectedFace As String) As Boolean
        Select Case strPlateDimensionName
            Case "Length".ToUpperInvariant
                If SelectedFace = "D".ToUpperInvariant.Trim Or SelectedFace = "E".ToUpperInvariant.Trim Then
                    Return True
                End If
            Case "Width".ToUpperInvariant
                If SelectedFace = "B".ToUpperInvariant.Trim Or SelectedFace = "F".ToUpperInvariant.Trim Then
                    Return True
                End If
            Case "Height".ToUpperInvariant
                If SelectedFace = "A".ToUpperInvariant.Trim Or SelectedFace = "C".ToUpperInvariant.Trim Then
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Largest snap target, which is the last entry of the ascending list, rounded to 3 decimals;
    ''' returns 0 when snapping is off or there are no targets. Being Friend, it is reachable from
    ''' the drag handler that holds this form.
    ''' </summary>
    Friend Function GetMaxXSection() As Double
        If chkSnapXSection.Checked = False Then Return 0
        If XsectionList Is Nothing Then Return 0
        If XsectionList.Count > 0 Then
            Return Math.Round(XsectionList.Values(XsectionList.Count - 1), 3)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Turns a raw size NewDim, in model units, into the value to show. With snapping off it only
    ''' rounds inch values to 2 decimals. With snapping on it moves from the current text value
    ''' CurDim to the next target in the drag direction, but only once NewDim is at least as close
    ''' to that target as to CurDim; beyond the last target it returns that end target.
    ''' </summary>
    Friend Function GetNextXSection(ByVal NewDim As Double) As Double
        'Round off NewDIm From Value
        If chkSnapXSection.Checked = False Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                Return Math.Round(NewDim, 2)
            Else
                Return NewDim
            End If
        End If
        Dim CurDim As Double
        Try
            CurDim = Math.Round(EvaluateToDouble(txtFinalDimension.Text), 3)
            ' A zero request and a return to the original size pass through unsnapped.
            If Math.Round(NewDim, 3) = 0 Then Return 0
            If Math.Round(NewDim, 3) = oldDimension Then
                Return oldDimension
            End If
            ' Growing: scan upward for the first target at or above NewDim. With targets 40, 50
            ' and 63 and CurDim 45, NewDim 46 is 1 from 45 but 4 from 50, so 45 is kept; NewDim 48
            ' is 3 from 45 and 2 from 50, so 50 is returned; NewDim 70 finds none and returns 63.
            If Math.Round(NewDim - CurDim, 3) >= 0 Then
                For count As Integer = 0 To XsectionList.Count - 1
                    If Math.Round(XsectionList.Values(count), 3) >= NewDim Then

                        If Math.Abs(Math.Round(NewDim - CurDim, 3)) < Math.Abs(Math.Round(XsectionList.Values(count) - NewDim, 3)) Then
                            Return CurDim
                        Else
                            Return Math.Round(XsectionList.Values(count), 3)
                        End If
                    End If
                Next
                Return Math.Round(XsectionList.Values(XsectionList.Count - 1), 3)
            Else
                ' Shrinking mirrors the growing case, scanning downward for the first target at or
                ' below NewDim. CurDim 45 with NewDim 42 returns 40, and a value below every
                ' target returns the smallest.
                For count As Integer = XsectionList.Count - 1 To 0 Step -1
                    If Math.Round(XsectionList.Values(count), 3) <= NewDim Then
                        If Math.Abs(Math.Round(NewDim - CurDim, 3)) < Math.Abs(Math.Round(XsectionList.Values(count) - NewDim, 3)) Then
                            Return CurDim
                        Else
                            Return Math.Round(XsectionList.Values(count), 3)
                        End If
                    End If
                Next
                Return Math.Round(XsectionList.Values(0), 3)
            End If
        Catch ex As Exception
            ' Any failure, including indexing an empty target list, falls back to the unsnapped
            ' rounding.
            If LengthUnit = swLengthUnit_e.swINCHES Then
                Return Math.Round(NewDim, 2)
            Else
                Return NewDim
            End If
        End Try
    End Function

#Region "Manipulator"
    ''' <summary>
    ''' Replaces any existing manipulator with a new arrow at ManipulatorOrigin pointing along
    ''' faceNormal, with a 0.001 m starting length and no opposite arm.
    ''' </summary>
    Private Sub CreateManipulator()
        If Not swManip Is Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If
        Dim PartModelView As ModelViewManager
        PartModelView = oModelDoc.ModelViewManager

        swDragHdlr = New swArrowManipHdlr(MManifoldResize.SWApplication, oModelDoc, LengthUnit)
        swDragHdlr.objFrm = Me
        ' A new drag handler is created with each manipulator, bound to this form through objFrm.
        swManip = PartModelView.CreateManipulator(1, swDragHdlr)

        '/Define the attributes of the Dragger
        If Not swManip Is Nothing Then
            swArrow = CType(swManip.GetSpecificManipulator(), DragArrowManipulator)
            If Not swArrow Is Nothing Then
                swArrow.ShowOppositeDirection = False
                ' We have to have a value or a 0 length dragger shows up on load
                swArrow.Length = 0.001
                swArrow.Direction = faceNormal
                swArrow.LengthOppositeDirection = 0
                swArrow.Origin = ManipulatorOrigin
                swArrow.FixedLength = False
                swManip.Show(oModelDoc)
                swArrow.Update()
            End If
        End If
        PartModelView = Nothing
    End Sub
    ''' <summary>
    ''' Same construction as CreateManipulator, but with a length and direction supplied by the
    ''' caller, used when the arrow has to flip.
    ''' </summary>
    Private Sub ReCreateManipulator(ByVal NewLength As Double, ByVal NewDir As MathVector)
        If Not swManip Is Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If
        Dim PartModelView As ModelViewManager
        PartModelView = oModelDoc.ModelViewManager

        swDragHdlr = New swArrowManipHdlr(MManifoldResize.SWApplication, oModelDoc, LengthUnit)
        swDragHdlr.objFrm = Me
        swManip = PartModelView.CreateManipulator(1, swDragHdlr)

        '/Define the attributes of the Dragger
        If Not swManip Is Nothing Then
            swArrow = CType(swManip.GetSpecificManipulator(), DragArrowManipulator)
            If Not swArrow Is Nothing Then
                swArrow.ShowOppositeDirection = False
                ' We have to have a value or a 0 length dragger shows up on load
                swArrow.Length = NewLength
                swArrow.Direction = NewDir
                swArrow.LengthOppositeDirection = 0
                swArrow.Origin = ManipulatorOrigin
                swArrow.FixedLength = False
                swManip.Show(oModelDoc)
                swArrow.Update()
            End If
        End If
        PartModelView = Nothing
    End Sub
    ''' <summary>
    ''' Keeps the arrow in step with the text box. The length is the absolute delta in metres plus
    ''' 0.001, so a zero delta still shows a stub, and the direction is faceNormal, reversed when
    ''' the size shrinks. In mm with an old size of 100, text 120 gives 0.021 m along the normal and
    ''' text 90 gives 0.011 m against it.
    ''' </summary>
    Private Sub UpdateManipulatorPosition()
        Try

            If UpdateManipulator = eUpdateManip.DoNotUpdate Then Return
            Dim ManipulatorLengthDeltaValue As Double
            ManipulatorLengthDeltaValue = Math.Round(EvaluateToDouble(txtFinalDimension.Text) - oldDimension, 3)
            Dim myNewDirection As MathVector
            Dim NewLength As Double = Abs(ManipulatorLengthDeltaValue * mFactor) + 0.001
            If ManipulatorLengthDeltaValue < 0 Then
                myNewDirection = CType(faceNormal.Normalise.Scale(-1), MathVector)
            Else
                myNewDirection = CType(faceNormal.Normalise, MathVector)
            End If
            ' Directions are compared component by component to 6 decimals. If unchanged, only the
            ' length is set, unless the mode is UpdateDirectionOnly. If changed, UpdateAll
            ' rebuilds with the new length and direction, UpdateDirectionOnly rebuilds keeping the
            ' current length, and UpdateLengthOnly collapses the arrow to its 0.001 m stub.
            If Math.Round(swArrow.Direction.ArrayData(0) - myNewDirection.ArrayData(0), 6) = 0.0 And Math.Round(swArrow.Direction.ArrayData(1) - myNewDirection.ArrayData(1), 6) = 0.0 And Math.Round(swArrow.Direction.ArrayData(2) - myNewDirection.ArrayData(2), 6) = 0.0 Then
                If UpdateManipulator <> eUpdateManip.UpdateDirectionOnly Then swArrow.Length = NewLength
                swArrow.Update()
            ElseIf UpdateManipulator = eUpdateManip.UpdateAll Then
                ReCreateManipulator(NewLength, myNewDirection)
            ElseIf UpdateManipulator = eUpdateManip.UpdateDirectionOnly Then
                ReCreateManipulator(swArrow.Length, myNewDirection)
            Else
                swArrow.Length = 0.001
                swArrow.Update()
            End If


        Catch ex As Exception

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the yellow preview box from newL, newW and newH and the current text delta. For the
    ''' origin-plane faces D, A and B, the box centre is offset by the delta so the growth shows on
    ''' the selected side. Stretching a 50 mm height to 60 from face A gives Box(1) = -(30 -
    ''' 10)·0.001 = -0.02 m, so the 0.06 m box spans y -0.05 to +0.01 and face C stays in place;
    ''' from face C it stays centred at -0.03 and grows downward.
    ''' </summary>
    Private Sub DrawPreviewBody(Optional ByVal skipUpdate As Boolean = False)
        DeleteBody(PreviewBody)
        Dim Box(8) As Double
        Dim S1 As Modeler
        S1 = MManifoldResize.SWApplication.GetModeler
        ' Signed change in model units read from the text box; faces E, C and F do not use it,
        ' since centring on the new size already leaves the origin plane fixed.
        Dim manipulatorLengthDelta As Double = Math.Round(EvaluateToDouble(txtFinalDimension.Text) - oldDimension, 3)
        If DimToEdit = mDimension.Length Then
            If strSelectedFace = "E" Then
                Box(0) = (newL * mFactor) / 2       '//Up/Down direction pt from FRONT view
            Else
                Box(0) = (newL / 2 - manipulatorLengthDelta) * mFactor       '//Up/Down direction pt from FRONT view
            End If
            Box(1) = ((-newH * mFactor) / 2)  '// Left/Right direction pt from FRONT view
            Box(2) = 0  '//in/out direction pt from FRONT view
        ElseIf DimToEdit = mDimension.Width Then
            Box(0) = (newL * mFactor) / 2 ' //Up/Down direction pt from FRONT view
            Box(1) = (-newH * mFactor) / 2 '// Left/Right direction pt from FRONT view
            If strSelectedFace = "B" Then
                Box(2) = manipulatorLengthDelta * mFactor ' //in/out direction pt from FRONT view
            Else
                Box(2) = 0  '//in/out direction pt from FRONT view
            End If
        ElseIf DimToEdit = mDimension.Height Then
            Box(0) = (newL * mFactor) / 2 ' //Up/Down direction pt from FRONT view
            If strSelectedFace = "C" Then
                Box(1) = ((-newH * mFactor) / 2)  '// Left/Right direction pt from FRONT view
            Else
                Box(1) = (-(newH / 2 - manipulatorLengthDelta) * mFactor)  '// Left/Right direction pt from FRONT view
            End If
            Box(2) = 0  '//in/out direction pt from FRONT view
        End If
        Box(3) = (0)	'//Length direction dX
        Box(4) = (0)	'//Length direction dY
        Box(5) = (-1)	'//Length direction dZ
        Box(6) = newL * mFactor	'//Length of reference edge
        Box(7) = newH * mFactor	'//Width of reference edge
        Box(8) = newW * mFactor	'//Height of box

        PreviewBody = S1.CreateBodyFromBox(Box)
        If Not PreviewBody Is Nothing Then
            PreviewBody.Display2(oModelDoc, RGB(Red:=255, Green:=255, Blue:=0), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            Dim MatPropArr As Object
            MatPropArr = PreviewBody.MaterialPropertyValues2
            ' One entry of the material property array is set to 0.95, and the whole array is then
            ' assigned back to the body.
            MatPropArr(7) = 0.95
            PreviewBody.MaterialPropertyValues2 = MatPropArr
        End If
        ' UpdatePreview passes True because it redraws once itself after re-enabling graphics.
        If Not skipUpdate Then UpdatedSolidworksGraphicRedraw(oModelDoc)
        S1 = Nothing
    End Sub

    ''' <summary>
    ''' Copies the text value into the edited new dimension and redraws the preview with graphics
    ''' updating suspended, so the hide and the rebuild show as one redraw. A failed parse or draw
    ''' is swallowed, but updating is still switched back on.
    ''' </summary>
    Private Sub UpdatePreview()
        If UpdateDisplay Then oModelDoc.ActiveView.EnableGraphicsUpdate = False

        Try
            If DimToEdit = mDimension.Length Then
                newL = EvaluateToDouble(txtFinalDimension.Text)
            ElseIf DimToEdit = mDimension.Width Then
                newW = EvaluateToDouble(txtFinalDimension.Text)
            ElseIf DimToEdit = mDimension.Height Then
                newH = EvaluateToDouble(txtFinalDimension.Text)
            End If
            DrawPreviewBody(True)
        Catch ex As Exception

        End Try

        If UpdateDisplay Then oModelDoc.ActiveView.EnableGraphicsUpdate = True
        If UpdateDisplay Then UpdatedSolidworksGraphicRedraw(oModelDoc)

    End Sub
    ''' <summary>
    ''' Hides a body and clears the caller's reference through ByRef; temporary bodies are hidden
    ''' from the document, others with HideBody. A Nothing body is ignored.
    ''' </summary>
    Private Sub DeleteBody(ByRef oBody As Body2)
        If oBody Is Nothing = False Then
            If oBody.IsTemporaryBody = True Then
                oBody.Hide(oModelDoc)
            Else
                oBody.HideBody(True)
            End If
            oBody = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Applies the new size and the dependent moves inside one undo record named from the
    ''' StretchBlock resource. The feature tree, graphics and display of added items are switched
    ''' off first and restored at the end even after a failure, because the exception is caught and
    ''' shown. Cavities and engravings are relocated only when UpdateBlockSize reports success.
    ''' </summary>
    Private Sub UpdateBlock()

        Me.Cursor = Cursors.WaitCursor
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        oModelDoc.FeatureManager.EnableFeatureTree = False
        oModelDoc.FeatureManager.EnableFeatureTreeWindow = False
        oModelDoc.ActiveView.EnableGraphicsUpdate = False
        ' Items created while these two settings hold go into the model without being displayed;
        ' both are reverted after the rebuild.
        oModelDoc.SetAddToDB(True)
        oModelDoc.SetDisplayWhenAdded(False)

        oModelDoc.Extension.StartRecordingUndoObject()

        Try
            If UpdateBlockSize(newL, newW, newH) Then
                bBlockSizeUpdated = True
                RelocateCavitiesV2()
                Try
                    ' Document events are attached only around the engraving relocation and
                    ' detached in Finally, so a failure cannot leave them attached.
                    oUtil.AttachSWEvents(oModelDoc, CType(swAttachSWEvents_e.ATTACH_MODELDOC, Short))
                    RelocateUnAttachedEngarving(MManifoldResize.SWApplication, oModelDoc, LengthUnit)
                Catch ex As Exception

                Finally
                    oUtil.AttachSWEvents(oModelDoc, CType(swAttachSWEvents_e.DETACH_MODELDOC, Short))
                End Try

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        oModelDoc.EditRebuild3()
        ' In virtual mode the record is closed with FinishRecordingUndoObject2 and the undo list
        ' is then cleared; otherwise the record is kept and each feature collected in
        ' changedFeatures is recoloured.
        If VESTReadCavityData985.Extensions.classes.LayoutVariables.IsVirtualMode(MManifoldResize.SWApplication, oModelDoc, False) Then
            oModelDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("StretchBlock"), True)
            oModelDoc.ClearUndoList()
        Else
            oModelDoc.Extension.FinishRecordingUndoObject(resManager.GetString("StretchBlock"))
            Try
                Dim cColoring As New VESTColorCavity985.Coloring(MManifoldResize.SWApplication, oModelDoc, LengthUnit)

                If Not changedFeatures Is Nothing And changedFeatures.Count > 0 Then
                    For Each FeatureName In changedFeatures
                        Dim oFeature As Feature
                        Try
                            oFeature = CObj(oModelDoc).FeatureByName(FeatureName)
                            cColoring.ColorCavityWithCavityObject(oFeature, "", Nothing, Nothing, True)
                        Catch ex As Exception
                            My.Application.Log.WriteEntry("Unable to fing feature by name")
                        End Try

                    Next
                    ' The set is dropped after recolouring; the dialog closes after OK, so it is
                    ' filled only once.
                    changedFeatures = Nothing
                End If
                cColoring = Nothing
            Catch ex As Exception

            End Try
        End If

        oModelDoc.SetDisplayWhenAdded(True)
        oModelDoc.SetAddToDB(False)
        oModelDoc.FeatureManager.EnableFeatureTree = True
        oModelDoc.FeatureManager.EnableFeatureTreeWindow = True
        oModelDoc.ActiveView.EnableGraphicsUpdate = True
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = True

    End Sub

    ''' <summary>
    ''' Writes the new size into the block's driving dimensions. Values are converted to metres with
    ''' 6-decimal rounding; the parameters shadow the fields, so newL, newW and newH stay in model
    ''' units for the relocation. It refuses sizes above the metre limits tested here and returns
    ''' False when the part has no sketch. When a sketch exists but the component attribute check
    ''' fails, it changes nothing and returns True.
    ''' </summary>
    Private Function UpdateBlockSize(ByVal newL As Double, ByVal newW As Double, ByVal newH As Double) As Boolean
        newL = Math.Round(newL * mFactor, 6)
        newW = Math.Round(newW * mFactor, 6)
        newH = Math.Round(newH * mFactor, 6)
        If newH > 999999 Then
            MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        ElseIf newW > 99999 Then
            MsgBox(resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        ElseIf newL > 999999 Then
            MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        ElseIf FManifoldResize.IsSomeSketchExistsInPart(oModelDoc) Then
            If FManifoldResize.IsPartComponentDefAttributExist(oModelDoc) Then
                Dim swBlockAttributes As SolidWorks.Interop.sldworks.Attribute
                Dim swDimension As Dimension
                Dim swBlockAttributeFeature As Feature = CObj(oModelDoc).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
                If swBlockAttributeFeature Is Nothing Then
                    swBlockAttributeFeature = CObj(oModelDoc).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
                End If
                swBlockAttributes = swBlockAttributeFeature.GetSpecificFeature2
                Dim strLengthDimName, strHeightDimName, strWidthDimName As String
                Dim index As Integer
                Dim vDimNameParts As Object
                Dim strPartTitle As String = oModelDoc.GetTitle
                ' Each stored name is split on @. With three or more parts, the last part is
                ' replaced by the current document title, so D1@Sketch1@Old becomes
                ' D1@Sketch1@New; empty names and names with fewer parts are used as stored.
                strLengthDimName = CType(swBlockAttributes.GetParameter("BlockLength"), Parameter).GetStringValue
                If strLengthDimName <> "" Then
                    vDimNameParts = Split(strLengthDimName, "@")
                    If UBound(vDimNameParts) > 1 Then
                        strLengthDimName = vDimNameParts(0) & "@"
                        For index = 1 To UBound(vDimNameParts) - 1
                            strLengthDimName = strLengthDimName & vDimNameParts(index) & "@"
                        Next
                        strLengthDimName &= strPartTitle
                    End If
                End If
                strWidthDimName = CType(swBlockAttributes.GetParameter("BlockWidth"), Parameter).GetStringValue
                If strWidthDimName <> "" Then
                    vDimNameParts = Split(strWidthDimName, "@")
                    If UBound(vDimNameParts) > 1 Then
                        strWidthDimName = vDimNameParts(0) & "@"
                        For index = 1 To UBound(vDimNameParts) - 1
                            strWidthDimName = strWidthDimName & vDimNameParts(index) & "@"
                        Next
                        strWidthDimName &= strPartTitle
                    End If
                End If
                strHeightDimName = CType(swBlockAttributes.GetParameter("BlockHeight"), Parameter).GetStringValue
                If strHeightDimName <> "" Then
                    vDimNameParts = Split(strHeightDimName, "@")
                    If UBound(vDimNameParts) > 1 Then
                        strHeightDimName = vDimNameParts(0) & "@"
                        For index = 1 To UBound(vDimNameParts) - 1
                            strHeightDimName = strHeightDimName & vDimNameParts(index) & "@"
                        Next
                        strHeightDimName &= strPartTitle
                    End If
                End If
                ' A dimension that cannot be found is skipped silently. A non-zero status from
                ' SetSystemValue3 in this configuration aborts with a message, leaving any
                ' dimensions already written changed.
                swDimension = oModelDoc.Parameter(strLengthDimName)
                If Not swDimension Is Nothing AndAlso swDimension.SetSystemValue3(newL, swInConfigurationOpts_e.swThisConfiguration, "") <> 0 Then
                    MsgBox(resManager.GetString("ErrorWhileUpdatingBlock") & " " & resManager.GetString("Length"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Return False
                End If
                swDimension = oModelDoc.Parameter(strWidthDimName)
                If Not swDimension Is Nothing AndAlso swDimension.SetSystemValue3(newW, swInConfigurationOpts_e.swThisConfiguration, "") <> 0 Then
                    MsgBox(resManager.GetString("ErrorWhileUpdatingBlock") & " " & resManager.GetString("Width"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Return False
                End If
                swDimension = oModelDoc.Parameter(strHeightDimName)
                If Not swDimension Is Nothing AndAlso swDimension.SetSystemValue3(newH, swInConfigurationOpts_e.swThisConfiguration, "") <> 0 Then
                    MsgBox(resManager.GetString("ErrorWhileUpdatingBlock") & " " & resManager.GetString("Height"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Return False
                End If
                ' The rebuilt names are stored back, so the attribute matches the current document
                ' title.
                SetBlockValueinAttribute(strLengthDimName, strHeightDimName, strWidthDimName)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Moves cavity centres after the block changes so they keep their distance from the face
    ''' opposite the selected one. Cavities are read through GetCavitiesOnlyCollection in inches.
    ''' Any non-virtual cavity below version 2 stops the pass with a message, leaving earlier
    ''' cavities already moved.
    ''' </summary>
    Private Sub RelocateCavities()

        Dim dDeltaL, dDeltaH, dDeltaW As Double
        Dim myCavityData As classes.CavityData
        Dim newLocationPoint(2) As Double

        ' Signed size changes in model units; only the edited axis is non-zero, because the other
        ' new values equal the old ones.
        dDeltaH = CType(newH - oldH, Double)
        dDeltaL = CType(newL - oldL, Double)
        dDeltaW = CType(newW - oldW, Double)

        Dim LayoutVariables As New classes.LayoutVariables(MManifoldResize.SWApplication, oModelDoc)

        Dim CavityCollection As Collection = LayoutVariables.GetCavitiesOnlyCollection(MManifoldResize.SWApplication, oModelDoc, swLengthUnit_e.swINCHES, False)

        Dim CenterPt As MathPoint

        For Each myCavityData In CavityCollection
            If myCavityData.PrepareCavityForRead Then
                If myCavityData.IsVirtual = False Then
                    If CType(myCavityData.CavityVersion, Double) < 2 Then
                        MsgBox(resManager.GetString("OldVersionCavities") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If
                End If

                ' Undercut and O-ring cavities are neither moved nor re-depthed here.
                If UCaseN(myCavityData.CavityType.Trim) = "UNDERCUT" Or UCaseN(myCavityData.CavityType.Trim) = "ORING" Then
                    Continue For
                End If

                Dim strApparentFace As String = strSelectedFace
                If Not "A B C D E F".Contains(strApparentFace) Then Continue For

                ' Non-virtual cavities on either face of the stretched axis stay put; virtual ones
                ' there are processed only when they lie on the far face C, F or E.
                If strApparentFace = "A" Or strApparentFace = "C" Then
                    If (myCavityData.ApparentFaceLocation = "A" Or myCavityData.ApparentFaceLocation = "C") And myCavityData.IsVirtual = False Then
                        Continue For
                    End If
                    If myCavityData.ApparentFaceLocation <> "C" And myCavityData.IsVirtual = True Then
                        Continue For
                    End If
                ElseIf strApparentFace = "B" Or strApparentFace = "F" Then
                    If (myCavityData.ApparentFaceLocation = "B" Or myCavityData.ApparentFaceLocation = "F") And myCavityData.IsVirtual = False Then
                        Continue For
                    End If
                    If myCavityData.ApparentFaceLocation <> "F" And myCavityData.IsVirtual = True Then
                        Continue For
                    End If
                ElseIf strApparentFace = "D" Or strApparentFace = "E" Then
                    If (myCavityData.ApparentFaceLocation = "D" Or myCavityData.ApparentFaceLocation = "E") And myCavityData.IsVirtual = False Then
                        Continue For
                    End If
                    If myCavityData.ApparentFaceLocation <> "E" And myCavityData.IsVirtual = True Then
                        Continue For
                    End If
                End If

                ' Only stand-alone cavities and footprint parents (CavityID equal to FootPrintID)
                ' are moved; other footprint members only get the depth step below.
                If myCavityData.FootPrintID = "" Or myCavityData.CavityID = myCavityData.FootPrintID Then
                    myCavityData.CavityCenterModelCord(CenterPt)
                    ' Stretching from A keeps each cavity's distance to face C, so centres shift
                    ' by -ΔH; a virtual cavity on C is shifted the same way when C is selected.
                    If strApparentFace = "A" Then
                        newLocationPoint(1) = CenterPt.ArrayData(1) - (dDeltaH * mFactor)
                    Else
                        newLocationPoint(1) = CenterPt.ArrayData(1)
                    End If

                    If strApparentFace = "C" And myCavityData.IsVirtual = True Then
                        If myCavityData.ApparentFaceLocation = "C" Then
                            newLocationPoint(1) = newLocationPoint(1) - (dDeltaH * mFactor)
                        End If
                    End If

                    ' A side-face cavity pushed outside the new height is pulled back inside by
                    ' half of Circle0Dia plus 0.0001 m. In mm with newH 40 and diameter 10, a
                    ' centre at y = -0.045 becomes -(40 - 5)·0.001 + 0.0001 = -0.0349, and one
                    ' above y = 0 becomes -0.0051.
                    If (strApparentFace = "A" Or strApparentFace = "C") Then
                        If (myCavityData.ApparentFaceLocation <> "A" And myCavityData.ApparentFaceLocation <> "C") Then
                            If newLocationPoint(1) * -1 > newH * mFactor Then
                                newLocationPoint(1) = -(newH - (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double))) * mFactor + 0.0001
                            ElseIf newLocationPoint(1) * -1 < 0 Then
                                newLocationPoint(1) = -(CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double)) * mFactor - 0.0001
                            End If
                        End If
                    End If

                    ' Length works the same way on X, but D sits on x = 0 and the far face on x =
                    ' L, so centres move by +ΔL and are clamped to 0..newL.
                    If strApparentFace = "D" Then
                        newLocationPoint(0) = CenterPt.ArrayData(0) + (dDeltaL * mFactor)
                    Else
                        newLocationPoint(0) = CenterPt.ArrayData(0)
                    End If

                    If strApparentFace = "E" And myCavityData.IsVirtual = True Then
                        If myCavityData.ApparentFaceLocation = "E" Then
                            newLocationPoint(0) = newLocationPoint(0) + (dDeltaL * mFactor)
                        End If
                    End If

                    If strApparentFace = "D" Or strApparentFace = "E" Then
                        If (myCavityData.ApparentFaceLocation <> "D" And myCavityData.ApparentFaceLocation <> "E") Then
                            If newLocationPoint(0) > newL * mFactor Then
                                newLocationPoint(0) = (newL - (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double))) * mFactor - 0.0001
                            ElseIf newLocationPoint(0) < 0 Then
                                newLocationPoint(0) = (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double)) * mFactor + 0.0001
                            End If
                        End If
                    End If

                    ' Width mirrors height on Z: from B, centres move by -ΔW and are clamped to
                    ' -newW..0.
                    If strApparentFace = "B" Then
                        newLocationPoint(2) = CenterPt.ArrayData(2) - (dDeltaW * mFactor)
                    Else
                        newLocationPoint(2) = CenterPt.ArrayData(2)
                    End If

                    If strApparentFace = "F" And myCavityData.IsVirtual = True Then
                        If myCavityData.ApparentFaceLocation = "F" Then
                            newLocationPoint(2) = newLocationPoint(2) - (dDeltaW * mFactor)
                        End If
                    End If

                    If strApparentFace = "B" Or strApparentFace = "F" Then
                        If (myCavityData.ApparentFaceLocation <> "B" And myCavityData.ApparentFaceLocation <> "F") Then
                            If newLocationPoint(2) * -1 > newW * mFactor Then
                                newLocationPoint(2) = -(newW - (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double))) * mFactor + 0.0001
                            ElseIf newLocationPoint(2) * -1 < 0 Then
                                newLocationPoint(2) = -(CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double)) * mFactor - 0.0001
                            End If
                        End If
                    End If

                    ' Each coordinate is rounded to the location precision in model units and
                    ' converted back to metres; in mm with 2 decimals, 0.0123456 becomes 0.01235.
                    Try
                        newLocationPoint(0) = CType(Math.Round(newLocationPoint(0) / mFactor, nDecimalLocation) * mFactor, Double)
                        newLocationPoint(1) = CType(Math.Round(newLocationPoint(1) / mFactor, nDecimalLocation) * mFactor, Double)
                        newLocationPoint(2) = CType(Math.Round(newLocationPoint(2) / mFactor, nDecimalLocation) * mFactor, Double)
                    Catch ex As Exception

                    End Try

                    CenterPt = swMathUtil.CreatePoint(newLocationPoint)
                    myCavityData.MoveCavity(CenterPt, False)
                End If
                ' Depth is adjusted for every cavity that passed the filters, whether or not it
                ' moved.
                UpdateCavityForDrillDepth(myCavityData, dDeltaH, dDeltaL, dDeltaW, Nothing, Nothing)
            End If
            myCavityData = Nothing
        Next

        CenterPt = Nothing
        myCavityData = Nothing
        CavityCollection = Nothing
    End Sub
    ''' <summary>
    ''' Virtual, inactive, non-slot cavities whose depth was changed; UpdateCavityForDrillDepth
    ''' fills it, and the end of RelocateCavitiesV2 processes it. btnOK creates it, and while it is
    ''' Nothing nothing is recorded.
    ''' </summary>
    Private oSuppressedCavityColl As Dictionary(Of String, Feature)
    ''' <summary>
    ''' Inactive non-virtual footprint features met during relocation, keyed by feature name so each
    ''' appears once; RelocateCavitiesV2 unsuppresses them and then suppresses them again as a
    ''' batch.
    ''' </summary>
    Private oSuppressedInclinedFPParentColl As Dictionary(Of String, Feature)

    ''' <summary>
    ''' Relocation pass run by UpdateBlock after the size change. For each cavity it uses the
    ''' selected face and the cavity's ApparentFaceLocation to decide whether to skip it, move its
    ''' centre, adjust its depth, or record it for suppression handling; afterwards suppressed
    ''' virtual cavities and inactive footprint features are restored. Centres keep their distance
    ''' to the face opposite the selected one, so only selecting A, D or B shifts ordinary cavities,
    ''' while C, E or F shift only virtual cavities on that face.
    ''' </summary>
    Private Sub RelocateCavitiesV2()

        Dim dDeltaL, dDeltaH, dDeltaW As Double
        Dim myCavityData As classes.CavityData
        Dim newLocationPoint(2) As Double

        dDeltaH = CType(newH - oldH, Double)
        dDeltaL = CType(newL - oldL, Double)
        dDeltaW = CType(newW - oldW, Double)
        Dim LayoutVariables As New classes.LayoutVariables(MManifoldResize.SWApplication, oModelDoc)

        Dim CavityCollection As Collection
        ' Reads every cavity in the part's unit, together with the emboss text collection that is
        ' passed to each MoveCavityStretchAndModifyBlock call.
        CavityCollection = LayoutVariables.GetAllCavityDataCollection(MManifoldResize.SWApplication, MManifoldResize.SWApplication.ActiveDoc, LengthUnit)
        Dim AdvanceHoleFootPrintColl As New Collection

        Dim CenterPt As MathPoint

        Dim EmbossTextColl As New Collection
        EmbossTextColl = LayoutVariables.GetEmbossTextCollection(MManifoldResize.SWApplication, MManifoldResize.SWApplication.ActiveDoc, LengthUnit)

        For Each myCavityData In CavityCollection
            If myCavityData.PrepareCavityForRead Then
                If UCaseN(myCavityData.CavityType.Trim) <> "UNDERCUT" And UCaseN(myCavityData.CavityType.Trim) <> "ORING" Then
                    ' Virtual slots are re-read from their feature with metre units before use.
                    If UCaseN(myCavityData.CavityType.Trim) = "SLOT" Then
                        If myCavityData.IsVirtual Then
                            Dim strFeatureName As String = myCavityData.swFeature.Name
                            Dim myfeature As Feature = MManifoldResize.SWApplication.ActiveDoc.FeatureByName(strFeatureName)

                            myCavityData = New VESTReadCavityData985.Extensions.classes.CavityData(MManifoldResize.SWApplication, myfeature, Nothing, swLengthUnit_e.swMETER)
                        End If
                    End If
                    If "A B C D E F".Contains(strSelectedFace) Then

                        If myCavityData.ApparentFaceLocation.ToUpperInvariant = strSelectedFace.ToUpperInvariant And myCavityData.IsFootPrint And myCavityData.IsAdvanceHoleCavity Then
                            AdvanceHoleFootPrintColl.Add(myCavityData)
                        End If

                        ' Non-virtual cavities on the face opposite a selected A, B or D are
                        ' skipped; those that are inactive footprint parents are first recorded
                        ' for the unsuppress/suppress pass.
                        If strSelectedFace = "A" And myCavityData.ApparentFaceLocation = "C" And myCavityData.IsVirtual = False Then
                            If (myCavityData.IsFootPrint And myCavityData.CavityID = myCavityData.FootPrintID) AndAlso Not myCavityData.IsActiveCavity Then
                                Dim myFeat As Feature = CObj(oModelDoc).FeatureByName(myCavityData.swFeature.Name)
                                Try
                                    If Not oSuppressedInclinedFPParentColl Is Nothing Then
                                        If oSuppressedInclinedFPParentColl.ContainsKey(myFeat.Name) Then
                                        Else
                                            oSuppressedInclinedFPParentColl.Add(myFeat.Name, myFeat)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            Continue For

                        ElseIf strSelectedFace = "B" And myCavityData.ApparentFaceLocation = "F" And myCavityData.IsVirtual = False Then
                            If (myCavityData.IsFootPrint And myCavityData.CavityID = myCavityData.FootPrintID) AndAlso Not myCavityData.IsActiveCavity Then
                                Dim myFeat As Feature = CObj(oModelDoc).FeatureByName(myCavityData.swFeature.Name)
                                Try
                                    If Not oSuppressedInclinedFPParentColl Is Nothing Then
                                        If oSuppressedInclinedFPParentColl.ContainsKey(myFeat.Name) Then
                                        Else
                                            oSuppressedInclinedFPParentColl.Add(myFeat.Name, myFeat)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            Continue For
                        ElseIf strSelectedFace = "C" And myCavityData.ApparentFaceLocation = "A" Then
                            ' With C, E or F selected, cavities on the opposite origin face are
                            ' skipped, whether virtual or not.
                            Continue For
                        ElseIf strSelectedFace = "D" And myCavityData.ApparentFaceLocation = "E" And myCavityData.IsVirtual = False Then

                            If (myCavityData.IsFootPrint And myCavityData.CavityID = myCavityData.FootPrintID) AndAlso Not myCavityData.IsActiveCavity Then
                                Dim myFeat As Feature = CObj(oModelDoc).FeatureByName(myCavityData.swFeature.Name)
                                Try
                                    If Not oSuppressedInclinedFPParentColl Is Nothing Then
                                        If oSuppressedInclinedFPParentColl.ContainsKey(myFeat.Name) Then
                                        Else
                                            oSuppressedInclinedFPParentColl.Add(myFeat.Name, myFeat)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            Continue For
                        ElseIf (strSelectedFace = "E" And myCavityData.ApparentFaceLocation = "D") Or (strSelectedFace = "F" And myCavityData.ApparentFaceLocation = "B") Then
                            ' Cavities that reach the Else below are positioned only if they are
                            ' stand-alone or footprint parents.
                            Continue For
                        Else
                            ' Stand-alone cavities and footprint parents are positioned; other
                            ' footprint members go straight to the depth step in the Else branch.
                            If Not myCavityData.IsFootPrint Or myCavityData.CavityID = myCavityData.FootPrintID Then
                                Dim IsCenterPtUpdated As Boolean = False
                                ' An inactive non-virtual footprint takes its centre from its
                                ' parent cavity instead of its own model coordinates.
                                If myCavityData.IsFootPrint And Not myCavityData.IsActiveCavity And Not myCavityData.IsVirtual Then
                                    myCavityData.GetParentCavityCenterPointV1(MManifoldResize.SWApplication, CenterPt)
                                Else
                                    myCavityData.CavityCenterModelCord(CenterPt)
                                End If


                                ' IsCenterPtUpdated records whether any shift or clamp happened;
                                ' cavities whose centre did not change are not moved later.
                                If strSelectedFace = "A" And myCavityData.ApparentFaceLocation <> "A" Then
                                    newLocationPoint(1) = CenterPt.ArrayData(1) - (dDeltaH * mFactor)
                                    IsCenterPtUpdated = True
                                Else
                                    newLocationPoint(1) = CenterPt.ArrayData(1)
                                End If

                                ' A virtual cavity on the moving face C follows it by -ΔH, unless
                                ' Free1 holds the CavityID of a footprint cavity in the
                                ' collection.
                                If strSelectedFace = "C" And myCavityData.IsVirtual = True Then
                                    If myCavityData.ApparentFaceLocation = "C" Then
                                        If myCavityData.Free1 = "" OrElse Not isParentCavityFootprint(myCavityData.Free1, CavityCollection) Then
                                            newLocationPoint(1) = newLocationPoint(1) - (dDeltaH * mFactor)
                                            IsCenterPtUpdated = True
                                        End If
                                    End If
                                End If

                                ' Same clamp as in RelocateCavities: a side-face centre outside
                                ' -newH..0 is brought inside by half of Circle0Dia plus 0.0001 m.
                                If (strSelectedFace = "A" Or strSelectedFace = "C") Then
                                    If (myCavityData.ApparentFaceLocation <> "A" And myCavityData.ApparentFaceLocation <> "C") Then
                                        If newLocationPoint(1) * -1 > newH * mFactor Then
                                            newLocationPoint(1) = -(newH - (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double))) * mFactor + 0.0001
                                            IsCenterPtUpdated = True
                                        ElseIf newLocationPoint(1) * -1 < 0 Then
                                            newLocationPoint(1) = -(CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double)) * mFactor - 0.0001
                                            IsCenterPtUpdated = True
                                        End If
                                    End If
                                End If

                                ' Length axis: selecting D shifts cavities not on D by +ΔL, a
                                ' virtual cavity on E follows E unless Free1 ties it to a
                                ' footprint, and side-face centres are then clamped to 0..newL.
                                If strSelectedFace = "D" And myCavityData.ApparentFaceLocation <> "D" Then
                                    newLocationPoint(0) = CenterPt.ArrayData(0) + (dDeltaL * mFactor)
                                    IsCenterPtUpdated = True
                                Else
                                    newLocationPoint(0) = CenterPt.ArrayData(0)
                                End If

                                If strSelectedFace = "E" And myCavityData.IsVirtual = True Then
                                    If myCavityData.ApparentFaceLocation = "E" Then
                                        If myCavityData.Free1 = "" OrElse Not isParentCavityFootprint(myCavityData.Free1, CavityCollection) Then
                                            newLocationPoint(0) = newLocationPoint(0) + (dDeltaL * mFactor)
                                            IsCenterPtUpdated = True
                                        End If
                                    End If
                                End If

                                If (strSelectedFace = "D" Or strSelectedFace = "E") Then
                                    If (myCavityData.ApparentFaceLocation <> "D" And myCavityData.ApparentFaceLocation <> "E") Then
                                        If newLocationPoint(0) > newL * mFactor Then
                                            newLocationPoint(0) = (newL - (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double))) * mFactor - 0.0001
                                            IsCenterPtUpdated = True
                                        ElseIf newLocationPoint(0) < 0 Then
                                            newLocationPoint(0) = (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double)) * mFactor + 0.0001
                                            IsCenterPtUpdated = True
                                        End If
                                    End If
                                End If

                                ' Width axis: selecting B shifts cavities not on B by -ΔW, virtual
                                ' cavities on F follow F under the same Free1 rule, and side-face
                                ' centres are clamped to -newW..0.
                                If strSelectedFace = "B" And myCavityData.ApparentFaceLocation <> "B" Then
                                    newLocationPoint(2) = CenterPt.ArrayData(2) - (dDeltaW * mFactor)
                                    IsCenterPtUpdated = True
                                Else
                                    newLocationPoint(2) = CenterPt.ArrayData(2)
                                End If

                                If strSelectedFace = "F" And myCavityData.IsVirtual = True Then
                                    If myCavityData.ApparentFaceLocation = "F" Then
                                        If myCavityData.Free1 = "" OrElse Not isParentCavityFootprint(myCavityData.Free1, CavityCollection) Then
                                            newLocationPoint(2) = newLocationPoint(2) - (dDeltaW * mFactor)
                                            IsCenterPtUpdated = True
                                        End If
                                    End If
                                End If

                                If (strSelectedFace = "B" Or strSelectedFace = "F") Then
                                    If (myCavityData.ApparentFaceLocation <> "B" And myCavityData.ApparentFaceLocation <> "F") Then
                                        If newLocationPoint(2) * -1 > newW * mFactor Then
                                            newLocationPoint(2) = -(newW - (CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double))) * mFactor + 0.0001
                                            IsCenterPtUpdated = True
                                        ElseIf newLocationPoint(2) * -1 < 0 Then
                                            newLocationPoint(2) = -(CType(evaluateCircleDia(myCavityData.Circle0Dia) * 0.5, Double)) * mFactor - 0.0001
                                            IsCenterPtUpdated = True
                                        End If
                                    End If
                                End If
                                ' Rounds the two in-face coordinates to the location precision in
                                ' model units; the coordinate along the cavity face's own normal
                                ' is only divided and multiplied back, so it keeps full precision.
                                ' For a face-A cavity in mm with 2 decimals, x 0.0123456 becomes
                                ' 0.01235, while y stays as computed.
                                Try
                                    If (myCavityData.ApparentFaceLocation.ToUpperInvariant = "A".ToUpperInvariant) Or (myCavityData.ApparentFaceLocation.ToUpperInvariant = "C".ToUpperInvariant) Then
                                        newLocationPoint(0) = Math.Round(newLocationPoint(0) / mFactor, nDecimalLocation) * mFactor
                                        newLocationPoint(1) = newLocationPoint(1) / mFactor * mFactor
                                        newLocationPoint(2) = Math.Round(newLocationPoint(2) / mFactor, nDecimalLocation) * mFactor
                                    ElseIf (myCavityData.ApparentFaceLocation.ToUpperInvariant = "B".ToUpperInvariant) Or (myCavityData.ApparentFaceLocation.ToUpperInvariant = "F".ToUpperInvariant) Then
                                        newLocationPoint(0) = Math.Round(newLocationPoint(0) / mFactor, nDecimalLocation) * mFactor
                                        newLocationPoint(1) = Math.Round(newLocationPoint(1) / mFactor, nDecimalLocation) * mFactor
                                        newLocationPoint(2) = newLocationPoint(2) / mFactor * mFactor
                                    ElseIf (myCavityData.ApparentFaceLocation.ToUpperInvariant = "D".ToUpperInvariant) Or (myCavityData.ApparentFaceLocation.ToUpperInvariant = "E".ToUpperInvariant) Then
                                        newLocationPoint(0) = newLocationPoint(0) / mFactor * mFactor
                                        newLocationPoint(1) = Math.Round(newLocationPoint(1) / mFactor, nDecimalLocation) * mFactor
                                        newLocationPoint(2) = Math.Round(newLocationPoint(2) / mFactor, nDecimalLocation) * mFactor
                                    End If
                                Catch ex As Exception

                                End Try

                                CenterPt = swMathUtil.CreatePoint(newLocationPoint)
                                ' Virtual non-footprint cavities have their depth adjusted first
                                ' with the new centre, and a depth update recreates them there.
                                ' They are moved here only when Free1 is empty, the depth step
                                ' changed nothing and the centre changed.
                                If myCavityData.IsVirtual And Not myCavityData.IsFootPrint Then
                                    Dim CavityDepthUpdated As Boolean = False
                                    UpdateCavityForDrillDepth(myCavityData, dDeltaH, dDeltaL, dDeltaW, CenterPt, CavityDepthUpdated)
                                    If myCavityData.Free1 = "" AndAlso Not CavityDepthUpdated And IsCenterPtUpdated Then
                                        myCavityData.MoveCavityStretchAndModifyBlock(CenterPt, EmbossTextColl, False)
                                    End If
                                Else
                                    ' Other cavities move only when Free1 is empty and the centre
                                    ' changed, and the moved feature is recorded for recolouring;
                                    ' the depth step then runs without a new centre.
                                    If myCavityData.Free1 = "" Then
                                        If IsCenterPtUpdated Then
                                            myCavityData.MoveCavityStretchAndModifyBlock(CenterPt, EmbossTextColl, False)
                                            changedFeatures.Add(myCavityData.swFeature.Name)
                                        End If
                                        ' Inactive non-virtual footprints are also recorded for
                                        ' the unsuppress/suppress pass.
                                        If myCavityData.IsVirtual = False And myCavityData.IsFootPrint AndAlso Not myCavityData.IsActiveCavity Then
                                            Dim myFeat As Feature = CObj(oModelDoc).FeatureByName(myCavityData.swFeature.Name)
                                            Try
                                                If Not oSuppressedInclinedFPParentColl Is Nothing Then
                                                    If oSuppressedInclinedFPParentColl.ContainsKey(myFeat.Name) Then
                                                    Else
                                                        oSuppressedInclinedFPParentColl.Add(myFeat.Name, myFeat)
                                                    End If
                                                End If
                                            Catch ex As Exception

                                            End Try

                                        End If
                                    End If
                                    UpdateCavityForDrillDepth(myCavityData, dDeltaH, dDeltaL, dDeltaW, Nothing, Nothing)
                                End If
                                CenterPt = Nothing
                            Else
                                ' Footprint members that are not parents only have their depth
                                ' adjusted.
                                UpdateCavityForDrillDepth(myCavityData, dDeltaH, dDeltaL, dDeltaW, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
                ' Graphics updating is switched off again after each prepared cavity, so later
                ' cavities are processed with redraw off whatever the cavity calls left set.
                oModelDoc.ActiveView.EnableGraphicsUpdate = False
            End If
        Next

        Try

            ' Restores suppressed virtual cavities whose depth changed. For a footprint member,
            ' IsWholeFootprintSuppressed decides whether the whole footprint is suppressed, and
            ' later members of a footprint already found so are skipped. A feature whose returned
            ' state reads not suppressed is passed to SuppressUnSuppressCavityOrFP with that flag.
            If Not oSuppressedCavityColl Is Nothing AndAlso oSuppressedCavityColl.Count > 0 Then
                Dim SuppressedCavity2Unsuppress As New Collection
                Try
                    For Each cavitykey As String In oSuppressedCavityColl.Keys
                        Dim cavityFeature As Feature = CObj(oModelDoc).FeatureByName(cavitykey)
                        If Not cavityFeature Is Nothing Then
                            Dim oSuppressedCavityData As New classes.CavityData(MManifoldResize.SWApplication, cavityFeature, Nothing, LengthUnit)
                            Dim fpID As String = ""
                            If oSuppressedCavityData.PrepareCavityForRead AndAlso oSuppressedCavityData.IsFootPrint Then
                                fpID = oSuppressedCavityData.FootPrintID
                            End If

                            If fpID = "" OrElse Not SuppressedCavity2Unsuppress.Contains(fpID) Then
                                '/////Check the entire manifold
                                Dim blnIsManifoldSuppressed As Boolean = fpID <> "" AndAlso IsWholeFootprintSuppressed(MManifoldResize.SWApplication, LengthUnit, cavityFeature, oSuppressedCavityColl)
                                If blnIsManifoldSuppressed Then
                                    SuppressedCavity2Unsuppress.Add(fpID, fpID)
                                End If

                                Try
                                    Dim vSuppressedStates As Object = cavityFeature.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, MManifoldResize.SWApplication.ActiveDoc.GetConfigurationNames)
                                    ' IsSuppressed2 returns one state per named configuration;
                                    ' only the last entry is tested.
                                    If vSuppressedStates(UBound(vSuppressedStates)) = False Then
                                        LayoutVariables.SuppressUnSuppressCavityOrFP(MManifoldResize.SWApplication, cavityFeature, blnIsManifoldSuppressed)
                                    End If
                                Catch ex As Exception

                                End Try

                            End If


                        End If
                    Next

                Finally
                    SuppressedCavity2Unsuppress = Nothing
                    oSuppressedCavityColl = Nothing
                End Try

            End If

            ' All recorded footprint features are selected together, with Select2 appending, and
            ' unsuppressed in one call; they are then selected again and suppressed in one call,
            ' so the batch ends in the suppressed state.
            If Not oSuppressedInclinedFPParentColl Is Nothing AndAlso oSuppressedInclinedFPParentColl.Count > 0 Then

                For Each cavitykey As String In oSuppressedInclinedFPParentColl.Keys
                    Dim cavityFeature As Feature = CObj(oModelDoc).FeatureByName(cavitykey)
                    If Not cavityFeature Is Nothing Then
                        Try
                            cavityFeature.Select2(True, 0)
                        Catch ex As Exception

                        End Try
                    End If
                Next
                oModelDoc.EditUnsuppress2()
            End If
            If Not oSuppressedInclinedFPParentColl Is Nothing AndAlso oSuppressedInclinedFPParentColl.Count > 0 Then
                Try
                    For Each cavitykey As String In oSuppressedInclinedFPParentColl.Keys
                        Dim cavityFeature As Feature = CObj(oModelDoc).FeatureByName(cavitykey)
                        If Not cavityFeature Is Nothing Then
                            Try
                                cavityFeature.Select2(True, 0)
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                    oModelDoc.EditSuppress2()
                Finally
                    oSuppressedInclinedFPParentColl = Nothing
                End Try

            End If

        Catch ex As Exception

        End Try

        myCavityData = Nothing
        LayoutVariables = Nothing
        CavityCollection = Nothing
        EmbossTextColl = Nothing
    End Sub

    ''' <summary>
    ''' True when any cavity in the 1-based Collection has CavityID equal to Free1 and is a
    ''' footprint. With no match, or on any error, the function falls through and returns False, the
    ''' Boolean default.
    ''' </summary>
    Private Function isParentCavityFootprint(ByVal Free1 As String, ByVal cavityColl As Collection) As Boolean
        Try
            For myCounter As Integer = 1 To cavityColl.Count
                Dim ocd As classes.CavityData = CType(cavityColl(myCounter), classes.CavityData)
                If ocd.CavityID = Free1 AndAlso ocd.IsFootPrint Then
                    Return True
                End If

            Next
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Moves engravings not attached to a cavity by the same rule as cavities: each keeps its
    ''' distance to the face opposite the selected one, and engravings on that opposite face are
    ''' skipped. Only selecting A, D or B shifts anything, and UpdateLocation is called, with
    ''' document events attached, only for labels whose position changed.
    ''' </summary>
    Private Sub RelocateUnAttachedEngarving(ByVal SWApplication As SldWorks, ByVal oModelDoc As ModelDoc2, ByVal LengthUnit As swLengthUnit_e)
        Dim ManifoldLabelColl As New Dictionary(Of String, Feature)
        Dim strFaceName As String
        Dim msheetnumber As Object
        Dim mSketchObject As Sketch
        Dim newLocationPoint(2) As Double
        Dim dDeltaL, dDeltaH, dDeltaW As Double
        dDeltaH = CType(newH - oldH, Double)
        dDeltaL = CType(newL - oldL, Double)
        dDeltaW = CType(newW - oldW, Double)

        GetUnAttachedEmbossFeature(ManifoldLabelColl, SWApplication, oModelDoc)

        For Each kvpManifoldCavity As KeyValuePair(Of String, Feature) In ManifoldLabelColl
            msheetnumber = Nothing
            mSketchObject = Nothing
            ' msheetnumber and mSketchObject are reset before each call and then passed on to
            ' GetLocation for this label.
            strFaceName = GetFaceName(kvpManifoldCavity.Value, msheetnumber, mSketchObject)
            If Not "A B C D E F".Contains(strSelectedFace) Then Continue For
            If strSelectedFace = "A" And strFaceName = "C" Then Continue For
            If strSelectedFace = "B" And strFaceName = "F" Then Continue For
            If strSelectedFace = "C" And strFaceName = "A" Then Continue For
            If strSelectedFace = "D" And strFaceName = "E" Then Continue For
            If strSelectedFace = "E" And strFaceName = "D" Then Continue For
            If strSelectedFace = "F" And strFaceName = "B" Then Continue For

            Dim myMoved As Boolean = False
            Dim CenterPt As MathPoint = GetLocation(SWApplication, msheetnumber, mSketchObject)
            If strSelectedFace = "A" And strFaceName <> "A" Then
                newLocationPoint(1) = CenterPt.ArrayData(1) - (dDeltaH * mFactor)
                myMoved = True
            Else
                newLocationPoint(1) = CenterPt.ArrayData(1)
            End If
            If strSelectedFace = "D" And strFaceName <> "D" Then
                newLocationPoint(0) = CenterPt.ArrayData(0) + (dDeltaL * mFactor)
                myMoved = True
            Else
                newLocationPoint(0) = CenterPt.ArrayData(0)
            End If
            If strSelectedFace = "B" And strFaceName <> "B" Then
                newLocationPoint(2) = CenterPt.ArrayData(2) - (dDeltaW * mFactor)
                myMoved = True
            Else
                newLocationPoint(2) = CenterPt.ArrayData(2)
            End If

            ' Same rounding as for cavities: in-face coordinates go to the location precision, and
            ' the coordinate along the face normal stays unrounded.
            Try
                If strFaceName.ToUpperInvariant = "A".ToUpperInvariant Or strFaceName.ToUpperInvariant = "C".ToUpperInvariant Then
                    newLocationPoint(0) = Math.Round(newLocationPoint(0) / mFactor, nDecimalLocation) * mFactor
                    newLocationPoint(1) = newLocationPoint(1) / mFactor * mFactor
                    newLocationPoint(2) = Math.Round(newLocationPoint(2) / mFactor, nDecimalLocation) * mFactor

                ElseIf strFaceName.ToUpperInvariant = "B".ToUpperInvariant Or strFaceName.ToUpperInvariant = "F".ToUpperInvariant Then
                    newLocationPoint(0) = Math.Round(newLocationPoint(0) / mFactor, nDecimalLocation) * mFactor
                    newLocationPoint(1) = Math.Round(newLocationPoint(1) / mFactor, nDecimalLocation) * mFactor
                    newLocationPoint(2) = newLocationPoint(2) / mFactor * mFactor

                ElseIf strFaceName.ToUpperInvariant = "D".ToUpperInvariant Or strFaceName.ToUpperInvariant = "E".ToUpperInvariant Then
                    newLocationPoint(0) = newLocationPoint(0) / mFactor * mFactor
                    newLocationPoint(1) = Math.Round(newLocationPoint(1) / mFactor, nDecimalLocation) * mFactor
                    newLocationPoint(2) = Math.Round(newLocationPoint(2) / mFactor, nDecimalLocation) * mFactor
                End If
            Catch ex As Exception

            End Try

            CenterPt = swMathUtil.CreatePoint(newLocationPoint)
            If myMoved = True Then
                oUtil.AttachSWEvents(oModelDoc, CType(swAttachSWEvents_e.ATTACH_MODELDOC, Short))
                UpdateLocation(SWApplication, oModelDoc, kvpManifoldCavity.Value, CenterPt)
                oUtil.AttachSWEvents(oModelDoc, CType(swAttachSWEvents_e.DETACH_MODELDOC, Short))
            End If
            CenterPt = Nothing
        Next
        ManifoldLabelColl = Nothing
    End Sub

    ''' <summary>
    ''' Adjusts the depth of a cavity drilled from the selected face by that axis's size change; BH,
    ''' LP, O-ring and undercut cavities are left alone. The change passed to UpdateCavityDepth is
    ''' divided by cos(AngleBeta), so β = 60° and ΔH = 10 give 20. CavityUpdated reports whether the
    ''' cavity's FaceLocation matched the selected face.
    ''' </summary>
    Private Sub UpdateCavityForDrillDepth(ByRef oCavityData As classes.CavityData, ByVal DeltaH As Double, ByVal DeltaL As Double, ByVal DeltaW As Double, ByVal NewCenterPoint As MathPoint, ByRef CavityUpdated As Boolean)
        CavityUpdated = False
        Dim dInclinationFactor As Double = 1
        Dim DeltaDimension As Double
        If UCaseN(Trim(oCavityData.CavityType)) <> UCaseN("BH") AndAlso
            UCaseN(Trim(oCavityData.CavityType)) <> UCaseN("LP") AndAlso
            UCaseN(Trim(oCavityData.CavityType)) <> UCaseN("ORING") AndAlso UCaseN(Trim(oCavityData.CavityType)) <> UCaseN("Undercut") Then
            dInclinationFactor = 1
            ' An empty or zero angle keeps the factor at 1, as does an angle whose cosine is
            ' exactly 0.
            If Trim(oCavityData.AngleBeta) <> "" Then
                If Trim(oCavityData.AngleBeta) <> 0 Then
                    dInclinationFactor = Math.Cos((CDbl(Trim(oCavityData.AngleBeta)) * Math.PI) / 180)
                    If dInclinationFactor <> 0 Then
                        dInclinationFactor = 1.0 / dInclinationFactor
                    Else
                        dInclinationFactor = 1
                    End If
                End If
            End If
            If strSelectedFace = "A" Or strSelectedFace = "C" Then
                DeltaDimension = DeltaH
            ElseIf strSelectedFace = "B" Or strSelectedFace = "F" Then
                DeltaDimension = DeltaW
            ElseIf strSelectedFace = "D" Or strSelectedFace = "E" Then
                DeltaDimension = DeltaL
            End If
            ' Matched on FaceLocation, not on ApparentFaceLocation as in the relocation passes.
            If UCaseN(oCavityData.FaceLocation) = UCaseN(strSelectedFace) Then
                FManifoldResize.UpdateCavityDepth(oCavityData, DeltaDimension * dInclinationFactor, LengthUnit, True)

                ' Inactive virtual non-slot cavities are recorded once by feature name for the
                ' suppression pass, provided btnOK created the dictionary.
                If oCavityData.IsVirtual AndAlso oCavityData.IsActiveCavity = False AndAlso oSuppressedCavityColl IsNot Nothing _
            AndAlso oCavityData.CavityType.ToUpperInvariant <> "SLOT".ToUpperInvariant Then
                    If oSuppressedCavityColl.Count = 0 Then
                        oSuppressedCavityColl.Add(oCavityData.swFeature.Name, oCavityData.swFeature)
                    Else
                        If oSuppressedCavityColl.ContainsKey(oCavityData.swFeature.Name) = False Then
                            oSuppressedCavityColl.Add(oCavityData.swFeature.Name, oCavityData.swFeature)
                        End If
                    End If
                End If


                ' With a new centre, a virtual cavity is recreated there. Without one,
                ' advance-hole cavities are updated with document events attached and recorded for
                ' recolouring, and other virtual cavities are simply updated.
                If NewCenterPoint IsNot Nothing Then
                    If oCavityData.IsVirtual Then oCavityData.ReCreateAtNewLocation(NewCenterPoint, False)
                ElseIf oCavityData.IsAdvanceHoleCavity Then
                    oUtil.AttachSWEvents(oModelDoc, CType(swAttachSWEvents_e.ATTACH_MODELDOC, Short))
                    oCavityData.Update(False)
                    changedFeatures.Add(oCavityData.swFeature.Name)
                    oUtil.AttachSWEvents(oModelDoc, CType(swAttachSWEvents_e.DETACH_MODELDOC, Short))
                ElseIf oCavityData.IsVirtual Then
                    oCavityData.Update(False)
                End If

                CavityUpdated = True
            End If

        End If

    End Sub
    ''' <summary>
    ''' Stores the three dimension names back into BlockLength, BlockWidth and BlockHeight of the
    ''' block attribute, trying the _1-suffixed feature first; without either feature it does
    ''' nothing.
    ''' </summary>
    Private Sub SetBlockValueinAttribute(ByVal strBlockLengthDimnName As String, ByVal strBlockHeightDimnName As String, ByVal strBlockWidthDimnName As String)
        Dim strAttName As Feature = CObj(oModelDoc).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
        If strAttName Is Nothing Then strAttName = CObj(oModelDoc).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
        If strAttName Is Nothing Then Return
        Dim myAttribSet As SolidWorks.Interop.sldworks.Attribute = strAttName.GetSpecificFeature2
        Dim swParameter As Parameter

        swParameter = myAttribSet.GetParameter("MachiningAllowanceWidth")

        swParameter = myAttribSet.GetParameter("BlockLength")
        swParameter.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
        swParameter = myAttribSet.GetParameter("BlockWidth")
        swParameter.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
        swParameter = myAttribSet.GetParameter("BlockHeight")
        swParameter.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
        strAttName = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Builds the form for a document and a face. It localizes controls and tooltips, publishes the
    ''' application through MManifoldResize.SWApplication, and reads the part's unit and its depth
    ''' and location precisions into nDecimalDepth and nDecimalLocation, which are used later for
    ''' rounding.
    ''' </summary>
    Public Sub New(ByVal objSW As SldWorks, ByVal oPDoc As ModelDoc2, ByVal oFace As Face2)
        InitializeComponent()
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        MManifoldResize.SWApplication = objSW
        oModelDoc = oPDoc
        SelectedFace = oFace
        Dim LayoutVariables As New classes.LayoutVariables(MManifoldResize.SWApplication, oModelDoc)
        LengthUnit = LayoutVariables.getMDToolsUnitOfMeasurement(MManifoldResize.SWApplication, oModelDoc, True)
        nDecimalDepth = LayoutVariables.GetCurrentPrecision(MManifoldResize.SWApplication, oModelDoc, PrecisionType.DEPTH)
        nDecimalLocation = LayoutVariables.GetCurrentPrecision(MManifoldResize.SWApplication, oModelDoc, PrecisionType.LOCATION)
        LayoutVariables = Nothing
        swMathUtil = objSW.GetMathUtility
    End Sub

#Region "Starts the instance of the manifold if not already open."
    ''' <summary>
    ''' Returns a new dialog only when none is open, the access code is allowed, a face is given,
    ''' the document is a part and a manifold block sketch exists; in every other case, including an
    ''' already open dialog, it returns Nothing.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal oFace As Face2, ByVal _AccessCode As String) As StretchManifold

        If myInstance Is Nothing = True And MManifoldResize.IsOperationAllowed(Value, _AccessCode) = True Then
            If oFace Is Nothing Then Return Nothing
            If oDocument.GetType <> swDocumentTypes_e.swDocPART Then Return Nothing
            If Not FManifoldResize.isManifoldBlockSketchExist(oDocument) Then Return Nothing
            myInstance = New StretchManifold(Value, oDocument, oFace)
        Else
            Return Nothing
        End If
        Return myInstance
    End Function
    ''' <summary>
    ''' The single open dialog; set by GetInstance and cleared in FormClosed.
    ''' </summary>
    Private Shared myInstance As StretchManifold
#End Region

    ''' <summary>
    ''' The order matters: InitilizeDataInForm sets the faceNormal and ManipulatorOrigin that
    ''' CreateManipulator needs, and DrawPreviewBody uses the sizes it read. Only after all three
    ''' does UpdateManipulator become UpdateAll, so later text changes move the arrow.
    ''' </summary>
    Private Sub StretchManifold_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Saved so that FormClosed can restore it after btnOK has switched it off.
        bCreateNewSketchPart = MManifoldResize.SWApplication.GetUserPreferenceToggle(97)

        CommonFunctions.SetDialogPosition(Me, MManifoldResize.SWApplication, False, False)
        oModelDoc.ClearSelection2(True)
        Try
            InitilizeDataInForm()
            CreateManipulator()
            DrawPreviewBody()

            SetVertexSelectionFilters(MManifoldResize.SWApplication)

            ' The check box caption follows the material type, bar or plate.
            If Not strMaterialType Is Nothing Then
                If strMaterialType.Trim.ToUpperInvariant = "Bar".ToUpperInvariant Then
                    chkSnapXSection.Text = resManager.GetString("SnapToBar")
                Else
                    chkSnapXSection.Text = resManager.GetString("SnapToPlate")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        UpdateManipulator = eUpdateManip.UpdateAll
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the value, removes the arrow and preview, sets the new dimension and the signed
    ''' DeltaDim, then classifies through cavities against the old size before UpdateBlock changes
    ''' the model. Depths are resized only when the block size was written. A value not above 0
    ''' keeps the dialog open with focus in the text box, and an empty dimension label makes the
    ''' click do nothing.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        MManifoldResize.SWApplication.SetUserPreferenceToggle(97, False)
        If Not lblSelectedDim.Text = String.Empty Then
            If Not EvaluateToDouble(txtFinalDimension.Text) > 0 Then
                MsgBox(lblSelectedDim.Text & resManager.GetString("ShouldBeGreaterThan") & resManager.GetString("A0"), MsgBoxStyle.Information, "MDTools")
                txtFinalDimension.Focus()
                Return
            End If
            oModelDoc.ActiveView.EnableGraphicsUpdate = False

            If Not swManip Is Nothing Then
                swManip.Remove()
                swManip = Nothing
            End If
            DeleteBody(PreviewBody)
            If DimToEdit = mDimension.Length Then
                newL = EvaluateToDouble(txtFinalDimension.Text)
                DeltaDim = newL - oldDimension
            ElseIf DimToEdit = mDimension.Width Then
                newW = EvaluateToDouble(txtFinalDimension.Text)
                DeltaDim = newW - oldDimension
            ElseIf DimToEdit = mDimension.Height Then
                newH = EvaluateToDouble(txtFinalDimension.Text)
                DeltaDim = newH - oldDimension
            End If

            ' Fresh collections for this run; StoreCavityDataBeforeUpdate fills the through
            ' collections, and the relocation code fills the dictionaries.
            ThroughCavityCollection = New Collection
            OppThroughCavityCollection = New Collection

            oSuppressedCavityColl = New Dictionary(Of String, Feature)
            oSuppressedInclinedFPParentColl = New Dictionary(Of String, Feature)

            ' Must run before UpdateBlock, because its through tests and height checks use
            ' oldDimension and the unchanged geometry.
            StoreCavityDataBeforeUpdate()

            ' differUpdate is held True while the model changes and reset before UpdateBrowser
            ' refreshes the browser once.
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True
            Try
                UpdateBlock()

            Catch ex As Exception
            End Try

            ' The same DeltaDim is passed as the length, width and height change, and
            ' GetDeltaValue receives all three together with each cavity's face.
            If bBlockSizeUpdated Then ResizeCavityAccordingToBlock(ThroughCavityCollection, DeltaDim, DeltaDim, DeltaDim)
            ' Records a block-stretch change for the drawing annotations.
            DrawingAnnotations.StoreChangeIdentifier(MManifoldResize.SWApplication, oModelDoc, DrawingAnnotations.eChangeInPart.BlockStretch, False, False, False, False, False, False, False, False)
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

            oModelDoc.EditRebuild3()
            oModelDoc.ActiveView.EnableGraphicsUpdate = True
            oModelDoc.ClearSelection2(True)

            UpdatedSolidworksGraphicRedraw(oModelDoc)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Numeric filter with True as its last argument; txtFinalDimension uses the same filter with
    ''' False.
    ''' </summary>
    Private Sub txtBoxDelta_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        CommonFunctions.ProcessTextBoxForNumericValue(CType(sender, TextBox), e, True)
    End Sub
    Private Sub StretchManifold_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtFinalDimension.Focus()
    End Sub

    Private Sub txtFinalDimension_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFinalDimension.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValue(CType(sender, TextBox), e, False)
    End Sub

    ''' <summary>
    ''' Any numeric text, even zero or negative, updates the arrow and the preview; non-positive
    ''' values turn red, and btnOK rejects them. DoEvents lets the view repaint while the user
    ''' types. Being Friend, it can also be invoked by the drag handler that holds this form.
    ''' </summary>
    Friend Sub txtFinalDimension_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFinalDimension.TextChanged
        If IsNumeric(txtFinalDimension.Text) Then
            If EvaluateToDouble(txtFinalDimension.Text) > 0 Then
                txtFinalDimension.ForeColor = System.Drawing.Color.Black
            Else
                txtFinalDimension.ForeColor = System.Drawing.Color.Red
            End If
            UpdateManipulatorPosition()

            Try
                UpdatePreview()
            Catch ex As Exception
            End Try

            System.Windows.Forms.Application.DoEvents()

        Else
            txtFinalDimension.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Records the same key state as StretchManifold_KeyDown.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub


    ''' <summary>
    ''' Lets a caller supply the localization manager before a form is constructed, so the
    ''' constructor does not create its own.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Classifies cavities before the stretch. A BH cavity aligned with the face normal, or passing
    ''' CheckOrthoGonalCavity, that is through to an opposite cavity goes into both
    ''' OppThroughCavityCollection (keyed by CavityID) and ThroughCavityCollection. Other aligned
    ''' cavities are listed when IsCavityThrough holds, except unthreaded non-footprint BH cavities
    ''' on the selected face, which use CheckHeightGraterThanValuePerc against the old dimension. A
    ''' version below 2 stops the pass with a message, and an error skips the cavity.
    ''' </summary>
    Private Sub StoreCavityDataBeforeUpdate()
        Dim LayoutVariables As New classes.LayoutVariables(MManifoldResize.SWApplication, oModelDoc)
        Dim CavityCollection As Collection = LayoutVariables.GetCavitiesOnlyCollection(MManifoldResize.SWApplication, oModelDoc, LengthUnit, False)
        Dim myCavityData As classes.CavityData
        For Each myCavityData In CavityCollection
            Try
                If myCavityData.PrepareCavityForRead Then
                    If CType(myCavityData.CavityVersion, Double) < 2 Then
                        MsgBox(resManager.GetString("OldVersionCavities") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If
                    Dim myAxis As MathVector
                    myCavityData.CavityAxis(myAxis)
                    If Trim(myCavityData.CavityType) = Trim("BH") Then
                        If (IsCavityParallelToFaceNormal(myAxis, faceNormal) = True Or CheckOrthoGonalCavity(myAxis) = True) AndAlso IsOppositeCavityThrough(MManifoldResize.SWApplication, myCavityData, CavityCollection, oldDimension) Then
                            OppThroughCavityCollection.Add(Item:=True, Key:=myCavityData.CavityID)
                            ThroughCavityCollection.Add(myCavityData.CavityID)
                            myCavityData = Nothing
                            Continue For
                        End If
                    End If

                    If IsCavityParallelToFaceNormal(myAxis, faceNormal) = True Or CheckOrthoGonalCavity(myAxis) = True Then
                        If myCavityData.IsFootPrint = False And myCavityData.CavityType.ToUpperInvariant = "BH" And MManifoldResize.GetThreadInfo(myCavityData).Trim = "" Then
                            If myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim = strSelectedFace.ToUpperInvariant.Trim Then
                                If MManifoldResize.CheckHeightGraterThanValuePerc(myCavityData, oldDimension) Then
                                    ThroughCavityCollection.Add(myCavityData.CavityID)
                                End If
                            Else
                                If IsCavityThrough(MManifoldResize.SWApplication, myCavityData) Then
                                    ThroughCavityCollection.Add(myCavityData.CavityID)
                                End If
                            End If
                        Else
                            If IsCavityThrough(MManifoldResize.SWApplication, myCavityData) Then
                                ThroughCavityCollection.Add(myCavityData.CavityID)
                            End If
                        End If
                    End If
                Else
                    Continue For
                End If
            Catch ex As Exception
                Continue For
            End Try
            myCavityData = Nothing
        Next
        myCavityData = Nothing
    End Sub

    ''' <summary>
    ''' True when the absolute dot product rounds to 1 at 6 decimals, so the same and the opposite
    ''' direction both count; for (0,0,-1) and (0,0,1) the dot is -1. Either vector being Nothing
    ''' gives False.
    ''' </summary>
    Private Function IsCavityParallelToFaceNormal(ByVal CavityNormal As MathVector, ByVal FaceNormalVector As MathVector) As Boolean
        If Not CavityNormal Is Nothing And Not FaceNormalVector Is Nothing Then
            If Math.Round(Math.Abs(CavityNormal.Dot(FaceNormalVector)), 6) = 1.0 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Snap targets in model units, ascending; filled by InitilizeDataInForm and read by
    ''' GetNextXSection and GetMaxXSection.
    ''' </summary>
    Dim XsectionList As SortedList(Of Double, Double)
    ''' <summary>
    ''' True when a stocked bar matches both fixed sides; it forces snapping on and stops FormClosed
    ''' from saving the preference.
    ''' </summary>
    Dim XSectionsAsOtherDim As Boolean = False
    ''' <summary>
    ''' CavityIDs classified before the stretch, for depth resizing afterwards.
    ''' </summary>
    Dim ThroughCavityCollection As Collection
    ''' <summary>
    ''' CavityID keys of cavities that are through to an opposite cavity; the stored value is always
    ''' True, and only a Contains check by key is used.
    ''' </summary>
    Dim OppThroughCavityCollection As Collection
    ''' <summary>
    ''' Signed change of the edited dimension in model units, new minus old.
    ''' </summary>
    Dim DeltaDim As Double
    ''' <summary>
    ''' Re-depths each listed cavity for the stretch. The deepest circle with a positive diameter is
    ''' the one changed, and while that index is above 0 a new depth never falls below
    ''' GetMinDrillDepth2; a depth of 30 plus 5 with a minimum drill depth of 40 is set to 40.
    ''' Depths are rounded to nDecimalDepth, each change is written with UpdateData, and the cavity
    ''' is then re-read.
    ''' </summary>
    Private Sub ResizeCavityAccordingToBlock(ByVal ThroughCavityCollection As Collection, ByVal DeltaL As Double, ByVal DeltaW As Double, ByVal DeltaH As Double)
        If ThroughCavityCollection.Count > 0 Then
            Dim LayoutVariables As New classes.LayoutVariables(MManifoldResize.SWApplication, oModelDoc)
            For Each CavityGuid As String In ThroughCavityCollection
                Dim CavityIsThrough As Integer = 0
                Dim deltaDepth As Double = 0
                Dim CavityFeature As Feature = LayoutVariables.GetCavityWithGUID(MManifoldResize.SWApplication, CavityGuid)
                Dim myCavityData As New classes.CavityData(MManifoldResize.SWApplication, CavityFeature, oModelDoc, LengthUnit)
                Dim DrillDepth As Double
                Dim depthinc As Double
                If myCavityData.PrepareCavityForRead Then

                    ' Delta for this cavity, obtained from GetDeltaValue using the cavity's
                    ' apparent face.
                    deltaDepth = GetDeltaValue(myCavityData.ApparentFaceLocation, DeltaL, DeltaW, DeltaH)

                    If Trim(myCavityData.Circle12Dia) <> "" Then
                        DrillDepth = myCavityData.GetMinDrillDepth2
                    Else
                        DrillDepth = myCavityData.GetMinDrillDepth2
                    End If
                    Dim mAxis As MathVector
                    myCavityData.CavityAxis(mAxis)
                    ' CavityIsThrough ends as the highest circle index, searched from 12 down to
                    ' 0, with a positive diameter, or 0 when no circle has one.
                    For Circlenum As Integer = 12 To 0 Step -1
                        If evaluateCircleDia(myCavityData.GetCircleDia(CType(Circlenum, Int16))) > 0 Then
                            CavityIsThrough = Circlenum
                            Exit For
                        End If
                    Next
                    ' A cavity through to an opposite one gets half of the delta; when
                    ' CheckOrthoGonalCavity holds, the half is divided by the cosine of the
                    ' inclination from GetCavityInclination. A straight cavity at depth 30 with a
                    ' delta of 10 becomes 35.
                    If OppThroughCavityCollection.Contains(Key:=myCavityData.CavityID) Then
                        If CheckOrthoGonalCavity(mAxis) = True Then
                            Dim deltaDepth1 As Double
                            deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                            If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + (deltaDepth1 / 2)) And CavityIsThrough > 0 Then
                                myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                            Else
                                myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + (deltaDepth1 / 2), nDecimalDepth)))
                            End If
                        Else
                            If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + (deltaDepth / 2)) And CavityIsThrough > 0 Then
                                myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                            Else
                                myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + (deltaDepth / 2), nDecimalDepth)))
                            End If
                        End If
                        UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                        Continue For
                    End If

                    ' When the block grows, cavities failing either through test are deepened by
                    ' the delta, divided by the cosine of their inclination when inclined or
                    ' orthogonal, and kept at or above the minimum drill depth.
                    If IsCavityThrough(MManifoldResize.SWApplication, myCavityData) = False Or (IsCavityThroughV2(MManifoldResize.SWApplication, myCavityData, LengthUnit) = False) Then
                        If deltaDepth > 0 Then
                            If IsCavityParallelToFaceNormal(mAxis, faceNormal) = True Or IsCvaityFaceAndSelectedFaceisSame(myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, strSelectedFace.ToUpperInvariant.Trim) Then
                                If (EvaluateToDouble(myCavityData.AngleBeta) = 0 And myCavityData.CavityType.ToUpperInvariant = "BH".ToUpperInvariant) Then
                                    If CheckOrthoGonalCavity(mAxis) = True Then
                                        Dim deltaDepth1 As Double
                                        deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                        If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                        End If
                                    Else
                                        If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth) And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth, nDecimalDepth)))
                                        End If
                                    End If
                                    UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                                ElseIf EvaluateToDouble(myCavityData.AngleBeta) > 0 Or CheckOrthoGonalCavity(mAxis) = True Then
                                    Dim deltaDepth1 As Double
                                    deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                    If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                    Else
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                    End If
                                    UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                                End If
                            Else
                                If IsCavityThrough(MManifoldResize.SWApplication, myCavityData) = False Then
                                    Dim deltaDepth1 As Double
                                    deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                    If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                    Else
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(CDbl(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                    End If
                                    UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                                End If
                            End If
                        End If
                    End If

                    ' Re-read after UpdateData, so the through tests and the minimum drill depth
                    ' below see the updated feature.
                    CavityFeature = LayoutVariables.GetCavityWithGUID(MManifoldResize.SWApplication, CavityGuid)
                    myCavityData = New classes.CavityData(MManifoldResize.SWApplication, CavityFeature, oModelDoc, LengthUnit)
                    If Trim(myCavityData.Circle12Dia) <> "" Then
                        DrillDepth = myCavityData.GetMinDrillDepth2
                    Else
                        DrillDepth = myCavityData.GetMinDrillDepth2
                    End If

                    If IsCavityThrough(MManifoldResize.SWApplication, myCavityData) And IsCavityThroughV2(MManifoldResize.SWApplication, myCavityData, LengthUnit) Then
                        ' A shrinking block shortens cavities that are still through. BH cavities
                        ' lose the delta, corrected for inclination. Other cavities aligned with
                        ' the normal but not on the selected face are shortened the same way, then
                        ' checked again: if no longer through they get IncDepthForThroughCavity's
                        ' increment, or PreviousDepth when that increment is 0.
                        If deltaDepth < 0 Then
                            If myCavityData.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                                If EvaluateToDouble(myCavityData.AngleBeta) = 0 Then
                                    If CheckOrthoGonalCavity(mAxis) = True Then
                                        Dim deltaDepth1 As Double
                                        deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                        If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                        End If
                                    Else
                                        If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth) And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth, nDecimalDepth)))
                                        End If
                                    End If
                                Else
                                    Dim deltaDepth1 As Double
                                    deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                    If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                    Else
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                    End If
                                End If
                                UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                            ElseIf Not (myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim = strSelectedFace.ToUpperInvariant.Trim) And IsCavityParallelToFaceNormal(mAxis, faceNormal) Then
                                Dim PreviousDepth As Double = 0
                                If EvaluateToDouble(myCavityData.AngleBeta) = 0 Then
                                    If CheckOrthoGonalCavity(mAxis) = True Then
                                        Dim deltaDepth1 As Double
                                        deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                        If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                        End If
                                    Else
                                        PreviousDepth = EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16)))
                                        If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth) And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth, nDecimalDepth)))
                                        End If
                                    End If
                                Else
                                    Dim deltaDepth1 As Double
                                    deltaDepth1 = deltaDepth / Math.Cos(GetCavityInclination(MManifoldResize.SWApplication, myCavityData.ApparentFaceLocation.ToUpperInvariant.Trim, mAxis))
                                    If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1) And CavityIsThrough > 0 Then
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                    Else
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + deltaDepth1, nDecimalDepth)))
                                    End If
                                End If
                                UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                                If IsCavityThrough(MManifoldResize.SWApplication, myCavityData) = False Or IsCavityThroughV2(MManifoldResize.SWApplication, myCavityData, LengthUnit) = False Then
                                    depthinc = IncDepthForThroughCavity(MManifoldResize.SWApplication, oModelDoc, myCavityData, deltaDepth, LengthUnit)
                                    If depthinc = 0 Then
                                        If DrillDepth > PreviousDepth And CavityIsThrough > 0 Then
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                        Else
                                            myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(PreviousDepth, nDecimalDepth)))
                                        End If
                                    ElseIf (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + depthinc) And CavityIsThrough > 0 Then
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                    Else
                                        myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + depthinc, nDecimalDepth)))
                                    End If
                                    UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                                End If
                            End If
                        End If
                    Else
                        ' Cavities not through after the first stage get the increment from
                        ' IncDepthForThroughCavity. A sun cavity keeps the minimum drill depth
                        ' only when its deepest circle is index 12; BH cavities that are not sun
                        ' cavities keep their depth here, though all are written back with
                        ' UpdateData.
                        depthinc = IncDepthForThroughCavity(MManifoldResize.SWApplication, oModelDoc, myCavityData, deltaDepth, LengthUnit)
                        If myCavityData.IsSunCavity Then
                            If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + depthinc) And CavityIsThrough = 12 Then
                                myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                            Else
                                myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + depthinc, nDecimalDepth)))
                            End If
                        Else
                            If myCavityData.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant Then
                                If (DrillDepth > EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + depthinc) And CavityIsThrough > 0 Then
                                    myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(DrillDepth, nDecimalDepth)))
                                Else
                                    myCavityData.SetCircleDepth(CType(CavityIsThrough, Int16), CStr(Math.Round(EvaluateToDouble(myCavityData.GetCircleDepth(CType(CavityIsThrough, Int16))) + depthinc, nDecimalDepth)))
                                End If
                            End If
                        End If
                        UpdateData(myCavityData, MManifoldResize.SWApplication, oModelDoc, LayoutVariables, LengthUnit)
                    End If
                End If
                myCavityData = Nothing
            Next
            ' One rebuild after all depth edits.
            oModelDoc.EditRebuild3()
        End If
        ThroughCavityCollection = Nothing
    End Sub

    ''' <summary>
    ''' True when both face letters lie on the same axis pair (A/C, B/F or D/E); letters outside A–F
    ''' give False. Callers pass trimmed upper-case letters.
    ''' </summary>
    Private Function IsCvaityFaceAndSelectedFaceisSame(ByVal CavityFace As String, ByVal SelectedFace As String) As Boolean
        Select Case CavityFace
            Case "A", "C"
                If SelectedFace = "A" Or SelectedFace = "C" Then
                    Return True
                Else
                    Return False
                End If
            Case "B", "F"
                If SelectedFace = "B" Or SelectedFace = "F" Then
                    Return True
                Else
                    Return False
                End If
            Case "D", "E"
                If SelectedFace = "D" Or SelectedFace = "E" Then
                    Return True
                Else
                    Return False
                End If
        End Select
        Return False
    End Function

End Class
