' Holds the helpers this block dialog uses to find the model's first three reference planes, to
' show a triad manipulator at the origin, and to validate input before a block is created or
' modified. The plane and triad routines read oModel and swApp and leave their results in form
' fields (XYPlane, ZXPlane, YZPlane, swMathUtil, oManip), so oModel must already refer to the open
' document before either runs. Each validator checks its inputs in a fixed order. On the first
' failure it shows a message, focuses the offending control and returns False, so True means every
' check passed.
Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the feature tree from the first feature to the first feature whose type is RefPlane.
    ''' It then takes that feature and the next two, in tree order, as the XY, ZX and YZ planes, so
    ''' the mapping depends on the three planes sitting one after another in that order.
    ''' </summary>
    Private Sub CreateAxisPlanes()
        Dim swFeature As SolidWorks.Interop.sldworks.Feature

        swFeature = oModel.FirstFeature()

        Do While (swFeature.GetTypeName <> "RefPlane")
            swFeature = swFeature.GetNextFeature
        Loop

        XYPlane = swFeature
        swFeature = swFeature.GetNextFeature
        ZXPlane = swFeature
        swFeature = swFeature.GetNextFeature
        YZPlane = swFeature
        swFeature = Nothing
    End Sub
    ''' <summary>
    ''' Creates a manipulator through the model view manager and takes its triad. It sets the
    ''' triad's origin and axes and shows it in oModel. swMathUtil is refreshed here because the
    ''' point and vectors below are built from it.
    ''' </summary>
    Private Sub DisplayTriad()

        Dim ManipHndlr As New ManipHdlr
        Dim swModelViewMgr As SolidWorks.Interop.sldworks.ModelViewManager

        swModelViewMgr = oModel.ModelViewManager()
        swMathUtil = swApp.GetMathUtility
        oManip = swModelViewMgr.CreateManipulator(0, ManipHndlr)
        Dim oTriad As SolidWorks.Interop.sldworks.TriadManipulator = oManip.GetSpecificManipulator()

        oTriad.DoNotShow = 1008

        oTriad.Cursor = CType(1, SolidWorks.Interop.swconst.swManipulatorCursor_e)

        Dim X As SolidWorks.Interop.sldworks.MathVector
        Dim Y As SolidWorks.Interop.sldworks.MathVector
        Dim Z As SolidWorks.Interop.sldworks.MathVector
        Dim oOrigin As SolidWorks.Interop.sldworks.MathPoint
        oOrigin = mdlUCS.CreatePoint(swMathUtil, 0, 0, 0)
        X = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
        ' X keeps +1 while Y and Z are negated, giving (1,0,0), (0,-1,0) and (0,0,-1). This is the
        ' model frame turned 180 degrees about X and is still right-handed, since X cross Y gives
        ' (0,0,-1).
        Y = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
        Z = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)

        oTriad.Origin = oOrigin
        oTriad.XAxis = X
        oTriad.YAxis = Y
        oTriad.ZAxis = Z
        ' The new origin and axes are applied before Show draws the manipulator, so the triad
        ' appears already in place.
        oTriad.UpdatePosition()
        oManip.Show(oModel)

        ' Only this method's references are dropped. The manipulator stays reachable through the
        ' oManip field.
        ManipHndlr = Nothing
        swModelViewMgr = Nothing

        X = Nothing
        Y = Nothing
        Z = Nothing
        oOrigin = Nothing
    End Sub
    ''' <summary>
    ''' Checks run in four passes over L, W and H: all three non-empty, then all numeric, then all
    ''' greater than zero, then each below 500 in internal units. Because of this order, an empty H
    ''' is reported before a non-numeric L.
    ''' </summary>
    Private Function ValidateForNewBlock() As Boolean
        If txtL.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyThe") & " " & resManager.GetString("BlockLength1"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtL.Focus()
            Return False
        ElseIf txtW.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyThe") & " " & resManager.GetString("BlockWidth1"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtW.Focus()
            Return False
        ElseIf txtH.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheBlockHeight"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtH.Focus()
            Return False
        ElseIf Not (IsNumeric(txtL.Text.Trim())) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValueFor") & " " & resManager.GetString("BlockLength1"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtL.Focus()
            Return False
        ElseIf Not (IsNumeric(txtW.Text.Trim())) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValueFor") & " " & resManager.GetString("BlockWidth1"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtW.Focus()
            Return False
        ElseIf Not (IsNumeric(txtH.Text.Trim())) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValueFor") & " " & resManager.GetString("BlockHeight1"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtH.Focus()
            Return False
        ElseIf txtL.Text <= 0 Then
            MsgBox(resManager.GetString("BlockLength2") & " " & resManager.GetString("ShouldBeGreaterThanZero"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtL.Focus()
            Return False
        ElseIf txtW.Text <= 0 Then
            MsgBox(resManager.GetString("BlockWidth2") & " " & resManager.GetString("ShouldBeGreaterThanZero"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtW.Focus()
            Return False
        ElseIf txtH.Text <= 0 Then
            MsgBox(resManager.GetString("BlockHeight2") & " " & resManager.GetString("ShouldBeGreaterThanZero"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtH.Focus()
            Return False
        ElseIf System.Math.Round(oUtil.ChangeValueInInternalUnit(txtL.Text, LengthUnit), 4) >= 500 Then
            MsgBox(resManager.GetString("BlockLength2") & " " & resManager.GetString("IsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtL.ForeColor = Color.Red
            txtL.Focus()
            Return False
        Else
            ' Clears the red colour left on a box by an earlier failed call once that box passes.
            ' W and H are reset only when the checks get as far as them.
            txtL.ForeColor = Me.ForeColor

            If System.Math.Round(oUtil.ChangeValueInInternalUnit(txtW.Text, LengthUnit), 4) >= 500 Then
                MsgBox(resManager.GetString("BlockWidth2") & " " & resManager.GetString("IsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtW.ForeColor = Color.Red
                txtW.Focus()
                Return False
            Else
                txtW.ForeColor = Me.ForeColor

                If System.Math.Round(oUtil.ChangeValueInInternalUnit(txtH.Text, LengthUnit), 4) >= 500 Then
                    MsgBox(resManager.GetString("BlockHeight2") & " " & resManager.GetString("IsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    txtH.ForeColor = Color.Red
                    txtH.Focus()
                    Return False
                Else
                    txtH.ForeColor = Me.ForeColor
                    Return True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Validates a modify request: removal amounts against the current BlockL, BlockW and BlockH,
    ''' then the three cutting-plane positions as non-empty, numeric and non-negative, then each
    ''' position against the block size the change leaves.
    ''' </summary>
    Private Function ValidateForModifyBlock() As Boolean

        ' For a removal, the amount must be strictly less than the current dimension. For example,
        ' BlockL 100 rejects a removal of 100. No upper bound is checked here when adding.
        If (Convert.ToDouble(NumericUpDownL.Value) >= BlockL) And optRemoveL.Checked = True Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, Me.Text)
            NumericUpDownL.Focus()
            Return False

        ElseIf (Convert.ToDouble(NumericUpDownW.Value) >= BlockW) And optRemoveW.Checked = True Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, Me.Text)
            NumericUpDownW.Focus()
            Return False

        ElseIf (Convert.ToDouble(NumericUpDownH.Value) >= BlockH) And optRemoveH.Checked = True Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, Me.Text)
            NumericUpDownH.Focus()
            Return False

        ElseIf txtPosL.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheCuttingPlaneLocation"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosL.Focus()
            Return False
        ElseIf txtPosW.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheCuttingPlaneLocation"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosW.Focus()
            Return False
        ElseIf txtPosH.Text.Trim() = String.Empty Then
            MsgBox(resManager.GetString("PleaseSpecifyTheCuttingPlaneLocation"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosH.Focus()
            Return False
        ElseIf Not (IsNumeric(txtPosL.Text.Trim())) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosL.Focus()
            Return False
        ElseIf txtPosL.Text < 0 Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosL.Focus()
            Return False
        ElseIf Not (IsNumeric(txtPosW.Text.Trim())) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosW.Focus()
            Return False
        ElseIf txtPosW.Text < 0 Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosW.Focus()
            Return False
        ElseIf Not (IsNumeric(txtPosH.Text.Trim())) Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosH.Focus()
            Return False
        ElseIf txtPosH.Text < 0 Then
            MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            txtPosH.Focus()
            Return False

        Else
            ' Value is the length the cutting plane must lie within. It is the current length when
            ' adding and the length left after removal otherwise. For example, BlockL 100 with 30
            ' removed allows positions 0 to 70.
            Dim Value As Double
            If optAddL.Checked = True Then
                Value = BlockL
            Else
                Value = BlockL - Convert.ToDouble(NumericUpDownL.Value)
            End If

            ' Value is rounded to 4 places before comparison. For example, a remaining 69.99996
            ' becomes 70, so a position of 70 passes.
            If (txtPosL.Text >= 0 And txtPosL.Text <= System.Math.Round(Value, 4)) = False Then
                MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtPosL.Focus()
                Return False

            End If
            If optAddW.Checked = True Then
                Value = BlockW
            Else
                Value = BlockW - Convert.ToDouble(NumericUpDownW.Value)
            End If
            If (txtPosW.Text >= 0 And txtPosW.Text <= System.Math.Round(Value, 4)) = False Then
                MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtPosW.Focus()
                Return False

            End If
            If optAddH.Checked = True Then
                Value = BlockH
            Else
                Value = BlockH - Convert.ToDouble(NumericUpDownH.Value)
            End If

            If (txtPosH.Text >= 0 And txtPosH.Text <= System.Math.Round(Value, 4)) = False Then
                MsgBox(resManager.GetString("PleaseEnterAValidValue"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtPosH.Focus()
                Return False

            End If
        End If

        ' Reached only when no earlier branch returned, meaning every removal amount and position
        ' is within range.
        Return True

    End Function

End Class
