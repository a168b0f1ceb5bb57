' Runs the form that either creates a new manifold block or resizes an existing one. The mode
' depends on whether the model already holds a block sketch. On load it fills the mounting-face
' and material lists. In resize mode it also reads the block size and machining allowances from an
' attribute feature on the model and derives the raw-stock size from them. Material types come
' from a library connection opened and closed per lookup, and the type decides which dimension
' choices the combo offers. On close, the preview and delta bodies and the manipulator are
' released and the preference toggle saved at load is restored.
Imports SolidWorks.Interop.swconst

Partial Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Releases the library connection, bodies and manipulator before clearing the shared
    ''' references. If any step throws, the catch still clears myInstance and disposes the form, but
    ''' the remaining steps are skipped, including the preference restore.
    ''' </summary>
    Private Sub ModifyBlock_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Only the form-level oMaterialLib is closed here; GetMaterialTypeByName opens and
            ' closes its own local instance.
            If Not oMaterialLib Is Nothing Then
                oMaterialLib.CloseConn()
                oMaterialLib = Nothing
            End If

            DeleteBody(PreviewBody)
            DeleteBody(deltaLBody)
            DeleteBody(deltaWBody)
            DeleteBody(deltaHBody)
            If Not oManip Is Nothing Then
                oManip.Remove()
                oManip = Nothing
            End If
            ' Puts back the value of preference toggle 97 that ModifyBlock_Load saved in
            ' bCreateNewPartSketch.
            swApp.SetUserPreferenceToggle(97, bCreateNewPartSketch)
            PreviewBody = Nothing
            deltaLBody = Nothing
            deltaWBody = Nothing
            deltaHBody = Nothing
            oModel = Nothing
            swApp = Nothing
            Me.myInstance = Nothing
            resManager = Nothing
            Me.Dispose()
        Catch ex As Exception
            myInstance = Nothing
            Me.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Temporary bodies are hidden against oModel and other bodies with HideBody. Because the
    ''' parameter is ByRef, setting it to Nothing also clears the caller's field. A body that is
    ''' already Nothing is ignored.
    ''' </summary>
    Private Sub DeleteBody(ByRef oBody As SolidWorks.Interop.sldworks.Body2)
        If Not oBody Is Nothing Then
            If oBody.IsTemporaryBody Then
                oBody.Hide(oModel)
            Else
                oBody.HideBody(True)
            End If
            oBody = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Chooses draw or resize mode and fills the controls. FormLoad stays False during setup and
    ''' becomes True only at the end, so the early exit for a missing database path leaves it False.
    ''' </summary>
    Private Sub ModifyBlock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim BoxAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim AttParam_md As SolidWorks.Interop.sldworks.Parameter
        Dim isoldversion As Boolean
        Dim StrMountingFace As String
        Dim strMaterialName As String
        Dim strMaterialSize As String
        Dim strCrossSection As String

        FormLoad = False
        ' Saved so FormClosed can restore the toggle to its value from before the dialog opened.
        bCreateNewPartSketch = swApp.GetUserPreferenceToggle(97)
        ' Stores the border and title size as outer size minus client size; for example, a form
        ' 400 wide with a client width of 384 gives 16.
        CurrentDiffBtwnClientSizeAndFormWidth = Me.Width - Me.ClientSize.Width
        CurrentDiffBtwnClientSizeAndFormHeight = Me.Height - Me.ClientSize.Height

        ' Draw mode applies when no manifold block sketch exists; otherwise the dialog resizes the
        ' existing block.
        isDrawBlock = Not FManifoldResize.isManifoldBlockSketchExist(oModel)
        Try
            ' With IsMDToolsLite set, an existing block makes the dialog close at once instead of
            ' opening in resize mode. Any exception from this check is swallowed.
            If isDrawBlock = False And IsMDToolsLite = True Then
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' Starts True and is cleared only in resize mode when the "_1" attribute feature is
        ' missing. The stored size and cross-section are reapplied only while it stays True.
        isoldversion = True

        StrMountingFace = ""
        strCrossSection = ""
        strMaterialSize = ""

        CreateAxisPlanes()
        'Populate combobox with mounting face names 
        ComboMountingFace.Items.Add(resManager.GetString("Front"))
        ComboMountingFace.Items.Add(resManager.GetString("Top"))
        ComboMountingFace.Items.Add(resManager.GetString("Bottom"))
        ComboMountingFace.Items.Add(resManager.GetString("Left"))
        ComboMountingFace.Items.Add(resManager.GetString("Right"))
        ComboMountingFace.Items.Add(resManager.GetString("Back"))
        ComboMountingFace.Items.Add(resManager.GetString("None"))
        ' The first item is only a provisional choice; the saved or stored mounting face replaces
        ' it further down.
        ComboMountingFace.Text = ComboMountingFace.Items(0).ToString

        PopulateMaterialNameList(Me)

        If isDrawBlock Then
            Me.Text = resManager.GetString("CreateBlock")

            txtH.Visible = True
            txtL.Visible = True
            txtW.Visible = True
            lblRawStock.Visible = True
            lbRawStockValue.Visible = False
            ' Dock the odd controls of the spanel on the form
            SplitContainer1.Dock = DockStyle.Right
            ' Adapt the width of the form without PreviewBox
            Me.Width = ChangeValueAccToDPI(SplitContainer1.Panel2.Width + 16)
            'Disable the left panel
            SplitContainer1.Panel1.Enabled = False
            ' The splitter distance and text box positions are fixed pixel values passed through
            ' ChangeValueAccToDPI so they scale with screen DPI.
            SplitContainer1.SplitterDistance = ChangeValueAccToDPI(236)
            btnExpand.Visible = False
            txtH.Left = ChangeValueAccToDPI(326)
            txtL.Left = ChangeValueAccToDPI(76)
            txtW.Left = ChangeValueAccToDPI(286)
            txtH.BringToFront()
            txtL.BringToFront()
            txtW.BringToFront()
            ' OK and Cancel move right by the hidden expand button's width plus 5 scaled pixels,
            ' taking the space that button leaves.
            btnOK.Left = btnOK.Left + btnExpand.Width + ChangeValueAccToDPI(5)
            btnCancel.Left = btnCancel.Left + btnExpand.Width + ChangeValueAccToDPI(5)

            ' In draw mode the mounting face and material come from user settings rather than from
            ' a model attribute.
            StrMountingFace = My.Settings.NewBlockMounting
            strMaterialName = My.Settings.NewBlockMaterial
            ComboMaterialName.TabStop = False
            ComboMaterialSize.TabStop = False
            ComboDimension.TabStop = False
            txtL.TabStop = True
            txtW.TabStop = True
            txtH.TabStop = True
            btnExpand.TabStop = False
            Me.btnMachinngAllowance.Text = "Machining Allowance...".Trim
            Me.btnMachinngAllowance.Enabled = False

            ' Draw mode starts with empty dimension fields and all sizes at zero, since no block
            ' exists yet.
            txtL.Tag = ""
            txtW.Tag = ""
            txtH.Tag = ""
            initialL = 0
            initialW = 0
            initialH = 0
            currentL = 0
            currentW = 0
            currentH = 0

            'For draw block the default value of IsAllowanceFromLibrary is true
            IsAllowanceFromLibrary = True

            ' Uses My.Settings.MaterialName when it is set and still present in the list,
            ' otherwise the first item. The later selection from strMaterialName can still replace
            ' it.
            If ComboMaterialName.Items.Count > 0 Then
                If My.Settings.MaterialName = "" Then
                    ComboMaterialName.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(ComboMaterialName, 0)
                Else
                    If ComboMaterialName.Items.Contains(My.Settings.MaterialName) Then
                        ComboMaterialName.Text = My.Settings.MaterialName
                    Else
                        ComboMaterialName.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(ComboMaterialName, 0)
                    End If
                End If
                GetMaterialTypeByName(Trim(ComboMaterialName.Text), MaterialType, AllowanceFromLibrary)
                ' An empty or missing type falls back to the resource string "bar". Comparing
                ' Nothing to "" is True in VB, so the Or does not throw when the type is Nothing.
                If MaterialType Is Nothing Or MaterialType = "" Then
                    MaterialType = resManager.GetString("bar")
                End If
                If Not MaterialType Is Nothing Then
                    PopulateComboDimensionAccToMaterialType(MaterialType)
                End If
            End If
        Else
            Me.Text = resManager.GetString("ResizeBlock")

            txtH.Visible = True
            txtL.Visible = True
            txtW.Visible = True
            lblRawStock.Visible = True
            lbRawStockValue.Visible = True
            SplitContainer1.Dock = DockStyle.Left
            ' In design mode, the option DocK is set on RIGHT for SplitContainer1 in order to allow the Designer to draw the controls
            ' of the right panel
            ' It's needed to overwrite the value with LEFT for the case where the dialog box is in resize mode, because the design 
            ' of the dialog box  relies on the option dock LEFT for SplitContainer1
            ' Thus the control of the right panel, under SplitContainer1 are well positioned when the dialog box is designed
            SplitContainer1.Panel1Collapsed = False
            ' GetManifoldSize fills BlockL, BlockW and BlockH along with the initial allowances.
            ' The allowances are then read again from the attribute parameters below.
            Dim LayoutVariables As New VESTReadCavityData985.Extensions.classes.LayoutVariables(Nothing, Nothing)

            LayoutVariables.GetManifoldSize(swApp, oModel, BlockL, BlockW, BlockH, initialMAL, initialMAW, initialMAH)

            NumericUpDownCurrentL = BlockL
            NumericUpDownCurrentW = BlockW
            NumericUpDownCurrentH = BlockH
            ' Prefers the "_1" attribute feature; falling back to the unnumbered one marks
            ' isoldversion False.
            Dim Feat As SolidWorks.Interop.sldworks.Feature = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            If Feat Is Nothing Then
                Feat = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
                isoldversion = False
            End If
            BoxAttribute = Feat.GetSpecificFeature2
            Feat = Nothing
            ' The three allowance parameters and the material and mounting parameters are read
            ' without a Nothing check. Only the two cross-section parameters are checked for
            ' Nothing.
            AttParam_md = BoxAttribute.GetParameter("MachiningAllowanceLength")
            initialMAL = AttParam_md.GetDoubleValue
            AttParam_md = BoxAttribute.GetParameter("MachiningAllowanceWidth")
            initialMAW = AttParam_md.GetDoubleValue
            AttParam_md = BoxAttribute.GetParameter("MachiningAllowanceHeight")
            initialMAH = AttParam_md.GetDoubleValue
            AttParam_md = BoxAttribute.GetParameter("MaterialOption")
            strMaterialName = AttParam_md.GetStringValue
            AttParam_md = BoxAttribute.GetParameter("MATERIALCROSS_SECTION")
            If Not AttParam_md Is Nothing Then
                strMaterialSize = AttParam_md.GetStringValue
            End If
            AttParam_md = BoxAttribute.GetParameter("MATERIALCROSS_SECTIONVALUES")
            If Not AttParam_md Is Nothing Then
                strCrossSection = AttParam_md.GetStringValue
            End If
            AttParam_md = BoxAttribute.GetParameter("MountingFace")
            StrMountingFace = AttParam_md.GetStringValue

            ' The raw stock is the finished size plus the allowance; for example, BlockL 100 with
            ' an allowance of 5 gives initialL 105. The current values start equal to the initial
            ' ones.
            initialL = BlockL + initialMAL
            initialW = BlockW + initialMAW
            initialH = BlockH + initialMAH

            currentL = initialL
            currentW = initialW
            currentH = initialH

            currentMAL = initialMAL
            currentMAW = initialMAW
            currentMAH = initialMAH

            ' In resize mode the boxes show the finished size, rounded to 4 decimals, and cannot
            ' be edited.
            txtH.ReadOnly = True
            txtL.ReadOnly = True
            txtW.ReadOnly = True

            txtH.Text = Math.Round(BlockH, 4).ToString
            txtL.Text = Math.Round(BlockL, 4).ToString
            txtW.Text = Math.Round(BlockW, 4).ToString

            lbRawStockValue.Text = getRawStackLabel()

            ' The scroll step is 1 for millimetres and 0.05 otherwise. UpdateControlIncrementValue
            ' divides the block size by it.
            If LengthUnit = swLengthUnit_e.swMM Then
                scrollIncrement = 1
            Else
                scrollIncrement = 0.05
            End If
            If LengthUnit = swLengthUnit_e.swINCHES Then
                ' If the stored setting cannot be assigned, the default is 0.125 for inches and 5
                ' for other units.
                Try
                    TextIncreamentValue.Text = My.Settings.IncrementValueInch
                Catch ex As Exception
                    TextIncreamentValue.Text = 0.125
                End Try
            Else
                Try
                    TextIncreamentValue.Text = My.Settings.IncrementValueMM
                Catch ex As Exception
                    TextIncreamentValue.Text = 5
                End Try
            End If

            UpdateControlIncrementValue()

            ApplySettings()
            ' tmpData holds the three coordinates of the origin point created through swMathUtil.
            tmpData(0) = 0
            tmpData(1) = 0
            tmpData(2) = 0
            originP = swMathUtil.CreatePoint(tmpData)
            SplitContainer1.SplitterDistance = ChangeValueAccToDPI(234)
        End If
        ' Only millimetre units set the spinners to 2 decimal places; other units keep the decimal
        ' places set in the designer.
        If LengthUnit = swLengthUnit_e.swMM Then
            strPresureUnit = resManager.GetString("bar")
            LabelUnitName.Text = resManager.GetString("MM1")
            Me.NumericUpDownH.DecimalPlaces = 2
            Me.NumericUpDownL.DecimalPlaces = 2
            Me.NumericUpDownW.DecimalPlaces = 2
            Me.TextIncreamentValue.DecimalPlaces = 2
        Else
            strPresureUnit = resManager.GetString("Psi")
            LabelUnitName.Text = resManager.GetString("Inches")
        End If

        ' An empty mounting face falls back to Bottom, replacing the Front preselected earlier.
        If StrMountingFace = "" Then
            ComboMountingFace.Text = resManager.GetString("Bottom")
        Else
            ComboMountingFace.Text = StrMountingFace
        End If
        ' Without a database path the material frame is disabled and the load ends here. This
        ' skips material selection and leaves FormLoad False.
        If Trim(databasePath) = "" Then
            MsgBox(resManager.GetString("MaterialLibraryPathNotFound"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
            Frame5.Enabled = False
            btnOK.Focus()
            CommonFunctions.SetDialogPosition(Me, swApp, True, False)
            Exit Sub
        End If

        Try
            If ComboMaterialName.Items.Count > 0 Then
                ' The material from settings (draw mode) or from the attribute (resize mode) takes
                ' priority. The first list item is used when it is empty.
                If strMaterialName = "" Then
                    ComboMaterialName.Text = ComboMaterialName.Items(0)
                Else
                    ComboMaterialName.Text = strMaterialName
                End If

                GetMaterialTypeByName(Trim(ComboMaterialName.Text), MaterialType, AllowanceFromLibrary)

                If MaterialType Is Nothing Or MaterialType = "" Then
                    MaterialType = resManager.GetString("bar")
                End If

                If Not MaterialType Is Nothing Then
                    PopulateComboDimensionAccToMaterialType(MaterialType)
                End If

                ' The stored size and cross-section go into both Tag and Text. VB compares Nothing
                ' to strings as "", so an empty cross-section counts as not set and nothing is
                ' applied.
                If isoldversion = True Then
                    If strCrossSection <> Nothing Then
                        ComboMaterialSize.Tag = strMaterialSize
                        ComboMaterialSize.Text = strMaterialSize
                        ComboDimension.Tag = strCrossSection
                        ComboDimension.Text = strCrossSection
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception during material selection is reported as a database that could not be
            ' found, and the material frame is disabled.
            MsgBox(resManager.GetString("CouldNotFindLibraryDatabasePleaseSpecifyCorrectPath"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
            Frame5.Enabled = False
        End Try

        ' BoxAttribute is assigned only in resize mode, so only that mode reads the flag. Draw
        ' mode keeps the True set earlier.
        If isDrawBlock = False Then
            AttParam_md = BoxAttribute.GetParameter("MachiningAllowanceFromLibrary")
            If Not AttParam_md Is Nothing Then
                IsAllowanceFromLibrary = CBool(AttParam_md.GetStringValue)
            End If
        End If
        If Not MaterialType Is Nothing Then
            ' A bar type shows the cross-section label; every other type shows the thickness
            ' label.
            If MaterialType.ToUpperInvariant.Trim = "Bar".ToUpperInvariant Then
                lblCrossSection.Visible = True
                lblThicness.Visible = False
            Else
                lblCrossSection.Visible = False
                lblThicness.Visible = True
            End If
        End If

        CommonFunctions.SetDialogPosition(Me, swApp, True, False)
        FormLoad = True
        ' The allowance button is enabled only when all three fields are numeric. In draw mode the
        ' fields start empty, so it stays disabled here.
        If IsNumeric(Me.txtH.Text) And IsNumeric(Me.txtL.Text) And IsNumeric(Me.txtW.Text) Then
            Me.btnMachinngAllowance.Enabled = True
        Else
            Me.btnMachinngAllowance.Enabled = False
        End If
        btnOK.Focus()
        BoxAttribute = Nothing
        AttParam_md = Nothing
    End Sub

    ''' <summary>
    ''' The list is cleared first so repeated calls do not add duplicates. A bar type, matched after
    ''' trimming and ignoring case, offers six ordered pairs of dimensions; any other type offers a
    ''' single dimension.
    ''' </summary>
    Public Sub PopulateComboDimensionAccToMaterialType(ByVal MaterialType As String)
        ComboDimension.Items.Clear()
        If MaterialType.Trim.ToUpperInvariant = "Bar".ToUpperInvariant Then
            ComboDimension.Items.Add("Width x Height")
            ComboDimension.Items.Add("Width x Length")
            ComboDimension.Items.Add("Height x Width")
            ComboDimension.Items.Add("Height x Length")
            ComboDimension.Items.Add("Length x Width")
            ComboDimension.Items.Add("Length x Height")
        Else
            ComboDimension.Items.Add("Length")
            ComboDimension.Items.Add("Width")
            ComboDimension.Items.Add("Height")
        End If
    End Sub

    ''' <summary>
    ''' Opens a library connection for each call and closes it at the end. If the path is empty or
    ''' the connection cannot be made, a message is shown and the ByRef outputs stay unchanged.
    ''' Errors from the lookup itself are swallowed, and the connection is still closed.
    ''' </summary>
    Public Sub GetMaterialTypeByName(ByVal MaterialName As String, ByRef MaterialType As String, ByRef AllowanceFromLibrary As String)
        Dim oMaterialLib As VESTDatabaseutility985.MaterialLibrary
        Dim LayoutVariables As New VESTReadCavityData985.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim databaseunit As String
        Dim librarypath As String

        databaseunit = LayoutVariables.GetDatabaseUnit(swApp, Nothing, True)
        librarypath = LayoutVariables.LibraryPath
        ' A single trailing backslash is dropped before the path is passed to MaterialLibrary.
        If Strings.Right(librarypath, 1) = "\" Then librarypath = Strings.Left(librarypath, Len(librarypath) - 1)

        If librarypath = "" Then
            MsgBox("Library path could not be found", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            Exit Sub
        End If

        Try
            oMaterialLib = New VESTDatabaseutility985.MaterialLibrary(librarypath, databaseunit)
        Catch ex As Exception
            MsgBox("Invalid library path." & vbCrLf & "Specify the correct value of database path", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            Exit Sub
        End Try

        Try
            Call oMaterialLib.GetMaterialTypeByName(MaterialName, MaterialType, AllowanceFromLibrary)
        Catch ex As Exception

        End Try

        oMaterialLib.CloseConn()
        oMaterialLib = Nothing
    End Sub

    ''' <summary>
    ''' Builds the height, width and length delta bodies from the position text, the spinner values
    ''' and the current block size, then hides them. Graphics updates stay off while this runs and
    ''' are turned back on afterwards, even after an exception, because the catch swallows it.
    ''' </summary>
    Private Sub CreateBodies()
        Dim BlockL As Double
        Dim BlockW As Double
        Dim BlockH As Double

        oModel.ActiveView.EnableGraphicsUpdate = False

        Try
            PopulateCurrentDim(BlockL, BlockW, BlockH)

            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), NumericUpDownH.Value, BlockL, BlockW, BlockH, False)
            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), NumericUpDownW.Value, BlockL, BlockW, BlockH, False)
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), NumericUpDownL.Value, BlockL, BlockW, BlockH, False)
            ' Uses the same hiding rule as DeleteBody, but the references stay assigned so
            ' FormClosed can release them later.
            If Not deltaHBody Is Nothing Then
                If deltaHBody.IsTemporaryBody Then
                    deltaHBody.Hide(oModel)
                Else
                    deltaHBody.HideBody(True)
                End If
            End If
            If Not deltaWBody Is Nothing Then
                If deltaWBody.IsTemporaryBody Then
                    deltaWBody.Hide(oModel)
                Else
                    deltaWBody.HideBody(True)
                End If
            End If
            If Not deltaLBody Is Nothing Then
                If deltaLBody.IsTemporaryBody Then
                    deltaLBody.Hide(oModel)
                Else
                    deltaLBody.HideBody(True)
                End If
            End If

        Catch ex As Exception

        End Try
        oModel.ActiveView.EnableGraphicsUpdate = True
    End Sub

    ''' <summary>
    ''' Spinners step by DimensionIncrement. A WinForms scroll bar's Value can reach only Maximum
    ''' minus LargeChange plus 1, so LargeChange minus 1 is added to let the thumb reach size
    ''' divided by step. For example, BlockL 100 mm with step 1 and LargeChange 10 gives Maximum
    ''' 109, so 100 is reachable.
    ''' </summary>
    Private Sub UpdateControlIncrementValue()
        Me.NumericUpDownL.Increment = DimensionIncrement
        Me.NumericUpDownW.Increment = DimensionIncrement
        Me.NumericUpDownH.Increment = DimensionIncrement
        Me.ScrollBarL.Maximum = (BlockL / scrollIncrement) + Me.ScrollBarL.LargeChange - 1
        Me.ScrollBarW.Maximum = (BlockW / scrollIncrement) + Me.ScrollBarW.LargeChange - 1
        Me.ScrollBarH.Maximum = (BlockH / scrollIncrement) + Me.ScrollBarH.LargeChange - 1
    End Sub
End Class
