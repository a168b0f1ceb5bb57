' Resizes a SolidWorks part block by adding or removing a slab of material along its length, width
' or height, and previews each slab as a translucent temporary box body. The constructor stores
' the SolidWorks application, document, helper objects, unit of measure, library path, material
' library and precision, and turns off the input-dimension-on-create preference; GetInstance
' decides whether a form is created at all. The add/remove option buttons, scroll bars and
' position text boxes all feed the preview. A scroll or text change updates the matching control
' and then either rebuilds the preview or shifts the existing slab body with a translation
' transform. The handlers share the ShowLBody/ShowWBody/ShowHBody flags, the
' deltaLBody/deltaWBody/deltaHBody bodies and the initial and block dimensions.
Imports System.Windows.Forms.Cursor
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization

Partial Public Class ModifyBlockNew
    Inherits Form

    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True

    '---------- STARTING  DIMENSIONS OF THE BLOCK --------'
    '----------- CURRENT DIMENSIONS STARTING SWITCHING TO CURRENT DIM ---------'

    Private isInitialised As Boolean = False

    Private tmpData(2) As Double
    Private isScrolled As Boolean = False
    ''' <summary>
    ''' Each direction's preview has its own colour: dark red for length, green for height and dark
    ''' blue for width. CreateDeltaBody and MoveBody both pass these to Display2, so a moved slab
    ''' keeps its colour.
    ''' </summary>
    Private LBodyColor As Integer = RGB(128, 0, 0)
    Private HBodyColor As Integer = RGB(0, 128, 0)
    Private WBodyColor As Integer = RGB(0, 0, 128)
    Public notShift As Boolean = True

    Private DesignedDiffBtwnClientSizeAndFormWidth As Integer = 6 ' For Hiding Form Caption, the client size goes up by exactly the height or width of the caption
    Private DesignedDiffBtwnClientSizeAndFormHeight As Integer = 28
    Private updateProperty As Boolean = False

    Private strPresureUnit As String = "psi"
    Private IsMDToolsLite As Boolean = False
    Private FormLoad As Boolean = True
    Private Toskip As Boolean = False
    Private IsAllowanceFromLibrary As Boolean = True
    Private ChangedFeatureName As New HashSet(Of String)


    '#################################################################################'
    '####################################  CONSTRUCTORS ############################## '
    '#################################################################################'


    Private ToSkipEscKeyEvent As Boolean = False

    ''' <summary>
    ''' Setup runs only when both SolidWorks objects are given and the document is a part. Otherwise
    ''' the form is still built but has no SolidWorks handles, and isInitialised stays False.
    ''' </summary>
    Public Sub New(ByVal Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal strAccessCode As String)
        InitializeComponent()
        ' The resource manager is created on first use and then shared. It replaces the control
        ' texts and caption with localised strings.
        If resManager Is Nothing Then
            resManager = New ResManager
        End If
        resManager.UpdateFromResourceFile(Controls, Text)

        ' The flag becomes True only after every handle, unit and precision below has been set.
        isInitialised = False


        If Not Value Is Nothing And Not oDocument Is Nothing Then
            If oDocument.GetType = swDocumentTypes_e.swDocPART Then
                ' Store solidworks, document, Preference pages and settings
                swApp = Value
                ' The MManifoldResize module gets the same application object, so its shared code
                ' works on the same SolidWorks session.
                MManifoldResize.SWApplication = swApp
                oModel = oDocument
                FAccessCode = strAccessCode
                'Set pointer to other objects
                swMathUtil = swApp.GetMathUtility
                swFeatMngr = oModel.FeatureManager
                ModelExt = oModel.Extension
                swSelMgr = oModel.SelectionManager
                swSelData = swSelMgr.CreateSelectData
                'Initialize Reference File Handler
                oUtil = New VESTReadCavityData985.Extensions.classes.Utility
                ' LayoutVariables supplies the unit of measure, the library path and the
                ' precisions read below. It is released once they have been copied.
                Dim oVariables As VESTReadCavityData985.Extensions.classes.LayoutVariables = New VESTReadCavityData985.Extensions.classes.LayoutVariables(swApp, oModel)

                LengthUnit = oVariables.getMDToolsUnitOfMeasurement(swApp, oModel, True)

                ' One trailing backslash is stripped from the trimmed library path, so "Lib\"
                ' becomes "Lib" and a path without one is kept as it is.
                If Strings.Right(Trim(oVariables.LibraryPath), 1) = "\" Then
                    databasePath = Strings.Left(Trim(oVariables.LibraryPath), Len(Trim(oVariables.LibraryPath)) - 1)
                Else
                    databasePath = Trim(oVariables.LibraryPath)
                End If
                ' The material library opens in "INCH" or "MM" to match the document's length
                ' unit. Any failure is swallowed, so oMaterialLib keeps its earlier value.
                Try
                    If LengthUnit = swLengthUnit_e.swINCHES Then
                        oMaterialLib = New VESTDatabaseutility985.MaterialLibrary(databasePath, "INCH")
                    Else
                        oMaterialLib = New VESTDatabaseutility985.MaterialLibrary(databasePath, "MM")
                    End If
                Catch ex As Exception

                End Try
                ' Dimension precision and base-unit precision are stored in the shared mdlUCS
                ' module for the rest of the tool.
                mdlUCS.nDecimalDepth = oVariables.GetCurrentPrecision(swApp, oModel, VESTReadCavityData985.PrecisionType.Dimension)
                mdlUCS.nDecimalLocation = oVariables.GetCurrentPrecision(swApp, oModel, VESTReadCavityData985.PrecisionType.BaseUnit)
                oVariables = Nothing


                ' The user's current setting is saved in ToggleInputDimValueOnCreate before it is
                ' switched off. With it off, dimensions created by the tool do not prompt for a
                ' value.
                ToggleInputDimValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
                isInitialised = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The form is a single instance. A new one is built only when none exists and
    ''' MManifoldResize.IsOperationAllowed accepts the access code. Otherwise Nothing is returned,
    ''' including when a form already exists, so callers must handle Nothing.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal strAccessCode As String) As ModifyBlockNew
        If myInstance Is Nothing And MManifoldResize.IsOperationAllowed(Value, strAccessCode) Then
            myInstance = New ModifyBlockNew(Value, oDocument, strAccessCode)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    '#################################################################################'
    '###################################  Function ##################################'
    '#################################################################################'

    Private Sub optAddH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddH.CheckedChanged
        ' Switching between add and remove changes both the slab offsets and the current sizes
        ' used by the preview, so the preview is redrawn. Errors are swallowed so a failed redraw
        ' does not break the form.
        Try
            DrawPreviewBody(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub optAddL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddL.CheckedChanged
        Try
            DrawPreviewBody(False)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub optAddW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddW.CheckedChanged
        Try
            DrawPreviewBody(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one temporary slab box for a single direction. Its sizes are Width across that
    ''' direction and the current block sizes along the other two. Positions are converted to
    ''' internal units through oUtil before the body is made, and the returned body is stored by the
    ''' caller in the matching delta field.
    ''' </summary>
    Private Function CreateDeltaBody(ByVal Direction As ManifoldDirection, ByVal DistanceFromOrigin As Double, ByVal Width As Double, ByVal currentL As Double, ByVal currentW As Double, ByVal currentH As Double, Optional ByVal skipUpdate As Boolean = False) As Body2
        ' A zero-thickness slab would give a flat box, so it gets a small thickness instead: 0.001
        ' for metric units or 0.00254 (0.001 × 2.54) for inch units.
        If Width = 0.0 Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                Width = 0.001 * 2.54
            Else
                Width = 0.001
            End If
        End If
        ' The nine entries are the box's point (0–2), its axis direction (3–5) and its three sizes
        ' (6–8), as taken by Modeler.CreateBodyFromBox.
        Dim lBoxData(8) As Double
        Dim swModeler As Modeler = swApp.GetModeler
        Dim bodyColor As Integer
        Dim showgraphics As Boolean = False
        If Direction = ManifoldDirection.AlongLength Then
            ' The old length slab is deleted first, so only one length preview body exists at a
            ' time.
            DeleteBody(deltaLBody)
            ' When adding at position 0, the slab is placed before the block face; otherwise it is
            ' placed past the given position. For example, with width 10, position 0 gives x = -5
            ' and position 20 gives x = 25.
            If DistanceFromOrigin = 0 And optAddL.Checked = True Then
                lBoxData(0) = oUtil.ChangeValueInInternalUnit(DistanceFromOrigin - Width / 2.0, LengthUnit)
            Else
                lBoxData(0) = oUtil.ChangeValueInInternalUnit(DistanceFromOrigin + Width / 2.0, LengthUnit)
            End If
            ' When adding height at position 0, the Y value is raised by the added amount. For
            ' example, height 100 with 10 added gives -(50 - 10) = -40 instead of -50.
            If EvaluateToDouble(Me.txtPosH.Text) = 0 And optAddH.Checked = True Then
                lBoxData(1) = -oUtil.ChangeValueInInternalUnit(currentH / 2.0 - Convert.ToDouble(Me.NumericUpDownH.Value), LengthUnit)
            Else
                lBoxData(1) = -oUtil.ChangeValueInInternalUnit(currentH / 2.0, LengthUnit)
            End If
            ' When adding width at position 0, Z is shifted by the added width; otherwise Z stays
            ' at 0.
            If EvaluateToDouble(Me.txtPosW.Text) = 0 And optAddW.Checked = True Then
                lBoxData(2) = +oUtil.ChangeValueInInternalUnit(Convert.ToDouble(Me.NumericUpDownW.Value), LengthUnit)
            Else
                lBoxData(2) = 0
            End If
            lBoxData(3) = 0
            lBoxData(4) = 0
            lBoxData(5) = -1.0
            ' The length slab is Width thick and spans the full current height and width.
            lBoxData(6) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
            lBoxData(7) = oUtil.ChangeValueInInternalUnit(currentH, LengthUnit)
            lBoxData(8) = oUtil.ChangeValueInInternalUnit(currentW, LengthUnit)
            bodyColor = LBodyColor
            showgraphics = ShowLBody
        ElseIf Direction = ManifoldDirection.AlongWidth Then
            DeleteBody(deltaWBody)
            ' When adding length at position 0, X is shifted back by the added length; otherwise X
            ' stays at 0.
            If EvaluateToDouble(Me.txtPosL.Text) = 0 And optAddL.Checked = True Then
                lBoxData(0) = -oUtil.ChangeValueInInternalUnit(Convert.ToDouble(Me.NumericUpDownL.Value), LengthUnit)
            Else
                lBoxData(0) = 0
            End If
            If EvaluateToDouble(Me.txtPosH.Text) = 0 And optAddH.Checked = True Then
                lBoxData(1) = -oUtil.ChangeValueInInternalUnit(currentH / 2.0 - Convert.ToDouble(Me.NumericUpDownH.Value), LengthUnit)
            Else
                lBoxData(1) = -oUtil.ChangeValueInInternalUnit(currentH / 2.0, LengthUnit)
            End If
            ' The width slab runs along negative Z. Adding at position 0 gives -(0 - Width/2) =
            ' +Width/2, which puts the slab on the outside face.
            If DistanceFromOrigin = 0 And optAddW.Checked = True Then
                lBoxData(2) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin - Width / 2.0, LengthUnit)
            Else
                lBoxData(2) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin + Width / 2.0, LengthUnit)
            End If
            ' The width slab's axis is +X, and its sizes are Width, the current height and the
            ' current length.
            lBoxData(3) = 1
            lBoxData(4) = 0
            lBoxData(5) = 0
            lBoxData(6) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
            lBoxData(7) = oUtil.ChangeValueInInternalUnit(currentH, LengthUnit)
            lBoxData(8) = oUtil.ChangeValueInInternalUnit(currentL, LengthUnit)
            bodyColor = WBodyColor
            showgraphics = ShowWBody
        Else
            ' The height slab's X sits at half the current length. When adding length at position
            ' 0 it is reduced by the added length; for example, length 100 with 10 added gives x =
            ' 40.
            DeleteBody(deltaHBody)
            If EvaluateToDouble(Me.txtPosL.Text) = 0 And optAddL.Checked = True Then
                lBoxData(0) = +oUtil.ChangeValueInInternalUnit(currentL / 2 - Convert.ToDouble(Me.NumericUpDownL.Value), LengthUnit)
            Else
                lBoxData(0) = +oUtil.ChangeValueInInternalUnit(currentL / 2, LengthUnit)
            End If
            ' The height slab's Y is the negated position plus or minus half its thickness, with
            ' the same outside-face rule as the other two directions.
            If DistanceFromOrigin = 0 And optAddH.Checked = True Then
                lBoxData(1) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin - Width / 2.0, LengthUnit)
            Else
                lBoxData(1) = -oUtil.ChangeValueInInternalUnit(DistanceFromOrigin + Width / 2.0, LengthUnit)
            End If
            If EvaluateToDouble(Me.txtPosW.Text) = 0 And optAddW.Checked = True Then
                lBoxData(2) = +oUtil.ChangeValueInInternalUnit(Convert.ToDouble(Me.NumericUpDownW.Value), LengthUnit)
            Else
                lBoxData(2) = 0
            End If
            lBoxData(3) = 0
            lBoxData(4) = 0
            lBoxData(5) = -1.0
            lBoxData(6) = oUtil.ChangeValueInInternalUnit(currentL, LengthUnit)
            lBoxData(7) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
            lBoxData(8) = oUtil.ChangeValueInInternalUnit(currentW, LengthUnit)
            bodyColor = HBodyColor
            showgraphics = ShowHBody
        End If

        ' The body is temporary: it exists for the preview and is not added to the part's feature
        ' tree.
        Dim oBody As Body2 = swModeler.CreateBodyFromBox(lBoxData)

        ' The slab is drawn only when its direction is the one being edited. Index 7 of
        ' MaterialPropertyValues2 is the transparency entry, so 0.75 makes the slab mostly
        ' see-through.
        If Not oBody Is Nothing And showgraphics Then
            oBody.Display2(oModel, bodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            Dim varPropArr = oBody.MaterialPropertyValues2
            varPropArr(7) = 0.75
            oBody.MaterialPropertyValues2 = varPropArr
        End If
        ' Passing True skips the view redraw, so callers can build several bodies before
        ' refreshing once.
        If skipUpdate = False Then
            UpdatedSolidworksGraphicRedraw(oModel)
        End If
        Return oBody
    End Function

    ''' <summary>
    ''' Scrolling the height bar shows only the height slab and turns the scroll value into a
    ''' position in txtPosH.
    ''' </summary>
    Private Sub ScrollBarH_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScrollBarH.Scroll
        ScrollBarH.Focus()
        ShowLBody = False
        ShowWBody = False
        ShowHBody = True
        UpdateVisibility()
        Dim ActualScrollRange As Double
        ' When adding, the slab can lie anywhere along the whole initial height. When removing,
        ' the removed thickness must fit inside, so the range shrinks by that amount.
        If optAddH.Checked Then
            ActualScrollRange = initialH
        Else
            ActualScrollRange = initialH - Convert.ToDouble(Me.NumericUpDownH.Value)
        End If

        ' Maximum - LargeChange + 1 is the highest value a user can scroll to, so it is used as
        ' the step count. With Maximum 109, LargeChange 10 and range 50, NewValue 40 gives 40 × 50
        ' / 100 = 20.
        Me.txtPosH.Text = Math.Round(CDbl(e.NewValue * ActualScrollRange / (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1)), 4)
        ' At position 0 CreateDeltaBody uses different offset rules, so at either end of the bar
        ' the preview is rebuilt instead of being shifted by a step difference.
        If e.OldValue = 0 Or e.NewValue = 0 Then
            RecreatePreview()
            Exit Sub
        End If

        If e.NewValue = (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1) Then
            RecreatePreview()
            Exit Sub
        End If

        ' Between the ends, the slab is moved by the step difference. For example, 5 steps × 50 /
        ' 100 = 2.5 units, converted to internal units and rounded to 4 places.
        Dim scrolldifference As Integer = e.NewValue - e.OldValue
        Dim tmpDistance As Double = scrolldifference * ActualScrollRange / (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1)
        ' Height slabs move along negative Y, matching the negated Y that CreateDeltaBody uses.
        ' MoveBody replaces deltaHBody with the moved copy.
        deltaHBody = MoveBody(deltaHBody, 0, -Math.Round(oUtil.ChangeValueInInternalUnit(tmpDistance, LengthUnit), 4), 0, HBodyColor, ShowHBody)

    End Sub

    Private Sub ScrollBarL_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScrollBarL.Scroll
        ScrollBarL.Focus()
        ShowLBody = True
        ShowWBody = False
        ShowHBody = False
        UpdateVisibility()
        Dim ActualScrollRange As Double
        If optAddL.Checked Then
            ActualScrollRange = initialL
        Else
            ActualScrollRange = initialL - Convert.ToDouble(Me.NumericUpDownL.Value)
        End If
        Me.txtPosL.Text = Math.Round(CDbl(e.NewValue * ActualScrollRange / (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1)), 4)
        If e.OldValue = 0 Or e.NewValue = 0 Then
            RecreatePreview()
            Exit Sub
        End If

        If e.NewValue = (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1) Then
            RecreatePreview()
            Exit Sub
        End If

        Dim scrolldifference As Integer = e.NewValue - e.OldValue
        Dim tmpDistance As Double = scrolldifference * ActualScrollRange / (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1)
        ' Length slabs move along positive X, matching the X sign used when they are created.
        deltaLBody = MoveBody(deltaLBody, Math.Round(oUtil.ChangeValueInInternalUnit(tmpDistance, LengthUnit), 4), 0, 0, LBodyColor, ShowLBody)
    End Sub

    Private Sub ScrollBarW_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScrollBarW.Scroll
        ScrollBarW.Focus()
        ShowLBody = False
        ShowWBody = True
        ShowHBody = False
        UpdateVisibility()
        Dim ActualScrollRange As Double
        If optAddW.Checked Then
            ActualScrollRange = initialW
        Else
            ActualScrollRange = initialW - Convert.ToDouble(Me.NumericUpDownW.Value)
        End If
        Me.txtPosW.Text = Math.Round(CDbl(e.NewValue * ActualScrollRange / (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1)), 4)
        If e.OldValue = 0 Or e.NewValue = 0 Then
            RecreatePreview()
            Exit Sub
        End If

        If e.NewValue = (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1) Then
            RecreatePreview()
            Exit Sub
        End If

        Dim scrolldifference As Integer = e.NewValue - e.OldValue
        Dim tmpDistance As Double = scrolldifference * ActualScrollRange / (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1)
        ' Width slabs move along negative Z, matching the negated Z used when they are created.
        deltaWBody = MoveBody(deltaWBody, 0, 0, -Math.Round(oUtil.ChangeValueInInternalUnit(tmpDistance, LengthUnit), 4), WBodyColor, ShowWBody)

    End Sub

    ''' <summary>
    ''' Translates a temporary body by copying it, deleting the original and transforming the copy.
    ''' Because oBody is ByRef, the caller's variable also ends up pointing to the copy. On any
    ''' error it returns Nothing after re-enabling graphics, so the caller's delta field becomes
    ''' Nothing.
    ''' </summary>
    Private Function MoveBody(ByRef oBody As Body2, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, ByVal colorVal As Integer, ByVal ShowGraphics As Boolean) As Body2
        Try
            ' The 16 values are a SolidWorks math transform: nine rotation entries set to identity
            ' (0–8), the translation (9–11), a scale of 1 (12) and three unused zeros (13–15).
            Dim ArrayData(15) As Double
            ArrayData(0) = 1
            ArrayData(1) = 0
            ArrayData(2) = 0
            ArrayData(3) = 0
            ArrayData(4) = 1
            ArrayData(5) = 0
            ArrayData(6) = 0
            ArrayData(7) = 0
            ArrayData(8) = 1
            ArrayData(9) = dX
            ArrayData(10) = dY
            ArrayData(11) = dZ
            ArrayData(12) = 1
            ArrayData(13) = 0
            ArrayData(14) = 0
            ArrayData(15) = 0
            Dim xForm As MathTransform = swMathUtil.CreateTransform(ArrayData)
            ' View updates are paused while the old body is removed and the moved one appears, so
            ' the slab does not flicker. Both the normal path and the error path turn them back
            ' on.
            oModel.ActiveView.EnableGraphicsUpdate = False
            ' The copy is taken before DeleteBody because the original is no longer usable once
            ' deleted.
            Dim swBody As Body2 = oBody.Copy
            DeleteBody(oBody)
            oBody = swBody
            If Not oBody Is Nothing Then
                oBody.ApplyTransform(xForm)
                ' The copy is a new temporary body, so its display, colour and transparency are
                ' applied again.
                If ShowGraphics = True Then
                    oBody.Display2(oModel, colorVal, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    Dim varPropArr = oBody.MaterialPropertyValues2
                    varPropArr(7) = 0.75
                    oBody.MaterialPropertyValues2 = varPropArr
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


    '************************************************************************************************************
    'Description: To Create the position offset dimension for Left direction
    '************************************************************************************************************


    Private Sub txtPosL_Enter(sender As Object, e As EventArgs) Handles txtPosL.Enter
        ' Entering the length position box makes the length slab the only visible preview and
        ' rebuilds it at the current values.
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
    ''' Typing a position moves the scroll bar to the matching step. For example, 20 with a range of
    ''' 50 and 100 steps sets the bar to 40. Text that is not numeric, or outside 0 to the range,
    ''' leaves the bar and the preview as they are.
    ''' </summary>
    Private Sub txtPosL_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosL.KeyUp
        Try
            If Not (IsNumeric(Me.txtPosL.Text)) Then
                Exit Sub
            End If
            Dim ActualScrollRange As Double
            If optAddL.Checked Then
                ActualScrollRange = initialL
            Else
                ActualScrollRange = initialL - Convert.ToDouble(Me.NumericUpDownL.Value)
            End If
            If (CDbl(Me.txtPosL.Text) >= 0 And CDbl(Me.txtPosL.Text) <= ActualScrollRange) Then
                Dim previousScrollValue As Integer = ScrollBarL.Value
                Dim CurrentScrollValue As Integer = CInt(CDbl(Me.txtPosL.Text) / ActualScrollRange * (ScrollBarL.Maximum - ScrollBarL.LargeChange + 1))
                ' Setting Value in code does not raise the Scroll event, so the preview is rebuilt
                ' explicitly on the next line.
                ScrollBarL.Value = CurrentScrollValue
                CurrentScrollValue = CurrentScrollValue - previousScrollValue
                RecreatePreview()

                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub


    '************************************************************************************************************
    'Description: To Create the position offset dimension for width direction
    '************************************************************************************************************
    Private Sub txtPosW_Enter(sender As Object, e As EventArgs) Handles txtPosW.Enter
        ' Entering the width position box makes the width slab the only visible preview and
        ' rebuilds it.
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
    ''' Works like the length version: a numeric position inside the width range moves ScrollBarW to
    ''' the matching step and rebuilds the preview.
    ''' </summary>
    Private Sub txtPosW_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosW.KeyUp
        Try
            If Not (IsNumeric(Me.txtPosW.Text)) Then
                Exit Sub
            End If
            Dim ActualScrollRange As Double
            If optAddW.Checked Then
                ActualScrollRange = initialW
            Else
                ActualScrollRange = initialW - Convert.ToDouble(Me.NumericUpDownW.Value)
            End If
            If (CDbl(Me.txtPosW.Text) >= 0 And CDbl(Me.txtPosW.Text) <= ActualScrollRange) Then
                Dim previousScrollValue As Integer = ScrollBarW.Value
                Dim CurrentScrollValue As Integer = CInt(CDbl(Me.txtPosW.Text) / ActualScrollRange * (ScrollBarW.Maximum - ScrollBarW.LargeChange + 1))
                ScrollBarW.Value = CurrentScrollValue
                CurrentScrollValue = CurrentScrollValue - previousScrollValue
                RecreatePreview()
                Exit Sub
            End If


        Catch ex As Exception

        End Try
    End Sub


    '************************************************************************************************************
    'Description: To Create the position offset dimension for Height direction
    '************************************************************************************************************
    Private Sub txtPosH_Enter(sender As Object, e As EventArgs) Handles txtPosH.GotFocus
        ' This handler is wired to GotFocus rather than Enter, unlike the length and width boxes.
        ' It shows only the height slab and rebuilds it.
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
    ''' Works like the length version: a numeric position inside the height range moves ScrollBarH
    ''' to the matching step and rebuilds the preview.
    ''' </summary>
    Private Sub txtPosH_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosH.KeyUp
        Try
            If Not (IsNumeric(Me.txtPosH.Text)) Then
                Exit Sub
            End If
            Dim ActualScrollRange As Double
            If optAddH.Checked Then
                ActualScrollRange = initialH
            Else
                ActualScrollRange = initialH - Convert.ToDouble(Me.NumericUpDownH.Value)
            End If
            If (CDbl(Me.txtPosH.Text) >= 0 And CDbl(Me.txtPosH.Text) <= ActualScrollRange) Then
                Dim previousScrollValue As Integer = ScrollBarH.Value
                Dim CurrentScrollValue As Integer = CInt(CDbl(Me.txtPosH.Text) / ActualScrollRange * (ScrollBarH.Maximum - ScrollBarH.LargeChange + 1))
                ScrollBarH.Value = CurrentScrollValue
                CurrentScrollValue = CurrentScrollValue - previousScrollValue
                RecreatePreview()
                Exit Sub

            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Runs both when remove-length is checked and when it is cleared. An impossible removal marks
    ''' the offending control red and stops before any limits or preview change.
    ''' </summary>
    Private Sub optRemoveL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRemoveL.CheckedChanged

        ' Removing at least the whole block length is not allowed, so the amount turns red.
        ' Otherwise, a block no longer than the increment turns the increment text red.
        If Convert.ToDouble(Me.NumericUpDownL.Value) >= Me.BlockL And Me.optRemoveL.Checked = True Then
            Me.NumericUpDownL.ForeColor = Color.Red
            Exit Sub
        ElseIf Me.BlockL <= Me.DimensionIncrement And Me.optRemoveL.Checked = True Then
            Me.TextIncreamentValue.ForeColor = Color.Red
            Exit Sub
        Else
            Me.NumericUpDownL.ForeColor = Me.ForeColor
            Me.TextIncreamentValue.ForeColor = Me.ForeColor
        End If
        If Me.optRemoveL.Checked = True Then
            ' When removing, the amount is capped one increment below the block length. For
            ' example, length 100 with increment 1 allows at most 99. When adding, the cap is
            ' 10000.
            Me.NumericUpDownL.Maximum = Me.BlockL - Me.DimensionIncrement
        Else
            Me.NumericUpDownL.Maximum = 10000
        End If


        ShowLBody = True
        ShowWBody = False
        ShowHBody = False
        UpdateVisibility()
        Dim BlockL1 As Double
        Dim BlockW1 As Double
        Dim BlockH1 As Double

        ' The sizes after the pending changes are worked out once here and reused for all three
        ' slabs.
        PopulateCurrentDim(BlockL1, BlockW1, BlockH1)

        If Me.optRemoveL.Checked = True Then
            ' The bar gets one step per scrollIncrement of the range that is left, plus
            ' LargeChange - 1, so its highest reachable value equals the step count. For example,
            ' 100 - 10 = 90 with scrollIncrement 0.5 gives 180 steps.
            ScrollBarL.Maximum = (Me.BlockL - Convert.ToDouble(Me.NumericUpDownL.Value)) / Me.scrollIncrement + ScrollBarL.LargeChange - 1
            ' If the stored position no longer fits the smaller range, both the text and the bar
            ' are clamped to its end.
            If EvaluateToDouble(Me.txtPosL.Text) > (Me.BlockL - Convert.ToDouble(Me.NumericUpDownL.Value)) Then
                Me.txtPosL.Text = Math.Round((Me.BlockL - Convert.ToDouble(Me.NumericUpDownL.Value)), 4)
                Me.ScrollBarL.Value = Me.ScrollBarL.Maximum - ScrollBarL.LargeChange + 1
            End If
        Else
            ScrollBarL.Maximum = Me.BlockL / Me.scrollIncrement + ScrollBarL.LargeChange - 1
        End If
        ' The length slab is always rebuilt. Width and height slabs are rebuilt only if they
        ' already exist, because their sizes depend on the new current length.
        Me.deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, EvaluateToDouble(txtPosL.Text), Convert.ToDouble(Me.NumericUpDownL.Value), BlockL1, BlockW1, BlockH1, False)

        If Not deltaWBody Is Nothing Then
            Me.deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, EvaluateToDouble(txtPosW.Text), Convert.ToDouble(Me.NumericUpDownW.Value), BlockL1, BlockW1, BlockH1, False)
        End If
        If Not deltaHBody Is Nothing Then
            Me.deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, EvaluateToDouble(txtPosH.Text), Convert.ToDouble(Me.NumericUpDownH.Value), BlockL1, BlockW1, BlockH1, False)
        End If
        ' The current length adds the signed change from getMultiplier and the value in
        ' currentMAL. The text box shows the length without currentMAL.
        currentL = NumericUpDownCurrentL + Convert.ToDouble(Me.NumericUpDownL.Value) * getMultiplier(Me.optAddL) + currentMAL
        txtL.Text = currentL - currentMAL
        lbRawStockValue.Text = getRawStackLabel()

    End Sub

    ''' <summary>
    ''' Each current size is the block size plus the amount when its Add option is checked, and
    ''' minus it otherwise. For example, width 80 with 5 to remove gives 75.
    ''' </summary>
    Private Sub PopulateCurrentDim(ByRef cL As Double, ByRef cW As Double, ByRef cH As Double)
        If optAddL.Checked = True Then
            cL = Me.BlockL + Convert.ToDouble(Me.NumericUpDownL.Value)
        Else
            cL = Me.BlockL - Convert.ToDouble(Me.NumericUpDownL.Value)
        End If
        If optAddW.Checked = True Then
            cW = Me.BlockW + Convert.ToDouble(Me.NumericUpDownW.Value)
        Else
            cW = Me.BlockW - Convert.ToDouble(Me.NumericUpDownW.Value)
        End If
        If optAddH.Checked = True Then
            cH = Me.BlockH + Convert.ToDouble(Me.NumericUpDownH.Value)
        Else
            cH = Me.BlockH - Convert.ToDouble(Me.NumericUpDownH.Value)
        End If
    End Sub

End Class
