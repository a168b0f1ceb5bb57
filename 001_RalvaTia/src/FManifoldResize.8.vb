' Handles the height, length and width boxes of the resize dialog: allowance boxes txtMAH, txtMAL
' and txtMAW, and delta boxes txtDeltaH, txtDeltaL and txtDeltaW, each checked against its stock
' box txtRStockH, txtRStockL or txtRStockW. Leave handlers pass the form-level ocancel flag to a
' Validated routine, while Validating, ValidateApply and the H and L Validate routines report
' failure through a ByRef Cancel. The ValidateApply routines store the accepted allowance in
' initialMAH, initialMAL or initialMAW, and the delta routines later subtract that stored
' allowance, not the box text. On success a delta routine adds the delta to the stock box, clears
' the delta box, shows stock minus allowance in the LabelDelta labels, refreshes LabelRowStock and
' redraws with DrawBlockLines. Option Strict Off allows the implicit conversions in lines such as
' Cancel = 1 and txtMAH.Text = 0.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports VESTCavityGraphics985.My.Resources
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityGraphics985
Imports VestLocalization

Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form

    'gives information whether the sketch block command or insert command is active

    Private Sub txtMAH_ValidateApply(ByRef Cancel As Boolean)
        ' NumericField_Validate_Allowance checks the text and sets Cancel. Only when Cancel stays
        ' False is the value compared with the stock height and, on success, stored as initialMAH
        ' for the H delta routines.
        NumericField_Validate_Allowance(Cancel, txtMAH.Text)

        If Cancel = False Then
            Dim ActualStockH As Double
            Dim MAH As Double

            ' An empty stock box counts as zero and is never passed to CDbl, which throws on an
            ' empty string.
            If Trim(txtRStockH.Text) <> "" Then
                ActualStockH = CDbl(Trim(txtRStockH.Text))
            Else
                ActualStockH = 0.0#
            End If

            If Trim(txtMAH.Text) <> "" Then
                MAH = CDbl(Trim(txtMAH.Text))
            Else
                ' An empty allowance box is rewritten as the text "0", so the box and the value
                ' used below agree.
                txtMAH.Text = 0
                MAH = 0.0#
            End If

            ' When both values are zero nothing is compared or stored, Cancel stays False and the
            ' labels keep their earlier text.
            If ((ActualStockH = 0 And MAH = 0)) Then Exit Sub

            ' The allowance must leave a positive remainder. Stock 10 with allowance 10 gives 0
            ' and is rejected, as is any allowance above the stock. Cancel = 1 sets the Boolean to
            ' True.
            If ((ActualStockH - MAH) <= 0.0#) Then
                MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            ' Example: stock 100 and allowance 5 store 5 in initialMAH, show the formatted 95 in
            ' LabelDeltaH and "H = " followed by it in LabelDeltaHShow, and keep the unformatted
            ' 95 in initialDeltaH.
            initialMAH = CDbl(MAH)
            LabelDeltaH.Text = FormatNumberVal(ActualStockH - MAH)
            LabelDeltaHShow.Text = "H = " & LabelDeltaH.Text
            initialDeltaH = ActualStockH - MAH
        End If
    End Sub
    Private Sub txtMAl_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMAL.Leave
        ' If focus left the box for CmdCancel, ocancel is True and the Validated routine does
        ' nothing, so an invalid entry cannot block cancelling. ocancel is a form-level field that
        ' every Leave handler here sets before passing it ByRef.
        If Me.CmdCancel.Focused = False Then
            ocancel = False
            txtMAL_Validated(ocancel)
        Else
            ocancel = True
            txtMAL_Validated(ocancel)
        End If
    End Sub
    Private Sub txtMAL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMAL.TextChanged
        ' Each change is passed to ValidateNumericData. The range checks against the stock run
        ' only on Leave or when the value is applied.
        ValidateNumericData(Me.txtMAL)
    End Sub

    Private Sub txtMAL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMAL.Enter
        SetFocusAppropriateTextBox(Me.txtMAL)
    End Sub

    ''' <summary>
    ''' Leave-time check for the length allowance. It has no Cancel to return, so on failure it puts
    ''' focus back in txtMAL with the text selected. It never updates initialMAL or the labels; only
    ''' txtMAL_ValidateApply does that.
    ''' </summary>
    Private Sub txtMAL_Validated(ByRef ocancel As Boolean)
        If ocancel = False Then
            Dim Cancel As Boolean
            ' The local Cancel starts False, so only BlockDimensionAllowance_Validate's verdict
            ' decides whether the stock comparison runs.
            Call BlockDimensionAllowance_Validate(Cancel, txtMAL)
            If Cancel Then
                txtMAL.Focus()
                txtMAL.Select(0, txtMAL.Text.Length)
                Exit Sub
            End If

            Dim ActualStockL As Double
            Dim MAL As Double

            If Trim(txtRStockL.Text) <> "" Then
                ActualStockL = CDbl(Trim(txtRStockL.Text))
            Else
                ActualStockL = 0.0#
            End If

            If Trim(txtMAL.Text) <> "" Then
                MAL = CDbl(Trim(txtMAL.Text))
            Else
                txtMAL.Text = 0
                MAL = 0.0#
            End If

            ' A zero allowance against a zero stock is accepted without a message.
            If ((ActualStockL = 0 And MAL = 0)) Then Exit Sub

            ' A non-positive remainder is reported and focus returns to the box, but the entry is
            ' left as typed.
            If ((ActualStockL - MAL) <= 0.0#) Then
                MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAL.Focus()
                txtMAL.Select(0, txtMAL.Text.Length)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes the same checks as txtMAL_Validated, but reports failure by setting the caller's ByRef
    ''' Cancel instead of moving focus, and stores nothing.
    ''' </summary>
    Private Sub txtMAL_Validating(ByRef Cancel As Boolean)
        Call BlockDimensionAllowance_Validate(Cancel, txtMAL)

        If Cancel = False Then
            Dim ActualStockL As Double
            Dim MAL As Double

            If Trim(txtRStockL.Text) <> "" Then
                ActualStockL = CDbl(Trim(txtRStockL.Text))
            Else
                ActualStockL = 0.0#
            End If

            If Trim(txtMAL.Text) <> "" Then
                MAL = CDbl(Trim(txtMAL.Text))
            Else
                txtMAL.Text = 0
                MAL = 0.0#
            End If

            If ((ActualStockL = 0 And MAL = 0)) Then Exit Sub

            If ((ActualStockL - MAL) <= 0.0#) Then
                MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Apply-time version of the length check. It uses NumericField_Validate_Allowance instead of
    ''' BlockDimensionAllowance_Validate, and on success it is the routine that records initialMAL
    ''' and refreshes LabelDeltaL and LabelDeltaLShow.
    ''' </summary>
    Private Sub txtMAL_ValidateApply(ByRef Cancel As Boolean)
        NumericField_Validate_Allowance(Cancel, txtMAL.Text)

        If Cancel = False Then
            Dim ActualStockL As Double
            Dim MAL As Double

            If Trim(txtRStockL.Text) <> "" Then
                ActualStockL = CDbl(Trim(txtRStockL.Text))
            Else
                ActualStockL = 0.0#
            End If

            If Trim(txtMAL.Text) <> "" Then
                MAL = CDbl(Trim(txtMAL.Text))
            Else
                txtMAL.Text = 0
                MAL = 0.0#
            End If

            If ((ActualStockL = 0 And MAL = 0)) Then Exit Sub

            If ((ActualStockL - MAL) <= 0.0#) Then
                MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            ' Example: stock 250 with allowance 10 sets initialMAL to 10, LabelDeltaL to the
            ' formatted 240 and initialDeltaL to 240.
            initialMAL = CDbl(MAL)
            LabelDeltaL.Text = FormatNumberVal(ActualStockL - MAL)
            LabelDeltaLShow.Text = "L = " & LabelDeltaL.Text
            initialDeltaL = ActualStockL - MAL
        End If
    End Sub

    Private Sub txtMAW_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMAW.Leave
        ' Same Leave routing as for txtMAL: if CmdCancel holds focus, the width check is skipped.
        If Me.CmdCancel.Focused = False Then
            ocancel = False
            txtMAW_Validated(ocancel)
        Else
            ocancel = True
            txtMAW_Validated(ocancel)
        End If
    End Sub
    Private Sub txtMAW_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMAW.TextChanged
        ValidateNumericData(Me.txtMAW)
    End Sub

    Private Sub txtMAW_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMAW.Enter
        SetFocusAppropriateTextBox(Me.txtMAW)
    End Sub
    ''' <summary>
    ''' Leave-time width allowance check. On failure it refocuses and selects txtMAW and stores
    ''' nothing; initialMAW is set only in txtMAW_ValidateApply.
    ''' </summary>
    Private Sub txtMAW_Validated(ByRef ocancel As Boolean)
        If ocancel = False Then
            Dim Cancel As Boolean
            Call BlockDimensionAllowance_Validate(Cancel, txtMAW)

            If Cancel Then
                txtMAW.Focus()
                txtMAW.Select(0, txtMAW.Text.Length)
                Exit Sub
            End If

            Dim ActualStockW As Double
            Dim MAW As Double

            If Trim(txtRStockW.Text) <> "" Then
                ActualStockW = CDbl(Trim(txtRStockW.Text))
            Else
                ActualStockW = 0.0#
            End If

            If Trim(txtMAW.Text) <> "" Then
                MAW = CDbl(Trim(txtMAW.Text))
            Else
                txtMAW.Text = 0
                MAW = 0.0#
            End If

            If ((ActualStockW = 0 And MAW = 0)) Then Exit Sub

            ' Example: stock 40 with allowance 40 leaves 0, so the width message is shown and
            ' focus returns to txtMAW.
            If ActualStockW - MAW <= 0.0# Then
                MsgBox(resManager.GetString("MachiningAllowanceWidthShouldBeLessThanBlockWidth"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAW.Focus()
                txtMAW.Select(0, txtMAW.Text.Length)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports a bad width allowance through the caller's Cancel instead of moving focus. Nothing
    ''' is stored.
    ''' </summary>
    Private Sub txtMAW_Validating(ByRef Cancel As Boolean)
        Call BlockDimensionAllowance_Validate(Cancel, txtMAW)

        If Cancel = False Then
            Dim ActualStockW As Double
            Dim MAW As Double

            If Trim(txtRStockW.Text) <> "" Then
                ActualStockW = CDbl(Trim(txtRStockW.Text))
            Else
                ActualStockW = 0.0#
            End If

            If Trim(txtMAW.Text) <> "" Then
                MAW = CDbl(Trim(txtMAW.Text))
            Else
                txtMAW.Text = 0
                MAW = 0.0#
            End If

            If ((ActualStockW = 0 And MAW = 0)) Then Exit Sub

            If ActualStockW - MAW <= 0.0# Then
                MsgBox(resManager.GetString("MachiningAllowanceWidthShouldBeLessThanBlockWidth"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' On success this sets initialMAW and initialDeltaW and shows "W = " with the remainder. For
    ''' example, stock 60 with allowance 2 shows the formatted 58.
    ''' </summary>
    Private Sub txtMAW_ValidateApply(ByRef Cancel As Boolean)
        NumericField_Validate_Allowance(Cancel, txtMAW.Text)

        If Cancel = False Then
            Dim ActualStockW As Double
            Dim MAW As Double

            If Trim(txtRStockW.Text) <> "" Then
                ActualStockW = CDbl(Trim(txtRStockW.Text))
            Else
                ActualStockW = 0.0#
            End If

            If Trim(txtMAW.Text) <> "" Then
                MAW = CDbl(Trim(txtMAW.Text))
            Else
                txtMAW.Text = 0
                MAW = 0.0#
            End If

            If ((ActualStockW = 0 And MAW = 0)) Then Exit Sub

            If ((ActualStockW - MAW) <= 0.0#) Then
                MsgBox(resManager.GetString("MachiningAllowanceWidthShouldBeLessThanBlockWidth"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            initialMAW = CDbl(MAW)
            LabelDeltaW.Text = FormatNumberVal(ActualStockW - MAW)
            LabelDeltaWShow.Text = "W = " & LabelDeltaW.Text
            initialDeltaW = ActualStockW - MAW
        End If
    End Sub

    Private Sub txtDeltaH_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeltaH.Leave
        ' Routes Leave on txtDeltaH to txtDeltaH_Validated, which does nothing while CmdCancel
        ' holds focus.
        If Me.CmdCancel.Focused = False Then
            ocancel = False
            txtDeltaH_Validated(ocancel)
        Else
            ocancel = True
            txtDeltaH_Validated(ocancel)
        End If
    End Sub
    Private Sub txtDeltaH_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDeltaH.TextChanged
        ValidateNumericData(Me.txtDeltaH)
    End Sub

    Private Sub txtDeltaH_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDeltaH.Enter
        SetFocusAppropriateTextBox(Me.txtDeltaH)
    End Sub

    ''' <summary>
    ''' Treats txtDeltaH as an amount added to the current stock height. The resulting size is stock
    ''' plus delta minus initialMAH. Unlike txtDeltaH_Validated, it ignores IsDrawBlockCommand and
    ''' reports failure through Cancel.
    ''' </summary>
    Private Sub H_Validate(ByRef Cancel As Boolean)
        Call BlockDimension_Validate(Cancel, txtDeltaH)

        If Cancel = False Then
            Dim ActualStockH As Double
            Dim DeltaH As Double
            Dim MAH As Double

            If Trim(txtRStockH.Text) <> "" Then
                ActualStockH = CDbl(Trim(txtRStockH.Text))
            Else
                ActualStockH = 0.0#
            End If

            If Trim(txtDeltaH.Text) <> "" Then
                DeltaH = CDbl(Trim(txtDeltaH.Text))
            Else
                ' An empty delta counts as zero, so the size is recomputed from the current stock
                ' and the stored allowance.
                DeltaH = 0.0#
            End If

            ' The allowance comes from initialMAH, not from the txtMAH box, so an allowance that
            ' has been typed but not applied is not used.
            MAH = initialMAH

            If ((ActualStockH = 0 And DeltaH = 0)) Then Exit Sub

            ' The size must be positive. Stock 10, delta -5 and allowance 5 give 0 and are
            ' rejected, as is a negative result or any result IsTendsToZero flags.
            If ActualStockH + DeltaH - MAH < 0.0# Or IsTendsToZero(ActualStockH + DeltaH - MAH) Then
                MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            ' Here the upper bound is the plain number 999999. txtDeltaH_Validated instead
            ' converts the value through oUtil.ChangeValueInInternalUnit and tests it against 500.
            If ActualStockH + DeltaH - MAH > 999999 Then
                MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            ' Example: stock 100, delta 20 and initialMAH 5 show the formatted 115 as the size,
            ' set txtRStockH to 120 and clear txtDeltaH, so the next delta is measured from the
            ' new stock.
            LabelDeltaH.Text = FormatNumberVal(ActualStockH + DeltaH - MAH)
            LabelDeltaHShow.Text = resManager.GetString("H") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaH.Text
            txtDeltaH.Text = ""
            txtRStockH.Text = FormatNumberVal(ActualStockH + DeltaH)
            ' initialDeltaH is read back from the label, so it holds the value as FormatNumberVal
            ' formatted it, not the raw sum.
            initialDeltaH = CDbl(LabelDeltaH.Text)
            LabelRowStock.Text = getRowStackLabel()
            ' The preview is redrawn only when FromOKButton is False.
            If FromOKButton = False Then
                DrawBlockLines()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Applies a numeric height step without reading txtDeltaH. The bounds match H_Validate, but
    ''' there is no Cancel to set, so a failed check only shows the message and leaves the stock,
    ''' labels and preview unchanged. On success it always redraws, whatever FromOKButton holds.
    ''' dDeltaHeight is ByRef but is not changed here.
    ''' </summary>
    Private Sub txtDeltaHIncreament(ByRef dDeltaHeight As Double)
        Dim ActualStockH As Double
        Dim MAH As Double

        If Trim(txtRStockH.Text) <> "" Then
            ActualStockH = CDbl(Trim(txtRStockH.Text))
        Else
            ActualStockH = 0.0#
        End If

        MAH = initialMAH

        ' A zero step on a zero stock does nothing and shows no message.
        If ((ActualStockH = 0 And dDeltaHeight = 0)) Then Exit Sub

        If ActualStockH + dDeltaHeight - MAH < 0.0# Or IsTendsToZero(ActualStockH + dDeltaHeight - MAH) Then
            MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If

        If ActualStockH + dDeltaHeight - MAH > 999999 Then
            MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If

        LabelDeltaH.Text = FormatNumberVal(ActualStockH + dDeltaHeight - MAH)
        LabelDeltaHShow.Text = resManager.GetString("H") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaH.Text
        txtDeltaH.Text = ""
        txtRStockH.Text = FormatNumberVal(ActualStockH + dDeltaHeight)
        initialDeltaH = CDbl(LabelDeltaH.Text)
        LabelRowStock.Text = getRowStackLabel()
        DrawBlockLines()
    End Sub
    ''' <summary>
    ''' Does nothing when oCancel is True or the box is empty. Otherwise, text rejected by
    ''' BlockDimension_Validate gets focus back with the text selected, and the size is recomputed
    ''' only while IsDrawBlockCommand is True.
    ''' </summary>
    Private Sub txtDeltaH_Validated(ByRef oCancel As Boolean)
        If oCancel = False Then
            If txtDeltaH.Text <> "" Then
                Dim Cancel As Boolean
                Call BlockDimension_Validate(Cancel, txtDeltaH)
                If Cancel Then
                    txtDeltaH.Focus()
                    txtDeltaH.Select(0, txtDeltaH.Text.Length)
                    Exit Sub
                End If
                ' When IsDrawBlockCommand is False, the typed delta stays in the box, the stock is
                ' untouched and only bFocusHBox is reset.
                If IsDrawBlockCommand Then
                    Dim ActualStockH As Double
                    Dim DeltaH As Double
                    Dim MAH As Double

                    If Trim(txtRStockH.Text) <> "" Then
                        ActualStockH = CDbl(Trim(txtRStockH.Text))
                    Else
                        ActualStockH = 0.0#
                    End If

                    If Trim(txtDeltaH.Text) <> "" Then
                        DeltaH = CDbl(Trim(txtDeltaH.Text))
                    Else
                        DeltaH = 0.0#
                    End If

                    ' Before the allowance is considered, the new stock must itself be positive.
                    ' Stock 10 with delta -10 gives 0 and is refused with its own message.
                    If ActualStockH + DeltaH <= 0 Then
                        MsgBox(resManager.GetString("HeightOfBlockShouldBeGreaterThan0"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                        txtDeltaH.Focus()
                        txtDeltaH.Select(0, txtDeltaH.Text.Length)
                        Exit Sub
                    End If

                    MAH = initialMAH

                    If ((ActualStockH = 0 And DeltaH = 0)) Then Exit Sub

                    If ActualStockH + DeltaH - MAH < 0.0# Or IsTendsToZero(ActualStockH + DeltaH - MAH) Then
                        MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                        txtDeltaH.Focus()
                        txtDeltaH.Select(0, txtDeltaH.Text.Length)
                        Exit Sub
                    End If

                    ' The size is converted by oUtil.ChangeValueInInternalUnit using LengthUnit
                    ' before the comparison, so the limit of 500 applies to the converted value,
                    ' not to the number shown.
                    Dim inputValue As Double
                    inputValue = ActualStockH + DeltaH - MAH
                    If oUtil.ChangeValueInInternalUnit(inputValue, LengthUnit) >= 500 Then
                        MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                        txtDeltaH.Focus()
                        txtDeltaH.Select(0, txtDeltaH.Text.Length)
                        Exit Sub
                    End If
                    LabelDeltaH.Text = FormatNumberVal(ActualStockH + DeltaH - MAH)
                    LabelDeltaHShow.Text = resManager.GetString("H") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaH.Text
                    txtDeltaH.Text = ""
                    txtRStockH.Text = FormatNumberVal(ActualStockH + DeltaH)
                    initialDeltaH = CDbl(LabelDeltaH.Text)
                    LabelRowStock.Text = getRowStackLabel()
                    If FromOKButton = False Then
                        DrawBlockLines()
                    End If
                End If
                ' bFocusHBox is cleared whenever the box held text and no check above exited
                ' early, including when IsDrawBlockCommand is False.
                bFocusHBox = False
            End If
        End If
    End Sub

    Private Sub txtDeltaL_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeltaL.Leave
        ' Length delta Leave routing. It uses the same shared ocancel field, so the CmdCancel
        ' focus test decides whether txtDeltaL_Validated acts.
        If Me.CmdCancel.Focused = False Then
            ocancel = False
            txtDeltaL_Validated(ocancel)
        Else
            ocancel = True
            txtDeltaL_Validated(ocancel)
        End If
    End Sub
    Private Sub txtDeltaL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDeltaL.TextChanged
        ValidateNumericData(Me.txtDeltaL)
    End Sub

    Private Sub txtDeltaL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDeltaL.Enter
        SetFocusAppropriateTextBox(Me.txtDeltaL)
    End Sub

    ''' <summary>
    ''' Length version of H_Validate. Example: stock 300, delta -50 and initialMAL 10 show the
    ''' formatted 240, set txtRStockL to 250 and clear txtDeltaL.
    ''' </summary>
    Private Sub L_Validate(ByRef Cancel As Boolean)
        Call BlockDimension_Validate(Cancel, txtDeltaL)

        If Cancel = False Then
            Dim ActualStockL As Double
            Dim DeltaL As Double
            Dim MAL As Double

            If Trim(txtRStockL.Text) <> "" Then
                ActualStockL = CDbl(Trim(txtRStockL.Text))
            Else
                ActualStockL = 0.0#
            End If

            If Trim(txtDeltaL.Text) <> "" Then
                DeltaL = CDbl(Trim(txtDeltaL.Text))
            Else
                DeltaL = 0.0#
            End If

            ' initialMAL is the allowance last accepted by txtMAL_ValidateApply; text still
            ' waiting in txtMAL is ignored.
            MAL = initialMAL

            If ((ActualStockL = 0 And DeltaL = 0)) Then Exit Sub

            If ActualStockL + DeltaL - MAL < 0.0# Or IsTendsToZero(ActualStockL + DeltaL - MAL) Then
                MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            ' Sizes above 999999 are refused through Cancel, and the stock and labels are left
            ' unchanged.
            If ActualStockL + DeltaL - MAL > 999999 Then
                MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = 1
                Exit Sub
            End If

            LabelDeltaL.Text = FormatNumberVal(ActualStockL + DeltaL - MAL)
            LabelDeltaLShow.Text = resManager.GetString("L") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaL.Text
            txtDeltaL.Text = ""
            txtRStockL.Text = FormatNumberVal(ActualStockL + DeltaL)
            initialDeltaL = CDbl(LabelDeltaL.Text)
            LabelRowStock.Text = getRowStackLabel()
            If FromOKButton = False Then
                DrawBlockLines()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a numeric length step with the same bounds as L_Validate. A failure only shows a
    ''' message, and a success always redraws the preview whatever FromOKButton holds.
    ''' </summary>
    Private Sub txtDeltaLIncreament(ByRef dDeltaLength As Double)
        Dim ActualStockL As Double
        Dim MAL As Double

        If Trim(txtRStockL.Text) <> "" Then
            ActualStockL = CDbl(Trim(txtRStockL.Text))
        Else
            ActualStockL = 0.0#
        End If

        MAL = initialMAL

        If ((ActualStockL = 0 And dDeltaLength = 0)) Then Exit Sub

        ' Example: stock 20, step -15 and initialMAL 5 give 0, so the length message is shown and
        ' txtRStockL keeps 20.
        If ActualStockL + dDeltaLength - MAL < 0.0# Or IsTendsToZero(ActualStockL + dDeltaLength - MAL) Then
            MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If

        If ActualStockL + dDeltaLength - MAL > 999999 Then
            MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If

        LabelDeltaL.Text = FormatNumberVal(ActualStockL + dDeltaLength - MAL)
        LabelDeltaLShow.Text = resManager.GetString("L") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaL.Text
        txtDeltaL.Text = ""
        ' The stock box takes stock plus step without the allowance, and the label shows the size
        ' after the allowance is subtracted.
        txtRStockL.Text = FormatNumberVal(ActualStockL + dDeltaLength)
        initialDeltaL = CDbl(LabelDeltaL.Text)
        LabelRowStock.Text = getRowStackLabel()
        DrawBlockLines()
    End Sub
    ''' <summary>
    ''' A true ocancel (the Cancel button holds focus) does nothing, as in the H and allowance
    ''' handlers, so the dialog can be cancelled.
    ''' </summary>
    Private Sub txtDeltaL_Validated(ByRef ocancel As Boolean)
        If ocancel Then
            Exit Sub
        End If
        ' Empty text is ignored. This keeps a Leave after the box was cleared by a successful
        ' entry from validating again.
        If (txtDeltaL.Text <> "") Then
            Dim Cancel As Boolean
            Call BlockDimension_Validate(Cancel, txtDeltaL)
            If Cancel Then
                txtDeltaL.Focus()
                txtDeltaL.Select(0, txtDeltaL.Text.Length)
                Exit Sub
            End If
            ' As for height, the size is recomputed only while IsDrawBlockCommand is True;
            ' otherwise the delta text stays in the box.
            If IsDrawBlockCommand Then
                Dim ActualStockL As Double
                Dim DeltaL As Double
                Dim MAL As Double

                If Trim(txtRStockL.Text) <> "" Then
                    ActualStockL = CDbl(Trim(txtRStockL.Text))
                Else
                    ActualStockL = 0.0#
                End If

                If Trim(txtDeltaL.Text) <> "" Then
                    DeltaL = CDbl(Trim(txtDeltaL.Text))
                Else
                    DeltaL = 0.0#
                End If

                ' The message text is joined from three resource strings instead of one key, and
                ' the stock stays unchanged.
                If ActualStockL + DeltaL <= 0 Then
                    MsgBox(resManager.GetString("BlockLength2") & resManager.GetString("ShouldBeGreaterThan") & resManager.GetString("A0"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    txtDeltaL.Focus()
                    txtDeltaL.Select(0, txtDeltaL.Text.Length)
                    Exit Sub
                End If

                MAL = initialMAL

                If ((ActualStockL = 0 And DeltaL = 0)) Then Exit Sub

                If ActualStockL + DeltaL - MAL < 0.0# Or IsTendsToZero(ActualStockL + DeltaL - MAL) Then
                    MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    txtDeltaL.Focus()
                    txtDeltaL.Select(0, txtDeltaL.Text.Length)
                    Exit Sub
                End If
                Dim inputValue As Double
                inputValue = ActualStockL + DeltaL - MAL
                ' Same unit-converted limit of 500 as for height, checked after the allowance has
                ' been subtracted.
                If oUtil.ChangeValueInInternalUnit(inputValue, LengthUnit) >= 500 Then
                    MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    txtDeltaL.Focus()
                    txtDeltaL.Select(0, txtDeltaL.Text.Length)
                    Exit Sub
                End If

                LabelDeltaL.Text = FormatNumberVal(ActualStockL + DeltaL - MAL)
                LabelDeltaLShow.Text = resManager.GetString("L") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaL.Text
                txtDeltaL.Text = ""
                ' Example: stock 80, delta 20 and initialMAL 4 give txtRStockL 100 and a shown
                ' size of 96.
                txtRStockL.Text = FormatNumberVal(ActualStockL + DeltaL)
                initialDeltaL = CDbl(LabelDeltaL.Text)
                LabelRowStock.Text = getRowStackLabel()
                If FromOKButton = False Then
                    DrawBlockLines()
                End If
            End If
            ' bFocusLBox is reset whenever non-empty text got past the early exits, whether or not
            ' IsDrawBlockCommand was True.
            bFocusLBox = False
        End If
    End Sub

    Private Sub txtDeltaW_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeltaW.Leave
        ' Width delta Leave routing, through the same shared ocancel field and CmdCancel focus
        ' test as the other boxes.
        If Me.CmdCancel.Focused = False Then
            ocancel = False
            txtDeltaW_Validated(ocancel)
        Else
            ocancel = True
            txtDeltaW_Validated(ocancel)
        End If
    End Sub
    Private Sub txtDeltaW_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDeltaW.TextChanged
        ' As with the other boxes, each change to the width delta is passed to ValidateNumericData
        ' before any range check.
        ValidateNumericData(Me.txtDeltaW)
    End Sub

    Private Sub txtDeltaW_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDeltaW.Enter
        SetFocusAppropriateTextBox(Me.txtDeltaW)
    End Sub

End Class
