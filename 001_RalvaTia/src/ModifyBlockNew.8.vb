' Handles the add/remove toggles for height and width, shows and hides the coloured preview
' bodies, rebuilds those bodies after dimension changes, and reloads size choices when the
' material changes. A remove toggle first checks the amount and the block size. It then sets the
' limit on the numeric box and the scroll range, picks which preview to show, and reads the
' current dimensions through PopulateCurrentDim. With those dimensions it rebuilds the preview
' body for its own axis and any other axis body that already exists. Finally it recomputes the
' current size and the raw stock label. The handlers share the Block*, current*, Show*Body and
' delta*Body fields, so UpdateVisibility must run after the Show flags are set.
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports CommonFunctions
Imports ManifoldTypeEnum
Imports VestLocalization

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When removal is selected, the height to remove must be strictly less than BlockH. Otherwise
    ''' the box turns red and the handler returns before any limit, preview or size is updated.
    ''' </summary>
    Private Sub optRemoveH_CheckedChanged(sender As Object, e As EventArgs) Handles optRemoveH.CheckedChanged
        If Not (Convert.ToDouble(NumericUpDownH.Value) < BlockH) And optRemoveH.Checked Then
            NumericUpDownH.ForeColor = Color.Red
            Return
        End If

        ' The block must be taller than one increment, because the removal limit below is BlockH -
        ' DimensionIncrement; for example, BlockH 2 and increment 0.5 give a maximum of 1.5.
        If Not (BlockH > DimensionIncrement) And optRemoveH.Checked Then
            TextIncreamentValue.ForeColor = Color.Red
            Return
        End If

        ' Colours are reset only after both checks pass, so a red mark stays until the input
        ' becomes valid.
        NumericUpDownH.ForeColor = Me.ForeColor
        TextIncreamentValue.ForeColor = Me.ForeColor

        ' Removal always leaves at least one increment of material, while adding is capped at
        ' 10000.
        If optRemoveH.Checked Then
            NumericUpDownH.Maximum = BlockH - DimensionIncrement
        Else
            NumericUpDownH.Maximum = 10000
        End If
        ShowLBody = False
        ShowWBody = False
        ShowHBody = True
        UpdateVisibility()
        Dim MaInitialW As Double
        Dim MaInitialL As Double
        Dim MaInintialH As Double


        PopulateCurrentDim(MaInitialL, MaInitialW, MaInintialH)
        If optRemoveH.Checked Then
            ' A WinForms scrollbar can only reach Maximum - LargeChange + 1, so LargeChange - 1 is
            ' added to make the last position reachable. For example, BlockH 10, removal 2,
            ' scrollIncrement 0.1 and LargeChange 10 give Maximum 89 and a last value of 80.
            ScrollBarH.Maximum = ((BlockH) - (NumericUpDownH.Value)) / scrollIncrement + ScrollBarH.LargeChange - 1
            ' If the slab would start past the remaining height, the position is clamped to BlockH
            ' minus the removal amount and the scrollbar moves to its last reachable value.
            If EvaluateToDouble(txtPosH.Text) > (BlockH - Convert.ToDouble(NumericUpDownH.Value)) Then
                txtPosH.Text = Math.Round(BlockH - Convert.ToDouble(NumericUpDownH.Value), 4)
                ScrollBarH.Value = ScrollBarH.Maximum - ScrollBarH.LargeChange + 1
            End If
        Else
            ScrollBarH.Maximum = (BlockH) / scrollIncrement + ScrollBarH.LargeChange - 1
        End If
        ' The height body is always rebuilt here; width and length bodies are rebuilt only if they
        ' already exist, so every preview matches the dimensions just read.
        deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), MaInitialL, MaInitialW, MaInintialH, False)
        If deltaWBody IsNot Nothing Then
            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), MaInitialL, MaInitialW, MaInintialH, False)
        End If
        If deltaLBody IsNot Nothing Then
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), MaInitialL, MaInitialW, MaInintialH, False)
        End If
        ' getMultiplier gives +1 for Add and -1 otherwise. For example, a current height of 50
        ' with 5 removed and currentMAH 2 gives 50 - 5 + 2 = 47, and txtH shows 45 because
        ' currentMAH is left out.
        currentH = NumericUpDownCurrentH + Convert.ToDouble(NumericUpDownH.Value) * getMultiplier(optAddH) + currentMAH
        txtH.Text = (currentH - currentMAH)
        lbRawStockValue.Text = getRawStackLabel()
    End Sub
    ''' <summary>
    ''' Same sequence as the height handler, applied to the width axis with its own controls,
    ''' scrollbar and delta body.
    ''' </summary>
    Private Sub optRemoveW_CheckedChanged(sender As Object, e As EventArgs) Handles optRemoveW.CheckedChanged
        If Not (Convert.ToDouble(NumericUpDownW.Value) < BlockW) And optRemoveW.Checked Then
            NumericUpDownW.ForeColor = Color.Red
            Return
        End If

        If Not (BlockW > DimensionIncrement) And optRemoveW.Checked Then
            TextIncreamentValue.ForeColor = Color.Red
            Return
        End If

        NumericUpDownW.ForeColor = Me.ForeColor
        TextIncreamentValue.ForeColor = Me.ForeColor

        If optRemoveW.Checked Then
            NumericUpDownW.Maximum = BlockW - DimensionIncrement
        Else
            NumericUpDownW.Maximum = 10000
        End If
        ShowLBody = False
        ShowWBody = True
        ShowHBody = False

        UpdateVisibility()
        Dim MaInitialW As Double
        Dim MaInitialL As Double
        Dim MaInintialH As Double
        PopulateCurrentDim(MaInitialL, MaInitialW, MaInintialH)
        If optRemoveW.Checked Then
            ScrollBarW.Maximum = ((BlockW) - (NumericUpDownW.Value)) / scrollIncrement + ScrollBarW.LargeChange - 1
            ' Clamps the width position so the removed slab stays inside BlockW.
            If EvaluateToDouble(txtPosW.Text) > (BlockW - Convert.ToDouble(NumericUpDownW.Value)) Then
                txtPosW.Text = Math.Round(BlockW - Convert.ToDouble(NumericUpDownW.Value), 4)
                ScrollBarW.Value = ScrollBarW.Maximum - ScrollBarW.LargeChange + 1
            End If
        Else
            ScrollBarW.Maximum = (BlockW) / scrollIncrement + ScrollBarW.LargeChange - 1
        End If
        deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), MaInitialL, MaInitialW, MaInintialH, False)
        If deltaLBody IsNot Nothing Then
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), MaInitialL, MaInitialW, MaInintialH, False)
        End If
        If deltaHBody IsNot Nothing Then
            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), MaInitialL, MaInitialW, MaInintialH, False)
        End If
        ' Width uses the same add/remove sign rule; txtW shows the value without currentMAW.
        currentW = NumericUpDownCurrentW + Convert.ToDouble(NumericUpDownW.Value) * getMultiplier(optAddW) + currentMAW
        txtW.Text = (currentW - currentMAW)
        lbRawStockValue.Text = getRawStackLabel()
    End Sub

    ''' <summary>
    ''' Applies the ShowHBody, ShowLBody and ShowWBody flags to whichever delta bodies exist. Hidden
    ''' bodies are removed from view, and shown bodies are displayed in their axis colour and made
    ''' partly see-through.
    ''' </summary>
    Private Sub UpdateVisibility()
        ' Graphics updates are off while the three bodies change and are turned back on at the
        ' end. Each body has its own Try, so an error on one body does not stop the others from
        ' updating.
        oModel.ActiveView.EnableGraphicsUpdate = False
        Try
            If deltaHBody IsNot Nothing Then

                If ShowHBody = False Then
                    If deltaHBody.Visible Then
                        ' Temporary bodies are hidden through the model, other bodies through
                        ' HideBody.
                        If deltaHBody.IsTemporaryBody = True Then
                            deltaHBody.Hide(oModel)
                        Else
                            deltaHBody.HideBody(True)
                        End If

                        UpdatedSolidworksGraphicRedraw(oModel)

                    End If
                Else

                    deltaHBody.Display2(oModel, HBodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    ' The material property array is read, element 7 is set to 0.75, and the whole
                    ' array is written back.
                    Dim Mat = deltaHBody.MaterialPropertyValues2
                    Mat(7) = 0.75
                    deltaHBody.MaterialPropertyValues2 = Mat
                    UpdatedSolidworksGraphicRedraw(oModel)
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If deltaLBody IsNot Nothing Then

                If ShowLBody = False Then
                    If deltaLBody.Visible Then
                        If deltaLBody.IsTemporaryBody = True Then
                            deltaLBody.Hide(oModel)
                        Else
                            deltaLBody.HideBody(True)
                        End If
                        UpdatedSolidworksGraphicRedraw(oModel)
                    End If
                Else
                    deltaLBody.Display2(oModel, LBodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim Mat = deltaLBody.MaterialPropertyValues2
                    Mat(7) = 0.75
                    deltaLBody.MaterialPropertyValues2 = Mat
                    UpdatedSolidworksGraphicRedraw(oModel)
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If deltaWBody IsNot Nothing Then

                If ShowWBody = False Then
                    If deltaWBody.Visible Then
                        If deltaWBody.IsTemporaryBody = True Then
                            deltaWBody.Hide(oModel)
                        Else
                            deltaWBody.HideBody(True)
                        End If
                        UpdatedSolidworksGraphicRedraw(oModel)
                    End If
                Else
                    deltaWBody.Display2(oModel, WBodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim Mat = deltaWBody.MaterialPropertyValues2
                    Mat(7) = 0.75
                    deltaWBody.MaterialPropertyValues2 = Mat
                    UpdatedSolidworksGraphicRedraw(oModel)
                End If
            End If
        Catch ex As Exception

        End Try
        oModel.ActiveView.EnableGraphicsUpdate = True

    End Sub
    Private Sub CommandApply_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Writes the raw stock label as L x W x H, each value rounded to 4 places (100.123456 becomes
    ''' 100.1235). It then redraws the main preview and rebuilds each delta body that already
    ''' exists, using freshly read dimensions.
    ''' </summary>
    Private Sub UpdateFormWithNewDimensions()
        lbRawStockValue.Text = Math.Round(currentL, 4).ToString & " x " & Math.Round(currentW, 4).ToString & " x " & Math.Round(currentH, 4).ToString
        DrawPreviewBody(False)

        Dim initialW As Double
        Dim initialL As Double
        Dim initialH As Double
        PopulateCurrentDim(initialL, initialW, initialH)

        If deltaWBody IsNot Nothing Then


            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), initialL, initialW, initialH, False)
        End If
        If deltaLBody IsNot Nothing Then


            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), initialL, initialW, initialH, False)
        End If

        If deltaHBody IsNot Nothing Then

            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), initialL, initialW, initialH, False)
        End If
    End Sub

    ''' <summary>
    ''' The Tag holds the last material name that was processed. An empty Tag counts as a change,
    ''' and the same name picked again (ignoring spaces) is skipped.
    ''' </summary>
    Private Sub ComboMaterialName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboMaterialName.SelectedIndexChanged
        Dim isMaterialChanged As Boolean
        If ComboMaterialName.Tag = Nothing Then
            isMaterialChanged = True
        Else
            If ComboMaterialName.Text.Trim <> ComboMaterialName.Tag.ToString.Trim Then
                isMaterialChanged = True
            Else
                isMaterialChanged = False
            End If
        End If
        If (isMaterialChanged = True) Then


            ' validate and open the database file
            Dim mLayoutVariables As New VESTReadCavityData985.Extensions.classes.LayoutVariables
            Dim DatabaseUnit As String = mLayoutVariables.GetDatabaseUnit(swApp, Nothing, True)

            Dim strLibraryPath As String = mLayoutVariables.LibraryPath
            ' A trailing backslash is removed from the library path before it is checked and used.
            ' An empty path stops the handler with a message.
            If Strings.Right(strLibraryPath, 1) = "\" Then
                strLibraryPath = Strings.Left(strLibraryPath, Len(strLibraryPath) - 1)
            End If
            If strLibraryPath = "" Then
                MsgBox("Library path could not be found.", , DIALOGBOXCAPTION1)
                Exit Sub
            End If
            Dim strMaterialName As String = Trim(ComboMaterialName.Text)
            If strMaterialName = "" Then
                MsgBox("Please select material.", , DIALOGBOXCAPTION1)
                ComboMaterialName.Focus()
                Exit Sub
            End If
            Dim VESTMaterial As VESTDatabaseutility985.MaterialLibrary
            ' If the library cannot be opened, the handler shows a message and exits; the later
            ' failures also close the connection and clear the size list before exiting.
            Try
                VESTMaterial = New VESTDatabaseutility985.MaterialLibrary(strLibraryPath, DatabaseUnit)
            Catch ex As Exception
                MsgBox("Invalid library path." & vbNewLine & "Specify the correct value of database path.", , DIALOGBOXCAPTION1)
                Exit Sub
            End Try

            Dim arrValue() As String = Nothing
            Dim arrItemText() As String = Nothing
            Try
                ' arrValue starts as Nothing, and if it stays Nothing the size list is left empty.
                VESTMaterial.PopulateXSectionList(strMaterialName, arrValue, arrItemText)
            Catch ex As Exception
                VESTMaterial.CloseConn()
                ComboMaterialSize.Items.Clear()
                MsgBox(ex.Message, , DIALOGBOXCAPTION1)
                Exit Sub
            End Try
            Try
                ' Looks up the type for the chosen name. MaterialType is read right after this to
                ' decide between bar and plate handling.
                GetMaterialTypeByName(Trim(ComboMaterialName.Text), MaterialType, AllowanceFromLibrary)

            Catch ex As Exception
                VESTMaterial.CloseConn()
                ComboMaterialSize.Items.Clear()
                MsgBox(ex.Message, , DIALOGBOXCAPTION1)
                Exit Sub
            End Try

            Try
                updateProperty = True
            Catch ex As Exception

            End Try
            ComboMaterialSize.Items.Clear()
            ' A missing or empty material type falls back to "Bar".
            If MaterialType Is Nothing Or MaterialType = "" Then
                MaterialType = "Bar"
            End If
            If MaterialType IsNot Nothing Then
                ' Bars show the cross-section label and "Find Bar"; any other type shows the
                ' thickness label and "Find Plate".
                If MaterialType.ToUpperInvariant.Trim = "Bar".ToUpperInvariant Then
                    lblCrossSection.Visible = True
                    lblThicness.Visible = False
                    FindXSectionNewBlock.Text = "Find Bar"
                Else
                    lblCrossSection.Visible = False
                    lblThicness.Visible = True
                    FindXSectionNewBlock.Text = "Find Plate"
                End If
                If arrValue IsNot Nothing Then
                    If Trim(MaterialType.ToUpperInvariant) = "Bar".ToUpperInvariant Then
                        ' Each entry is expected to hold two values separated by a semicolon. Bars
                        ' list both values joined by " x ", each formatted by FormatNumberVal with
                        ' 3 places.
                        For Index As Integer = LBound(arrValue) To UBound(arrValue)
                            Dim vArr() As String
                            Dim X1 As String
                            Dim X2 As String


                            vArr = Split(arrValue(Index), ";")
                            X1 = vArr(0)
                            X2 = vArr(1)
                            ComboMaterialSize.Items.Add(FormatNumberVal(X1, 3, True) & " x " & FormatNumberVal(X2, 3, True))
                        Next
                    Else
                        ' Non-bar materials list only the first value of each entry.
                        For Index As Integer = LBound(arrValue) To UBound(arrValue)
                            Dim vArr() As String
                            Dim X1 As String
                            Dim X2 As String


                            vArr = Split(arrValue(Index), ";")
                            X1 = vArr(0)
                            X2 = vArr(1)
                            ComboMaterialSize.Items.Add(FormatNumberVal(X1, 3, True))
                        Next
                    End If


                End If

                PopulateComboDimensionAccToMaterialType(MaterialType)
            End If
            ' The dimension combo is disabled after every material change.
            ComboDimension.Enabled = False
            ' In draw-block mode, a new material clears the size fields and makes them editable
            ' again. It also zeroes all block, initial and initial MA dimensions and clears the
            ' tags, so the block must be entered again for the new material.
            If isDrawBlock Then
                txtL.ReadOnly = False
                txtW.ReadOnly = False
                txtH.ReadOnly = False
                txtL.Text = ""
                txtW.Text = ""
                txtH.Text = ""
                BlockH = 0
                BlockL = 0
                BlockW = 0
                initialH = 0
                initialL = 0
                initialW = 0
                initialMAH = 0
                initialMAL = 0
                initialMAW = 0
                txtL.Tag = ""
                txtW.Tag = ""
                txtH.Tag = ""
                ComboDimension.Tag = Nothing
            End If
            ' The library connection is closed only on this success path. The name is then stored
            ' in the Tag so that selecting the same material again does nothing.
            VESTMaterial.CloseConn()
            VESTMaterial = Nothing
            ComboMaterialName.Tag = ComboMaterialName.Text
        End If
    End Sub
    Private Sub CmdAddMaterialSize_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Returns +1 when the given Add button is checked and -1 otherwise. It turns the entered
    ''' amount into a signed change, so adding grows the size and removing shrinks it.
    ''' </summary>
    Private Function getMultiplier(oRDButton As RadioButton) As Integer
        If oRDButton.Checked Then
            Return 1
        Else : Return -1
        End If
    End Function


End Class
