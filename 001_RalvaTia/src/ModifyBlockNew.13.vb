' Handles the block-resize dialog's keyboard input, per-field validation and live SolidWorks
' preview along length, width and height. KeyDown records the key and Shift state, and the form's
' KeyPress acts on them later. Entering a field sets one of the ShowLBody, ShowWBody or ShowHBody
' flags before UpdateVisibility runs. Each spinner's ValueChanged briefly sets the initial
' dimensions to the block dimensions to redraw the preview, then rebuilds the delta bodies and the
' displayed sizes. State shared across these handlers includes initialL/W/H, BlockL/W/H, the three
' delta bodies and the scroll bars.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization
Imports System.ComponentModel

Partial Public Class ModifyBlockNew
  Inherits System.Windows.Forms.Form

  '' To handle xx.xx1 when + click

  Private Sub From_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    ' Stores the key code and the Shift state for ModifyBlock_KeyPress, which runs after KeyDown
    ' for the same keystroke and decides on Enter, Tab or Escape from these fields rather than
    ' from its own event args.
    KeyPressKeyCode = e.KeyCode
    notShift = Not e.Shift
    isKeyDown = True
  End Sub

  ''' <summary>
  ''' Sets all three flags together so that only the height delta body is marked visible when
  ''' UpdateVisibility reads them. Any exception is swallowed, so a failed visibility update leaves
  ''' the field usable.
  ''' </summary>
  Private Sub txtDeltaH_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      ShowLBody = False
      ShowWBody = False
      ShowHBody = True
      UpdateVisibility()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Same as the height case, but marks only the length delta body visible.
  ''' </summary>
  Private Sub txtDeltaL_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      ShowLBody = True
      ShowWBody = False
      ShowHBody = False
      UpdateVisibility()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Same as the height case, but marks only the width delta body visible.
  ''' </summary>
  Private Sub txtDeltaW_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      ShowLBody = False
      ShowWBody = True
      ShowHBody = False
      UpdateVisibility()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds every delta body that already exists from its position text and spinner value,
  ''' passing True as the last argument. The ValueChanged handlers pass False. It then redraws the
  ''' preview with True.
  ''' </summary>
  Private Sub RecreatePreview()
    ' This line is added as solidworks does not refresh the screen when the transluacy of the body is changed

    oModel.ActiveView.EnableGraphicsUpdate = False
    ' The outer Try wraps DrawPreviewBody, and the inner one wraps the rebuilds, so a failing
    ' rebuild still lets the preview be drawn.
    Try
      Dim dCurrentL As Double, dCurrentW As Double, dCurrentH As Double
      Try
        PopulateCurrentDim(dCurrentL, dCurrentW, dCurrentH)
        ' Only existing bodies are rebuilt, so a direction with no body stays Nothing here.
        If deltaHBody IsNot Nothing Then
          deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), CDbl(NumericUpDownH.Value), dCurrentL, dCurrentW, dCurrentH, True)
        End If
        If deltaWBody IsNot Nothing Then
          deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), CDbl(NumericUpDownW.Value), dCurrentL, dCurrentW, dCurrentH, True)
        End If
        If deltaLBody IsNot Nothing Then
          deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), CDbl(NumericUpDownL.Value), dCurrentL, dCurrentW, dCurrentH, True)
        End If
      Catch ex As Exception
      End Try
      DrawPreviewBody(True)
    Catch ex As Exception
    End Try
    ' Graphics updates are turned back on outside both Try blocks, so this runs even when a
    ' rebuild or the redraw throws.
    oModel.ActiveView.EnableGraphicsUpdate = True
    UpdatedSolidworksGraphicRedraw(oModel)
  End Sub

  Private Sub ProcessTextBoxForNumericValue(ByRef oTxtBox As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
    Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
    If Not (KeyAscii = 8) Then
      ' Appending "1" lets unfinished input such as "12." or "" pass, since "12.1" and "1" are
      ' numeric. Keys 101 ('e'), 69 ('E') and 45 ('-') are refused because IsNumeric would accept exponent
      ' and sign forms. Backspace (8) is always let through.
      If Not IsNumeric(oTxtBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 69 Or KeyAscii = 45 Then
        KeyAscii = 0
      End If
    End If
    ' A rejected key has become Chr(0) and is marked Handled, so the control never inserts it.
    e.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Applies the same filter as ProcessTextBoxForNumericValue to a NumericUpDown's text, so the
  ''' spinner also refuses letters, signs and exponents while typing.
  ''' </summary>
  Private Sub ProcessNumericUpDownForNumericValue(ByRef oTxtBox As NumericUpDown, ByRef e As System.Windows.Forms.KeyPressEventArgs)
    Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
    If Not (KeyAscii = 8) Then
      If Not IsNumeric(oTxtBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 69 Or KeyAscii = 45 Then
        KeyAscii = 0
      End If
    End If
    e.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' These KeyPress handlers all send their sender to the shared filter, so each of them only works
  ''' when the sender is a TextBox.
  ''' </summary>
  Private Sub txtDeltaH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtPosH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosH.KeyPress
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtDeltaL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtPosL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosL.KeyPress
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtDeltaW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtPosW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPosW.KeyPress
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  ''' <summary>
  ''' The block size fields use the same filter as the position fields, so they also accept only
  ''' unsigned decimal input.
  ''' </summary>
  Private Sub txtH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtH.KeyPress
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtL.KeyPress
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtW.KeyPress
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtMAL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtMAW_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  Private Sub txtMAH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    ProcessTextBoxForNumericValue(CType(sender, TextBox), e)
  End Sub

  ''' <summary>
  ''' Only recolours the field and never rejects the text. Non-numeric text exits before CDbl could
  ''' throw. The upper limit is initialH in add mode. In remove mode it is initialH minus the
  ''' removed amount, so the removed slab fits inside the block. For example, with initialH 50 and
  ''' removal 10, 40 stays normal and 45 turns red.
  ''' </summary>
  Private Sub txtPosH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPosH.TextChanged
    If Not IsNumeric(txtPosH.Text) Then
      txtPosH.ForeColor = Color.Red
      Exit Sub
    End If
    Dim to_compare As Double
    If optAddH.Checked Then
      to_compare = initialH
    Else
      to_compare = initialH - CDbl(NumericUpDownH.Value)
    End If

    ' Rounding the limit to 6 places keeps floating-point residue from marking a position that
    ' exactly equals the limit as red.
    If CDbl(txtPosH.Text) >= 0 And CDbl(txtPosH.Text) <= Math.Round(to_compare, 6) Then
      txtPosH.ForeColor = Me.ForeColor
    Else
      txtPosH.ForeColor = Color.Red
    End If
  End Sub

  ''' <summary>
  ''' Length counterpart of txtPosH_TextChanged, using initialL and NumericUpDownL.
  ''' </summary>
  Private Sub txtPosL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPosL.TextChanged
    If Not IsNumeric(txtPosL.Text) Then
      txtPosL.ForeColor = Color.Red
      Exit Sub
    End If
    Dim to_compare As Double
    If optAddL.Checked Then
      to_compare = initialL
    Else
      to_compare = initialL - CDbl(NumericUpDownL.Value)
    End If

    If CDbl(txtPosL.Text) >= 0 And CDbl(txtPosL.Text) <= Math.Round(to_compare, 6) Then
      txtPosL.ForeColor = Me.ForeColor
    Else
      txtPosL.ForeColor = Color.Red
    End If
  End Sub

  ''' <summary>
  ''' Width counterpart of txtPosH_TextChanged, using initialW and NumericUpDownW.
  ''' </summary>
  Private Sub txtPosW_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPosW.TextChanged
    If Not IsNumeric(txtPosW.Text) Then
      txtPosW.ForeColor = Color.Red
      Exit Sub
    End If

    Dim to_compare As Double
    If optAddW.Checked Then
      to_compare = initialW
    Else
      to_compare = initialW - CDbl(NumericUpDownW.Value)
    End If

    If (CDbl(txtPosW.Text) >= 0 And CDbl(txtPosW.Text) <= Math.Round(to_compare, 6)) Then
      txtPosW.ForeColor = Me.ForeColor
    Else
      txtPosW.ForeColor = Color.Red
    End If
  End Sub

  Private Sub ModifyBlock_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    ' Clears the flag that ComboMountingFace_SelectedIndexChanged sets, so only mounting-face
    ' changes made after the form appears are flagged.
    updateProperty = False
    If Not isDrawBlock Then
      ' When modifying an existing block, the preview, triad and bodies are built in that order.
      ' DoEvents lets pending window messages run between the SolidWorks calls. When drawing a new
      ' block, focus goes to the length field instead.
      Application.DoEvents()
      DrawPreviewBody(False)
      DisplayTriad()
      Application.DoEvents()
      CreateBodies()
      Application.DoEvents()
      Application.DoEvents()
      btnOK.Focus()
    Else
      txtL.Focus()
    End If

    ' Set last, so the Escape branch of ModifyBlock_KeyPress only cancels once the form has been
    ' shown.
    ToSkipEscKeyEvent = True
  End Sub

  Private Sub ModifyBlock_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
    ' Clears the flag set by From_KeyDown.
    isKeyDown = False
  End Sub

  ''' <summary>
  ''' Like entering a text field, but it also redraws the preview with False, so the spinner shows
  ''' the width body right away.
  ''' </summary>
  Private Sub NumericUpDownW_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownW.Enter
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

  Private Sub TextIncreamentValue_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextIncreamentValue.KeyPress
    ' The increment spinner gets the same character filter as the text fields.
    ProcessNumericUpDownForNumericValue(TextIncreamentValue, e)
  End Sub

  Private Sub TextIncreamentValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextIncreamentValue.TextChanged
    ' Only a positive numeric value replaces DimensionIncrement and is pushed to the controls by
    ' UpdateControlIncrementValue. Zero, negative or non-numeric text is only shown in red, and
    ' the last valid increment stays in use.
    Try
      If IsNumeric(TextIncreamentValue.Text) Then
        If CDbl(TextIncreamentValue.Text) > 0 Then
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
    Dim tempL As Double = 0, tempW As Double = 0, TempH As Double = 0

    ' In remove mode, the amount must be strictly less than BlockH. For example, with BlockH 30,
    ' removing 30 turns the spinner red and exits, leaving the preview, bodies and sizes
    ' unchanged. In add mode, any value passes.
    If Not (CDbl(NumericUpDownH.Value) < Me.BlockH) And (optRemoveH.Checked = True) Then
      Me.NumericUpDownH.ForeColor = System.Drawing.Color.Red
      Exit Sub
    Else
      Me.NumericUpDownH.ForeColor = Me.ForeColor
    End If
    Try
      tempL = initialL
      tempW = initialW
      TempH = initialH

      ' The initial dimensions are swapped for the block dimensions only while
      ' DrawPreviewBody(False) runs, then restored. Code that reads initialH later still sees the
      ' original values.
      initialL = BlockL
      initialW = BlockW
      initialH = BlockH
      DrawPreviewBody(False)

      initialL = tempL
      initialW = tempW
      initialH = TempH
      Try
        Dim dCurrentL As Double, dCurrentW As Double, dCurrentH As Double
        PopulateCurrentDim(dCurrentL, dCurrentW, dCurrentH)
        If (optRemoveH.Checked = True) Then
          ' A WinForms scroll bar can only reach Maximum - LargeChange + 1, so LargeChange - 1 is
          ' added to make the top value equal the remaining height in steps. For example, BlockH
          ' 50, removal 10, scrollIncrement 0.5 and LargeChange 10 give Maximum 89 and a reachable
          ' top of 80.
          Me.ScrollBarH.Maximum = CInt((BlockH - CDbl(NumericUpDownH.Value)) / scrollIncrement + Me.ScrollBarH.LargeChange - 1)
          ' A position beyond the new remaining height is clamped to it, rounded to 4 places, and
          ' the thumb is moved to the end to match.
          If (EvaluateToDouble(txtPosH.Text) > BlockH - CDbl(NumericUpDownH.Value)) Then
            Me.txtPosH.Text = Math.Round(BlockH - CDbl(NumericUpDownH.Value), 4)
            Me.ScrollBarH.Value = Me.ScrollBarH.Maximum - Me.ScrollBarH.LargeChange + 1
          End If
        End If

        ' The height body is always rebuilt, even if it was Nothing. The width and length bodies
        ' are rebuilt only if they already exist, so they pick up the new current dimensions.
        deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), CDbl(NumericUpDownH.Value), dCurrentL, dCurrentW, dCurrentH, False)
        If deltaWBody IsNot Nothing Then
          deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), CDbl(NumericUpDownW.Value), dCurrentL, dCurrentW, dCurrentH, False)
        End If
        If deltaLBody IsNot Nothing Then
          deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), CDbl(NumericUpDownL.Value), dCurrentL, dCurrentW, dCurrentH, False)
        End If

        ' currentH includes the machining allowance currentMAH, but the text box shows it without
        ' that allowance. For example, if NumericUpDownCurrentH is 40, the value is 5,
        ' getMultiplier returns 1 and currentMAH is 2, then currentH is 47 and txtH shows 45.
        currentH = NumericUpDownCurrentH + CDbl(NumericUpDownH.Value) * getMultiplier(optAddH) + currentMAH
        Me.txtH.Text = currentH - Me.currentMAH
        lbRawStockValue.Text = getRawStackLabel()


      Catch ex As Exception

      End Try
    Catch ex As Exception
    End Try
  End Sub

  Private Sub NumericUpDownL_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownL.ValueChanged
    Dim tempL As Double = 0, tempW As Double = 0, TempH As Double = 0
    ' Length counterpart of the height handler. The removal must stay below BlockL, or the spinner
    ' turns red and nothing is rebuilt.
    If Not (CDbl(NumericUpDownL.Value) < Me.BlockL) And (optRemoveL.Checked = True) Then
      Me.NumericUpDownL.ForeColor = System.Drawing.Color.Red
      Exit Sub
    Else
      Me.NumericUpDownL.ForeColor = Me.ForeColor
    End If
    Try
      tempL = initialL
      tempW = initialW
      TempH = initialH

      initialL = BlockL
      initialW = BlockW
      initialH = BlockH
      DrawPreviewBody(False)

      initialL = tempL
      initialW = tempW
      initialH = TempH
      Try
        Dim dCurrentL As Double, dCurrentW As Double, dCurrentH As Double
        PopulateCurrentDim(dCurrentL, dCurrentW, dCurrentH)
        If (optRemoveL.Checked = True) Then
          ' Same scroll-bar sizing as for height: the reachable top value equals (BlockL -
          ' removal) / scrollIncrement.
          Me.ScrollBarL.Maximum = CInt((BlockL - CDbl(NumericUpDownL.Value)) / scrollIncrement + Me.ScrollBarL.LargeChange - 1)
          If (EvaluateToDouble(txtPosL.Text) > BlockL - CDbl(NumericUpDownL.Value)) Then
            Me.txtPosL.Text = Math.Round(BlockL - CDbl(NumericUpDownL.Value), 4)
            Me.ScrollBarL.Value = Me.ScrollBarL.Maximum - Me.ScrollBarL.LargeChange + 1
          End If
        End If

        ' The length body is always rebuilt, then the width and height bodies only if they exist.
        deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), CDbl(NumericUpDownL.Value), dCurrentL, dCurrentW, dCurrentH, False)
        If deltaWBody IsNot Nothing Then
          deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), CDbl(NumericUpDownW.Value), dCurrentL, dCurrentW, dCurrentH, False)
        End If
        If deltaHBody IsNot Nothing Then
          deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), CDbl(NumericUpDownH.Value), dCurrentL, dCurrentW, dCurrentH, False)
        End If


        ' currentL includes currentMAL, and txtL shows the length without it.
        currentL = NumericUpDownCurrentL + CDbl(NumericUpDownL.Value) * getMultiplier(optAddL) + currentMAL
        Me.txtL.Text = currentL - Me.currentMAL
        lbRawStockValue.Text = getRawStackLabel()


      Catch ex As Exception

      End Try
    Catch ex As Exception

    End Try
  End Sub

  Private Sub NumericUpDownW_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownW.ValueChanged
    Dim tempL As Double = 0, tempW As Double = 0, TempH As Double = 0
    ' Width counterpart of the height handler. The removal must stay below BlockW.
    If Not (CDbl(NumericUpDownW.Value) < Me.BlockW) And (optRemoveW.Checked = True) Then
      Me.NumericUpDownW.ForeColor = System.Drawing.Color.Red
      Exit Sub
    Else
      Me.NumericUpDownW.ForeColor = Me.ForeColor
    End If
    Try
      tempL = initialL
      tempW = initialW
      TempH = initialH

      initialL = BlockL
      initialW = BlockW
      initialH = BlockH
      DrawPreviewBody(False)

      initialL = tempL
      initialW = tempW
      initialH = TempH
      Try
        Dim dCurrentL As Double, dCurrentW As Double, dCurrentH As Double
        PopulateCurrentDim(dCurrentL, dCurrentW, dCurrentH)
        If (optRemoveW.Checked = True) Then
          Me.ScrollBarW.Maximum = CInt((BlockW - CDbl(NumericUpDownW.Value)) / scrollIncrement + Me.ScrollBarW.LargeChange - 1)
          If (EvaluateToDouble(txtPosW.Text) > BlockW - CDbl(NumericUpDownW.Value)) Then
            Me.txtPosW.Text = Math.Round(BlockW - CDbl(NumericUpDownW.Value), 4)
            Me.ScrollBarW.Value = Me.ScrollBarW.Maximum - Me.ScrollBarW.LargeChange + 1
          End If
        End If

        ' The width body is always rebuilt, then the length and height bodies only if they exist.
        deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), CDbl(NumericUpDownW.Value), dCurrentL, dCurrentW, dCurrentH, False)
        If deltaLBody IsNot Nothing Then
          deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), CDbl(NumericUpDownL.Value), dCurrentL, dCurrentW, dCurrentH, False)
        End If
        If deltaHBody IsNot Nothing Then
          deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), CDbl(NumericUpDownH.Value), dCurrentL, dCurrentW, dCurrentH, False)
        End If


        ' currentW includes currentMAW, and txtW shows the width without it.
        currentW = NumericUpDownCurrentW + CDbl(NumericUpDownW.Value) * getMultiplier(optAddW) + currentMAW
        Me.txtW.Text = currentW - Me.currentMAW
        lbRawStockValue.Text = getRawStackLabel()


      Catch ex As Exception

      End Try
    Catch ex As Exception

    End Try
  End Sub

  Private Sub TextIncreamentValue_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextIncreamentValue.Validating
    ' Validation is skipped while Cancel has focus, so the dialog can still be cancelled with an
    ' invalid step. e.Cancel keeps focus in the field. Mono validates every control when the form
    ' closes, so the box is left alone while it is disabled (drawing a block), as on Windows.
    If Me.ActiveControl IsNot Me.btnCancel And TextIncreamentValue.Enabled Then
      If Not IsNumeric(TextIncreamentValue.Text) Then
        e.Cancel = True
        MsgBox(resManager.GetString("EnterNumericValueForDimensionIncrement"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
        TextIncreamentValue.Focus()
      ElseIf Not (CDbl(Me.TextIncreamentValue.Text) > 0) Then
        e.Cancel = True
        MsgBox(resManager.GetString("DimensionIncrementShouldBeGreaterThan") & resManager.GetString("AS4"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
        TextIncreamentValue.Focus()
      End If
    End If
  End Sub

  Private Sub ComboMountingFace_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMountingFace.SelectedIndexChanged
    Try
      ' Marks the mounting face as changed after Shown cleared the flag, and stores the fixed face
      ' name for the selected index.
      updateProperty = True
      cmbMountingFaceText = getComboMountingFace(ComboMountingFace.SelectedIndex)
    Catch ex As Exception
    End Try
  End Sub

  Private Function getComboMountingFace(ByVal CmbIndex As Integer) As String
    ' Maps indexes 0 to 6 to fixed English face names, whatever text the combo shows. Any other
    ' index, including -1 for no selection, leaves the result as Nothing.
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

  Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim swApp As SldWorks
    ' Attaches to a running SolidWorks instance. The shared resource manager is set before
    ' frmCreateCutout is constructed on the active document.
    swApp = GetObject(, "sldworks.Application")
    frmCreateCutout.SetResourceManager(resManager)
    Dim createCutout As New frmCreateCutout(swApp, swApp.ActiveDoc)
    createCutout.showForm()

  End Sub

  Private Sub ModifyBlock_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    ' Acts on the key code saved by From_KeyDown. Enter clicks OK. Tab moves focus forward, or
    ' backward when Shift was held. Escape clicks Cancel only after ModifyBlock_Shown has set
    ' ToSkipEscKeyEvent.
    If (KeyPressKeyCode = Keys.Enter) Then
      e.Handled = True
      btnOK.PerformClick()
    ElseIf (KeyPressKeyCode = Keys.Tab) Then
      Me.ProcessTabKey(notShift)
      e.Handled = True
    ElseIf (KeyPressKeyCode = Keys.Escape) Then
      If ToSkipEscKeyEvent Then
        e.Handled = True
        btnCancel.PerformClick()
      End If
    End If
  End Sub
  ''' <summary>
  ''' Set resource manager
  ''' </summary>
  Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
    ' The field is Shared, so every instance of this form uses the same manager. The message boxes
    ' in TextIncreamentValue_Validating read from it.
    resManager = oResourceManager
  End Sub

  Private Sub UpdateVirtualCavityLocationAndDepth(ByRef oCavityData As CavityData, ByVal dL As Double, ByVal dW As Double, ByVal dH As Double)
    ' All-zero offsets return early, so the cavity is neither moved nor updated.
    If (dL = 0 And dW = 0 And dH = 0) Then
      Exit Sub
    End If
    Dim swMathPoint As MathPoint
    Dim dCoord(2) As Double
    ' Only a cavity with an empty footprint ID, or whose ID equals its footprint ID, is moved.
    ' Other cavities are left as they are.
    If oCavityData.FootPrintID = "" Or oCavityData.CavityID = oCavityData.FootPrintID Then ' check the cavityID of cavity
      oCavityData.CavityCenterModelCord(swMathPoint)
      ' The centre is converted to user length units and shifted: X by +dL, Y by -dH and Z by -dW.
      ' For example, an X of 10 with dL 2.5 becomes 12.5.
      dCoord(0) = oUtil.GetValueFromInternalUnit(swMathPoint.ArrayData(0), LengthUnit) + dL
      dCoord(1) = oUtil.GetValueFromInternalUnit(swMathPoint.ArrayData(1), LengthUnit) - dH
      dCoord(2) = oUtil.GetValueFromInternalUnit(swMathPoint.ArrayData(2), LengthUnit) - dW

      'to round it and save
      dCoord(0) = oUtil.ChangeValueInInternalUnit(Math.Round(dCoord(0), nDecimalLocation), LengthUnit)
      ' Each coordinate is rounded to nDecimalLocation in user units before being converted back,
      ' so the saved location matches the displayed precision.
      dCoord(1) = oUtil.ChangeValueInInternalUnit(Math.Round(dCoord(1), nDecimalLocation), LengthUnit)
      dCoord(2) = oUtil.ChangeValueInInternalUnit(Math.Round(dCoord(2), nDecimalLocation), LengthUnit)


      swMathPoint = swMathUtil.CreatePoint(dCoord)
      ' The cavity is moved to the new point, then updated with True.
      oCavityData.MoveCavity(swMathPoint)
      oCavityData.Update(True)
    End If
  End Sub

  Private Function ChangeValueAccToDPI(ByVal InpVal As Double) As Double
    ' Delegates to CavityData.ChangeDimValueAccordingToDPI, passing this form.
    Return CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
  End Function
End Class
