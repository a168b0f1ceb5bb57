' Sizes a rectangular block from a chosen raw cross-section, either for a new block being drawn or
' as add or remove amounts for an existing one, and locates a cavity's first step measured from
' the block origin. Two combo boxes drive the sizing: ComboDimension names which block dimensions
' ("Length x Width" style) and ComboMaterialSize gives the matching numbers, split on a lowercase
' x. The form flag isDrawBlock picks the mode: draw mode writes absolute values into the text
' boxes and redraws the preview, while modify mode sets each NumericUpDown to the size difference
' and ticks the matching Add or Remove option. Both update routines turn graphics updating off
' first and always turn it back on and redraw the model afterwards, even when parsing fails.
Imports System.Text
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports System.Windows.Forms
Imports RalvaTia.VESTMappingData.Extensions.classes
Imports VESTMappingData.Extensions.classes
Imports VESTReadCavityData985.Extensions.classes

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a cavity's first-step depth into a coordinate along the block axis that its face looks
    ''' down. Faces A, B and D take the depth as is, while C, E and F measure it back from the far
    ''' side using BlockH, BlockL and BlockW. Example: BlockL 120 and depth 15 on face " e " gives
    ''' 120 - 15 = 105.
    ''' </summary>
    Private Function CavityStep0Location(ByVal oCavityData As VESTReadCavityData985.Extensions.classes.CavityData) As Double
        Dim CavityStep0, _Location As Double
        ' The depth is stored as text and evaluated to a number here, so expressions that
        ' EvaluateToDouble accepts work as well as plain numbers.
        CavityStep0 = MManifoldResize.EvaluateToDouble(oCavityData.Circle0Depth)

        ' The face letter is trimmed and upper-cased before each test, so "a", " A " and "A" all
        ' match. A letter outside A to F matches no branch, and the function then returns the
        ' default Double value of 0.
        If oCavityData.FaceLocation.Trim.ToUpperInvariant = "A" Or oCavityData.FaceLocation.Trim.ToUpperInvariant = "B" Or oCavityData.FaceLocation.Trim.ToUpperInvariant = "D" Then
            _Location = CavityStep0
        ElseIf oCavityData.FaceLocation.Trim.ToUpperInvariant = "C" Then
            _Location = BlockH - CavityStep0
        ElseIf oCavityData.FaceLocation.Trim.ToUpperInvariant = "E" Then
            _Location = BlockL - CavityStep0
        ElseIf oCavityData.FaceLocation.Trim.ToUpperInvariant = "F" Then
            _Location = BlockW - CavityStep0
        End If

        Return _Location
    End Function

    ''' <summary>
    ''' Checks that both combo boxes hold something before sizing the block, so
    ''' UpdateBlockDimensions never runs with an empty selection.
    ''' </summary>
    Private Sub CmdUpdateDimensions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' An empty or whitespace-only material size stops here with an informational message box
        ' and leaves the block unchanged.
        If ComboMaterialSize.Text.Trim = "" Then
            MsgBox(resManager.GetString("SelectARawXSection"), MsgBoxStyle.Information, MManifoldResize.DIALOGBOXCAPTION1)
            Exit Sub
        End If

        ' An empty dimension choice shows the same resource message as an empty material size, so
        ' the user sees one prompt for either missing value.
        If ComboDimension.Text.Trim = "" Then
            MsgBox(resManager.GetString("SelectARawXSection"), MsgBoxStyle.Information, MManifoldResize.DIALOGBOXCAPTION1)
            Exit Sub
        End If

        UpdateBlockDimensions()

    End Sub

    ''' <summary>
    ''' Applies a two-part cross-section to the form without any machining allowance. Each of the
    ''' two dimension names picks Length, Width or Height. In draw mode the matching text box gets
    ''' the raw size. In modify mode the control gets the difference from the current size
    ''' (currentL, currentW or currentH).
    ''' </summary>
    Public Sub UpdateBlockDimensions()

        Try

            ' Graphics updating is turned off before anything can throw, and is turned back on
            ' after the Try block, so a failed parse never leaves the view frozen.
            oModel.ActiveView.EnableGraphicsUpdate = False
            Dim dimCurrent As String
            Dim matCurrent As String
            Dim values() As String
            Dim dimToUpdate, matToUpdate As String
            Dim mval() As String
            Dim newVal As Double

            ' String.Split with 'x'c is case-sensitive, so "Length X Width" does not split.
            ' values(1) then throws, and control jumps to the Catch block with nothing updated.
            values = ComboDimension.Text.Split("x"c)
            dimCurrent = values(0).Trim
            dimToUpdate = values(1).Trim

            ' The material size is split the same way, and its first number pairs with the first
            ' dimension name. Example: "Width x Height" with "40 x 25" sends 40 to Width and 25 to
            ' Height.
            mval = ComboMaterialSize.Text.Split("x"c)
            matCurrent = mval(0).Trim
            matToUpdate = mval(1).Trim

            ' The parsed name is normalised with CommonFunctions.UCaseN and compared with the
            ' resource strings for Length, Width and Height. A name that matches none of them
            ' falls through without a change.
            Select Case CommonFunctions.UCaseN(dimCurrent)
                Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                    If isDrawBlock = True Then
                        txtL.Text = EvaluateToDouble(matCurrent)
                    Else
                        ' Modify mode works with a signed change rather than a new size. The
                        ' difference is rounded to 4 decimals so that float noise does not flip
                        ' the sign or show up in the control. Example: material 50 against
                        ' currentL 52.5 gives -2.5.
                        newVal = Math.Round(EvaluateToDouble(matCurrent) - currentL, 4)
                        ' The control only shows the magnitude, and the option buttons below carry
                        ' the direction. A value outside the control's Minimum or Maximum raises
                        ' an exception, which skips the remaining assignments.
                        NumericUpDownL.Value = Math.Abs(newVal)
                        ' A negative difference means the block is larger than the section, so
                        ' material is removed. Zero or positive ticks Add, which means an exact
                        ' match still selects Add.
                        If newVal < 0 Then
                            optRemoveL.Checked = True
                        Else
                            optAddL.Checked = True
                        End If
                    End If

                Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                    If isDrawBlock = True Then
                        txtW.Text = EvaluateToDouble(matCurrent)
                    Else
                        newVal = Math.Round(EvaluateToDouble(matCurrent) - currentW, 4)
                        NumericUpDownW.Value = Math.Abs(newVal)
                        If newVal < 0 Then
                            optRemoveW.Checked = True
                        Else
                            optAddW.Checked = True
                        End If
                    End If

                Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                    If isDrawBlock = True Then
                        txtH.Text = EvaluateToDouble(matCurrent)
                    Else
                        newVal = Math.Round(EvaluateToDouble(matCurrent) - currentH, 4)
                        NumericUpDownH.Value = Math.Abs(newVal)
                        If newVal < 0 Then
                            optRemoveH.Checked = True
                        Else
                            optAddH.Checked = True
                        End If
                    End If

            End Select

            ' The second dimension is handled after the first with the same rules. If both names
            ' resolve to the same dimension, this assignment overwrites the first one.
            Select Case CommonFunctions.UCaseN(dimToUpdate)
                Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                    If isDrawBlock = True Then
                        txtL.Text = EvaluateToDouble(matToUpdate)
                    Else
                        newVal = Math.Round(EvaluateToDouble(matToUpdate) - currentL, 4)
                        NumericUpDownL.Value = Math.Abs(newVal)
                        If newVal < 0 Then
                            optRemoveL.Checked = True
                        Else
                            optAddL.Checked = True
                        End If
                    End If

                Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                    If isDrawBlock = True Then
                        txtW.Text = EvaluateToDouble(matToUpdate)
                    Else
                        newVal = Math.Round(EvaluateToDouble(matToUpdate) - currentW, 4)

                        NumericUpDownW.Value = Math.Abs(newVal)
                        If newVal < 0 Then
                            optRemoveW.Checked = True
                        Else
                            optAddW.Checked = True
                        End If
                    End If

                Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                    If isDrawBlock = True Then
                        txtH.Text = EvaluateToDouble(matToUpdate)
                    Else
                        newVal = Math.Round(EvaluateToDouble(matToUpdate) - currentH, 4)
                        NumericUpDownH.Value = Math.Abs(newVal)
                        If newVal < 0 Then
                            optRemoveH.Checked = True
                        Else
                            optAddH.Checked = True
                        End If
                    End If
            End Select

        Catch myerror As Exception
            ' Any parsing, conversion or control-range failure is discarded here. The form keeps
            ' whatever partial values were set before the failure.
            Err.Clear()
        End Try


        ' The preview is redrawn only in draw mode, because modify mode only adjusts the add and
        ' remove controls.
        If isDrawBlock = True Then
            DrawNewBlockPreview()
        End If
        ' Runs whether or not the Try block succeeded, which restores the graphics updating that
        ' was turned off at the start before the forced redraw.
        oModel.ActiveView.EnableGraphicsUpdate = True
        CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)

    End Sub

    ''' <summary>
    ''' Allowance-aware version of the sizing. Bar material uses a two-part cross-section, and any
    ''' other material uses only the first dimension. The allowances maw and mah from
    ''' GetAllowanceofXSection are subtracted from the first and second sizes before they go into
    ''' the text boxes. When IsAllowanceFromLibrary is set, the allowances are also recorded in
    ''' initialMAL, initialMAW and initialMAH. In draw mode, the dimensions the section does not
    ''' cover can be reset to 0.
    ''' </summary>
    Public Sub UpdateBlockDimensions_V2()

        Try

            ' Turned off inside the Try block and back on after it, so the view is always restored
            ' even when parsing throws.
            oModel.ActiveView.EnableGraphicsUpdate = False
            Dim dimCurrent As String
            Dim matCurrent As String
            Dim values() As String
            Dim dimToUpdate, matToUpdate As String
            Dim mval() As String
            Dim newVal As Double
            Dim maw, mah As String

            values = Nothing

            ' Text box editability is set first from the mode. The dimension that gets a value
            ' from the section is locked again further down in draw mode.
            If isDrawBlock = True Then
                txtL.ReadOnly = False
                txtW.ReadOnly = False
                txtH.ReadOnly = False
            Else
                txtL.ReadOnly = True
                txtW.ReadOnly = True
                txtH.ReadOnly = True
            End If

            ' The material type test ignores case and surrounding spaces on both sides. Only a
            ' match with the "bar" resource string takes the two-dimension path.
            If MaterialType.ToLowerInvariant.Trim = resManager.GetString("bar").ToLowerInvariant.Trim Then


                ' The VB Split function with its default binary compare only splits on a lowercase
                ' "x". A single-part entry leaves values(1) missing, and the bar path then jumps
                ' to the Catch block.
                values = Split(Trim(ComboDimension.Text), "x")

                mval = Split(Trim(ComboMaterialSize.Text), "x")

                dimCurrent = values(0).Trim
                dimToUpdate = values(1).Trim
                matCurrent = mval(0).Trim
                matToUpdate = mval(1).Trim


                ' maw and mah are read after this call as the allowances for the first and second
                ' section sizes. Their text is evaluated to numbers wherever they are used.
                GetAllowanceofXSection(Trim(ComboMaterialName.Text), matCurrent, matToUpdate, maw, mah)

                ' The first dimension gets the first size minus the first allowance. Example:
                ' Width with 40 and maw 1 puts 39 in txtW.
                Select Case CommonFunctions.UCaseN(dimCurrent)

                    Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                        ' The Double result is written to the text box and also kept as a string
                        ' in Tag, so later code can read the net size apart from what the user
                        ' sees.
                        txtL.Text = EvaluateToDouble(matCurrent) - EvaluateToDouble(maw)
                        txtL.Tag = CStr(EvaluateToDouble(matCurrent) - EvaluateToDouble(maw))
                        ' This assignment does not last, because the Select at the end of the bar
                        ' path replaces initialL with the raw material size.
                        initialL = BlockL
                        ' In draw mode the section sets this dimension, so its box is locked. The
                        ' other two dimensions are then checked to see whether the section covers
                        ' them.
                        If isDrawBlock = True Then
                            txtL.ReadOnly = True
                            ' Compares against the literal "Width" rather than the resource
                            ' string, and the compare is case-sensitive. A dimension the section
                            ' does not cover loses its library allowance. It is reset to 0 only if
                            ' ComboDimension.Tag mentions its name.
                            If dimToUpdate <> "Width" Then
                                If IsAllowanceFromLibrary Then
                                    initialMAW = 0
                                End If
                                ' A Nothing Tag skips the reset, and the other dimension keeps its
                                ' previous value and text.
                                If Not ComboDimension.Tag Is Nothing Then
                                    If ComboDimension.Tag.ToString.Trim.Contains("Width") Then
                                        initialW = 0
                                        txtW.Text = initialW
                                    End If
                                End If

                            End If
                            If dimToUpdate <> "Height" Then
                                If IsAllowanceFromLibrary Then
                                    initialMAH = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then
                                    If ComboDimension.Tag.ToString.Trim.Contains("Height") Then
                                        initialH = 0
                                        txtH.Text = initialH
                                    End If
                                End If

                            End If
                        Else
                            ' Modify mode here measures the change against BlockL, BlockW and
                            ' BlockH, not the currentL values that UpdateBlockDimensions uses. The
                            ' change is rounded to 4 decimals, and its sign picks Remove or Add.
                            newVal = Math.Round(EvaluateToDouble(matCurrent) - BlockL, 4)
                            NumericUpDownL.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveL.Checked = True
                            Else
                                optAddL.Checked = True
                            End If
                        End If
                        ' With library allowances, the first dimension's allowance is stored under
                        ' whichever axis it named. In this branch that is initialMAL.
                        If IsAllowanceFromLibrary Then
                            initialMAL = EvaluateToDouble(maw)
                        End If

                    Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                        txtW.Text = EvaluateToDouble(matCurrent) - EvaluateToDouble(maw)
                        txtW.Tag = CStr(EvaluateToDouble(matCurrent) - EvaluateToDouble(maw))
                        initialW = BlockW
                        If isDrawBlock = True Then
                            txtW.ReadOnly = True
                            If dimToUpdate <> "Length" Then
                                If IsAllowanceFromLibrary Then
                                    initialMAL = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then
                                    If ComboDimension.Tag.ToString.Trim.Contains("Length") Then
                                        initialL = 0
                                        txtL.Text = initialL
                                    End If
                                End If


                            End If
                            If dimToUpdate <> "Height" Then
                                If IsAllowanceFromLibrary Then
                                    initialMAH = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then

                                    If ComboDimension.Tag.ToString.Trim.Contains("Height") Then
                                        initialH = 0
                                        txtH.Text = initialH
                                    End If
                                End If

                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matCurrent) - BlockW, 4)
                            NumericUpDownW.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveW.Checked = True
                            Else
                                optAddW.Checked = True
                            End If

                        End If
                        If IsAllowanceFromLibrary Then
                            initialMAW = EvaluateToDouble(maw)
                        End If

                    ' The Height case mirrors Length and Width. The only difference is that the
                    ' first allowance maw ends up in initialMAH.
                    Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                        txtH.Text = EvaluateToDouble(matCurrent) - EvaluateToDouble(maw)
                        txtH.Tag = CStr(EvaluateToDouble(matCurrent) - EvaluateToDouble(maw))
                        initialH = BlockH
                        If isDrawBlock = True Then
                            txtH.ReadOnly = True
                            If dimToUpdate <> "Width" Then
                                If IsAllowanceFromLibrary Then
                                    initialMAW = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then
                                    If ComboDimension.Tag.ToString.Trim.Contains("Width") Then
                                        initialW = 0
                                        txtW.Text = initialW
                                    End If
                                End If


                            End If
                            If dimToUpdate <> "Length" Then
                                If IsAllowanceFromLibrary Then
                                    initialMAL = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then

                                    If ComboDimension.Tag.ToString.Trim.Contains("Length") Then
                                        initialL = 0
                                        txtL.Text = initialL
                                    End If
                                End If

                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matCurrent) - BlockH, 4)
                            NumericUpDownH.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveH.Checked = True
                            Else
                                optAddH.Checked = True
                            End If
                        End If
                        If IsAllowanceFromLibrary Then
                            initialMAH = EvaluateToDouble(maw)
                        End If

                End Select


                ' The second dimension uses the second size and the second allowance mah. Example:
                ' Height with 25 and mah 0.5 puts 24.5 in txtH.
                Select Case CommonFunctions.UCaseN(dimToUpdate)
                    Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                        txtL.Text = EvaluateToDouble(matToUpdate) - EvaluateToDouble(mah)
                        txtL.Tag = CStr(EvaluateToDouble(matToUpdate) - EvaluateToDouble(mah))
                        initialL = BlockL
                        If isDrawBlock = True Then
                            txtL.ReadOnly = True
                            ' This branch decides which axis is left uncovered by comparing
                            ' dimCurrent through UCaseN and the resource strings, unlike the
                            ' literal compares in the first Select. Example: "Width x Height"
                            ' zeroes only the Length allowance, and it resets Length only if Tag
                            ' contains "Length".
                            If CommonFunctions.UCaseN(dimCurrent) <> CommonFunctions.UCaseN(resManager.GetString("Width")) Then
                                If IsAllowanceFromLibrary Then
                                    initialMAW = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then
                                    If ComboDimension.Tag.ToString.Trim.Contains("Width") Then
                                        initialW = 0
                                        txtW.Text = initialW
                                    End If
                                End If


                            End If
                            If CommonFunctions.UCaseN(dimCurrent) <> CommonFunctions.UCaseN(resManager.GetString("Height")) Then
                                If IsAllowanceFromLibrary Then
                                    initialMAH = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then

                                    If ComboDimension.Tag.ToString.Trim.Contains("Height") Then
                                        initialH = 0
                                        txtH.Text = initialH
                                    End If
                                End If

                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matToUpdate) - BlockL, 4)
                            NumericUpDownL.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveL.Checked = True
                            Else
                                optAddL.Checked = True
                            End If
                        End If
                        If IsAllowanceFromLibrary Then
                            ' The second dimension's allowance mah is stored under the axis it
                            ' named. Here that is initialMAL.
                            initialMAL = EvaluateToDouble(mah)
                        End If
                    Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                        txtW.Text = EvaluateToDouble(matToUpdate) - EvaluateToDouble(mah)
                        txtW.Tag = CStr(EvaluateToDouble(matToUpdate) - EvaluateToDouble(mah))
                        initialW = BlockW
                        If isDrawBlock = True Then
                            txtW.ReadOnly = True
                            If CommonFunctions.UCaseN(dimCurrent) <> CommonFunctions.UCaseN(resManager.GetString("Length")) Then
                                If IsAllowanceFromLibrary Then
                                    initialMAL = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then
                                    If ComboDimension.Tag.ToString.Trim.Contains("Length") Then
                                        initialL = 0
                                        txtL.Text = initialL
                                    End If
                                End If


                            End If
                            If CommonFunctions.UCaseN(dimCurrent) <> CommonFunctions.UCaseN(resManager.GetString("Height")) Then
                                If IsAllowanceFromLibrary Then
                                    initialMAH = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then

                                    If ComboDimension.Tag.ToString.Trim.Contains("Height") Then
                                        initialH = 0
                                        txtH.Text = initialH
                                    End If
                                End If

                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matToUpdate) - BlockW, 4)
                            NumericUpDownW.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveW.Checked = True
                            Else
                                optAddW.Checked = True
                            End If
                        End If
                        If IsAllowanceFromLibrary Then
                            initialMAW = EvaluateToDouble(mah)
                        End If
                    Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                        txtH.Text = EvaluateToDouble(matToUpdate) - EvaluateToDouble(mah)
                        txtH.Tag = CStr(EvaluateToDouble(matToUpdate) - EvaluateToDouble(mah))
                        initialH = BlockH
                        If isDrawBlock = True Then
                            txtH.ReadOnly = True
                            If CommonFunctions.UCaseN(dimCurrent) <> CommonFunctions.UCaseN(resManager.GetString("Length")) Then
                                If IsAllowanceFromLibrary Then
                                    initialMAL = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then

                                    If ComboDimension.Tag.ToString.Trim.Contains("Length") Then
                                        initialL = 0
                                        txtL.Text = initialL
                                    End If
                                End If


                            End If
                            If CommonFunctions.UCaseN(dimCurrent) <> CommonFunctions.UCaseN(resManager.GetString("Width")) Then
                                If IsAllowanceFromLibrary Then
                                    initialMAW = 0
                                End If
                                If Not ComboDimension.Tag Is Nothing Then

                                    If ComboDimension.Tag.ToString.Trim.Contains("Width") Then
                                        initialW = 0
                                        txtW.Text = initialW
                                    End If
                                End If

                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matToUpdate) - BlockH, 4)
                            NumericUpDownH.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveH.Checked = True
                            Else
                                optAddH.Checked = True
                            End If
                        End If
                        If IsAllowanceFromLibrary Then
                            initialMAH = EvaluateToDouble(mah)
                        End If
                End Select


                ' Finally the initial values of the two covered axes are set to the raw, unreduced
                ' section sizes. This replaces the BlockL, BlockW and BlockH values assigned
                ' above.
                Select Case CommonFunctions.UCaseN(dimCurrent)
                    Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                        ' Assigns the trimmed text directly, so it is converted to whatever type
                        ' initialL has. A non-numeric size would throw here and land in the Catch
                        ' block.
                        initialL = Trim(matCurrent)
                    Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                        initialW = Trim(matCurrent)
                    Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                        initialH = Trim(matCurrent)

                End Select

                Select Case CommonFunctions.UCaseN(dimToUpdate)
                    Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                        initialL = Trim(matToUpdate)
                    Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                        initialW = Trim(matToUpdate)
                    Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                        initialH = Trim(matToUpdate)

                End Select

            Else
                ' Non-bar materials read only the first part of each split. A missing "x" still
                ' works because only index 0 is used.
                values = Split(Trim(ComboDimension.Text), "x")


                mval = Split(Trim(ComboMaterialSize.Text), "x")


                dimCurrent = values(0).Trim
                matCurrent = mval(0).Trim
                ' An empty string is passed as the second size, because this path has no second
                ' dimension. Only maw is used afterwards.
                GetAllowanceofXSection(Trim(ComboMaterialName.Text), matCurrent, "", maw, mah)

                ' One dimension comes from the section, and in draw mode the other two are both
                ' treated as uncovered.
                Select Case CommonFunctions.UCaseN(dimCurrent)

                    Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                        txtL.Text = EvaluateToDouble(matCurrent) - EvaluateToDouble(maw)
                        txtL.Tag = CStr(EvaluateToDouble(matCurrent) - EvaluateToDouble(maw))
                        initialL = BlockL
                        If isDrawBlock = True Then
                            txtL.ReadOnly = True

                            ' A Nothing Tag skips both the 0 resets and the clearing of the
                            ' library allowances for the two uncovered axes. In the bar path the
                            ' allowance is cleared even without a Tag.
                            If Not ComboDimension.Tag Is Nothing Then

                                If ComboDimension.Tag.ToString.Trim.Contains("Height") Then

                                    initialH = 0
                                    txtH.Text = initialH
                                End If
                                If ComboDimension.Tag.ToString.Trim.Contains("Width") Then

                                    initialW = 0
                                    txtW.Text = initialW
                                End If
                                ' These clear the library allowances of the two axes the
                                ' single-dimension section does not cover. They run only when a
                                ' Tag exists.
                                If IsAllowanceFromLibrary Then
                                    initialMAH = 0
                                End If
                                If IsAllowanceFromLibrary Then
                                    initialMAW = 0
                                End If
                            End If
                        Else
                            ' Modify mode follows the same delta rule as the bar path, measured
                            ' against BlockL.
                            newVal = Math.Round(EvaluateToDouble(matCurrent) - BlockL, 4)
                            NumericUpDownL.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveL.Checked = True
                            Else
                                optAddL.Checked = True
                            End If
                        End If
                        If IsAllowanceFromLibrary Then
                            initialMAL = EvaluateToDouble(maw)
                        End If

                    Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                        txtW.Text = EvaluateToDouble(matCurrent) - EvaluateToDouble(maw)
                        txtW.Tag = CStr(EvaluateToDouble(matCurrent) - EvaluateToDouble(maw))
                        initialW = BlockW
                        If isDrawBlock = True Then
                            txtW.ReadOnly = True

                            If Not ComboDimension.Tag Is Nothing Then
                                If ComboDimension.Tag.ToString.Trim.Contains("Height") Then

                                    initialH = 0
                                    txtH.Text = initialH
                                End If
                                If ComboDimension.Tag.ToString.Trim.Contains("Length") Then

                                    initialL = 0
                                    txtL.Text = initialL
                                End If
                                If IsAllowanceFromLibrary Then
                                    initialMAL = 0
                                End If
                                If IsAllowanceFromLibrary Then
                                    initialMAH = 0
                                End If
                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matCurrent) - BlockW, 4)
                            NumericUpDownW.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveW.Checked = True
                            Else
                                optAddW.Checked = True
                            End If

                        End If
                        If IsAllowanceFromLibrary Then
                            initialMAW = EvaluateToDouble(maw)
                        End If

                    Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                        txtH.Text = EvaluateToDouble(matCurrent) - EvaluateToDouble(maw)
                        txtH.Tag = CStr(EvaluateToDouble(matCurrent) - EvaluateToDouble(maw))
                        initialH = BlockH
                        If isDrawBlock = True Then
                            txtH.ReadOnly = True

                            If Not ComboDimension.Tag Is Nothing Then
                                If ComboDimension.Tag.ToString.Trim.Contains("Length") Then
                                    initialL = 0
                                    txtL.Text = initialL
                                End If
                                If ComboDimension.Tag.ToString.Trim.Contains("Width") Then
                                    initialW = 0
                                    txtW.Text = initialW
                                End If
                                If IsAllowanceFromLibrary Then
                                    initialMAW = 0
                                End If
                                If IsAllowanceFromLibrary Then
                                    initialMAL = 0
                                End If
                            End If
                        Else
                            newVal = Math.Round(EvaluateToDouble(matCurrent) - BlockH, 4)
                            NumericUpDownH.Value = Math.Abs(newVal)
                            If newVal < 0 Then
                                optRemoveH.Checked = True
                            Else
                                optAddH.Checked = True
                            End If
                        End If

                        ' Stores the single allowance under the height axis, which matches the
                        ' dimension chosen in this case.
                        If IsAllowanceFromLibrary Then
                            initialMAH = EvaluateToDouble(maw)
                        End If

                End Select


                ' As in the bar path, the chosen axis's initial value ends up as the raw section
                ' size rather than the block size assigned earlier.
                Select Case CommonFunctions.UCaseN(dimCurrent)
                    Case CommonFunctions.UCaseN(resManager.GetString("Length"))
                        initialL = Trim(matCurrent)
                    Case CommonFunctions.UCaseN(resManager.GetString("Width"))
                        initialW = Trim(matCurrent)
                    Case CommonFunctions.UCaseN(resManager.GetString("Height"))
                        initialH = Trim(matCurrent)

                End Select

            End If

        Catch myerror As Exception
            ' Failures are discarded without a message. Values set before the exception stay on
            ' the form.
            Err.Clear()
        End Try

        ' Draw mode rebuilds the preview from the values written above, including any axes reset
        ' to 0.
        If isDrawBlock = True Then
            DrawNewBlockPreview()
        End If
        ' Always reached, so the graphics updating turned off at the start is restored before the
        ' forced redraw.
        oModel.ActiveView.EnableGraphicsUpdate = True
        CommonFunctions.UpdatedSolidworksGraphicRedraw(oModel)

    End Sub

End Class
