' Previews growing or shrinking a block along its length, width and height as translucent
' temporary boxes in the SolidWorks model. Each axis has an Add/Remove option, an amount box, a
' position text box and a scroll bar, and the handlers here keep position text and bar value in
' step. CreateDeltaBody builds one box per axis from the block's pending sizes, which
' PopulateCurrentDim works out from the Add/Remove choices. MoveBody shifts an existing box for
' small scroll steps. The fields deltaLBody, deltaWBody and deltaHBody hold one box per axis, each
' rebuild hides the box it replaces, and the ShowLBody, ShowWBody and ShowHBody flags pick which
' axis is shown.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData985.Extensions

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region

    ''' <summary>
    ''' Hides rather than deletes, as ModifyBlockNew's DeleteBody does. Temporary bodies need Hide
    ''' with the model, permanent ones HideBody. ByRef clears the caller's field too, and Nothing is
    ''' ignored.
    ''' </summary>
    Private Sub DeleteBody(ByRef oBody As Body2)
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
    ''' Builds the box for one axis from a nine-value array (a point, an axis direction, then three
    ''' sizes) and returns it. Before building, it hides the box in the matching deltaXBody field
    ''' through DeleteBody, so callers must assign the result back to that field. Width is the
    ''' Add/Remove amount, DistanceFromOrigin is the position text, and currentL/W/H come from
    ''' PopulateCurrentDim. skipUpdate leaves out the redraw so a caller can make several boxes and
    ''' redraw once.
    ''' </summary>
    Private Function CreateDeltaBody(Direction As ManifoldDirection, ByVal DistanceFromOrigin As Double, ByVal Width As Double, ByVal currentL As Double, ByVal currentW As Double, ByVal currentH As Double, Optional skipUpdate As Boolean = False) As Body2
        Dim Modeler As Modeler
        Dim ptArr(8) As Double
        Dim oCavityDeltaBody As Body2
        Dim vColorValue As Integer

        Modeler = swApp.GetModeler
        Dim boolShowBody As Boolean = False

        ' A zero amount would give a box with no thickness, so a small nonzero thickness is used
        ' instead, chosen by LengthUnit.
        If Width = 0 Then
            If LengthUnit = swLengthUnit_e.swMM Then
                Width = 0.0000254
            Else
                Width = 0.000001
            End If
        End If
        ' As the signs in each branch show, length boxes run along positive X, height boxes along
        ' negative Y and width boxes along negative Z.
        If Direction = ManifoldDirection.AlongLength Then
            DeleteBody(deltaLBody)
            ' With Add at position 0, the box is centred at -Width/2, so it lies outside the block
            ' on the negative side; otherwise it starts at the position. Example: Width 5 at
            ' position 0 with Add centres at -2.5 and spans -5 to 0, while at position 10 it
            ' centres at 12.5 and spans 10 to 15.
            If DistanceFromOrigin = 0 And optAddL.Checked = True Then
                ptArr(0) = oUtil.ChangeValueInInternalUnit(DistanceFromOrigin - (Width / 2), LengthUnit)
            Else
                ptArr(0) = oUtil.ChangeValueInInternalUnit(DistanceFromOrigin + (Width / 2), LengthUnit)
            End If

            ' When height is also Add at position 0, the box is shifted by the height amount so it
            ' spans the grown height. The W check below does the same with the width amount.
            If EvaluateToDouble(txtPosH.Text) = 0 And optAddH.Checked = True Then
                ptArr(1) = -oUtil.ChangeValueInInternalUnit((currentH / 2) - NumericUpDownH.Value, LengthUnit)
            Else
                ptArr(1) = -oUtil.ChangeValueInInternalUnit((currentH / 2), LengthUnit)
            End If

            If EvaluateToDouble(txtPosW.Text) = 0 And optAddW.Checked = True Then
                ptArr(2) = oUtil.ChangeValueInInternalUnit(NumericUpDownW.Value, LengthUnit)
            Else
                ptArr(2) = 0
            End If

            ' The axis direction is (0,0,-1), and the sizes are the amount, the current height and
            ' the current width.
            ptArr(3) = 0
            ptArr(4) = 0
            ptArr(5) = -1

            ptArr(6) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
            ptArr(7) = oUtil.ChangeValueInInternalUnit(currentH, LengthUnit)
            ptArr(8) = oUtil.ChangeValueInInternalUnit(currentW, LengthUnit)


            ' Colour and visibility come from the per-axis fields, so callers pass only geometry.
            vColorValue = LBodyColor
            boolShowBody = ShowLBody

        ElseIf Direction = ManifoldDirection.AlongWidth Then
            DeleteBody(deltaWBody)

            If EvaluateToDouble(txtPosL.Text) = 0 And optAddL.Checked = True Then
                ptArr(0) = -oUtil.ChangeValueInInternalUnit(NumericUpDownL.Value, LengthUnit)
            Else
                ptArr(0) = 0
            End If

            If EvaluateToDouble(txtPosH.Text) = 0 And optAddH.Checked = True Then
                ptArr(1) = -oUtil.ChangeValueInInternalUnit((currentH / 2) - NumericUpDownH.Value, LengthUnit)
            Else
                ptArr(1) = -oUtil.ChangeValueInInternalUnit((currentH / 2), LengthUnit)
            End If

            ' Same position rule as the length case, negated because width runs along negative Z.
            If DistanceFromOrigin = 0 And optAddW.Checked = True Then
                ptArr(2) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin - (Width / 2), LengthUnit)
            Else

                ptArr(2) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin + (Width / 2), LengthUnit)
            End If

            ' The axis direction is (1,0,0), and the sizes are the amount, the current height and
            ' the current length.
            ptArr(3) = 1
            ptArr(4) = 0
            ptArr(5) = 0


            ptArr(6) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
            ptArr(7) = oUtil.ChangeValueInInternalUnit(currentH, LengthUnit)
            ptArr(8) = oUtil.ChangeValueInInternalUnit(currentL, LengthUnit)

            vColorValue = WBodyColor
            boolShowBody = ShowWBody

        Else
            DeleteBody(deltaHBody)


            ' Centres on half the current length, moved back by the length amount when length is
            ' Add at position 0.
            If EvaluateToDouble(txtPosL.Text) = 0 And optAddL.Checked = True Then
                ptArr(0) = oUtil.ChangeValueInInternalUnit((currentL / 2) - NumericUpDownL.Value, LengthUnit)
            Else
                ptArr(0) = oUtil.ChangeValueInInternalUnit((currentL / 2), LengthUnit)
            End If
            If DistanceFromOrigin = 0 And optAddH.Checked = True Then
                ptArr(1) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin - (Width / 2), LengthUnit)
            Else
                ptArr(1) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin + (Width / 2), LengthUnit)
            End If

            If EvaluateToDouble(txtPosW.Text) = 0 And optAddW.Checked = True Then
                ptArr(2) = oUtil.ChangeValueInInternalUnit(NumericUpDownW.Value, LengthUnit)
            Else
                ptArr(2) = 0
            End If

            ' The sizes here are the current length, the amount and the current width, so the thin
            ' side of the box lies along height.
            ptArr(3) = 0
            ptArr(4) = 0
            ptArr(5) = -1

            ptArr(6) = oUtil.ChangeValueInInternalUnit(currentL, LengthUnit)
            ptArr(7) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
            ptArr(8) = oUtil.ChangeValueInInternalUnit(currentW, LengthUnit)

            vColorValue = HBodyColor
            boolShowBody = ShowHBody

        End If
        ' The box is built whether or not its axis is shown; only the display below depends on the
        ' Show flag.
        oCavityDeltaBody = Modeler.CreateBodyFromBox(ptArr)

        ' Display2 draws the temporary body in the axis colour. Index 7 of the material values is
        ' transparency, set to 0.75 so the block stays visible through the box.
        If oCavityDeltaBody IsNot Nothing And boolShowBody = True Then
            oCavityDeltaBody.Display2(oModel, vColorValue, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            Dim material = oCavityDeltaBody.MaterialPropertyValues2
            material(7) = 0.75
            oCavityDeltaBody.MaterialPropertyValues2 = material
        End If
        If Not skipUpdate Then
            UpdatedSolidworksGraphicRedraw(oModel)
        End If

        Return oCavityDeltaBody

    End Function

    Private Sub ScrollBarH_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollBarH.Scroll
        ScrollBarH.Focus()
        ShowLBody = False
        ShowWBody = False
        ShowHBody = True

        UpdateVisibility()
        Dim blockLength As Double


        ' With Remove, the box cannot start beyond BlockH minus the amount, so the travel shrinks
        ' by that amount.
        If optAddH.Checked = True Then
            blockLength = BlockH
        Else
            blockLength = BlockH - NumericUpDownH.Value
        End If

        ' The position is NewValue times the travel over the reachable steps, Maximum -
        ' LargeChange + 1. Example: a travel of 90 over 900 steps with NewValue 450 gives 45.
        txtPosH.Text = Math.Round(e.NewValue * blockLength / (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1), 4)

        ' CreateDeltaBody places an Add slab at position 0 on the other side of the origin, so a
        ' move into or out of 0 can't be done by shifting and the body is rebuilt instead. At the
        ' top end the rebuild also drops the drift left by many moves rounded to 4 places.
        ' The bar's Value is still the old one while Scroll runs; Mono gives e.OldValue as -1.
        If ScrollBarH.Value = 0 Or e.NewValue = 0 Then
            RecreatePreview()
            Exit Sub
        ElseIf e.NewValue = (ScrollBarH.Maximum - ScrollBarH.LargeChange) + 1 Then
            RecreatePreview()
            Exit Sub
        End If

        ' Between the end points, the box is shifted rather than rebuilt. The step difference is
        ' scaled by the same ratio, converted to internal units, rounded to 4 places and applied
        ' along negative Y. Example: 10 steps of a 90 travel over 900 steps moves 1 unit before
        ' conversion.
        Dim delta As Integer = e.NewValue - ScrollBarH.Value
        'MANUAL UPDATE BODY 
        deltaHBody = MoveBody(deltaHBody, 0, -Math.Round(oUtil.ChangeValueInInternalUnit((delta * blockLength / (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1)), LengthUnit), 4), 0, HBodyColor, ShowHBody)

    End Sub

    ''' <summary>
    ''' Same flow as the height bar, applied to length; the shift goes along positive X.
    ''' </summary>
    Private Sub ScrollBarL_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollBarL.Scroll

        ScrollBarL.Focus()
        ShowLBody = True
        ShowWBody = False
        ShowHBody = False

        UpdateVisibility()
        Dim blockLength As Double

        If optAddL.Checked = True Then
            blockLength = BlockL
        Else
            blockLength = BlockL - NumericUpDownL.Value
        End If

        txtPosL.Text = Math.Round(e.NewValue * blockLength / (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1), 4)

        ' Rebuilds at 0 and at the last step, for the reasons given in the height handler.
        If ScrollBarL.Value = 0 Or e.NewValue = 0 Then
            RecreatePreview()
            Exit Sub
        ElseIf e.NewValue = (ScrollBarL.Maximum - ScrollBarL.LargeChange) + 1 Then
            RecreatePreview()
            Exit Sub
        End If

        Dim delta As Integer = e.NewValue - ScrollBarL.Value

        'MANUAL UPDATE BODY 
        deltaLBody = MoveBody(deltaLBody, Math.Round(oUtil.ChangeValueInInternalUnit((delta * blockLength / (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1)), LengthUnit), 4), 0, 0, LBodyColor, ShowLBody)

    End Sub

    ''' <summary>
    ''' Same flow as the height bar, applied to width; the shift goes along negative Z.
    ''' </summary>
    Private Sub ScrollBarW_Scroll(sender As Object, e As ScrollEventArgs) Handles ScrollBarW.Scroll
        ScrollBarW.Focus()
        ShowLBody = False
        ShowWBody = True
        ShowHBody = False
        UpdateVisibility()

        Dim blockLength As Double
        If optAddW.Checked = True Then
            blockLength = BlockW
        Else
            blockLength = BlockW - NumericUpDownW.Value
        End If

        txtPosW.Text = Math.Round(e.NewValue * blockLength / (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1), 4)

        If ScrollBarW.Value = 0 Or e.NewValue = 0 Then
            RecreatePreview()
            Exit Sub
        ElseIf e.NewValue = (ScrollBarW.Maximum - ScrollBarW.LargeChange) + 1 Then
            RecreatePreview()
            Exit Sub
        End If

        Dim delta As Integer = e.NewValue - ScrollBarW.Value

        ' MANUAL UPDATE BODY 
        deltaWBody = MoveBody(deltaWBody, 0, 0, -Math.Round(oUtil.ChangeValueInInternalUnit((delta * blockLength / (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1)), LengthUnit), 4), WBodyColor, ShowWBody)

    End Sub

    ''' <summary>
    ''' Shifts a box by dX, dY and dZ in internal units: it copies the box, hides the original
    ''' through DeleteBody, then transforms the copy. oBody is ByRef, so the caller's variable
    ''' already points at the copy before the return, and callers also store the returned value.
    ''' With ShowGraphics set, the copy is redisplayed in colorVal with the same 0.75 transparency
    ''' as CreateDeltaBody.
    ''' </summary>
    Private Function MoveBody(ByRef oBody As Body2, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, ByVal colorVal As Integer, ByVal ShowGraphics As Boolean) As Body2

        Try
            ' The 16-value transform holds a 3x3 rotation in entries 0 to 8 (identity here), the
            ' translation in 9 to 11 and the scale in 12, so it makes a pure shift.
            Dim vTransArr(15) As Double
            vTransArr(0) = 1 : vTransArr(1) = 0 : vTransArr(2) = 0 : vTransArr(3) = 0
            vTransArr(4) = 1 : vTransArr(5) = 0 : vTransArr(6) = 0 : vTransArr(7) = 0
            vTransArr(8) = 1 : vTransArr(9) = dX : vTransArr(10) = dY : vTransArr(11) = dZ
            vTransArr(12) = 1 : vTransArr(13) = 0 : vTransArr(14) = 0 : vTransArr(15) = 0

            Dim vMathTrans As MathTransform

            vMathTrans = swMathUtil.CreateTransform(vTransArr)

            ' Graphics updates are paused so that hiding and redisplaying appear as one change.
            ' They are switched back on at every exit, the Catch included.
            oModel.ActiveView.EnableGraphicsUpdate = False

            Dim oNewBody As Body2
            ' The copy is taken before hiding so that the original geometry is still available. If
            ' oBody is Nothing, Copy throws and the Catch handles it.
            oNewBody = oBody.Copy()
            DeleteBody(oBody)
            oBody = oNewBody
            If Not oBody Is Nothing Then
                oBody.ApplyTransform(vMathTrans)
                If ShowGraphics Then
                    oBody.Display2(oModel, colorVal, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim material = oBody.MaterialPropertyValues2
                    material(7) = 0.75
                    oBody.MaterialPropertyValues2 = material

                End If
            End If

            oModel.ActiveView.EnableGraphicsUpdate = True

            Return oBody
        Catch ex As Exception
            oModel.ActiveView.EnableGraphicsUpdate = True
            UpdatedSolidworksGraphicRedraw(oModel)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Entering the box switches the display to the length box alone and redraws the preview.
    ''' </summary>
    Private Sub txtPosL_Enter(sender As Object, e As EventArgs) Handles txtPosL.Enter
        Try
            ShowLBody = True
            ShowWBody = False
            ShowHBody = False

            UpdateVisibility()
            DrawPreviewBody(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A numeric position from 0 to the travel moves the bar to match and rebuilds the preview; any
    ''' other text leaves bar and preview unchanged.
    ''' </summary>
    Private Sub txtPosL_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosL.KeyUp
        Try
            If IsNumeric(txtPosL.Text) Then
                Dim blockLength As Double
                If optAddL.Checked = True Then
                    blockLength = BlockL
                Else
                    blockLength = BlockL - NumericUpDownL.Value
                End If

                If CDbl(txtPosL.Text) >= 0 And CDbl(txtPosL.Text) <= blockLength Then
                    Dim currentBarValue As Integer = ScrollBarL.Value
                    ' Reverses the Scroll mapping: the position over the travel, times the
                    ' reachable steps, rounded to Integer on assignment. Example: 45 of 90 with
                    ' 900 steps gives 450. Setting Value from code does not raise Scroll, so the
                    ' preview is rebuilt here.
                    Dim newBarValue As Integer = (CDbl(txtPosL.Text) / blockLength) * (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1)
                    ScrollBarL.Value = newBarValue
                    newBarValue = newBarValue - currentBarValue
                    RecreatePreview()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Entering the box switches the display to the width box alone.
    ''' </summary>
    Private Sub txtPosW_Enter(sender As Object, e As EventArgs) Handles txtPosW.Enter
        Try
            ShowLBody = False
            ShowWBody = True
            ShowHBody = False
            UpdateVisibility()
            DrawPreviewBody(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as the length box, using the width travel and ScrollBarW.
    ''' </summary>
    Private Sub txtPosW_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosW.KeyUp
        Try
            If IsNumeric(txtPosW.Text) Then
                Dim blockLength As Double
                If optAddW.Checked = True Then
                    blockLength = BlockW
                Else
                    blockLength = BlockW - NumericUpDownW.Value
                End If

                If CDbl(txtPosW.Text) >= 0 And CDbl(txtPosW.Text) <= blockLength Then
                    Dim currentBarValue As Integer = ScrollBarW.Value
                    Dim newBarValue As Integer = (CDbl(txtPosW.Text) / blockLength) * (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1)
                    ScrollBarW.Value = newBarValue
                    newBarValue = newBarValue - currentBarValue
                    RecreatePreview()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Entering the box switches the display to the height box alone.
    ''' </summary>
    Private Sub txtPosH_Enter(sender As Object, e As EventArgs) Handles txtPosH.Enter
        Try
            ShowLBody = False
            ShowWBody = False
            ShowHBody = True
            UpdateVisibility()
            DrawPreviewBody(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as the length box, using the height travel and ScrollBarH.
    ''' </summary>
    Private Sub txtPosH_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosH.KeyUp
        Try
            If IsNumeric(txtPosH.Text) Then
                Dim blockLength As Double
                If optAddH.Checked = True Then
                    blockLength = BlockH
                Else
                    blockLength = BlockH - NumericUpDownH.Value
                End If

                If CDbl(txtPosH.Text) >= 0 And CDbl(txtPosH.Text) <= blockLength Then
                    Dim currentBarValue As Integer = ScrollBarH.Value
                    Dim newBarValue As Integer = (CDbl(txtPosH.Text) / blockLength) * (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1)
                    ScrollBarH.Value = newBarValue
                    newBarValue = newBarValue - currentBarValue
                    RecreatePreview()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs both when Remove for length is checked and when it is unchecked. Two cases are shown in
    ''' red and stop the handler before any limit or preview changes: removing as much as the block,
    ''' and removing from a block no larger than one DimensionIncrement.
    ''' </summary>
    Private Sub optRemoveL_CheckedChanged(sender As Object, e As EventArgs) Handles optRemoveL.CheckedChanged
        If (NumericUpDownL.Value >= BlockL) And optRemoveL.Checked Then
            NumericUpDownL.ForeColor = Drawing.Color.Red
            Exit Sub
        ElseIf (BlockL <= DimensionIncrement) And optRemoveL.Checked Then
            TextIncreamentValue.ForeColor = Drawing.Color.Red
            Exit Sub
        Else
            NumericUpDownL.ForeColor = Me.ForeColor
            TextIncreamentValue.ForeColor = Me.ForeColor
        End If

        ' With Remove, the amount is capped one DimensionIncrement below BlockL so some length
        ' remains; with Add, the cap goes back to 10000.
        If optRemoveL.Checked Then
            NumericUpDownL.Maximum = BlockL - DimensionIncrement
        Else
            NumericUpDownL.Maximum = 10000
        End If
        ShowLBody = True
        ShowWBody = False
        ShowHBody = False

        UpdateVisibility()
        Dim CurrentLength, CurrentWidth, CurrentHeight As Double

        PopulateCurrentDim(CurrentLength, CurrentWidth, CurrentHeight)

        ' The travel divided by scrollIncrement gives the step count, and adding LargeChange - 1
        ' makes Maximum - LargeChange + 1 equal that count. Example: BlockL 100, amount 10 and
        ' scrollIncrement 0.1 give 900 steps. A position beyond the shrunk travel is pulled back
        ' to its end, and the bar is set to its last step.
        If optRemoveL.Checked Then
            ScrollBarL.Maximum = CInt(((BlockL - NumericUpDownL.Value) / scrollIncrement) + ScrollBarL.LargeChange - 1)

            If EvaluateToDouble(txtPosL.Text) > BlockL - NumericUpDownL.Value Then
                txtPosL.Text = Math.Round(BlockL - NumericUpDownL.Value, 4)
                ScrollBarL.Value = ScrollBarL.Maximum - ScrollBarL.LargeChange + 1
            End If
        Else
            ScrollBarL.Maximum = CInt((BlockL / scrollIncrement) + ScrollBarL.LargeChange - 1)
        End If

        ' The length box is always rebuilt. The width and height boxes are rebuilt only if they
        ' exist, because their sizes depend on the current length.
        deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), NumericUpDownL.Value, CurrentLength, CurrentWidth, CurrentHeight)

        If deltaWBody IsNot Nothing Then
            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), NumericUpDownW.Value, CurrentLength, CurrentWidth, CurrentHeight)
        End If

        If deltaHBody IsNot Nothing Then
            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), NumericUpDownH.Value, CurrentLength, CurrentWidth, CurrentHeight)
        End If

    End Sub
    ''' <summary>
    ''' Returns through ByRef the block's size on each axis after the pending change: the block size
    ''' plus the amount with Add, or minus it with Remove. Example: BlockL 100 with an amount of 10
    ''' gives 110 with Add or 90 with Remove.
    ''' </summary>
    Private Sub PopulateCurrentDim(ByRef cL As Double, ByRef cW As Double, ByRef cH As Double)

        If optAddL.Checked = True Then
            cL = BlockL + NumericUpDownL.Value
        Else
            cL = BlockL - NumericUpDownL.Value
        End If

        If optAddW.Checked = True Then
            cW = BlockW + NumericUpDownW.Value
        Else
            cW = BlockW - NumericUpDownW.Value
        End If

        If optAddH.Checked = True Then
            cH = BlockH + NumericUpDownH.Value
        Else
            cH = BlockH - NumericUpDownH.Value
        End If

    End Sub
    ''' <summary>
    ''' Same checks, caps, bar range and rebuilds as the length handler, applied to height. Here the
    ''' height box is always rebuilt, and the width and length boxes only if they exist.
    ''' </summary>
    Private Sub optRemoveH_CheckedChanged(sender As Object, e As EventArgs) Handles optRemoveH.CheckedChanged
        If (NumericUpDownH.Value >= BlockH) And optRemoveH.Checked Then
            NumericUpDownH.ForeColor = Drawing.Color.Red
            Exit Sub
        ElseIf (BlockH <= DimensionIncrement) And optRemoveH.Checked Then
            TextIncreamentValue.ForeColor = Drawing.Color.Red
            Exit Sub
        Else
            NumericUpDownH.ForeColor = Me.ForeColor
            TextIncreamentValue.ForeColor = Me.ForeColor
        End If

        If optRemoveH.Checked Then
            NumericUpDownH.Maximum = BlockH - DimensionIncrement
        Else
            NumericUpDownH.Maximum = 10000
        End If

        ShowLBody = False
        ShowWBody = False
        ShowHBody = True

        UpdateVisibility()

        Dim CurrentLength, CurrentWidth, CurrentHeight As Double
        PopulateCurrentDim(CurrentLength, CurrentWidth, CurrentHeight)


        ' Same step-count rule as for length: (BlockH minus the amount) divided by scrollIncrement
        ' gives the reachable steps.
        If optRemoveH.Checked Then
            ScrollBarH.Maximum = CInt(((BlockH - NumericUpDownH.Value) / scrollIncrement) + ScrollBarH.LargeChange - 1)

            If EvaluateToDouble(txtPosH.Text) > BlockH - NumericUpDownH.Value Then
                txtPosH.Text = Math.Round(BlockH - NumericUpDownH.Value, 4)
                ScrollBarH.Value = ScrollBarH.Maximum - ScrollBarH.LargeChange + 1
            End If
        Else
            ScrollBarH.Maximum = CInt((BlockH / scrollIncrement) + ScrollBarH.LargeChange - 1)

        End If

        deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), NumericUpDownH.Value, CurrentLength, CurrentWidth, CurrentHeight)

        If deltaWBody IsNot Nothing Then
            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), NumericUpDownW.Value, CurrentLength, CurrentWidth, CurrentHeight)
        End If

        If deltaLBody IsNot Nothing Then
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), NumericUpDownL.Value, CurrentLength, CurrentWidth, CurrentHeight)
        End If


    End Sub

    ''' <summary>
    ''' Same checks, caps, bar range and rebuilds as the length handler, applied to width. Here the
    ''' width box is always rebuilt, and the length and height boxes only if they exist.
    ''' </summary>
    Private Sub optRemoveW_CheckedChanged(sender As Object, e As EventArgs) Handles optRemoveW.CheckedChanged
        If (NumericUpDownW.Value >= BlockW) And optRemoveW.Checked Then
            NumericUpDownW.ForeColor = Drawing.Color.Red
            Exit Sub
        ElseIf (BlockW <= DimensionIncrement) And optRemoveW.Checked Then
            TextIncreamentValue.ForeColor = Drawing.Color.Red
            Exit Sub
        Else
            NumericUpDownW.ForeColor = Me.ForeColor
            TextIncreamentValue.ForeColor = Me.ForeColor
        End If

        If optRemoveW.Checked Then
            NumericUpDownW.Maximum = BlockW - DimensionIncrement
        Else
            NumericUpDownW.Maximum = 10000
        End If

        ShowLBody = False
        ShowWBody = True
        ShowHBody = False

        UpdateVisibility()

        Dim CurrentLength, CurrentWidth, CurrentHeight As Double


        PopulateCurrentDim(CurrentLength, CurrentWidth, CurrentHeight)

        ' The bar range and any out-of-range position are handled as for length, using BlockW and
        ' the width amount.
        If optRemoveW.Checked Then
            ScrollBarW.Maximum = CInt(((BlockW - NumericUpDownW.Value) / scrollIncrement) + ScrollBarW.LargeChange - 1)
            If EvaluateToDouble(txtPosW.Text) > BlockW - NumericUpDownW.Value Then
                txtPosW.Text = Math.Round(BlockW - NumericUpDownW.Value, 4)
                ScrollBarW.Value = ScrollBarW.Maximum - ScrollBarW.LargeChange + 1
            End If
        Else
            ScrollBarW.Maximum = CInt((BlockW / scrollIncrement) + ScrollBarW.LargeChange - 1)

        End If

        deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), NumericUpDownW.Value, CurrentLength, CurrentWidth, CurrentHeight)

        If deltaLBody IsNot Nothing Then
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), NumericUpDownL.Value, CurrentLength, CurrentWidth, CurrentHeight)
        End If

        If deltaHBody IsNot Nothing Then
            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), NumericUpDownH.Value, CurrentLength, CurrentWidth, CurrentHeight)
        End If


    End Sub

End Class
