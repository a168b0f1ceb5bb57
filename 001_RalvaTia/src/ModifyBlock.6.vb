' Sizes a block from raw length, width and height minus machining allowances, previews it in
' SolidWorks, and helps choose stock for it. Text changes on txtL, txtW and txtH recolor the
' fields and, when all three pass, write currentL/W/H and redraw the preview. CommandApply_Click
' validates the allowances, stores currentMAL/W/H and BlockL/W/H, then calls
' UpdateFormWithNewDimensions. That method refreshes the labels, redraws the preview and rebuilds
' only the delta bodies that already exist. The material handlers fill the size list from
' oMaterialLib and report which pairs of the current dimensions match a stocked cross-section of
' the selected material.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData985.Extensions.classes
Imports VESTDatabaseutility985
Imports RalvaTia.CommonFunctions

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by ComboMaterialName_SelectedIndexChanged with one "a x b" entry per cross-section of
    ''' the selected material.
    ''' </summary>
    Public WithEvents ComboMaterialSize As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Height allowance text, checked for empty, numeric and less than currentH by
    ''' CommandApply_Click before BlockH is derived from it.
    ''' </summary>
    Public WithEvents txtMAH As System.Windows.Forms.TextBox
    Public WithEvents txtMAW As System.Windows.Forms.TextBox
    Public WithEvents txtMAL As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows the raw size as "L x W x H", each rounded to 4 decimals by
    ''' UpdateFormWithNewDimensions.
    ''' </summary>
    Public WithEvents lbRawStockValue As System.Windows.Forms.Label
    ''' <summary>
    ''' Shows BlockW, the width left after the allowance is subtracted.
    ''' </summary>
    Public WithEvents LabelDeltaWShow As System.Windows.Forms.Label
    Public WithEvents LabelDeltaLShow As System.Windows.Forms.Label
    Public WithEvents LabelDeltaHShow As System.Windows.Forms.Label

    'variables to dimension block around blank face

    Private Sub UpdateVisibility()
        'Control Increases/Decreases from surface of Cavity
        'by toggling the visibility

        'Hiding Temporary bodies from Feature Manager
        'invoke at the end of drawing

        oModel.ActiveView.EnableGraphicsUpdate = False

        ' Each of the three bodies has its own Try, so an exception on one body does not stop the
        ' other two from being updated; errors are swallowed.
        Try
            If Not (deltaHBody Is Nothing) Then
                If ShowHBody = False Then
                    ' Hiding happens only when the body is visible, which avoids a redraw when
                    ' nothing changes.
                    If (deltaHBody.Visible) Then
                        ' Temporary bodies are hidden through Hide on the model, while ordinary
                        ' bodies use HideBody.
                        If deltaHBody.IsTemporaryBody() = True Then
                            deltaHBody.Hide(oModel)
                        Else
                            deltaHBody.HideBody(True)
                        End If
                        UpdatedSolidworksGraphicRedraw(oModel)
                    End If
                Else
                    deltaHBody.Display2(oModel, HBodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim matProps As Object
                    matProps = deltaHBody.MaterialPropertyValues2
                    ' In the SolidWorks material property array, index 7 is transparency, so a
                    ' shown delta body is drawn 75 percent transparent over the model.
                    matProps(7) = 0.75
                    deltaHBody.MaterialPropertyValues2 = matProps
                    UpdatedSolidworksGraphicRedraw(oModel)

                End If
            End If
        Catch ex As Exception
        End Try


        Try
            If Not (deltaLBody Is Nothing) Then
                If ShowLBody = False Then
                    If (deltaLBody.Visible) Then
                        If deltaLBody.IsTemporaryBody() = True Then
                            deltaLBody.Hide(oModel)
                        Else
                            deltaLBody.HideBody(True)
                        End If
                        UpdatedSolidworksGraphicRedraw(oModel)
                    End If
                Else
                    deltaLBody.Display2(oModel, LBodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim matProps As Object
                    matProps = deltaLBody.MaterialPropertyValues2
                    matProps(7) = 0.75
                    deltaLBody.MaterialPropertyValues2 = matProps
                    UpdatedSolidworksGraphicRedraw(oModel)

                End If
            End If
        Catch ex As Exception
        End Try


        Try
            If Not (deltaWBody Is Nothing) Then
                If ShowWBody = False Then
                    If (deltaWBody.Visible) Then
                        If deltaWBody.IsTemporaryBody() = True Then
                            deltaWBody.Hide(oModel)
                        Else
                            deltaWBody.HideBody(True)
                        End If
                        UpdatedSolidworksGraphicRedraw(oModel)
                    End If
                Else
                    deltaWBody.Display2(oModel, WBodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim matProps As Object
                    matProps = deltaWBody.MaterialPropertyValues2
                    matProps(7) = 0.75
                    deltaWBody.MaterialPropertyValues2 = matProps
                    UpdatedSolidworksGraphicRedraw(oModel)

                End If
            End If
        Catch ex As Exception
        End Try

        ' Graphics updates are turned off at the start so the three bodies redraw together; they
        ' are turned back on here after all three blocks.
        oModel.ActiveView.EnableGraphicsUpdate = True

    End Sub


    ''' <summary>
    ''' Validation runs in a fixed order (raw sizes, then L, W and H allowances, each for empty then
    ''' numeric, then each against its raw size), and the first failure focuses its box and stops.
    ''' </summary>
    Private Sub CommandApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandApply.Click

        ' In draw-block mode the raw sizes come from txtL/W/H and a non-numeric entry exits
        ' without a message; otherwise currentL/W/H keep the values already stored.
        If isDrawBlock = True Then

            If Not IsNumeric(txtL.Text) Or Not IsNumeric(txtW.Text) Or Not IsNumeric(txtH.Text) Then
                Exit Sub
            End If

            currentL = EvaluateToDouble(txtL.Text)
            currentW = EvaluateToDouble(txtW.Text)
            currentH = EvaluateToDouble(txtH.Text)

        End If

        If txtMAL.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseEnterValueForMachiningAllowanceLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtMAL.Focus()
            Exit Sub
        End If

        If Not IsNumeric(txtMAL.Text) Then
            MsgBox(resManager.GetString("PleaseEnterANumericValueForMachiningAllowanceLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtMAL.Focus()
            Exit Sub
        End If

        If txtMAW.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseEnterValueForMachiningAllowanceWidth"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtMAW.Focus()
            Exit Sub
        End If

        If Not IsNumeric(txtMAW.Text) Then
            MsgBox(resManager.GetString("PleaseEnterANumericValueForMachiningAllowanceWidth"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtMAW.Focus()
            Exit Sub
        End If

        If txtMAH.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseEnterValueForMachiningAllowanceHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtMAH.Focus()
            Exit Sub
        End If

        If Not IsNumeric(txtMAH.Text) Then
            MsgBox(resManager.GetString("PleaseEnterANumericValueForMachiningAllowanceHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtMAH.Focus()
            Exit Sub
        End If

        If IsNumeric(txtMAL.Text) And IsNumeric(txtMAW.Text) And IsNumeric(txtMAH.Text) Then
            ' The checks use >=, so an allowance equal to or above the raw size is rejected
            ' and the block size stays above zero.
            If CDbl(txtMAL.Text) >= currentL Then
                MsgBox(resManager.GetString("MachiningAllowanceLengthShouldBeLessThanBlockLength"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAL.Focus()
                Exit Sub
            End If
            If CDbl(txtMAW.Text) >= currentW Then
                MsgBox(resManager.GetString("MachiningAllowanceWidthShouldBeLessThanBlockWidth"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAW.Focus()
                Exit Sub
            End If
            If CDbl(txtMAH.Text) >= currentH Then
                MsgBox(resManager.GetString("MachiningAllowanceHeightShouldBeLessThanBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtMAH.Focus()
                Exit Sub
            End If

            ' updateProperty is also set by the material-name handler.
            updateProperty = True

            currentMAL = CDbl(txtMAL.Text)
            currentMAW = CDbl(txtMAW.Text)
            currentMAH = CDbl(txtMAH.Text)

            ' Block size is raw size minus allowance, e.g. currentL 100 with an allowance of 5
            ' gives BlockL 95; the earlier >= checks keep it above zero.
            BlockL = currentL - currentMAL
            BlockW = currentW - currentMAW
            BlockH = currentH - currentMAH

            UpdateFormWithNewDimensions()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the preview body is redrawn from BlockL/W/H first, then the delta bodies
    ''' are rebuilt.
    ''' </summary>
    Private Sub UpdateFormWithNewDimensions()

        ' Values are rounded to 4 decimals for display only, e.g. 95.123456 shows as 95.1235;
        ' BlockL itself is not changed.
        LabelDeltaLShow.Text = resManager.GetString("L") + " " + resManager.GetString("Equalsto") + " " + Math.Round(BlockL, 4).ToString
        LabelDeltaWShow.Text = resManager.GetString("W") + " " + resManager.GetString("Equalsto") + " " + Math.Round(BlockW, 4).ToString
        LabelDeltaHShow.Text = resManager.GetString("H") + " " + resManager.GetString("Equalsto") + " " + Math.Round(BlockH, 4).ToString

        lbRawStockValue.Text = Math.Round(currentL, 4).ToString + " x " + Math.Round(currentW, 4).ToString + " x " + Math.Round(currentH, 4).ToString
        DrawPreviewBody(False)

        'Finding the position of the preview
        Dim initialLength, initialWidth, initialHeight As Double
        ' The three initial values are passed to PopulateCurrentDim and then handed unchanged to
        ' every CreateDeltaBody call below.
        Call PopulateCurrentDim(initialLength, initialWidth, initialHeight)

        ' A delta body is rebuilt only if one already exists, and the new body replaces the old
        ' reference; its position comes from the txtPos box and its amount from the NumericUpDown
        ' for that direction.
        If Not deltaWBody Is Nothing Then
            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), NumericUpDownW.Value, initialLength, initialWidth, initialHeight, False)
        End If

        If Not deltaLBody Is Nothing Then
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), NumericUpDownL.Value, initialLength, initialWidth, initialHeight, False)
        End If

        If Not deltaHBody Is Nothing Then
            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), NumericUpDownH.Value, initialLength, initialWidth, initialHeight, False)
        End If

    End Sub

    Private Sub ComboMaterialName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboMaterialName.SelectedIndexChanged

        'Display x-sections available for this material
        'Find what is the selection for the material list box
        'Pick up the value for this index
        'AS4 etc and populate the corresp list box

        Dim selMaterial As String
        Dim avlStock() As String
        Dim lenValue() As String

        Try

            updateProperty = True

        Catch ex As Exception
        End Try

        ' Material name is trimmed, so a name of only spaces counts as empty.
        selMaterial = Trim(ComboMaterialName.Text)

        Try

            ' On an empty name the method exits before the size list is cleared, so the previous
            ' entries stay.
            If selMaterial = "" Then
                Exit Sub
            End If

            ' avlStock receives one string per cross-section, with its two dimensions separated by
            ' ";".
            oMaterialLib.PopulateXSectionList(selMaterial, avlStock, lenValue)

            ComboMaterialSize.Items.Clear()

            If Not avlStock Is Nothing Then
                ' Drop-down height is 106 when sizes exist and 22 when the material has none.
                ComboMaterialSize.DropDownHeight = 106
                Dim ArrayCount As Integer

                For ArrayCount = LBound(avlStock) To UBound(avlStock)
                    ' Only the first two ";" fields are used, each trimmed and formatted to 3
                    ' decimals; an entry whose field fails CDbl throws, is caught, and leaves the
                    ' list filled only up to that entry.
                    ComboMaterialSize.Items.Add(FormatNumberVal(CDbl(Trim(avlStock(ArrayCount).Split(";")(0))), 3, True) & " x " & FormatNumberVal(CDbl(Trim(avlStock(ArrayCount).Split(";")(1))), 3, True))
                Next

            Else
                ComboMaterialSize.DropDownHeight = 22

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Opens FMaterialSize modally, passing Nothing as its FManifoldResize argument and this form
    ''' as owner, and disposes it once the dialog closes.
    ''' </summary>
    Private Sub CmdAddMaterialSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddMaterialSize.Click
        ' The resource manager is set on FMaterialSize before the form is constructed.
        FMaterialSize.SetResourceManager(resManager)
        Dim oFManifoldResize As FManifoldResize = Nothing
        Dim FMS As New FMaterialSize(oFManifoldResize, Me, LengthUnit)
        FMS.ShowDialog(Me)
        FMS.Dispose()
    End Sub

    ''' <summary>
    ''' Turns a radio button into a sign so the NumericUpDown amount is added when checked and
    ''' subtracted otherwise, e.g. currentL 100, amount 10, optAddL unchecked gives 90.
    ''' </summary>
    Private Function getMultiplier(ByVal oRDButton As System.Windows.Forms.RadioButton) As Integer
        If oRDButton.Checked Then
            Return 1
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Reports every ordered pair of the target dimensions that matches a stocked cross-section of
    ''' the selected material; nothing is shown if no material is chosen or no pair matches.
    ''' </summary>
    Private Sub CommandShowNearestXSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FindXSectionNewBlock.Click
        'Passed values are in Meters

        Dim oMaterial As String
        Dim oMaterialLen As Double
        Dim oMaterialWid As Double
        Dim oMaterialHt As Double

        ' In draw-block mode the sizes come straight from the text boxes through
        ' evaluateCircleDia; otherwise they are the current size plus or minus each requested
        ' change.
        If (isDrawBlock) Then
            oMaterialLen = evaluateCircleDia(txtL.Text)
            oMaterialWid = evaluateCircleDia(txtW.Text)
            oMaterialHt = evaluateCircleDia(txtH.Text)
        Else
            oMaterialLen = currentL + (CType(NumericUpDownL.Value, Double) * getMultiplier(optAddL))
            oMaterialWid = currentW + (CType(NumericUpDownW.Value, Double) * getMultiplier(optAddW))
            oMaterialHt = currentH + (CType(NumericUpDownH.Value, Double) * getMultiplier(optAddH))
        End If

        ' Rounding to 5 decimals keeps the CStr text short; IsCombinationExist then compares at 3
        ' decimals.
        Dim aMaterialWid As Double = System.Math.Round(oMaterialWid, 5)
        Dim aMaterialHt As Double = System.Math.Round(oMaterialHt, 5)
        Dim aMaterialLen As Double = System.Math.Round(oMaterialLen, 5)
        oMaterial = Trim(ComboMaterialName.Text)

        If oMaterial <> "" Then


            'Check if W and H (only on face) is equal to any of the available
            'cross-sections. If so, go through and show a message box


            Dim oMessage As String
            oMessage = ""

            ' Six ordered pairs are tested; each reverse pair is skipped when its two dimensions
            ' are equal, so a square section is reported once, e.g. W 40 and H 40 gives one "Width
            ' x Height" line.
            If IsCombinationExist(CStr(aMaterialWid), CStr(aMaterialHt), oMaterial) Then
                If oMessage = "" Then
                    oMessage = oMessage + CStr(aMaterialWid) + " x " + CStr(aMaterialHt) & " " & resManager.GetString("UsedasWidthxHeight") + resManager.GetString("AS4") + vbCr
                Else
                    oMessage = oMessage + CStr(aMaterialWid) + " x " + CStr(aMaterialHt) & " " & resManager.GetString("UsedasWidthxHeight") + resManager.GetString("AS4") + vbCr
                End If
            End If

            If IsCombinationExist(CStr(aMaterialHt), CStr(aMaterialWid), oMaterial) And (aMaterialHt <> aMaterialWid) Then
                If oMessage = "" Then
                    oMessage = oMessage + CStr(aMaterialHt) + " x " + CStr(aMaterialWid) & " " & resManager.GetString("UsedasHeightxWidth") + resManager.GetString("AS4") + vbCr
                Else
                    oMessage = oMessage + CStr(aMaterialHt) + " x " + CStr(aMaterialWid) & " " & resManager.GetString("UsedasHeightxWidth") + resManager.GetString("AS4") + vbCr

                End If

            End If

            If IsCombinationExist(CStr(aMaterialHt), CStr(aMaterialLen), oMaterial) Then
                If oMessage = "" Then
                    oMessage = oMessage + CStr(aMaterialHt) + " x " + CStr(aMaterialLen) & " " & resManager.GetString("UsedasHeightxLength") + resManager.GetString("AS4") + vbCr
                Else
                    oMessage = oMessage + CStr(aMaterialHt) + " x " + CStr(aMaterialLen) & " " & resManager.GetString("UsedasHeightxLength") + resManager.GetString("AS4") + vbCr
                End If

            End If

            If IsCombinationExist(CStr(aMaterialLen), CStr(aMaterialHt), oMaterial) And (aMaterialLen <> aMaterialHt) Then
                If oMessage = "" Then
                    oMessage = oMessage + CStr(aMaterialLen) + " x " + CStr(aMaterialHt) & " " & resManager.GetString("UsedasLengthxHeight") + resManager.GetString("AS4") + vbCr
                Else
                    oMessage = oMessage + CStr(aMaterialLen) + " x " + CStr(aMaterialHt) & " " & resManager.GetString("UsedasLengthxHeight") + resManager.GetString("AS4") + vbCr
                End If

            End If

            If IsCombinationExist(CStr(aMaterialLen), CStr(aMaterialWid), oMaterial) Then
                If oMessage = "" Then
                    oMessage = oMessage + CStr(aMaterialLen) + " x " + CStr(aMaterialWid) & " " & resManager.GetString("UsedasLengthxWidth") + resManager.GetString("AS4") + vbCr
                Else
                    oMessage = oMessage + CStr(aMaterialLen) + " x " + CStr(aMaterialWid) & " " & resManager.GetString("UsedasLengthxWidth") + resManager.GetString("AS4") + vbCr
                End If

            End If

            If IsCombinationExist(CStr(aMaterialWid), CStr(aMaterialLen), oMaterial) And (aMaterialWid <> aMaterialLen) Then
                If oMessage = "" Then
                    oMessage = oMessage + CStr(aMaterialWid) + " x " + CStr(aMaterialLen) & " " & resManager.GetString("UsedasWidthxLength") + resManager.GetString("AS4") + vbCr
                Else
                    oMessage = oMessage + CStr(aMaterialWid) + " x " + CStr(aMaterialLen) & " " & resManager.GetString("UsedasWidthxLength") + resManager.GetString("AS4") + vbCr
                End If

            End If

            ' Matches are collected one per line with vbCr and shown in a single message box.
            If oMessage <> "" Then
                MsgBox(oMessage, MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Order matters: dim1 must match the first ";" field of a stock entry and dim2 the second,
    ''' which is why the caller tests both orders.
    ''' </summary>
    Public Function IsCombinationExist(ByVal dim1 As String, ByVal dim2 As String, ByVal selMaterial As String) As Boolean
        'Check only in passed in material
        'Given two dimensions check if the two are available in the passed in material

        Dim curX As String
        Dim curY As String
        Dim avlStock() As String
        Dim lenValue() As String
        ' The material list is reloaded on every call, so the six checks in
        ' CommandShowNearestXSection_Click load it six times.
        oMaterialLib.PopulateXSectionList(selMaterial, avlStock, lenValue)

        If Not avlStock Is Nothing Then
            Dim ArrayCount As Integer

            For ArrayCount = LBound(avlStock) To UBound(avlStock)
                Dim dimvals() As String
                dimvals = Split(avlStock(ArrayCount), ";")
                curX = dimvals(0)
                curY = dimvals(1)

                ' Both sides are formatted to 3 decimals before comparing as text, e.g. stock
                ' "40;20" matches dim1 "40.00001" because both become the same 3-decimal string.
                If FormatNumber(curX, 3) = FormatNumber(dim1, 3) And FormatNumber(curY, 3) = FormatNumber(dim2, 3) Then
                    Return True
                End If

            Next

        End If

        ' False also when the material has no cross-sections.
        Return False
    End Function

    ''' <summary>
    ''' One handler serves all three boxes, so every change recolors all three.
    ''' </summary>
    Private Sub txtH_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtH.TextChanged, txtL.TextChanged, txtW.TextChanged
        Dim isValidInput As Boolean

        isValidInput = True

        If IsNumeric(txtH.Text) Then
            ' A value turns the box red when, after conversion from LengthUnit by
            ' ChangeValueInInternalUnit, it reaches 500; a non-numeric value turns it red too.
            If oUtil.ChangeValueInInternalUnit(CDbl(txtH.Text), LengthUnit) >= 500 = True Then
                txtH.ForeColor = Color.Red
                isValidInput = False
            Else
                txtH.ForeColor = Me.ForeColor
            End If
        Else
            txtH.ForeColor = Color.Red
            isValidInput = False
        End If

        If IsNumeric(txtL.Text) Then
            If oUtil.ChangeValueInInternalUnit(CDbl(txtL.Text), LengthUnit) >= 500 = True Then
                txtL.ForeColor = Color.Red
                isValidInput = False
            Else
                txtL.ForeColor = Me.ForeColor
            End If
        Else
            txtL.ForeColor = Color.Red
            isValidInput = False
        End If

        If IsNumeric(txtW.Text) Then
            If oUtil.ChangeValueInInternalUnit(CDbl(txtW.Text), LengthUnit) >= 500 = True Then
                txtW.ForeColor = Color.Red
                isValidInput = False
            Else
                txtW.ForeColor = Me.ForeColor
            End If
        Else
            txtW.ForeColor = Color.Red
            isValidInput = False
        End If

        ' The preview is redrawn only when all three boxes pass.
        If isValidInput = True Then 'valid L,W,H
            DrawNewBlockPreview()
        End If

    End Sub

    Private Sub DrawNewBlockPreview()
        Try
            ' VB And does not short-circuit, so all three isValidValue calls run and a valid box
            ' updates its current value even if another box is invalid; the block is redrawn only
            ' when all three are valid.
            If isValidValue(txtL, currentL) And isValidValue(txtW, currentW) And isValidValue(txtH, currentH) Then

                ' Block size is the current raw size minus the stored allowance, the same rule
                ' CommandApply_Click uses.
                BlockL = currentL - currentMAL
                BlockW = currentW - currentMAW
                BlockH = currentH - currentMAH
                DrawPreviewBody(False)

            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Rejects empty, non-numeric and non-positive text, e.g. "0" or "-3"; Val is written only on
    ''' success, so the caller's variable otherwise keeps its old value.
    ''' </summary>
    Private Function isValidValue(ByVal oTxtBox As System.Windows.Forms.TextBox, ByRef Val As Double) As Boolean

        If oTxtBox.Text.Trim() = String.Empty Then
            Return False
        End If

        If Not IsNumeric(oTxtBox.Text) Then
            Return False
        End If
        If Not (EvaluateToDouble(oTxtBox.Text) > 0) Then
            Return False
        End If
        Val = EvaluateToDouble(oTxtBox.Text)

        Return True

    End Function

End Class
