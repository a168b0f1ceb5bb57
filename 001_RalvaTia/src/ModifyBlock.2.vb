' Supports the block resize form: it builds hidden delta bodies for height, width and length, sets
' the spinner steps and scroll ranges, finds the model's reference planes and shows a triad
' manipulator at the origin. CreateBodies reads the current block size through PopulateCurrentDim
' and passes it, with each axis's position text and spinner amount, to CreateDeltaBody. The
' resulting bodies go into the shared fields deltaHBody, deltaWBody and deltaLBody and are hidden
' at once. Two validators guard input: ValidateForNewBlock checks the txtH, txtL and txtW
' dimension boxes. ValidateForModifyBlock checks the spinner amounts and cutting plane positions
' against the shared BlockH, BlockL and BlockW values.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTCavityGraphics985
Imports VESTCreateSlot985
Imports VESTDatabaseutility985
Imports VESTLockCheck985
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' txtW, txtL and txtH hold the block size that ValidateForNewBlock checks before any geometry
    ''' is built.
    ''' </summary>
    Public WithEvents txtW As System.Windows.Forms.TextBox
    Public WithEvents txtL As System.Windows.Forms.TextBox
    Public WithEvents txtH As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each txtPos box sets where the cutting plane sits along its axis. Its Add/Remove radio pair
    ''' sets the upper limit that ValidateForModifyBlock allows for that position.
    ''' </summary>
    Public WithEvents txtPosW As System.Windows.Forms.TextBox
    Public WithEvents optRemoveW As System.Windows.Forms.RadioButton
    Public WithEvents optAddW As System.Windows.Forms.RadioButton
    Public WithEvents txtPosL As System.Windows.Forms.TextBox
    Public WithEvents optRemoveL As System.Windows.Forms.RadioButton
    Public WithEvents optAddL As System.Windows.Forms.RadioButton
    Public WithEvents txtPosH As System.Windows.Forms.TextBox
    Public WithEvents optRemoveH As System.Windows.Forms.RadioButton
    Public WithEvents optAddH As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' This sub creates Body for all entities
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateBodies()
        'Swith off graphics Update
        oModel.ActiveView.EnableGraphicsUpdate = False
        ' All three sizes go through PopulateCurrentDim first and are then passed unchanged to
        ' every CreateDeltaBody call.
        Dim MultiBlockH As Double
        Dim MultiBlockW As Double
        Dim MultiBlockL As Double
        ' Any exception here is caught and dropped. A failure partway can leave later bodies
        ' unbuilt or still visible. The graphics update at the end still runs because it sits
        ' after the Try.
        Try
            Me.PopulateCurrentDim(MultiBlockL, MultiBlockW, MultiBlockH)
            ' Each axis gets its own body. EvaluateToDouble reads the position text, the spinner
            ' gives the amount, and every call passes False as its last argument.
            deltaHBody = CreateDeltaBody(ManifoldDirection.AlongHeight, _
                                            EvaluateToDouble(txtPosH.Text), _
                                            NumericUpDownH.Value, _
                                            MultiBlockL, MultiBlockW, MultiBlockH, False)

            deltaWBody = CreateDeltaBody(ManifoldDirection.AlongWidth, _
                                            EvaluateToDouble(txtPosW.Text), _
                                            NumericUpDownW.Value, _
                                            MultiBlockL, MultiBlockW, MultiBlockH, False)
            deltaLBody = CreateDeltaBody(ManifoldDirection.AlongLength, _
                                            EvaluateToDouble(txtPosL.Text), _
                                            NumericUpDownL.Value, _
                                            MultiBlockL, MultiBlockW, MultiBlockH, False)

            ' Each body is hidden the way its kind needs: temporary bodies through Hide(oModel),
            ' others through HideBody(True). A body that came back as Nothing is skipped.
            If Not deltaHBody Is Nothing Then
                If deltaHBody.IsTemporaryBody Then
                    deltaHBody.Hide(oModel)
                Else
                    deltaHBody.HideBody(True)
                End If
            End If
            If Not deltaWBody Is Nothing Then
                If deltaWBody.IsTemporaryBody Then
                    deltaWBody.Hide(oModel)
                Else
                    deltaWBody.HideBody(True)
                End If
            End If
            If Not deltaLBody Is Nothing Then
                If deltaLBody.IsTemporaryBody Then
                    deltaLBody.Hide(oModel)
                Else
                    deltaLBody.HideBody(True)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Graphics come back on only after all three bodies are hidden, so the view redraws once
        ' rather than after each body.
        oModel.ActiveView.EnableGraphicsUpdate = True
    End Sub

    ''' <summary>
    ''' Updates the increment value of the controls according to servers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateControlIncrementValue()
        ' All three spinners step by the same DimensionIncrement.
        NumericUpDownL.Increment = DimensionIncrement
        NumericUpDownW.Increment = DimensionIncrement
        NumericUpDownH.Increment = DimensionIncrement
        ' ScrollBar Values
        ScrollBarL.Maximum = CInt((BlockL / scrollIncrement) + ScrollBarL.LargeChange - 1)
        ScrollBarW.Maximum = CInt((BlockW / scrollIncrement) + ScrollBarW.LargeChange - 1)
        ScrollBarH.Maximum = CInt((BlockH / scrollIncrement) + ScrollBarH.LargeChange - 1)
    End Sub

    ''' <summary>
    ''' Find all axis planes in model and stores it in varibles XYPlane, YZPlane and ZXPlane.
    ''' These variables are used in Csys transformation of manipulator
    ''' Manipulator currently manipulates at Top view so not required currently code present if required in future.
    ''' </summary>
    Private Sub CreateAxisPlanes()
        ' The loop walks the feature tree until the first RefPlane. The next two features are then
        ' taken as the other two planes in the order ZX, then YZ. If no RefPlane exists, oFeat
        ' becomes Nothing and the GetTypeName call throws.
        Dim oFeat As Feature
        oFeat = oModel.FirstFeature()
        'Find Axis planes in model and set respective variables
        While (Not oFeat.GetTypeName() = "RefPlane")
            oFeat = oFeat.GetNextFeature()
        End While
        XYPlane = oFeat 'Set the xy plane
        oFeat = oFeat.GetNextFeature 'Next the ZX plane
        ZXPlane = oFeat
        oFeat = oFeat.GetNextFeature 'Next the YZ plane
        YZPlane = oFeat
        oFeat = Nothing
    End Sub

    ''' <summary>
    ''' Builds a triad manipulator at the model origin and shows it. It also stores the math utility
    ''' in the shared swMathUtil field and the manipulator in oManip for later use.
    ''' </summary>
    Private Sub DisplayTriad()
        Dim swManipHandler As New ManipHdlr
        Dim myModelView As ModelViewManager = oModel.ModelViewManager
        swMathUtil = swApp.GetMathUtility
        oManip = myModelView.CreateManipulator(0, swManipHandler)
        Dim oTriad As TriadManipulator = oManip.GetSpecificManipulator()
        ' The DoNotShow flags and the cursor are set before positioning, so the triad shows up
        ' already configured.
        oTriad.DoNotShow = 1008
        oTriad.Cursor = CType(1, swManipulatorCursor_e)
        Dim oXVect, oYvect, oZVect As MathVector
        Dim oPt As MathPoint = mdlUCS.CreatePoint(swMathUtil, 0, 0, 0)
        oXVect = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
        ' X stays positive while Y and Z are both flipped. The result is still right-handed,
        ' because X × (−Y) = −Z. UpdatePosition must follow the axis assignments so the triad
        ' takes on the new frame before Show draws it.
        oYvect = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
        oZVect = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
        oTriad.Origin = oPt
        oTriad.XAxis = oXVect
        oTriad.YAxis = oYvect
        oTriad.ZAxis = oZVect
        oTriad.UpdatePosition()
        oManip.Show(oModel)
        swManipHandler = Nothing
        myModelView = Nothing
        oXVect = Nothing
        oYvect = Nothing
        oZVect = Nothing
        oPt = Nothing
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: empty (H, L, W), then numeric, then greater than zero, then
    ''' below the maximum size. The first failure shows a message, focuses that box and returns
    ''' False. For example, if txtH is "abc" and txtL is empty, the empty-length message wins,
    ''' because all empty checks come before the numeric ones.
    ''' </summary>
    Private Function ValidateForNewBlock() As Boolean
        If Me.txtH.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheBlockHeight"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtH.Focus()
            Return False
        ElseIf Me.txtL.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyThe") & " " & resManager.GetString("BlockLength1"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtL.Focus()
            Return False
        ElseIf Me.txtW.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyThe") & " " & resManager.GetString("BlockWidth1"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtW.Focus()
            Return False
        ElseIf Not IsNumeric(Me.txtH.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValueFor") & " " & resManager.GetString("BlockHeight1"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtH.Focus()
            Return False
        ElseIf Not IsNumeric(Me.txtL.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValueFor") & " " & resManager.GetString("BlockLength1"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtL.Focus()
            Return False
        ElseIf Not IsNumeric(Me.txtW.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValueFor") & " " & resManager.GetString("BlockWidth1"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtW.Focus()
            Return False
        ElseIf CDbl(txtH.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("BlockHeight2") & " " & resManager.GetString("ShouldBeGreaterThanZero"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtH.Focus()
            Return False
        ElseIf CDbl(txtL.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("BlockLength2") & " " & resManager.GetString("ShouldBeGreaterThanZero"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtL.Focus()
            Return False
        ElseIf CDbl(txtW.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("BlockWidth2") & " " & resManager.GetString("ShouldBeGreaterThanZero"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtW.Focus()
            Return False
        ElseIf oUtil.ChangeValueInInternalUnit(CDbl(txtH.Text), LengthUnit) >= Utility.dMaxDimension Then
            MsgBox(resManager.GetString("BlockHeight2") & " " & resManager.GetString("IsTooLargeToCreateTheBlock"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtH.ForeColor = Color.Red
            txtH.Focus()
            Return False
        Else
            txtH.ForeColor = Me.ForeColor
            If oUtil.ChangeValueInInternalUnit(CDbl(txtL.Text), LengthUnit) >= Utility.dMaxDimension Then
                MsgBox(resManager.GetString("BlockLength2") & " " & resManager.GetString("IsTooLargeToCreateTheBlock"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
                txtL.ForeColor = Color.Red
                txtL.Focus()
                Return False
            Else
                txtL.ForeColor = Me.ForeColor
                If oUtil.ChangeValueInInternalUnit(CDbl(txtW.Text), LengthUnit) >= Utility.dMaxDimension Then
                    MsgBox(resManager.GetString("BlockWidth2") & " " & resManager.GetString("IsTooLargeToCreateTheBlock"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
                    txtW.ForeColor = Color.Red
                    txtW.Focus()
                    Return False
                Else
                    txtW.ForeColor = Me.ForeColor
                    Return True
                End If
            End If
        End If
    End Function

    Private Function ValidateForModifyBlock() As Boolean
        Dim zRange As Double
        ' Removing an amount equal to or larger than the current dimension would leave nothing
        ' along that axis, so it is refused. Adding has no such limit here.
        If NumericUpDownH.Value >= BlockH And optRemoveH.Checked = True Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            NumericUpDownH.Focus()
            Return False
        ElseIf NumericUpDownL.Value >= BlockL And optRemoveL.Checked = True Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            NumericUpDownL.Focus()
            Return False
        ElseIf NumericUpDownW.Value >= BlockW And optRemoveW.Checked = True Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            NumericUpDownW.Focus()
            Return False
        ElseIf Me.txtPosH.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheCuttingPlaneLocation"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosH.Focus()
            Return False
        ElseIf Me.txtPosL.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheCuttingPlaneLocation"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosL.Focus()
            Return False
        ElseIf Me.txtPosW.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheCuttingPlaneLocation"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosW.Focus()
            Return False
        ElseIf Not IsNumeric(Me.txtPosH.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosH.Focus()
            Return False

        ElseIf CDbl(Me.txtPosH.Text) < 0 Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosH.Focus()
            Return False

        ElseIf Not IsNumeric(Me.txtPosL.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosL.Focus()
            Return False
        ElseIf CDbl(Me.txtPosL.Text) < 0 Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosL.Focus()
            Return False

        ElseIf Not IsNumeric(Me.txtPosW.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosW.Focus()
            Return False
        ElseIf CDbl(Me.txtPosW.Text) < 0 Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
            txtPosW.Focus()
            Return False

        Else
            ' The allowed position range depends on the operation. Adding allows the full
            ' dimension, while removing shrinks the range by the removed amount. For example,
            ' BlockH 50 with 20 removed allows positions 0 to 30. The limit is rounded to four
            ' places so that floating-point leftovers in the subtraction do not reject a boundary
            ' value.
            If optAddH.Checked Then
                zRange = BlockH
            Else
                zRange = BlockH - NumericUpDownH.Value
            End If
            If CDbl(txtPosH.Text) >= 0 And CDbl(txtPosH.Text) <= Math.Round(zRange, 4) Then
            Else
                MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
                txtPosH.Focus()
                Return False
            End If
            ' zRange is reused for each axis, so it must be reassigned before each comparison.
            If optAddL.Checked Then
                zRange = BlockL
            Else
                zRange = BlockL - NumericUpDownL.Value
            End If

            If CDbl(txtPosL.Text) >= 0 And CDbl(txtPosL.Text) <= Math.Round(zRange, 4) Then
            Else
                MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
                txtPosL.Focus()
                Return False
            End If
            If optAddW.Checked Then
                zRange = BlockW
            Else
                zRange = BlockW - NumericUpDownW.Value
            End If

            If CDbl(txtPosW.Text) >= 0 And CDbl(txtPosW.Text) <= Math.Round(zRange, 4) Then
            Else
                MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MManifoldResize.DIALOGBOXCAPTION1)
                txtPosW.Focus()
                Return False
            End If
            ' True is reached only when every spinner, emptiness, numeric, sign and range check
            ' has passed.
            Return True
        End If

    End Function

End Class
