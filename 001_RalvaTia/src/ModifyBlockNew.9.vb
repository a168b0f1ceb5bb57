' Finds a stock cross-section for a new block and keeps the form's size inputs and preview in
' step. Clicking the find button rounds the current length, width and height. It then asks
' IsCombinationExist whether any orientation already matches a listed section of the selected
' material. If one does, the matches are reported and nothing else happens; otherwise the
' candidates from oMaterialLib.FindXSection are shown in an FShowDimension dialog, and the chosen
' size and dimension are copied back into this form. Edits to txtL, txtW and txtH flag
' out-of-range input in red, gate the machining-allowance button, and redraw the preview through
' DrawNewBlockPreview when isDrawBlock is set.
Imports System.Math
Imports RenneRo
Imports SolidWorks.Interop.swconst

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For a bar, six ordered pairs of the rounded dimensions are checked, and for any other
    ''' material type each single dimension is checked. Any match ends the handler with an
    ''' information box, so the selection dialog is shown only when no current dimension or pair
    ''' already exists for the material. Nothing happens when no material name is entered.
    ''' </summary>
    Private Sub CommandShowNearestXSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FindXSectionNewBlock.Click
        Dim NewL As Double
        Dim NewW As Double
        Dim NewH As Double
        Dim MAW As Double
        Dim MAH As Double
        Dim MAL As Double

        Dim XW As Double
        Dim XH As Double
        Dim XL As Double
        Dim selMaterial As String
        Dim Msg As String
        Dim oShowDimensionForm As FShowDimension
        Dim DimVal() As String

        ' currentL, currentW and currentH already hold the changes of the spin boxes.
        NewL = currentL
        NewW = currentW
        NewH = currentH
        MAW = currentMAW
        MAH = currentMAH
        MAL = currentMAL
        ' Rounding to five decimals keeps floating noise out of the message text, for example
        ' 12.3456789 becomes 12.34568. These Doubles are passed into the String parameters of
        ' IsCombinationExist.
        XW = System.Math.Round(NewW, 5)
        XH = System.Math.Round(NewH, 5)
        XL = System.Math.Round(NewL, 5)
        selMaterial = Trim(ComboMaterialName.Text)
        If selMaterial <> "" Then
            Msg = ""
            If MaterialType.Trim().ToUpperInvariant() = "Bar".ToUpperInvariant() Then
                If IsCombinationExist(XW, XH, selMaterial) Then
                    ' Each match adds one line ending in vbCr, so several matching orientations
                    ' appear as separate lines in one box.
                    If Msg = "" Then
                        Msg = Msg & XW & " x " & XH & " " & resManager.GetString("UsedasWidthxHeight") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XW & " x " & XH & " " & resManager.GetString("UsedasWidthxHeight") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                ' The swapped pair is skipped when both values are equal: with W = H = 20 it would
                ' repeat the width x height line already added.
                If IsCombinationExist(XH, XW, selMaterial) And XH <> XW Then
                    If Msg = "" Then
                        Msg = Msg & XH & " x " & XW & " " & resManager.GetString("UsedasHeightxWidth") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XH & " x " & XW & " " & resManager.GetString("UsedasHeightxWidth") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                If IsCombinationExist(XH, XL, selMaterial) Then
                    If Msg = "" Then
                        Msg = Msg & XH & " x " & XL & " " & resManager.GetString("UsedasHeightxLength") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XH & " x " & XL & " " & resManager.GetString("UsedasHeightxLength") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                If IsCombinationExist(XL, XH, selMaterial) And XL <> XH Then
                    If Msg = "" Then
                        Msg = Msg & XL & " x " & XH & " " & resManager.GetString("UsedasLengthxHeight") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XL & " x " & XH & " " & resManager.GetString("UsedasLengthxHeight") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                If IsCombinationExist(XL, XW, selMaterial) Then
                    If Msg = "" Then
                        Msg = Msg & XL & " x " & XW & " " & resManager.GetString("UsedasLengthxWidth") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XL & " x " & XW & " " & resManager.GetString("UsedasLengthxWidth") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                If IsCombinationExist(XW, XL, selMaterial) And XW <> XL Then
                    If Msg = "" Then
                        Msg = Msg & XW & " x " & XL & " " & resManager.GetString("UsedasWidthxLength") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XW & " x " & XL & " " & resManager.GetString("UsedasWidthxLength") & resManager.GetString("AS4") & vbCr
                    End If
                End If
            Else
                ' Only the first argument matters here, because the non-bar branch of
                ' IsCombinationExist never compares dim2.
                If IsCombinationExist(XL, "", selMaterial) Then
                    If Msg = "" Then
                        Msg = Msg & XL & " " & resManager.GetString("UsedasLength") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XL & " " & resManager.GetString("UsedasLength") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                If IsCombinationExist(XH, "", selMaterial) Then
                    If Msg = "" Then
                        Msg = Msg & XH & " " & resManager.GetString("UsedasHeight") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XH & " " & resManager.GetString("UsedasHeight") & resManager.GetString("AS4") & vbCr
                    End If
                End If
                If IsCombinationExist(XW, "", selMaterial) Then
                    If Msg = "" Then
                        Msg = Msg & XW & " " & resManager.GetString("UsedasWidth") & resManager.GetString("AS4") & vbCr
                    Else
                        Msg = Msg & XW & " " & resManager.GetString("UsedasWidth") & resManager.GetString("AS4") & vbCr
                    End If
                End If
            End If
            ' A non-empty message means the block already fits a listed section, so the dialog is
            ' not needed.
            If Msg <> "" Then
                MsgBox(Msg, MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Exit Sub
            End If

            ' The resource manager is set on the dialog class before construction, so the dialog's
            ' text can come from the same resources as this form.
            FShowDimension.SetResourceManager(resManager)
            oShowDimensionForm = New FShowDimension(MaterialType)
            oShowDimensionForm.oManifoldResizeFormObj = Nothing


            ' The dialog gets a reference back to this form and no manifold resize form.
            oShowDimensionForm.oModifyBlock = Me
            oShowDimensionForm.ListXSections.Items.Clear()
            ' FindXSection fills DimVal with strings shaped "first;second". A bar lists both parts
            ' as "a x b", and other types list only the first part, each formatted to three
            ' decimals.
            oMaterialLib.FindXSection(selMaterial, NewL, NewW, NewH, DimVal)
            If Not (DimVal Is Nothing) Then
                ' If material is a bar, need to delimit second value
                If MaterialType.Trim().ToUpper() = "Bar".ToUpper() Then
                    For i As Integer = LBound(DimVal) To UBound(DimVal)
                        oShowDimensionForm.ListXSections.Items.Add(FormatNumberVal(Trim(DimVal(i).Split(";"c)(0)), 3, True) & " x " & FormatNumberVal(Trim(DimVal(i).Split(";"c)(1)), 3, True))
                    Next
                Else
                    For i As Integer = LBound(DimVal) To UBound(DimVal)
                        oShowDimensionForm.ListXSections.Items.Add(FormatNumberVal(Trim(DimVal(i).Split(";"c)(0)), 3, True))
                    Next
                End If
            End If
            ' Toskip is set before each assignment to the size and dimension combos and ends False
            ' on every OK path. For example, if the size combo is empty and the dialog's dimension
            ' index is 1, Toskip is True while the size text is written. It then follows whether
            ' the written text is empty while the dimension index is copied.
            If oShowDimensionForm.ShowDialog() = DialogResult.OK Then
                If ComboMaterialSize.Text = "" Then
                    If oShowDimensionForm.ComboDimension.SelectedIndex = 0 Then
                        Toskip = False
                    Else
                        Toskip = True
                    End If

                Else
                    Toskip = False
                End If


                ComboMaterialSize.Text = oShowDimensionForm.ListXSections.Text

                If ComboMaterialSize.Text = "" Then
                    Toskip = True
                Else
                    Toskip = False
                End If

                ComboDimension.SelectedIndex = oShowDimensionForm.ComboDimension.SelectedIndex
                Toskip = False
            End If
            ' The dialog is disposed whether or not OK was chosen.
            oShowDimensionForm.Dispose()
            oShowDimensionForm = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Reloads the full section list of the material on every call through PopulateXSectionList and
    ''' returns False when the list is Nothing or nothing matches. For a bar, both parts are
    ''' compared as FormatNumber strings with three decimals, so 10.0004 and 10 both give "10.000"
    ''' and match. Other types compare only the first part, as exact Double equality after
    ''' EvaluateToDouble.
    ''' </summary>
    Public Function IsCombinationExist(ByVal dim1 As String, ByVal dim2 As String, ByVal selMaterial As String) As Boolean
        Dim DimVal() As String
        Dim DimensionVal() As String
        Dim dimension1 As String
        Dim dimension2 As String

        oMaterialLib.PopulateXSectionList(selMaterial, DimVal, DimensionVal)

        If Not (DimVal Is Nothing) Then

            'string dimensions need to be worked with
            ' If material is a bar, dimension value is width x height
            If MaterialType.Trim().ToUpperInvariant() = "Bar".ToUpperInvariant() Then
                For i As Integer = LBound(DimVal) To UBound(DimVal)
                    Dim dims As String() = Split(DimVal(i), ";")
                    dimension1 = dims(0)
                    dimension2 = dims(1)


                    If FormatNumber(dimension1, 3) = FormatNumber(dim1, 3) And _
                        FormatNumber(dimension2, 3) = FormatNumber(dim2, 3) Then
                        Return True
                    End If
                Next i
            Else
                For i As Integer = LBound(DimVal) To UBound(DimVal)
                    Dim dims As String() = Split(DimVal(i), ";")
                    dimension1 = dims(0)
                    dimension2 = dims(1)

                    If EvaluateToDouble(dimension1).Equals(EvaluateToDouble(dim1)) Then

                        Return True

                    End If
                Next i

            End If
        End If

        IsCombinationExist = False
    End Function
    ''' <summary>
    ''' One handler serves all three boxes and revalidates all of them on each keystroke. Each value
    ''' is converted to internal units with LengthUnit; a box turns red if it is non-numeric or
    ''' reaches 500 internal units, and any red box blocks the preview.
    ''' </summary>
    Private Sub txtH_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtL.TextChanged, txtW.TextChanged, txtH.TextChanged
        Dim IsValid As Boolean = True

        If IsNumeric(txtH.Text) Then
            Dim val As System.Double = oUtil.ChangeValueInInternalUnit(CDbl(txtH.Text), LengthUnit)
            If val >= 500.0 Then
                txtH.ForeColor = System.Drawing.Color.Red
                IsValid = False
            Else
                txtH.ForeColor = Me.ForeColor
            End If
        Else
            txtH.ForeColor = System.Drawing.Color.Red
            IsValid = False
        End If
        If IsNumeric(txtL.Text) Then
            Dim val As System.Double = oUtil.ChangeValueInInternalUnit(CDbl(txtL.Text), LengthUnit)
            If val >= 500.0 Then
                txtL.ForeColor = System.Drawing.Color.Red
                IsValid = False
            Else
                txtL.ForeColor = Me.ForeColor
            End If
        Else
            txtL.ForeColor = System.Drawing.Color.Red
            IsValid = False
        End If
        If IsNumeric(txtW.Text) Then
            Dim val As System.Double = oUtil.ChangeValueInInternalUnit(CDbl(txtW.Text), LengthUnit)
            If val >= 500.0 Then
                txtW.ForeColor = System.Drawing.Color.Red
                IsValid = False
            Else
                txtW.ForeColor = Me.ForeColor
            End If
        Else
            txtW.ForeColor = System.Drawing.Color.Red
            IsValid = False
        End If
        ' The button check uses the raw typed numbers without unit conversion and ignores the 500
        ' limit. So three positive values can enable the button even while a box is red.
        If (IsNumeric(txtH.Text) And (IsNumeric(txtL.Text) And IsNumeric(txtW.Text))) Then
            If (CDbl(txtH.Text) > 0 And CDbl(txtL.Text) > 0 And CDbl(txtW.Text) > 0) Then

                btnMachinngAllowance.Enabled = True
            Else
                btnMachinngAllowance.Enabled = False
            End If

        Else
            btnMachinngAllowance.Enabled = False
        End If

        ' The preview is redrawn only when every box passed the checks above and drawing is
        ' switched on for the form.
        If IsValid AndAlso isDrawBlock Then

            DrawNewBlockPreview()
        End If

    End Sub
    ''' <summary>
    ''' The typed sizes are held in initialL, initialW and initialH only while
    ''' DrawPreviewBody(False) runs. The Finally restores the saved values even if drawing throws,
    ''' and the outer Catch drops any error so that typing never raises.
    ''' </summary>
    Private Sub DrawNewBlockPreview()
        Dim dblLengthVal As Double = 0
        Dim dblWidthVal As Double = 0
        Dim dblHeightVal As Double = 0

        Dim dblInitialLVal As Double = 0
        Dim dblInitialWVal As Double = 0
        Dim dblInitialHVal As Double = 0
        Try
            ' The non-short-circuit And evaluates all three boxes. Each one writes its output only
            ' when valid, but drawing needs all three to be valid.
            If (isValidValue(txtL, dblLengthVal) And isValidValue(txtW, dblWidthVal) And isValidValue(txtH, dblHeightVal)) Then
                dblInitialLVal = initialL
                dblInitialWVal = initialW
                dblInitialHVal = initialH
                initialL = dblLengthVal
                initialW = dblWidthVal
                initialH = dblHeightVal
                Try
                    DrawPreviewBody(False)
                Finally
                    initialL = dblInitialLVal
                    initialW = dblInitialWVal
                    initialH = dblInitialHVal
                End Try
            End If
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Rejects blank, non-numeric and non-positive text and writes Val only when it returns True.
    ''' For example, "0" returns False and leaves Val unchanged, while "12.5" sets Val to 12.5.
    ''' </summary>
    Private Function isValidValue(ByVal oTxtBox As System.Windows.Forms.TextBox, ByRef Val As Double) As Boolean
        If oTxtBox.Text.Trim() = String.Empty Then
            Return False
        End If
        If Not (IsNumeric(oTxtBox.Text)) Then
            Return False
        End If
        If Not (EvaluateToDouble(oTxtBox.Text) > 0) Then
            Return False
        Else
            Val = EvaluateToDouble(oTxtBox.Text)
            Return True
        End If

    End Function


End Class
