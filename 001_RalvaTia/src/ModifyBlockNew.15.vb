' Keeps a block's net size, its machining allowances and its raw-stock size consistent on the
' block form. The size text boxes hold the net size, and the raw size is net plus allowance. While
' a block is being drawn (isDrawBlock) the raw sizes are kept in the initial* fields; when an
' existing block is modified they are kept in the current* fields. Editing a size recomputes the
' raw size and the raw-stock label. Accepting new allowances in the allowance dialog recomputes
' the net sizes from the raw sizes held in initialW, initialH and initialL. GetAllowanceofXSection
' reads the allowances for a material and cross-section from the material library database.
#Region "Imports"
Imports VESTCavityGraphics985
Imports VESTDatabaseutility985
Imports VESTColorCavity985
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985
Imports VestLocalization
#End Region

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    'Variable to hold the block dimension which is being modified



    Private Enum ManifoldDirection
        AlongLength = 0
        AlongWidth = 1
        AlongHeight = 2
    End Enum

    ''' <summary>
    ''' Turns a raw dimension and an allowance into the net block size. The raw value comes from
    ''' initialW, initialH or initialL, picked by DimensionName compared case-insensitively. The
    ''' difference goes to the matching Block field, the text box and its Tag, and the
    ''' NumericUpDownCurrent field. Example: initialH 50 and allowance "2" give initialMAH 2 and
    ''' BlockH from 50 − 2 = 48. A name matching none of the three leaves the raw value at 0.
    ''' </summary>
    Private Sub MA_Validate(ByRef Cancel As Boolean, ByVal MachiningAllowance As String, ByVal DimensionName As String)
        NumericField_Validate_Allowance(Cancel, MachiningAllowance)

        Dim dimensionDefined As Double
        If Cancel = False Then
            ' An allowance above 100 returns here without setting Cancel, and without touching the
            ' block fields or initialMA*.
            If EvaluateToDouble(MachiningAllowance) > 100 Then Return

            If DimensionName.Trim.ToUpperInvariant = "Width".ToUpperInvariant Then
                dimensionDefined = initialW
            ElseIf DimensionName.Trim.ToUpperInvariant = "Height".ToUpperInvariant Then
                dimensionDefined = initialH
            ElseIf DimensionName.Trim.ToUpperInvariant = "Length".ToUpperInvariant Then
                dimensionDefined = initialL
            End If
            Dim AllowanceValue As Double

            ' A blank allowance counts as zero; a non-blank one is converted implicitly from the
            ' trimmed string.
            If Trim(MachiningAllowance) <> "" Then
                AllowanceValue = Trim(MachiningAllowance)
            Else
                MachiningAllowance = 0
                AllowanceValue = 0
            End If

            ' There is nothing to derive when both values are zero, so every field stays as it
            ' was.
            If dimensionDefined = 0 And AllowanceValue = 0 Then Return
            ' An allowance that would leave a zero or negative net size is refused. The user is
            ' told and Cancel is set before any field is written, so a refused call changes no
            ' state.
            If dimensionDefined - AllowanceValue <= 0 Then
                If DimensionName.Trim.ToUpperInvariant = "Width".ToUpperInvariant Then
                    MsgBox("Machining Allowance (Width) cannot be greater than or equal to Block Width.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
                    Cancel = True
                    Exit Sub
                ElseIf DimensionName.Trim.ToUpperInvariant = "Height".ToUpperInvariant Then
                    MsgBox("Machining Allowance (Height) cannot be greater than or equal to Block Height.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
                    Cancel = True
                    Exit Sub

                ElseIf DimensionName.Trim.ToUpperInvariant = "Length".ToUpperInvariant Then
                    MsgBox("Machining Allowance (Length) cannot be greater than or equal to Block Length.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
                    Cancel = True
                    Exit Sub
                End If
            End If
            If DimensionName.Trim.ToUpperInvariant = "Width".ToUpperInvariant Then
                initialMAW = AllowanceValue
                BlockW = FormatNumberVal(dimensionDefined - AllowanceValue, 3)
                txtW.Text = BlockW
                txtW.Tag = txtW.Text
                NumericUpDownCurrentW = CDbl(BlockW)
            ElseIf DimensionName.Trim.ToUpperInvariant = "Height".ToUpperInvariant Then
                initialMAH = AllowanceValue
                BlockH = FormatNumberVal(dimensionDefined - AllowanceValue, 3)
                txtH.Text = BlockH
                txtH.Tag = txtH.Text
                NumericUpDownCurrentH = CDbl(BlockH)
            ElseIf DimensionName.Trim.ToUpperInvariant = "Length".ToUpperInvariant Then
                initialMAL = AllowanceValue
                BlockL = FormatNumberVal(dimensionDefined - AllowanceValue, 3)
                txtL.Text = BlockL
                txtL.Tag = txtL.Text
                NumericUpDownCurrentL = CDbl(BlockL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This function returns the raw stock label
    ''' </summary>
    ''' <returns>Returns the raw stock label as a string</returns>
    Private Function getRawStackLabel() As String
        ' Builds the "L x W x H" text from the raw sizes, using initial* while drawing and
        ' current* otherwise. If any of the three is zero it returns an empty string and leaves
        ' the label's visibility unchanged.
        If isDrawBlock = True Then
            If Not (initialH = 0) And Not (initialL = 0) And Not (initialW = 0) Then
                getRawStackLabel = FormatNumberVal(initialL, 3) & " x " & FormatNumberVal(initialW, 3) & " x " & FormatNumberVal(initialH, 3)
                lbRawStockValue.Visible = True
            Else
                getRawStackLabel = ""
            End If
        Else
            If Not (currentH = 0) And Not (currentL = 0) And Not (currentW = 0) Then
                getRawStackLabel = FormatNumberVal(currentL, 3) & " x " & FormatNumberVal(currentW, 3) & " x " & FormatNumberVal(currentH, 3)
                lbRawStockValue.Visible = True
            Else
                getRawStackLabel = ""
            End If
        End If
    End Function
    ''' <summary>
    ''' Looks up the allowances for two cross-section values of a material in the library at
    ''' objLayout.LibraryPath, after removing any trailing backslash from that path. A missing path,
    ''' or a library that fails to open, shows a message and returns with MachAllowance1 and
    ''' MachAllowance2 as passed in. An error while reading is swallowed, and the connection is
    ''' still closed.
    ''' </summary>
    Private Sub GetAllowanceofXSection(ByVal MaterialName As String, ByVal XSection1 As String, ByVal XSection2 As String, ByRef MachAllowance1 As String, ByRef MachAllowance2 As String)
        Dim objLayout As VESTReadCavityData985.Extensions.classes.LayoutVariables = New VESTReadCavityData985.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim strDatabase As String
        strDatabase = objLayout.GetDatabaseUnit(swApp, Nothing, True)

        'REM Check document was opened or not. If opened the get Database Unit from document
        'REM If document was not opened get Database Unit from setting
        Dim DBName As String
        DBName = objLayout.LibraryPath
        If Microsoft.VisualBasic.Right(DBName, 1) = "\" Then
            DBName = Microsoft.VisualBasic.Left(DBName, Len(DBName) - 1)
        End If
        If DBName = "" Then
            MsgBox("Library path could not be found", , DIALOGBOXCAPTION1)
            Exit Sub
        End If
        Dim pobjMaterialLibrary As VESTDatabaseutility985.MaterialLibrary

        Try
            pobjMaterialLibrary = New VESTDatabaseutility985.MaterialLibrary(DBName, strDatabase)
        Catch ex As Exception
            MsgBox("Invalid library path." & vbNewLine & "Specify the correct value of database path", , DIALOGBOXCAPTION1)
            Exit Sub
        End Try
        Try
            pobjMaterialLibrary.PopulateAllowaceOfXSection(MaterialName, XSection1, XSection2, MachAllowance1, MachAllowance2)
        Catch ex As Exception

        End Try
        pobjMaterialLibrary.CloseConn()
        pobjMaterialLibrary = Nothing
    End Sub
    ''' <summary>
    ''' Opens the allowance dialog for the selected material and cross-section. When allowances are
    ''' not taken from the library, the dialog is seeded with the present initialMA* values.
    ''' </summary>
    Private Sub btnMachinngAllowance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMachinngAllowance.Click
        CrossSectionValue = ComboMaterialSize.Text.Trim
        CrossSectionPattern = ComboDimension.Text.Trim
        Dim Cancel As Boolean = False
        Dim fMachining As New FMachiningAllowance(swApp, ComboMaterialName.Text.Trim, CrossSectionValue, MaterialType, CrossSectionPattern)
        If Not IsAllowanceFromLibrary Then
            fMachining.IsLibrary = IsAllowanceFromLibrary

            fMachining.HeightMA = CStr(initialMAH)
            fMachining.LengthMA = CStr(initialMAL)
            fMachining.WidthMA = CStr(initialMAW)

        End If

        fMachining.ShowDialog(Me)

        ' Validation runs Height, then Length, then Width. On the first refusal all three
        ' allowances are reset to 0, and each dimension already applied is rerun with "0" so its
        ' net size returns to the raw size. For example, if Length fails, BlockH becomes initialH
        ' − 0.
        If fMachining.DialogResult = Windows.Forms.DialogResult.OK Then
            initialMAH = EvaluateToDouble(fMachining.HeightMA)
            initialMAL = EvaluateToDouble(fMachining.LengthMA)
            initialMAW = EvaluateToDouble(fMachining.WidthMA)

            Call MA_Validate(Cancel, CStr(initialMAH), "Height")
            If Cancel Then
                initialMAH = 0 : initialMAL = 0 : initialMAW = 0
                fMachining.Dispose()
                Exit Sub
            End If

            Call MA_Validate(Cancel, CStr(initialMAL), "Length")
            If Cancel Then
                initialMAH = 0 : initialMAL = 0 : initialMAW = 0
                Call MA_Validate(False, "0", "Height")
                fMachining.Dispose()
                Exit Sub
            End If

            Call MA_Validate(Cancel, CStr(initialMAW), "Width")
            If Cancel Then
                initialMAH = 0 : initialMAL = 0 : initialMAW = 0
                Call MA_Validate(False, "0", "Height")
                Call MA_Validate(False, "0", "Length")
                fMachining.Dispose()
                Exit Sub
            End If

            ' When an existing block is being modified, changed allowances are copied to current*
            ' and updateProperty is raised.
            If Not isDrawBlock Then
                If currentMAH <> initialMAH Or currentMAL <> initialMAL Or currentMAW <> initialMAW Then
                    updateProperty = True
                    currentMAH = initialMAH
                    currentMAL = initialMAL
                    currentMAW = initialMAW
                End If
            End If
            IsAllowanceFromLibrary = fMachining.IsLibrary
        End If

        fMachining.Dispose()
        fMachining = Nothing
    End Sub


    Private Sub txtH_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtH.Validating
        ' Cancel is a local copy, so changes to it are not passed back to eventArgs.
        Dim Cancel As Boolean = eventArgs.Cancel
        Call txtDH_Validate(Cancel)
    End Sub

    ''' <summary>
    ''' The text box holds the net height, so the raw height is net plus allowance. Typing 48 with
    ''' an allowance of 2 stores 50 in initialH while drawing, or in currentH (using currentMAH)
    ''' when modifying. The raw-stock label is refreshed afterwards.
    ''' </summary>
    Private Sub txtDH_Validate(ByRef Cancel As Boolean)
        If Cancel = False Then
            If isDrawBlock Then ' only for initial case we are allowing length to be zero for facilitating there use we can fade it out later
                BlockH = EvaluateToDouble(txtH.Text)
                initialH = BlockH + initialMAH
            Else
                BlockH = EvaluateToDouble(txtH.Text)
                currentH = BlockH + currentMAH
            End If
            lbRawStockValue.Text = getRawStackLabel()
        End If
    End Sub

    Private Sub txtL_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtL.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Call txtDL_Validate(Cancel)
    End Sub

    ''' <summary>
    ''' Same rule as txtDH_Validate, applied to length: raw length = net length + allowance.
    ''' </summary>
    Private Sub txtDL_Validate(ByRef Cancel As Boolean)

        If Cancel = False Then
            If isDrawBlock Then ' only for initial case we are allowing length to be zero for facilitating there use we can fade it out later
                BlockL = EvaluateToDouble(txtL.Text)
                initialL = BlockL + initialMAL
            Else
                BlockL = EvaluateToDouble(txtL.Text)
                currentL = BlockL + currentMAL
            End If
            lbRawStockValue.Text = getRawStackLabel()
        End If
    End Sub

    ''' <summary>
    ''' Applies the chosen step to all three size spinners and stores it under the setting for the
    ''' length unit: inches, or the millimetre setting for any other unit. If storing fails, the
    ''' setting falls back to 0.125 for inches or 5 otherwise.
    ''' </summary>
    Private Sub CmdAppIncement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAppIncement.Click
        NumericUpDownH.Increment = CType(TextIncreamentValue.Value.ToString(), Decimal)
        NumericUpDownL.Increment = CType(TextIncreamentValue.Value.ToString(), Decimal)
        NumericUpDownW.Increment = CType(TextIncreamentValue.Value.ToString(), Decimal)
        If LengthUnit = swLengthUnit_e.swINCHES Then
            Try
                My.Settings.IncrementValueInch = TextIncreamentValue.Value.ToString
            Catch ex As Exception
                My.Settings.IncrementValueInch = 0.125
            End Try
        Else
            Try
                My.Settings.IncrementValueMM = TextIncreamentValue.Value.ToString
            Catch ex As Exception
                My.Settings.IncrementValueMM = 5
            End Try
        End If
        ' Persists the settings so the chosen step is kept for later sessions.
        My.Settings.Save()
    End Sub


    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub
    Private Sub txtW_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtW.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Call txtDW_Validate(Cancel)
    End Sub

    ''' <summary>
    ''' Same rule as txtDH_Validate, applied to width: raw width = net width + allowance.
    ''' </summary>
    Private Sub txtDW_Validate(ByRef Cancel As Boolean)
        If Cancel = False Then
            If isDrawBlock Then
                BlockW = EvaluateToDouble(txtW.Text)
                initialW = BlockW + initialMAW
            Else
                BlockW = EvaluateToDouble(txtW.Text)
                currentW = BlockW + currentMAW
            End If
            lbRawStockValue.Text = getRawStackLabel()
        End If
    End Sub


End Class
