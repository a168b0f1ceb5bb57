' Part of the Windows Forms dialog that creates or resizes a manifold block in SolidWorks. Width
' entries pass through validators that add the typed delta to the raw stock width and subtract the
' width machining allowance (initialMAW) to get the net width. That net width goes into the W
' labels and initialDeltaW, the stock box is rewritten, the delta box is cleared, the raw stock
' label is rebuilt and the preview is redrawn. Load fills the fields from the model's layout data
' and block attribute. FormClosed hides the preview, removes the manipulator and releases the
' shared SolidWorks references.
Option Strict Off
Option Explicit On

#Region "Imports"
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData985.Extensions
Imports VESTReadCavityData985.Extensions.classes
#End Region

Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
#End Region

#Region "Controls"
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' BlockDimension_Validate must pass first. Net width is stock plus delta minus allowance:
    ''' stock 50, delta 10 and allowance 4 give a net of 56 and a stock of 60. Cancel is set True on
    ''' rejection so the caller can keep focus in the box.
    ''' </summary>
    Private Sub W_Validate(ByRef Cancel As Boolean)
        MManifoldResize.BlockDimension_Validate(Cancel, txtDeltaW)
        If Cancel = False Then
            Dim dw1 As Double
            If Trim(txtRStockW.Text) <> "" Then
                dw1 = CDbl(Trim(txtRStockW.Text))
            Else
                dw1 = 0
            End If
            Dim dw2 As Double

            If Trim(txtDeltaW.Text) <> "" Then
                dw2 = CDbl(Trim(txtDeltaW.Text))
            Else
                dw2 = 0
            End If
            Dim dDefaultMachiningAllowanceWidth = initialMAW

            ' Both values zero means nothing was entered and nothing changes. A net width that is
            ' negative or near zero (IsTendsToZero) is rejected, and so is one above 999999.
            If dw1 = 0 And dw2 = 0 Then
                'ok
            ElseIf dw1 + dw2 - dDefaultMachiningAllowanceWidth < 0 Or (IsTendsToZero(dw1 + dw2 - dDefaultMachiningAllowanceWidth) = True) Then
                MsgBox((resManager.GetString("MachiningAllowanceWidthShouldBeLessThanBlockWidth")), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
                Exit Sub
            ElseIf dw1 + dw2 - dDefaultMachiningAllowanceWidth > 999999 Then
                MsgBox((resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock")), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                Cancel = True
                Exit Sub
            Else
                LabelDeltaW.Text = FormatNumberVal(dw1 + dw2 - dDefaultMachiningAllowanceWidth, 3, False)
                LabelDeltaWShow.Text = resManager.GetString("W") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaW.Text

                ' The delta is folded into the stock box, so clearing it keeps the next validation
                ' from adding it a second time.
                txtDeltaW.Text = ""
                txtRStockW.Text = FormatNumberVal(dw1 + dw2, 3, False)
                ' initialDeltaW is read back from the label text, so it holds the value rounded to
                ' 3 decimals rather than the raw sum.
                initialDeltaW = CDbl((LabelDeltaW.Text))
                LabelRowStock.Text = getRowStackLabel()
                ' The preview is not redrawn when validation is triggered from OK.
                If FromOKButton = False Then
                    DrawBlockLines()
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Same arithmetic as W_Validate, but the delta comes from the argument instead of txtDeltaW,
    ''' and the argument is never changed. A rejection only shows a message and leaves every field
    ''' as it was. A success always redraws, whatever FromOKButton holds.
    ''' </summary>
    Private Sub txtDeltaWIncreament(ByRef dDeltaWidth As Double)

        Dim dw1 As Double
        If Trim(txtRStockW.Text) <> "" Then
            dw1 = CDbl(Trim(txtRStockW.Text))
        Else
            dw1 = 0
        End If
        Dim dw2 As Double = dDeltaWidth
        Dim dDefaultMachiningAllowanceWidth = initialMAW

        If dw1 = 0 And dw2 = 0 Then
            'ok
        ElseIf dw1 + dw2 - dDefaultMachiningAllowanceWidth < 0 Or (IsTendsToZero(dw1 + dw2 - dDefaultMachiningAllowanceWidth) = True) Then
            ' Same near-zero test as W_Validate, but it shows a different message text.
            MsgBox((resManager.GetString("MachiningAllowanceWidthCannotBeGreaterThanOrEqualToBlockWidth")), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        ElseIf dw1 + dw2 - dDefaultMachiningAllowanceWidth > 999999 Then
            MsgBox((resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock")), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        Else
            LabelDeltaW.Text = FormatNumberVal(dw1 + dw2 - dDefaultMachiningAllowanceWidth, 3, False)
            LabelDeltaWShow.Text = resManager.GetString("W") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaW.Text

            txtDeltaW.Text = ""
            txtRStockW.Text = FormatNumberVal(dw1 + dw2, 3, False)
            initialDeltaW = CDbl((LabelDeltaW.Text))
            LabelRowStock.Text = getRowStackLabel()
            DrawBlockLines()
        End If
    End Sub

    ''' <summary>
    ''' The ocancel parameter hides the ocancel field of the form. When it is True (the Cancel
    ''' button holds focus), nothing is done, so the dialog can be cancelled.
    ''' </summary>
    Private Sub txtDeltaW_Validated(ByRef ocancel As Boolean)

        ' Local flag for BlockDimension_Validate, separate from the ocancel argument.
        Dim Cancel As Boolean
        If ocancel = True Then
            Exit Sub
        End If

        ' An empty box is left alone, so tabbing through without typing changes nothing.
        If txtDeltaW.Text = "" Then Exit Sub
        BlockDimension_Validate(Cancel, txtDeltaW)
        If Cancel = True Then
            txtDeltaW.Focus()
            txtDeltaW.Select(0, Len(txtDeltaW.Text))
            Exit Sub
        End If
        ' Width is applied here only in create mode, since Load sets IsDrawBlockCommand from
        ' IsBlockNew. In resize mode the typed delta stays in the box.
        If IsDrawBlockCommand = True Then
            Dim dw1 As Double
            If Trim(txtRStockW.Text) <> "" Then
                dw1 = CDbl(Trim(txtRStockW.Text))
            Else
                dw1 = 0
            End If

            Dim dw2 As Double
            If Trim(txtDeltaW.Text) <> "" Then
                dw2 = CDbl(Trim(txtDeltaW.Text))
            Else
                dw2 = 0
            End If
            ' The stock width itself must be positive before the allowance is considered: stock 5
            ' with delta -8 gives -3 and is rejected.
            If dw1 + dw2 <= 0 Then
                MsgBox(resManager.GetString("BlockWidth2") & resManager.GetString("ShouldBeGreaterThan") & resManager.GetString("A0"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtDeltaW.Focus()
                txtDeltaW.Select(0, Len(txtDeltaW.Text))
                Exit Sub
            End If

            Dim dDefaultMachiningAllowanceWidth As Double
            dDefaultMachiningAllowanceWidth = initialMAW

            ' Unlike the other two routines, this path returns before reaching the end, so
            ' bFocusWBox is not cleared.
            If dw1 = 0 And dw2 = 0 Then
                Exit Sub
            ElseIf dw1 + dw2 - dDefaultMachiningAllowanceWidth < 0 Or (IsTendsToZero(dw1 + dw2 - dDefaultMachiningAllowanceWidth) = True) Then
                MsgBox((resManager.GetString("MachiningAllowanceWidthShouldBeLessThanBlockWidth")), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                txtDeltaW.Focus()
                txtDeltaW.Select(0, Len(txtDeltaW.Text))
                Exit Sub
            Else
                Dim DeltaW As Double = dw1 + dw2 - dDefaultMachiningAllowanceWidth
                ' The upper limit here is different: the net width is converted with
                ' ChangeValueInInternalUnit for the current LengthUnit and must stay below 500,
                ' rather than below 999999 in display units.
                If oUtil.ChangeValueInInternalUnit(DeltaW, LengthUnit) >= 500 Then
                    MsgBox((resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock")), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
                    txtDeltaW.Focus()
                    txtDeltaW.Select(0, Len(txtDeltaW.Text))
                    Exit Sub
                End If
                LabelDeltaW.Text = FormatNumberVal(dw1 + dw2 - dDefaultMachiningAllowanceWidth, 3, False)
                LabelDeltaWShow.Text = resManager.GetString("W") & " " & resManager.GetString("Equalsto") & " " & LabelDeltaW.Text

                txtDeltaW.Text = ""
                txtRStockW.Text = FormatNumberVal(dw1 + dw2, 3, False)
                initialDeltaW = CDbl((LabelDeltaW.Text))
                LabelRowStock.Text = getRowStackLabel()
                If FromOKButton = False Then
                    DrawBlockLines()
                End If
            End If
        End If
        ' Only paths that reach the end clear the flag. Every early exit leaves it set, along with
        ' the focus it put back on txtDeltaW.
        bFocusWBox = False
    End Sub

    ''' <summary>
    ''' Pending flags are checked in a fixed priority: allowance H, L, W, then delta H, L, W. The
    ''' passed box is used only when none is set. Selecting the whole text lets the next keystroke
    ''' replace it.
    ''' </summary>
    Private Sub SetFocusAppropriateTextBox(ByVal txtBox As System.Windows.Forms.TextBox)
        If bFocusAllowanceHBox = True Then
            txtMAH.Focus()
            txtMAH.Select(0, Len(txtMAH.Text))
        ElseIf bFocusAllowanceLBox = True Then
            txtMAL.Focus()
            txtMAL.Select(0, Len(txtMAL.Text))
        ElseIf bFocusAllowanceWBox = True Then
            txtMAW.Focus()
            txtMAW.Select(0, Len(txtMAW.Text))

        ElseIf bFocusHBox = True Then
            txtDeltaH.Focus()
            txtDeltaH.Select(0, Len(txtDeltaH.Text))

        ElseIf bFocusLBox = True Then
            txtDeltaL.Focus()
            txtDeltaL.Select(0, Len(txtDeltaL.Text))
        ElseIf bFocusWBox = True Then
            txtDeltaW.Focus()
            txtDeltaW.Select(0, Len(txtDeltaW.Text))
        Else
            txtBox.Focus()
            txtBox.Select(0, Len(txtBox.Text))
        End If
    End Sub

    Private Sub FManifoldResize_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Any exception is swallowed, so once a step throws, the releases after it are skipped but
        ' closing still completes.
        Try
            myInstance = Nothing
            Cursor = Cursors.Default
            If Not swApp Is Nothing Then
                ' Gives focus back to the SolidWorks main window.
                CommonFunctions.SetForegroundWindow(swApp.Frame().gethwnd())
                ' Restores the input-dimension-on-create preference only when
                ' ToggleInputDimValueOnCreate records that it was switched on before.
                If ToggleInputDimValueOnCreate = True Then swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, True)
            End If
            If Not PreviewBody Is Nothing Then
                ' Temporary bodies are hidden against oModel; real bodies use HideBody.
                If PreviewBody.IsTemporaryBody Then
                    PreviewBody.Hide(oModel)
                Else
                    PreviewBody.HideBody(True)
                End If
                PreviewBody = Nothing
            End If


            ' The manipulator is removed from the view before its reference is dropped.
            If Not oManip Is Nothing Then
                oManip.Remove()
            End If
            oManip = Nothing

            XYPlane = Nothing
            YZPlane = Nothing
            ZXPlane = Nothing
            oUtil = Nothing
            swSelData = Nothing
            swFeatMngr = Nothing
            swSelMgr = Nothing
            ModelExt = Nothing

            oModel = Nothing
            swMathUtil = Nothing
            swApp = Nothing
            ' resManager is cleared here, so SetResourceManager has to run again before the form's
            ' strings are used next time.
            resManager = Nothing
        Catch ex As Exception
            '... Do Nothing
        End Try
    End Sub


    ''' <summary>
    ''' isKeyDown is True from a key press until its release.
    ''' </summary>
    Private Sub FManifoldResize_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        isKeyDown = True
    End Sub
    Private Sub FManifoldResize_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        isKeyDown = False
    End Sub

    Private Sub FManifoldResize_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' Create mode on a part without the block attribute; otherwise the block's size (net of the
    ''' allowances), its allowances, material and mounting face fill the dialog, become the
    ''' baseline that OK measures the change against, and the preview is drawn.
    ''' </summary>
    Private Sub FManifoldResize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim BlockAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim AttParam As Parameter
        Dim strMaterialName As String = ""
        Dim strMountingFace As String = ""

        ' The dialog is in create mode when no manifold block sketch exists yet, otherwise in
        ' resize mode.
        IsBlockNew = Not isManifoldBlockSketchExist(oModel)
        IsDrawBlockCommand = IsBlockNew
        ' These item texts are fixed and are not taken from resManager.
        ComboDimension.Items.AddRange(New Object() {"Width x Height", "Width x Length", "Height x Width", "Height x Length", "Length x Width", "Length x Height"})
        If IsBlockNew Then
            Me.Text = resManager.GetString("CreateBlock")
        Else
            Me.Text = resManager.GetString("ResizeBlock")
            Dim oLayoutTable As New LayoutVariables(swApp, oModel)
            ' GetManifoldSize is given the block sizes and allowances, which are then used as the
            ' net sizes and the baseline below.
            oLayoutTable.GetManifoldSize(swApp, oModel, BlockDeltaL, BlockDeltaW, BlockDeltaH, initialMAL, initialMAW, initialMAH)
            Dim Feat As Feature = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            ' Uses the attribute feature with the _1 suffix if present, otherwise the unsuffixed
            ' name.
            If Feat Is Nothing Then Feat = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            BlockAttribute = Feat.GetSpecificFeature2
            AttParam = BlockAttribute.GetParameter("MaterialOption")
            ' A missing parameter leaves the material or face name empty.
            If AttParam IsNot Nothing Then strMaterialName = AttParam.GetStringValue
            AttParam = BlockAttribute.GetParameter("MountingFace")
            If AttParam IsNot Nothing Then strMountingFace = AttParam.GetStringValue
            initialDeltaL = BlockDeltaL
            initialDeltaW = BlockDeltaW
            initialDeltaH = BlockDeltaH
            ' Stock boxes show net size plus allowance, the reverse of the validators: a net 56
            ' with allowance 4 shows 60.
            txtRStockL.Text = FormatNumberVal(BlockDeltaL + initialMAL)
            txtRStockW.Text = FormatNumberVal(BlockDeltaW + initialMAW)
            txtRStockH.Text = FormatNumberVal(BlockDeltaH + initialMAH)
        End If
        txtMAL.Text = initialMAL
        txtMAW.Text = initialMAW
        txtMAH.Text = initialMAH
        LabelDeltaL.Text = FormatNumberVal(BlockDeltaL)
        LabelDeltaW.Text = FormatNumberVal(BlockDeltaW)
        LabelDeltaH.Text = FormatNumberVal(BlockDeltaH)
        LabelDeltaLShow.Text = "L = " & LabelDeltaL.Text
        LabelDeltaWShow.Text = "W = " & LabelDeltaW.Text
        LabelDeltaHShow.Text = "H = " & LabelDeltaH.Text
        ' Tag keeps the label text as first loaded.
        LabelDeltaLShow.Tag = LabelDeltaLShow.Text
        LabelDeltaWShow.Tag = LabelDeltaWShow.Text
        LabelDeltaHShow.Tag = LabelDeltaHShow.Text
        LabelRowStock.Text = getRowStackLabel()

        ' The increment step and unit caption come from the length unit; the step is the saved
        ' setting for that unit.
        If LengthUnit = swLengthUnit_e.swMM Then
            LabelUnitName.Text = resManager.GetString("MM1")
            TextIncreamentValue.Text = My.Settings.IncrementValueMM
        Else
            LabelUnitName.Text = resManager.GetString("Inches")
            TextIncreamentValue.Text = My.Settings.IncrementValueInch
        End If
        ' An empty saved face falls back to Bottom, as in ModifyBlockNew.
        If strMountingFace = "" Then
            ComboMountingFace.Text = resManager.GetString("Bottom")
        Else
            ComboMountingFace.Text = strMountingFace
        End If
        ' Selecting the material fills its stock sizes (ComboMaterialName_SelectedIndexChanged).
        If oMaterialLib Is Nothing Then
            MsgBox(resManager.GetString("CouldNotFindLibraryDatabasePleaseSpecifyCorrectPath"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
            Frame5.Enabled = False
        Else
            PopulateMaterialNameList(Me)
            SelectItemInTheList(ComboMaterialName, Trim(strMaterialName))
        End If
        DrawBlockLines()
    End Sub

#End Region

    ''' <summary>
    ''' The raw stock label, L x W x H from the stock boxes at 3 decimals, as ModifyBlockNew's
    ''' getRawStackLabel gives it; empty while a box is empty or zero.
    ''' </summary>
    Private Function getRowStackLabel() As String
        ' IsNumeric is checked first so the CDbl calls below cannot fail on text.
        If Not (IsNumeric(txtRStockL.Text) And IsNumeric(txtRStockW.Text) And IsNumeric(txtRStockH.Text)) Then Return ""
        If CDbl(txtRStockL.Text) = 0 Or CDbl(txtRStockW.Text) = 0 Or CDbl(txtRStockH.Text) = 0 Then Return ""
        Return FormatNumberVal(txtRStockL.Text, 3) & " x " & FormatNumberVal(txtRStockW.Text, 3) & " x " & FormatNumberVal(txtRStockH.Text, 3)
    End Function

#Region "Public Methods"
    ''' <summary>
    ''' Shared, so one manager serves every instance; it must be set before the form loads, because
    ''' Load and the validators read strings from it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

#End Region
 
End Class
