' Partial class of the ModifyBlock form, which either draws a new manifold block or resizes an
' existing one in the active SolidWorks part. It previews the resize with temporary delta bodies
' along height, width and length. Key-press handlers keep the size, position and allowance boxes
' numeric, and TextChanged handlers turn a box red when its value falls outside the block's
' current range. Load reads the existing block size, allowances and attribute values, and Shown
' then builds the preview, triad and bodies. Each spinner change rebuilds the delta bodies from
' the shared BlockH/W/L and currentH/W/L fields, and FormClosed deletes every temporary body and
' restores the user preference. Two cavity helpers record which cavities count as through before a
' resize and move a cavity centre by the size deltas.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData985
Imports System.Windows.Forms
Imports VESTLockCheck985
Imports System.Math
Imports System.ComponentModel
Imports VESTCreateSlot985.CreateSlots

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds only the delta bodies that already exist, then repositions the preview. Graphics
    ''' updates stay off for the whole rebuild. Both exceptions are swallowed before the redraw, so
    ''' updates are always switched back on and redrawn at the end.
    ''' </summary>
    Private Sub RecreatePreview()
        oModel.ActiveView.EnableGraphicsUpdate = False
        Try
            Dim currentH As Double
            Dim currentW As Double
            Dim currentL As Double

            Try
                ' These locals shadow the form's fields of the same names. They go to
                ' PopulateCurrentDim first, and then every CreateDeltaBody call gets the same
                ' three sizes, so all axis bodies are built against one set of dimensions. If one
                ' call throws, the later ones are skipped, but DrawPreviewBody still runs.
                PopulateCurrentDim(currentH, currentW, currentL)
                If Not deltaHBody Is Nothing Then
                    deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), currentH, currentW, currentL, True)
                End If

                If Not deltaWBody Is Nothing Then
                    deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), currentH, currentW, currentL, True)
                End If

                If Not deltaLBody Is Nothing Then
                    deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), currentH, currentW, currentL, True)
                End If
            Catch ex1 As Exception
            End Try
            DrawPreviewBody(True) ' reposition preview
        Catch ex As Exception
        End Try
        oModel.ActiveView.EnableGraphicsUpdate = True
        CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)
    End Sub

#Region "Text Field Process for Numbers"
    ''' <summary>
    ''' Passing Text Box value which has to be numeric only.
    ''' </summary>
    Private Sub ProcessTextBoxForNumericValue(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' Backspace (8) is passed through untouched, so deleting is never blocked.
        If KeyAscii <> 8 Then
            ' Appending "1" lets partial input such as "" or "2." pass, since ".1" and "2.1" are
            ' numeric. 'e' (101), 'E' (69) and '-' (45) are refused, so exponents and negative
            ' values cannot be typed.
            If Not IsNumeric(oTxtBox.Text + Chr(KeyAscii) + "1") Or KeyAscii = 101 Or KeyAscii = 69 Or KeyAscii = 45 Then
                ' Zero marks the key as rejected for the two steps below.
                KeyAscii = 0
            End If
        End If
        ' A rejected key is written back as Chr(0) and marked handled, so the TextBox inserts
        ' nothing. For example, with text "2." a second "." gives "2..1", which is not numeric, so
        ' it is dropped.
        e.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Calling common procedure that accept only numeric values in a given textbox.
    ''' </summary>
    Private Sub txtDeltaH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Same filter as the other numeric boxes. The sender is cast to TextBox, so it may only be
        ' attached to TextBox events.
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtPosH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosH.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtDeltaL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtPosL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosL.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtDeltaW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtPosW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosW.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtH.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtL.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtW.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtMAL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMAL.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtMAW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMAW.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtMAH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAH.TextChanged
        ' Zero is accepted explicitly, and any other allowance must be below currentH, the block
        ' height including its allowance. With currentH 50, "60" or "50" turns red, while "0" or
        ' "5" keeps the normal colour.
        If EvaluateToDouble(txtMAH.Text) < currentH Or EvaluateToDouble(txtMAH.Text) = 0.0 Then
            txtMAH.ForeColor = Me.ForeColor
        Else
            txtMAH.ForeColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Same rule as the height allowance, checked against currentL.
    ''' </summary>
    Private Sub txtMAL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAL.TextChanged
        If EvaluateToDouble(txtMAL.Text) < currentL Or EvaluateToDouble(txtMAL.Text) = 0.0 Then
            txtMAL.ForeColor = Me.ForeColor
        Else
            txtMAL.ForeColor = Color.Red
        End If
    End Sub

    Private Sub txtMAW_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMAW.TextChanged
        ' Same rule as the height allowance, checked against currentW.
        If EvaluateToDouble(txtMAW.Text) < currentW Or EvaluateToDouble(txtMAW.Text) = 0.0 Then
            txtMAW.ForeColor = Me.ForeColor
        Else
            txtMAW.ForeColor = Color.Red
        End If
    End Sub

    Private Sub txtMAH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMAH.KeyPress
        ProcessTextBoxForNumericValue(CType(sender, System.Windows.Forms.TextBox), e)
    End Sub

    Private Sub txtPosH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPosH.TextChanged
        ' Non-numeric text is flagged and the range check below is skipped, so the implicit
        ' string-to-number comparison never sees it.
        If Not IsNumeric(txtPosH.Text) Then
            txtPosH.ForeColor = Color.Red
            Return
        End If
        ' When adding, the slab may sit anywhere within the full block height. When removing, the
        ' removed thickness must still fit, so the upper bound drops by the spinner value. For
        ' example, BlockH 100 with 20 removed allows positions 0 to 80.
        Dim currentH As Double

        If optAddH.Checked Then
            currentH = BlockH
        Else
            currentH = BlockH - Convert.ToDouble(NumericUpDownH.Value)
        End If
        ' Option Strict Off converts the text to Double for both comparisons. Rounding the bound
        ' to 6 decimals stops a value such as 79.9999999 from rejecting a typed 80.
        If txtPosH.Text >= 0.0 And txtPosH.Text <= Math.Round(currentH, 6) Then
            txtPosH.ForeColor = Me.ForeColor
        Else
            txtPosH.ForeColor = Color.Red
        End If
    End Sub

    Private Sub txtPosL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPosL.TextChanged
        ' Same range rule as the height position, using BlockL and the length spinner.
        If Not IsNumeric(txtPosL.Text) Then
            txtPosL.ForeColor = Color.Red
            Return
        End If
        Dim currentL As Double

        If optAddL.Checked Then
            currentL = BlockL
        Else
            currentL = BlockL - Convert.ToDouble(NumericUpDownL.Value)
        End If
        If txtPosL.Text >= 0.0 And txtPosL.Text <= Math.Round(currentL, 6) Then
            txtPosL.ForeColor = Me.ForeColor
        Else
            txtPosL.ForeColor = Color.Red
        End If
    End Sub

    Private Sub txtPosW_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPosW.TextChanged
        ' Same range rule as the height position, using BlockW and the width spinner.
        If Not IsNumeric(txtPosW.Text) Then
            txtPosW.ForeColor = Color.Red
            Return
        End If
        Dim currentW As Double

        If optAddW.Checked Then
            currentW = BlockW
        Else
            currentW = BlockW - Convert.ToDouble(NumericUpDownW.Value)
        End If

        If txtPosW.Text >= 0.0 And txtPosW.Text <= Math.Round(currentW, 6) Then
            txtPosW.ForeColor = Me.ForeColor
        Else
            txtPosW.ForeColor = Color.Red
        End If
    End Sub
#End Region

    Private Sub ModifyBlock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The constructor found no part to work on.
        If Not isInitialised Then
            Me.Close()
            Exit Sub
        End If
        ' The frame's border and title sizes are kept as width and height differences between the
        ' form and its client area, for use by other members of the form.
        CurrentDiffBtwnClientSizeAndFormWidth = Me.Width - Me.ClientSize.Width
        CurrentDiffBtwnClientSizeAndFormHeight = Me.Height - Me.ClientSize.Height
        ' A block is resized only when the part holds a sketch and the block attribute; otherwise
        ' DrawManifoldBlock draws a new one.
        isDrawBlock = Not (FManifoldResize.IsSomeSketchExistsInPart(oModel) And FManifoldResize.IsPartComponentDefAttributExist(oModel))
        ' Axis planes are created before either drawing or resizing.
        CreateAxisPlanes()

        ' In the order getComboMountingFace maps the indexes.
        For Each strFace As String In New String() {"Front", "Top", "Bottom", "Left", "Right", "Back", "None"}
            ' The display text is localized, but the item index is what getComboMountingFace turns
            ' back into the stored English key.
            ComboMountingFace.Items.Add(resManager.GetString(strFace))
        Next
        ' UpdateBlockDimensions reads both sides of "a x b" back as axis names.
        Dim strAxes() As String = {resManager.GetString("Length"), resManager.GetString("Width"), resManager.GetString("Height")}
        ' Skipping equal names leaves the six ordered pairs of distinct axes, such as "Length x
        ' Width" and "Width x Length".
        For Each strFirst As String In strAxes
            For Each strSecond As String In strAxes
                If strFirst <> strSecond Then ComboDimension.Items.Add(strFirst & " x " & strSecond)
            Next
        Next
        ' Without a material library connection the material combo stays empty, and the default
        ' assignment below is then skipped.
        If Not oMaterialLib Is Nothing Then PopulateMaterialNameList()

        Dim strMaterialName As String = ""
        Dim strMountingFace As String = ""
        ' A new block needs raw sizes typed in, so the three size boxes are shown only in that
        ' mode.
        If isDrawBlock Then
            txtH.Visible = True
            txtL.Visible = True
            txtW.Visible = True
        Else
            ' The block without its allowances; the raw stock adds them.
            Dim LayoutVar As New VESTReadCavityData985.Extensions.classes.LayoutVariables(swApp, oModel)
            ' GetManifoldSize fills the block sizes and allowances. The current sizes then include
            ' the allowance; for example, BlockL 100 with allowance 5 gives currentL 105. The
            ' Double values go into the Text properties through implicit conversion.
            LayoutVar.GetManifoldSize(swApp, oModel, BlockL, BlockW, BlockH, currentMAL, currentMAW, currentMAH)
            currentL = BlockL + currentMAL
            currentW = BlockW + currentMAW
            currentH = BlockH + currentMAH
            txtMAL.Text = currentMAL
            txtMAW.Text = currentMAW
            txtMAH.Text = currentMAH
            ' The attribute feature with the "_1" suffix is tried first, and the plain name is the
            ' fallback.
            Dim oAttFeat As Feature = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            If oAttFeat Is Nothing Then oAttFeat = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            Dim oAttrib As SolidWorks.Interop.sldworks.Attribute = oAttFeat.GetSpecificFeature2
            ' The stored material and mounting face become the defaults for the combos below.
            strMaterialName = oAttrib.GetParameter("MaterialOption").GetStringValue
            strMountingFace = oAttrib.GetParameter("MountingFace").GetStringValue
            UpdateFormWithNewDimensions()
        End If
        ' An empty stored face defaults to "Bottom". The stored English key is localized, so it
        ' matches the text of one of the combo items. Setting the Text selects that item and
        ' raises SelectedIndexChanged.
        ComboMountingFace.Text = resManager.GetString(If(strMountingFace = "", "Bottom", strMountingFace))
        ' An empty stored material falls back to the first library entry.
        If ComboMaterialName.Items.Count > 0 Then ComboMaterialName.Text = If(strMaterialName = "", ComboMaterialName.Items(0), strMaterialName)

        ' scrollIncrement is set first: the increment's TextChanged divides by it.
        If LengthUnit = swLengthUnit_e.swMM Then
            ' Millimetre documents step the scroll bars by 1 and use bar. Any other unit steps by
            ' 0.05 and uses psi and inches, with the increment text loaded from the matching saved
            ' setting.
            scrollIncrement = 1
            strPresureUnit = resManager.GetString("bar")
            LabelUnitName.Text = resManager.GetString("MM1")
            TextIncreamentValue.Text = My.Settings.IncrementValueMM
        Else
            scrollIncrement = 0.05
            strPresureUnit = resManager.GetString("Psi")
            LabelUnitName.Text = resManager.GetString("Inches")
            TextIncreamentValue.Text = My.Settings.IncrementValueInch
        End If
        ' Saved settings are applied only when an existing block is being resized.
        If Not isDrawBlock Then ApplySettings()
    End Sub

    Private Sub ModifyBlock_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' All cleanup shares one Try, so an exception in an early step skips the later steps.
        ' myInstance is cleared after the Try regardless.
        Try
            DeleteBody(PreviewBody)
            DeleteBody(deltaLBody)
            DeleteBody(deltaWBody)
            DeleteBody(deltaHBody)
            If Not oManip Is Nothing Then
                oManip.Remove()
                oManip = Nothing
            End If
            If Not oMaterialLib Is Nothing Then
                oMaterialLib.CloseConn()
                oMaterialLib = Nothing
            End If
            ' Back to the user's setting that the constructor switched off.
            swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, MManifoldResize.ToggleInputDimValueOnCreate)
        Catch ex As Exception
        End Try
        myInstance = Nothing
    End Sub

    Private Sub ModifyBlock_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Cleared after Load, whose mounting-face assignment sets this flag through
        ' SelectedIndexChanged. Only combo changes made after the form appears leave it True.
        updateProperty = False

        ' A new block has no existing geometry to preview, so focus simply goes to the height box.
        If isDrawBlock = True Then
            txtH.Focus()
            Exit Sub
        End If

        ' DoEvents lets the form paint before the slower preview, triad and body creation.
        Application.DoEvents()
        DrawPreviewBody(False)
        DisplayTriad()
        Application.DoEvents()
        CreateBodies()
        Application.DoEvents()
        Application.DoEvents()

        btnOK.Focus()
    End Sub

    Private Sub ModifyBlock_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Clears the flag that records a held key.
        isKeyDown = False
    End Sub

    Private Sub NumericUpDownW_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownW.Enter
        ' Entering a spinner shows only that axis's delta body, then redraws the preview.
        Try
            ShowLBody = False
            ShowWBody = True
            ShowHBody = False
            UpdateVisibility()
            DrawPreviewBody(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NumericUpDownH_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownH.Enter
        Try
            ShowLBody = False
            ShowWBody = False
            ShowHBody = True
            UpdateVisibility()
            DrawPreviewBody(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NumericUpDownL_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownL.Enter
        Try
            ShowLBody = True
            ShowWBody = False
            ShowHBody = False
            UpdateVisibility()
            DrawPreviewBody(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextIncreamentValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextIncreamentValue.KeyPress
        ProcessTextBoxForNumericValue(TextIncreamentValue, e)
    End Sub
    Private Sub TextIncreamentValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextIncreamentValue.TextChanged
        Try
            ' Only a positive number becomes the new DimensionIncrement and is pushed to the
            ' controls. Any other text is flagged red, and the previous increment stays in effect.
            If IsNumeric(TextIncreamentValue.Text) = True Then
                If CDbl(TextIncreamentValue.Text) > 0.0 Then
                    DimensionIncrement = CDbl(TextIncreamentValue.Text)
                    UpdateControlIncrementValue()
                    TextIncreamentValue.ForeColor = Me.ForeColor
                Else
                    TextIncreamentValue.ForeColor = Color.Red
                End If
            Else
                TextIncreamentValue.ForeColor = Color.Red
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NumericUpDownH_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownH.ValueChanged
        ' When removing, a thickness equal to or larger than the block height is flagged and
        ' nothing is rebuilt.
        If Convert.ToDouble(NumericUpDownH.Value) >= BlockH And optRemoveH.Checked Then
            NumericUpDownH.ForeColor = Color.Red
            Return
        End If
        NumericUpDownH.ForeColor = Me.ForeColor

        Dim currentH As Double
        Dim currentW As Double
        Dim currentL As Double

        Try
            ' The preview is redrawn before the delta bodies are rebuilt.
            DrawPreviewBody(False)
            Try
                PopulateCurrentDim(currentH, currentW, currentL)

                If optRemoveH.Checked Then
                    ' A ScrollBar can reach at most Maximum - LargeChange + 1, so LargeChange - 1
                    ' is added. With BlockH 100, 20 removed, step 1 and LargeChange 10, Maximum is
                    ' 89 and the highest reachable value is 80.
                    ScrollBarH.Maximum = CInt(((BlockH - Convert.ToDouble(NumericUpDownH.Value)) / scrollIncrement) + ScrollBarH.LargeChange - 1)

                    ' A position beyond the new limit is clamped to the limit, rounded to 4
                    ' decimals, and the scroll bar moves to its last reachable value.
                    If EvaluateToDouble(txtPosH.Text) > BlockH - Convert.ToDouble(NumericUpDownH.Value) Then
                        txtPosH.Text = Math.Round(BlockH - Convert.ToDouble(NumericUpDownH.Value), 4)
                        ScrollBarH.Value = ScrollBarH.Maximum - ScrollBarH.LargeChange + 1
                    End If
                End If

                ' The height body is always rebuilt here, but the width and length bodies are
                ' rebuilt only if they already exist.
                deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), currentH, currentW, currentL, False)

                If Not deltaWBody Is Nothing Then
                    deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), currentH, currentW, currentL, False)
                End If

                If Not deltaLBody Is Nothing Then
                    deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), currentH, currentW, currentL, False)
                End If

            Catch ex1 As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NumericUpDownL_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownL.ValueChanged
        ' Same flow as the height spinner: the length limit, then scroll range and clamp, then the
        ' length body, then any existing width and height bodies.
        If Convert.ToDouble(NumericUpDownL.Value) >= BlockL And optRemoveL.Checked Then
            NumericUpDownL.ForeColor = Color.Red
            Return
        End If
        NumericUpDownL.ForeColor = Me.ForeColor

        Dim currentH As Double
        Dim currentW As Double
        Dim currentL As Double

        Try
            DrawPreviewBody(False)
            Try
                PopulateCurrentDim(currentH, currentW, currentL)

                If optRemoveL.Checked Then
                    ScrollBarL.Maximum = CInt(((BlockL - Convert.ToDouble(NumericUpDownL.Value)) / scrollIncrement) + ScrollBarL.LargeChange - 1)

                    If EvaluateToDouble(txtPosL.Text) > BlockL - Convert.ToDouble(NumericUpDownL.Value) Then
                        txtPosL.Text = Math.Round(BlockL - Convert.ToDouble(NumericUpDownL.Value), 4)
                        ScrollBarL.Value = ScrollBarL.Maximum - ScrollBarL.LargeChange + 1
                    End If
                End If

                deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), currentH, currentW, currentL, False)

                If Not deltaWBody Is Nothing Then
                    deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), currentH, currentW, currentL, False)
                End If
                If Not deltaHBody Is Nothing Then
                    deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), currentH, currentW, currentL, False)
                End If
            Catch ex1 As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NumericUpDownW_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownW.ValueChanged
        ' Same flow as the height spinner, applied to width.
        If Convert.ToDouble(NumericUpDownW.Value) >= BlockW And optRemoveW.Checked Then
            NumericUpDownW.ForeColor = Color.Red
            Return
        End If
        NumericUpDownW.ForeColor = Me.ForeColor
        Dim currentH As Double
        Dim currentW As Double
        Dim currentL As Double

        Try
            DrawPreviewBody(False)
            Try
                PopulateCurrentDim(currentH, currentW, currentL)

                If optRemoveW.Checked Then
                    ScrollBarW.Maximum = CInt(((BlockW - Convert.ToDouble(NumericUpDownW.Value)) / scrollIncrement) + ScrollBarW.LargeChange - 1)

                    If EvaluateToDouble(txtPosW.Text) > BlockW - Convert.ToDouble(NumericUpDownW.Value) Then
                        txtPosW.Text = Math.Round(BlockW - Convert.ToDouble(NumericUpDownW.Value), 4)
                        ScrollBarW.Value = ScrollBarW.Maximum - ScrollBarW.LargeChange + 1
                    End If
                End If

                deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(NumericUpDownW.Value), currentH, currentW, currentL, False)
                If Not deltaLBody Is Nothing Then
                    deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(NumericUpDownL.Value), currentH, currentW, currentL, False)
                End If

                If Not deltaHBody Is Nothing Then
                    deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(NumericUpDownH.Value), currentH, currentW, currentL, False)
                End If

            Catch ex1 As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextIncreamentValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextIncreamentValue.Validating
        ' Moving focus to Cancel skips validation, so the form can close with invalid increment
        ' text.
        If Me.ActiveControl Is btnCancel Then Exit Sub

        ' Setting e.Cancel keeps focus in the box until the text is numeric and greater than zero.
        If Not IsNumeric(TextIncreamentValue.Text) Then
            e.Cancel = True
            MsgBox(resManager.GetString("EnterNumericValueForDimensionIncrement"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            TextIncreamentValue.Focus()
            Exit Sub
        End If

        If CDbl(TextIncreamentValue.Text) <= 0.0 Then
            e.Cancel = True
            MsgBox(resManager.GetString("DimensionIncrementShouldBeGreaterThan") & resManager.GetString("AS4"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            TextIncreamentValue.Focus()
            Exit Sub
        End If

    End Sub

    Private Sub ComboMountingFace_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMountingFace.SelectedIndexChanged
        Try
            ' Marks the mounting face as changed and stores the English key for the selected
            ' index, whatever the display language.
            updateProperty = True
            cmbMountingFaceText = getComboMountingFace(ComboMountingFace.SelectedIndex)
        Catch ex As Exception

        End Try

    End Sub
    Private Function getComboMountingFace(ByVal CmbIndex As Integer) As String
        ' Indexes follow the item order added in Load. Index -1, when nothing is selected, matches
        ' no case, so the function returns Nothing.
        Select Case CmbIndex
            Case 0
                getComboMountingFace = "Front"
            Case 1
                getComboMountingFace = "Top"
            Case 2
                getComboMountingFace = "Bottom"
            Case 3
                getComboMountingFace = "Left"
            Case 4
                getComboMountingFace = "Right"
            Case 5
                getComboMountingFace = "Back"
            Case 6
                getComboMountingFace = "None"
        End Select

    End Function
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' GetObject with an empty path attaches to the running application instance, and the
        ' cutout form opens on its active document.
        Dim ID2 As SldWorks = GetObject(, "sldworks.Application")
        frmCreateCutout.SetResourceManager(resManager)
        Dim Cform As New frmCreateCutout(ID2, ID2.ActiveDoc)
        Cform.showForm()

    End Sub

    Private Sub ModifyBlock_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' The decision uses the KeyPressKeyCode field, not e.KeyChar. Return clicks OK, Tab moves
        ' focus, and Escape clicks Cancel.
        If KeyPressKeyCode = Keys.Return Then
            e.Handled = True
            btnOK.PerformClick()
            Exit Sub

        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
            Exit Sub

        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            btnCancel.PerformClick()

        End If

    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        ' The manager is Shared, so it serves every instance and must be set before Load, which
        ' reads strings from it.
        resManager = oResourceManager
    End Sub
    ''' <summary>
    '''    This method is use to update virtual cavity location and depth.
    ''' </summary>
    Private Sub UpdateVirtualCavityLocationAndDepth(ByRef oCavityData As VESTReadCavityData985.Extensions.classes.CavityData, ByVal dL As Double, ByVal dW As Double, ByVal dH As Double)
        Dim cavityCenter As MathPoint
        ' With all three deltas zero the cavity is left untouched.
        If dL = 0.0 And dW = 0.0 And dH = 0.0 Then Exit Sub

        Dim arrCavityMathPt(2) As Double
        ' Only cavities with no footprint, or cavities that are their own footprint, are moved.
        If (oCavityData.FootPrintID = "" Or oCavityData.CavityID = oCavityData.FootPrintID) Then
            oCavityData.CavityCenterModelCord(cavityCenter)
            ' The centre is converted to the document's length unit. Length is added on X, and
            ' height and width are subtracted on Y and Z. For example, X 50 with dL 10 becomes 60,
            ' which is rounded to nDecimalLocation and converted back to internal units.
            arrCavityMathPt(0) = oUtil.GetValueFromInternalUnit(cavityCenter.ArrayData(0), LengthUnit) + dL
            arrCavityMathPt(1) = oUtil.GetValueFromInternalUnit(cavityCenter.ArrayData(1), LengthUnit) - dH
            arrCavityMathPt(2) = oUtil.GetValueFromInternalUnit(cavityCenter.ArrayData(2), LengthUnit) - dW

            arrCavityMathPt(0) = oUtil.ChangeValueInInternalUnit(Math.Round(arrCavityMathPt(0), nDecimalLocation), LengthUnit)
            arrCavityMathPt(1) = oUtil.ChangeValueInInternalUnit(Math.Round(arrCavityMathPt(1), nDecimalLocation), LengthUnit)
            arrCavityMathPt(2) = oUtil.ChangeValueInInternalUnit(Math.Round(arrCavityMathPt(2), nDecimalLocation), LengthUnit)

            cavityCenter = swMathUtil.CreatePoint(arrCavityMathPt)

            ' The cavity is moved to the new point and then updated.
            oCavityData.MoveCavity(cavityCenter, False)
            oCavityData.Update(True)
        End If
    End Sub


    Private Function ChangeValueAccToDPI(ByVal InpVal As Double) As Double
        ' Delegates to the shared CavityData scaling routine, using this form as the reference.
        Return VESTReadCavityData985.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function

    ''' <summary>
    ''' This method stores the through cavities before the block resize.
    ''' </summary>
    Private Sub StoreCavityDataBeforeUpdate()
        Dim oCavityData As VESTReadCavityData985.Extensions.classes.CavityData
        'Instance of layout variables class to get all blocks cavities.
        Dim oColCavities As Collection = New VESTReadCavityData985.Extensions.classes.LayoutVariables(swApp, oModel).GetCavitiesOnlyCollection(swApp, oModel, LengthUnit, False)
        Dim currentValue As Double
        Dim blockSizeValue As Double
        For Each oCavityData In oColCavities
            Try
                ' Each cavity has its own Try, so an exception on one cavity skips just that
                ' cavity.
                If oCavityData.PrepareCavityForRead = True Then

                    ' A cavity below version 2 shows a message and ends the scan, leaving the
                    ' collections holding only the cavities recorded so far.
                    If oCavityData.CavityVersion < 2 Then
                        MsgBox(resManager.GetString("OldVersionCavities") + vbNewLine + resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If

                    If Trim(oCavityData.CavityType) = Trim("BH") Then
                        ' The face letter picks which current block size, allowance included, is
                        ' passed as the depth to compare: A/C use height, B/F use width, D/E use
                        ' length, and any other letter uses 0.
                        Select Case Trim(oCavityData.ApparentFaceLocation).ToUpperInvariant
                            Case "A".ToUpperInvariant, "C".ToUpperInvariant
                                currentValue = currentH
                            Case "B".ToUpperInvariant, "F".ToUpperInvariant
                                currentValue = currentW
                            Case "D".ToUpperInvariant, "E".ToUpperInvariant
                                currentValue = currentL
                            Case Else
                                currentValue = 0.0
                        End Select

                        ' An opposite-through cavity is recorded in both collections, and the
                        ' remaining checks are skipped.
                        If IsOppositeCavityThrough(swApp, oCavityData, oColCavities, currentValue) Then
                            OppThroughCavityCollection.Add(True, oCavityData.CavityID)
                            ThroughCavityCollection.Add(oCavityData.CavityID)
                            oCavityData = Nothing
                            Continue For
                        End If
                    End If

                    ' Otherwise a cavity is recorded if it is through by itself. A non-footprint
                    ' "BH" cavity with no thread info on a face whose dimension changes is also
                    ' recorded if it exceeds the percentage of the block size that
                    ' CheckHeightGraterThanValuePerc tests.
                    If IsCavityThrough(swApp, oCavityData) Then
                        ThroughCavityCollection.Add(oCavityData.CavityID)
                    ElseIf Not oCavityData.IsFootPrint And oCavityData.CavityType.ToUpperInvariant = "BH" AndAlso GetThreadInfo(oCavityData).Trim() = "" AndAlso CheckValueChangeInThisDim(oCavityData.ApparentFaceLocation) Then
                        GetBlockSizeValues(oCavityData.ApparentFaceLocation, blockSizeValue)
                        If CheckHeightGraterThanValuePerc(oCavityData, blockSizeValue) Then
                            ThroughCavityCollection.Add(oCavityData.CavityID)
                        End If
                    End If

                End If

            Catch ex As Exception

            End Try

            oCavityData = Nothing
        Next

        oCavityData = Nothing
    End Sub
End Class
