' Writes the block's machining allowances, material, mounting face, dimension names and a pressure
' unit into attributes on the active SolidWorks model. It also saves and restores form layout
' settings, toggles the expanded panel, and draws a temporary see-through box that previews the
' block size. The attribute writer finds an existing attribute feature by name, or defines,
' registers and creates one, then sets each parameter for the current configuration. ApplySettings
' depends on Button1_Click: it sets the button caption to the opposite state and then clicks it,
' so the toggle lands on the saved layout. DrawPreviewBody reads the L, W and H spinners and the
' add/remove options, and replaces any earlier preview body.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ' Value for removing top (L) face material
    '---------------------------------------------
    '---------------------------------
    ' Value for removing right (W) face material
    '--------------------------------------------
    '---------------------------------
    ' Value for removing front (H) face material
    '--------------------------------------------

    '-----------------------------------------------------------------------------------------------------------
    ' Store selected material and location of machining allowance value in the correct component definition
    '-----------------------------------------------------------------------------------------------------------
    Private Sub setPartComponentDefAttribute(ByVal dMAW As Double, ByVal dMAH As Double,
                                             ByVal dMAL As Double, ByVal sMaterialName As String,
                                             ByVal strMountingFace As String, ByVal strBlockLengthDimnName As String,
                                             ByVal strBlockHeightDimnName As String, ByVal strBlockWidthDimnName As String, ByVal MaterialCrossSection As String, ByVal MaterialCrossSectionValues As String, ByVal isAllowanceFromLibrary As Boolean,
                                             ByVal strMaterialType As String)
        ' The attribute instance gets the same name as its definition, so this lookup finds it on
        ' later runs and the outer Else branch updates it in place instead of defining it again.
        Dim blockSelectOption As Feature = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
        Dim blockAtt As SolidWorks.Interop.sldworks.Attribute
        Dim attParam As Parameter
        Dim attAttDef As AttributeDef
        If blockSelectOption Is Nothing Then

            ' No attribute feature exists yet, so the attribute type is defined and an instance is
            ' tried at once. CreateInstance5 yields Nothing when the definition has no registered
            ' parameters, and that sends control to the branch that adds them.
            attAttDef = swApp.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            blockAtt = attAttDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
            If blockAtt Is Nothing Then
                ' Parameter names and types here must match those in the rebuild branch below. The
                ' three allowances are doubles; everything else, including the library flag, is
                ' held as text.
                attAttDef.AddParameter("MachiningAllowanceWidth", swParamType_e.swParamTypeDouble, 0, 0)
                attAttDef.AddParameter("MachiningAllowanceHeight", swParamType_e.swParamTypeDouble, 0, 0)
                attAttDef.AddParameter("MachiningAllowanceLength", swParamType_e.swParamTypeDouble, 0, 0)
                attAttDef.AddParameter("MaterialOption", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("MountingFace", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("BlockLength", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("BlockHeight", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("BlockWidth", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("MATERIALCROSS_SECTION", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("MATERIALCROSS_SECTIONVALUES", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("MachiningAllowanceFromLibrary", swParamType_e.swParamTypeString, 0, 0)
                attAttDef.AddParameter("MaterialType", swParamType_e.swParamTypeString, 0, 0)
                ' Register must come after all AddParameter calls and before CreateInstance5, or
                ' the new instance lacks these parameters and the GetParameter calls below return
                ' Nothing.
                attAttDef.Register()
                blockAtt = attAttDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
                attParam = blockAtt.GetParameter("MachiningAllowanceWidth")
                attParam.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MachiningAllowanceHeight")
                attParam.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MachiningAllowanceLength")
                attParam.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MaterialOption")
                attParam.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MountingFace")
                attParam.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("BlockLength")
                attParam.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("BlockWidth")
                attParam.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("BlockHeight")
                attParam.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MATERIALCROSS_SECTION")
                attParam.SetStringValue2(MaterialCrossSection, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MATERIALCROSS_SECTIONVALUES")
                attParam.SetStringValue2(MaterialCrossSectionValues, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MachiningAllowanceFromLibrary")
                ' VB converts the Boolean to its string form, so the stored value is the text True
                ' or False.
                attParam.SetStringValue2(isAllowanceFromLibrary, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MaterialType")
                attParam.SetStringValue2(MaterialType, swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                ' An instance was created from an already registered definition, but it may lack
                ' the width parameter; its absence is taken to mean the definition has the wrong
                ' shape.
                attParam = blockAtt.GetParameter("MachiningAllowanceWidth")
                If attParam Is Nothing Then
                    ' The incomplete instance is removed, the parameter list is added again, and
                    ' the definition is re-registered and instantiated. The width parameter is
                    ' then fetched so the shared code below can set it.
                    blockAtt.Delete(True)
                    attAttDef.AddParameter("MachiningAllowanceWidth", swParamType_e.swParamTypeDouble, 0, 0)
                    attAttDef.AddParameter("MachiningAllowanceHeight", swParamType_e.swParamTypeDouble, 0, 0)
                    attAttDef.AddParameter("MachiningAllowanceLength", swParamType_e.swParamTypeDouble, 0, 0)
                    attAttDef.AddParameter("MaterialOption", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("MountingFace", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("BlockLength", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("BlockHeight", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("BlockWidth", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("MATERIALCROSS_SECTION", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("MATERIALCROSS_SECTIONVALUES", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("MachiningAllowanceFromLibrary", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.AddParameter("MaterialType", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.Register()
                    blockAtt = attAttDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
                    attParam = blockAtt.GetParameter("MachiningAllowanceWidth")
                End If
                ' Both sub-paths reach this point with attParam pointing at the width parameter.
                ' Every later lookup in this branch assumes the full parameter set is present.
                attParam.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")

                attParam = blockAtt.GetParameter("MachiningAllowanceHeight")
                attParam.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")

                attParam = blockAtt.GetParameter("MachiningAllowanceLength")
                attParam.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MaterialOption")
                attParam.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MountingFace")
                attParam.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("BlockLength")
                attParam.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("BlockWidth")
                attParam.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("BlockHeight")
                attParam.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MATERIALCROSS_SECTION")
                attParam.SetStringValue2(MaterialCrossSection, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MATERIALCROSS_SECTIONVALUES")
                attParam.SetStringValue2(MaterialCrossSectionValues, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MachiningAllowanceFromLibrary")
                attParam.SetStringValue2(isAllowanceFromLibrary, swInConfigurationOpts_e.swThisConfiguration, "")
                attParam = blockAtt.GetParameter("MaterialType")
                attParam.SetStringValue2(MaterialType, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' The feature already exists, so its attribute object is taken and its values are
            ' overwritten for the current configuration only.
            blockAtt = blockSelectOption.GetSpecificFeature2()
            attParam = blockAtt.GetParameter("MachiningAllowanceWidth")
            attParam.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")

            attParam = blockAtt.GetParameter("MachiningAllowanceHeight")
            attParam.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")

            attParam = blockAtt.GetParameter("MachiningAllowanceLength")
            attParam.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")
            attParam = blockAtt.GetParameter("MaterialOption")
            attParam.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")

            attParam = blockAtt.GetParameter("MountingFace")
            attParam.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
            attParam = blockAtt.GetParameter("BlockLength")
            attParam.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            attParam = blockAtt.GetParameter("BlockWidth")
            attParam.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            attParam = blockAtt.GetParameter("BlockHeight")
            attParam.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            ' These four parameters are checked for Nothing. An attribute created without them
            ' still gets its allowances, material, face and dimension names updated instead of
            ' failing on a null reference.
            attParam = blockAtt.GetParameter("MATERIALCROSS_SECTION")
            If Not attParam Is Nothing Then
                attParam.SetStringValue2(MaterialCrossSection, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
            attParam = blockAtt.GetParameter("MATERIALCROSS_SECTIONVALUES")
            If Not attParam Is Nothing Then
                attParam.SetStringValue2(MaterialCrossSectionValues, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
            attParam = blockAtt.GetParameter("MachiningAllowanceFromLibrary")
            If Not attParam Is Nothing Then
                attParam.SetStringValue2(isAllowanceFromLibrary, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
            attParam = blockAtt.GetParameter("MaterialType")
            If Not attParam Is Nothing Then
                attParam.SetStringValue2(MaterialType, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        End If
        ' The references are dropped before the same variables are reused for the pressure unit
        ' attribute, so nothing from the block attribute carries into that section.
        blockSelectOption = Nothing
        blockAtt = Nothing
        attParam = Nothing
        attAttDef = Nothing


        ' The pressure unit attribute follows the same find, define, register and recreate pattern
        ' with one string parameter. Any exception here is caught and discarded, so the block
        ' attribute written above stays in place and the caller sees no error.
        Try
            blockSelectOption = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT")
            If blockSelectOption Is Nothing Then
                attAttDef = swApp.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT")
                blockAtt = attAttDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", 1, swInConfigurationOpts_e.swThisConfiguration)
                If blockAtt Is Nothing Then
                    attAttDef.AddParameter("PartPressureUnit", swParamType_e.swParamTypeString, 0, 0)
                    attAttDef.Register()
                    blockAtt = attAttDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", 1, swInConfigurationOpts_e.swThisConfiguration)
                    attParam = blockAtt.GetParameter("PartPressureUnit")
                    attParam.SetStringValue2(strPresureUnit, swInConfigurationOpts_e.swThisConfiguration, "")
                Else
                    attParam = blockAtt.GetParameter("PartPressureUnit")
                    If attParam Is Nothing Then
                        blockAtt.Delete(True)
                        attAttDef.AddParameter("PartPressureUnit", swParamType_e.swParamTypeString, 0, 0)
                        attAttDef.Register()
                        blockAtt = attAttDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", 1, swInConfigurationOpts_e.swThisConfiguration)
                        attParam = blockAtt.GetParameter("PartPressureUnit")
                    End If
                    attParam.SetStringValue2(strPresureUnit, swInConfigurationOpts_e.swThisConfiguration, "")
                End If
            Else
                blockAtt = blockSelectOption.GetSpecificFeature2()
                attParam = blockAtt.GetParameter("PartPressureUnit")
                attParam.SetStringValue2(strPresureUnit, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Closes the form; this handler itself writes no attribute and saves no settings.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves the depth checkbox, the collapsed state and the increment for the current length unit;
    ''' ApplySettings reads the first two back.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            My.Settings.UpdateDepth = chkDepth.Checked

            ' The collapsed state is read from the button caption: a trimmed caption of >> is
            ' saved as minimized, and any other caption as expanded.
            If btnExpand.Text.Trim = ">>" Then
                My.Settings.Minimized = True
            Else
                My.Settings.Minimized = False
            End If
            ' This inner Try means non-numeric increment text, which makes CDbl throw, leaves the
            ' stored increment unchanged but still lets the settings be saved below.
            Try
                ' Millimetre and inch increments are kept apart, so switching units does not reuse
                ' a value typed in the other unit.
                If LengthUnit = swLengthUnit_e.swMM Then
                    My.Settings.IncrementValueMM = CDbl(TextIncreamentValue.Text)

                Else
                    My.Settings.IncrementValueInch = CDbl(TextIncreamentValue.Text)
                End If
            Catch ex As Exception

            End Try

            My.Settings.Save()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Restores the depth checkbox and the panel layout saved by SaveSettings; any error is
    ''' swallowed, so a failure here raises nothing to the caller.
    ''' </summary>
    Private Sub ApplySettings()
        Try
            chkDepth.Checked = My.Settings.UpdateDepth
            ' The caption is set to the opposite of the wanted layout because the click below
            ' toggles it. With Minimized True the caption becomes AS5, and the click then takes
            ' the else branch, collapses Panel2 and narrows the form.
            If My.Settings.Minimized Then
                btnExpand.Text = resManager.GetString("AS5")
            Else
                btnExpand.Text = resManager.GetString("AS2")    ' Modified for resource handling
            End If


            btnExpand.PerformClick()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles between the expanded view, which shows both panels, and the collapsed view, which
    ''' hides Panel2. The current caption decides the direction, and the new caption marks the next
    ''' action.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnExpand.Click
        If btnExpand.Text = resManager.GetString("AS2") Then
            btnExpand.Text = resManager.GetString("AS5")
            SplitContainer1.Panel2Collapsed = False
            SplitContainer1.Panel1Collapsed = False
            ' The width is the designed width passed through ChangeValueAccToDPI, plus any change
            ' in border size between design and runtime. For example, if the current
            ' client-to-form difference is 20 and the designed one is 16, the form gets
            ' ChangeValueAccToDPI(638) plus 4.
            Me.Width = ChangeValueAccToDPI(638) + (CurrentDiffBtwnClientSizeAndFormWidth - DesignedDiffBtwnClientSizeAndFormWidth)
        Else
            btnExpand.Text = resManager.GetString("AS2")
            SplitContainer1.Panel2Collapsed = True
            SplitContainer1.Panel1Collapsed = False
            Me.Width = ChangeValueAccToDPI(249) + (CurrentDiffBtwnClientSizeAndFormWidth - DesignedDiffBtwnClientSizeAndFormWidth)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the temporary preview box from the current spinner values and add/remove options.
    ''' Pass skipUpdate True to defer the graphics redraw when the caller will refresh anyway.
    ''' </summary>
    Private Sub DrawPreviewBody(Optional ByVal skipUpdate As Boolean = False)

        Dim vBoxData As Object
        Dim bodyLength As Double
        Dim bodyHeight As Double
        Dim bodyWidth As Double
        Dim vBoxDimn(8) As Double
        ' The previous preview is removed first so that only one temporary body is shown at a
        ' time.
        DeleteBody(PreviewBody)
        Dim swModeler As Modeler
        swModeler = swApp.GetModeler


        ' In block-drawing mode no change is previewed, so the box shows the initial size minus
        ' the current allowances.
        If isDrawBlock Then
            bodyLength = 0
            bodyWidth = 0
            bodyHeight = 0

        Else
            bodyLength = CDbl(NumericUpDownL.Value)
            ' Removing material makes the change negative. When ShowLBody is set, the change is
            ' zeroed instead and the box keeps its current length.
            If optRemoveL.Checked Then
                bodyLength *= -1
                If ShowLBody Then
                    bodyLength = 0
                End If
            End If
            bodyWidth = CDbl(NumericUpDownW.Value)
            ' The width follows the same rule, using ShowWBody.
            If Me.optRemoveW.Checked Then
                bodyWidth *= -1
                If ShowWBody Then
                    bodyWidth = 0
                End If
            End If

            bodyHeight = CDbl(NumericUpDownH.Value)
            ' The height follows the same rule, using ShowHBody.
            If Me.optRemoveH.Checked Then
                bodyHeight *= -1
                If ShowHBody Then
                    bodyHeight = 0
                End If
            End If
        End If

        ' With Add chosen and a position of 0, the change is subtracted from the center, so the
        ' box grows toward the negative side; otherwise it grows toward the positive side. For
        ' example, with initialL 100, currentMAL 5 and a change of 10, the size is 105 and the
        ' center is 42.5 here, or 52.5 in the other branch.
        If EvaluateToDouble(txtPosL.Text) = 0 And optAddL.Checked Then
            vBoxDimn(0) = oUtil.ChangeValueInInternalUnit((initialL - currentMAL - bodyLength) / 2, LengthUnit)
        Else
            vBoxDimn(0) = oUtil.ChangeValueInInternalUnit((initialL - currentMAL + bodyLength) / 2, LengthUnit)
        End If

        ' The height center is negated, so the box sits along negative Y. The same add-at-zero
        ' rule picks which side the height change goes to.
        If EvaluateToDouble(txtPosH.Text) = 0 And optAddH.Checked Then
            vBoxDimn(1) = -oUtil.ChangeValueInInternalUnit((initialH - currentMAH - bodyHeight) / 2, LengthUnit)
        Else
            vBoxDimn(1) = -oUtil.ChangeValueInInternalUnit((initialH - currentMAH + bodyHeight) / 2, LengthUnit)
        End If
        ' The width center stays at 0 unless Add is chosen with a position of 0, in which case it
        ' moves by the whole change.
        If EvaluateToDouble(txtPosW.Text) = 0 And optAddW.Checked Then
            vBoxDimn(2) = oUtil.ChangeValueInInternalUnit((bodyWidth), LengthUnit)
        Else
            vBoxDimn(2) = 0
        End If

        ' Elements 3 to 5 give the box axis direction, here negative Z. Elements 6 to 8 hold the
        ' L, H and W sizes, each equal to the initial size minus the current allowance plus the
        ' signed change.
        vBoxDimn(3) = 0
        vBoxDimn(4) = 0
        vBoxDimn(5) = -1
        vBoxDimn(6) = oUtil.ChangeValueInInternalUnit((initialL - currentMAL + bodyLength), LengthUnit)
        vBoxDimn(7) = oUtil.ChangeValueInInternalUnit((initialH - currentMAH + bodyHeight), LengthUnit)
        vBoxDimn(8) = oUtil.ChangeValueInInternalUnit((initialW - currentMAW + bodyWidth), LengthUnit)

        vBoxData = vBoxDimn
        ' If CreateBodyFromBox returns Nothing, nothing is shown and PreviewBody stays Nothing for
        ' the next DeleteBody call.
        PreviewBody = swModeler.CreateBodyFromBox(vBoxData)
        If Not PreviewBody Is Nothing Then
            PreviewBody.Display2(oModel, RGB(250, 250, 192), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            Dim matPropVal As Object = PreviewBody.MaterialPropertyValues2
            ' Index 7 of the material property array is transparency; 0.9 makes the preview mostly
            ' see-through so the real model stays visible.
            matPropVal(7) = 0.9
            PreviewBody.MaterialPropertyValues2 = matPropVal
        End If
        ' The redraw is skipped only when the caller asks for it, so several preview changes can
        ' share one refresh.
        If skipUpdate = False Then
            UpdatedSolidworksGraphicRedraw(oModel)
        End If

        swModeler = Nothing
    End Sub
End Class
