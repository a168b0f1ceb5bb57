' Shows a dialog that collects three machining allowances (length, width, height) for a material,
' either typed in by hand or looked up in a material library by cross-section. The constructor
' stores the application object, material name, cross-section, material type and the pattern that
' maps library values onto the three boxes. Load picks the starting mode, and
' PopulateMachAllowanceFromLibrary fills the boxes from the library. OK validates the boxes,
' copies the trimmed text into the public properties and sets DialogResult to OK. The FormLoad
' flag stops the radio-button handlers from acting while Load is still setting the buttons.
Imports VESTDatabaseutility985
Imports VESTReadCavityData985.Extensions.classes

Public Class FMachiningAllowance
    Dim CrossSectionValue As String
    Dim varMaterialType As String
    Dim CrossSectionPattern As String
    Dim MaterialName As String
    Dim olavar As LayoutVariables
    Dim strUnit As String
    Dim strLibPath As String
    Dim MachiningAllowance1 As String
    Dim MachiningAllowance2 As String
    Dim SWApplication As SolidWorks.Interop.sldworks.SldWorks
    Dim MaterialLibrary As MaterialLibrary
    ''' <summary>
    ''' Allowances are kept as text, defaulting to "0". They change only on a successful OK or
    ''' through the property setters.
    ''' </summary>
    Dim vartxtAllowanceLength As String = "0"
    Dim vartxtAllowanceWidth As String = "0"
    Dim vartxtAllowanceHeight As String = "0"
    ''' <summary>
    ''' Defaults to True, so Load starts in library mode unless IsLibrary is set to False before the
    ''' form loads (a blank cross-section also forces manual mode).
    ''' </summary>
    Dim varIsLibrary As Boolean = True

    ''' <summary>
    ''' Stays False until the end of Load, so checking a radio button inside Load neither repeats
    ''' the library lookup nor copies the properties into the boxes.
    ''' </summary>
    Dim FormLoad As Boolean = False

    Public Property LengthMA() As String
        Get
            Return vartxtAllowanceLength
        End Get
        Set(ByVal value As String)
            vartxtAllowanceLength = value
        End Set
    End Property

    Public Property WidthMA() As String
        Get
            Return vartxtAllowanceWidth
        End Get
        Set(ByVal value As String)
            vartxtAllowanceWidth = value
        End Set
    End Property

    Public Property HeightMA() As String
        Get
            Return vartxtAllowanceHeight
        End Get
        Set(ByVal value As String)
            vartxtAllowanceHeight = value
        End Set
    End Property

    Public Property IsLibrary() As Boolean
        Get
            Return varIsLibrary
        End Get
        Set(ByVal value As Boolean)
            varIsLibrary = value
        End Set
    End Property

    ''' <summary>
    ''' The boxes are locked on every change of this button. The lookup runs only after Load has
    ''' finished and only when the button has just become checked.
    ''' </summary>
    Private Sub rbtnFromLibrary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnFromLibrary.CheckedChanged
        txtMALength.ReadOnly = True
        txtMAWidth.ReadOnly = True
        txtMAHeight.ReadOnly = True
        If FormLoad = True Then
            If rbtnFromLibrary.Checked = True Then
                PopulateMachAllowanceFromLibrary()
            End If
        End If
    End Sub

    ''' <summary>
    ''' After Load, switching to manual refills the boxes from the stored properties, replacing any
    ''' values the library put there.
    ''' </summary>
    Private Sub rbtnManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnManual.CheckedChanged
        txtMALength.ReadOnly = False
        txtMAWidth.ReadOnly = False
        txtMAHeight.ReadOnly = False
        If FormLoad Then
            txtMAHeight.Text = HeightMA
            txtMALength.Text = LengthMA
            txtMAWidth.Text = WidthMA
        End If
    End Sub


    ''' <summary>
    ''' The boxes start at "0". A missing or blank cross-section leaves nothing to look up, so
    ''' manual mode is forced. Here the handler is still gated by FormLoad, so the property values
    ''' are copied explicitly.
    ''' </summary>
    Private Sub FMachiningAllowance_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtMAHeight.Text = "0"
        txtMALength.Text = "0"
        txtMAWidth.Text = "0"
        If CrossSectionValue Is Nothing OrElse CrossSectionValue.Trim() = "" Then
            rbtnManual.Checked = True
            txtMAHeight.Text = HeightMA
            txtMALength.Text = LengthMA
            txtMAWidth.Text = WidthMA
        Else
            If IsLibrary = False Then
                rbtnManual.Checked = True
                txtMAHeight.Text = HeightMA
                txtMALength.Text = LengthMA
                txtMAWidth.Text = WidthMA
            Else
                ' The lookup runs before the button is checked, and because FormLoad is still
                ' False the handler does not run it a second time.
                PopulateMachAllowanceFromLibrary()
                rbtnFromLibrary.Checked = True
            End If
        End If
        FormLoad = True
    End Sub

    ''' <summary>
    ''' UseCrossSection is the pattern, such as "Width x Height", that decides which box each
    ''' library value goes into.
    ''' </summary>
    Public Sub New(ByVal swapp As SolidWorks.Interop.sldworks.SldWorks, ByVal MatName As String, ByVal CrossSection As String, ByVal MaterialType As String, ByVal UseCrossSection As String)

        InitializeComponent()
        SWApplication = swapp
        MaterialName = MatName
        CrossSectionValue = CrossSection
        varMaterialType = MaterialType
        CrossSectionPattern = UseCrossSection
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the lookup state is cleared on close. The allowance properties and IsLibrary keep their
    ''' values, so they can still be read after the dialog closes.
    ''' </summary>
    Private Sub FMachiningAllowance_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        CrossSectionValue = Nothing
        varMaterialType = Nothing
        CrossSectionPattern = Nothing
        MaterialName = Nothing
        olavar = Nothing
        strUnit = Nothing
        MachiningAllowance1 = Nothing
        MachiningAllowance2 = Nothing
    End Sub

    ''' <summary>
    ''' The properties change only when validation passes, so Cancel leaves the earlier values in
    ''' place. IsLibrary records which mode was active.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ValidatateAllowances() Then
            IsLibrary = rbtnFromLibrary.Checked
            LengthMA = txtMALength.Text.Trim()
            WidthMA = txtMAWidth.Text.Trim()
            HeightMA = txtMAHeight.Text.Trim()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The boxes are checked in the order height, length, width, and checking stops at the first
    ''' failure, which shows a message and focuses that box. A value must be non-blank and numeric,
    ''' and evaluateCircleDia of it must not be negative.
    ''' </summary>
    Private Function ValidatateAllowances() As Boolean
        Dim varvalidate As Boolean = True

        If txtMAHeight.Text.Trim = "" Then
            MsgBox("Enter Machining allowance height.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            txtMAHeight.Focus()
            varvalidate = False
        ElseIf Not IsNumeric(txtMAHeight.Text.Trim) Or evaluateCircleDia(txtMAHeight.Text.Trim()) < 0 Then
            MsgBox("Enter a numeric value.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            txtMAHeight.Focus()
            varvalidate = False
        ElseIf txtMALength.Text.Trim = "" Then
            MsgBox("Enter Machining allowance length.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            txtMALength.Focus()
            varvalidate = False
        ElseIf Not IsNumeric(txtMALength.Text.Trim) Or evaluateCircleDia(txtMALength.Text.Trim()) < 0 Then
            MsgBox("Enter a numeric value.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            txtMALength.Focus()
            varvalidate = False
        ElseIf txtMAWidth.Text.Trim = "" Then
            MsgBox("Enter Machining allowance width.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            txtMAWidth.Focus()
            varvalidate = False
        ElseIf Not IsNumeric(txtMAWidth.Text.Trim) Or evaluateCircleDia(txtMAWidth.Text.Trim()) < 0 Then
            MsgBox("Enter a numeric value.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            txtMAWidth.Focus()
            varvalidate = False
        End If
        Return varvalidate
    End Function

    ''' <summary>
    ''' Each call builds a new LayoutVariables and a new MaterialLibrary from the database unit and
    ''' library path.
    ''' </summary>
    Private Sub PopulateMachAllowanceFromLibrary()
        olavar = New LayoutVariables()
        strUnit = olavar.GetDatabaseUnit(SWApplication, Nothing)
        strLibPath = olavar.LibraryPath
        ' A single trailing backslash is dropped, so "Lib\" becomes "Lib" before the path is
        ' checked and passed to MaterialLibrary.
        If Microsoft.VisualBasic.Right(strLibPath, 1) = "\" Then
            strLibPath = Microsoft.VisualBasic.Left(strLibPath, Len(strLibPath) - 1)
        End If
        ' If the path is empty or the library cannot be opened, a message is shown and the boxes
        ' are left as they were.
        If strLibPath = "" Then
            MsgBox("Library path could not be found.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            Exit Sub
        End If
        Try
            MaterialLibrary = New MaterialLibrary(strLibPath, strUnit)
        Catch ex As Exception
            MsgBox("Invalid library path." & vbCrLf & "Specify the correct value of database path.", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            Exit Sub
        End Try


        ' Without a cross-section there is nothing to look up, so all three boxes are set to "0".
        If CrossSectionValue IsNot Nothing And CrossSectionValue <> "" Then
            ' The material type is compared without regard to case or surrounding spaces. For
            ' plates, the whole cross-section is the first key and the second key is empty.
            If Trim(varMaterialType).ToUpperInvariant = "plate".ToUpperInvariant Then
                'Retrieving Data for Plate Material Type



                Try

                    MaterialLibrary.PopulateAllowaceOfXSection(MaterialName, CrossSectionValue, "", MachiningAllowance1, MachiningAllowance2)
                    ' Only the first allowance is used. The pattern names the single box that
                    ' receives it: "Length" or "Width" select those boxes, any other pattern
                    ' selects height, and the other two boxes get "0".
                    If CrossSectionPattern.Trim.ToUpperInvariant = "Length".ToUpperInvariant Then
                        txtMALength.Text = MachiningAllowance1
                        txtMAWidth.Text = "0"
                        txtMAHeight.Text = "0"
                    ElseIf CrossSectionPattern.Trim.ToUpperInvariant = "Width".ToUpperInvariant Then
                        txtMAWidth.Text = MachiningAllowance1
                        txtMAHeight.Text = "0"
                        txtMALength.Text = "0"
                    Else
                        txtMAHeight.Text = MachiningAllowance1
                        txtMAWidth.Text = "0"
                        txtMALength.Text = "0"
                    End If
                Catch ex As Exception
                    txtMALength.Text = "0"
                    txtMAWidth.Text = "0"
                    txtMAHeight.Text = "0"
                End Try
            Else
                'Otherthan Plate Material Type
                Dim arrMaterialCrossSection() As String = Split(CrossSectionValue, "x")

                ' The cross-section is split on a lowercase "x" into two trimmed keys, so "50 x
                ' 30" gives "50" and "30". With no lowercase "x" there is no second element,
                ' GetValue(1) throws, and the catch sets every box to "0".
                Try
                    MaterialLibrary.PopulateAllowaceOfXSection(MaterialName, Trim(arrMaterialCrossSection.GetValue(0)), Trim(arrMaterialCrossSection.GetValue(1)), MachiningAllowance1, MachiningAllowance2)
                    ' The pattern is split the same way. Its first name receives
                    ' MachiningAllowance1, its second name receives MachiningAllowance2, and the
                    ' unnamed box gets "0".
                    Dim strAllowanceOrder() As String = Split(CrossSectionPattern, "x")

                    ' The six branches cover every ordered pair of two different names. For
                    ' example, "Height x Width" puts the first value in height, the second in
                    ' width and "0" in length. A pattern matching none of them leaves the boxes
                    ' unchanged.
                    If Trim(strAllowanceOrder.GetValue(0)).ToUpperInvariant = "Width".ToUpperInvariant And (Trim(strAllowanceOrder.GetValue(1)).ToUpperInvariant = "Height".ToUpperInvariant) Then
                        txtMAWidth.Text = MachiningAllowance1
                        txtMAHeight.Text = MachiningAllowance2
                        txtMALength.Text = "0"
                    ElseIf Trim(strAllowanceOrder.GetValue(0)).ToUpperInvariant = "Height".ToUpperInvariant And (Trim(strAllowanceOrder.GetValue(1)).ToUpperInvariant = "Width".ToUpperInvariant) Then
                        txtMAHeight.Text = MachiningAllowance1
                        txtMAWidth.Text = MachiningAllowance2
                        txtMALength.Text = "0"
                    ElseIf Trim(strAllowanceOrder.GetValue(0)).ToUpperInvariant = "Width".ToUpperInvariant And (Trim(strAllowanceOrder.GetValue(1)).ToUpperInvariant = "Length".ToUpperInvariant) Then
                        txtMAWidth.Text = MachiningAllowance1
                        txtMALength.Text = MachiningAllowance2
                        txtMAHeight.Text = "0"
                    ElseIf Trim(strAllowanceOrder.GetValue(0)).ToUpperInvariant = "Length".ToUpperInvariant And (Trim(strAllowanceOrder.GetValue(1)).ToUpperInvariant = "Width".ToUpperInvariant) Then
                        txtMALength.Text = MachiningAllowance1
                        txtMAWidth.Text = MachiningAllowance2
                        txtMAHeight.Text = "0"
                    ElseIf Trim(strAllowanceOrder.GetValue(0)).ToUpperInvariant = "Length".ToUpperInvariant And (Trim(strAllowanceOrder.GetValue(1)).ToUpperInvariant = "Height".ToUpperInvariant) Then
                        txtMALength.Text = MachiningAllowance1
                        txtMAHeight.Text = MachiningAllowance2
                        txtMAWidth.Text = "0"
                    ElseIf Trim(strAllowanceOrder.GetValue(0)).ToUpperInvariant = "Height".ToUpperInvariant And (Trim(strAllowanceOrder.GetValue(1)).ToUpperInvariant = "Length".ToUpperInvariant) Then
                        txtMAHeight.Text = MachiningAllowance1
                        txtMALength.Text = MachiningAllowance2
                        txtMAWidth.Text = "0"
                    End If
                Catch ex As Exception
                    ' A failed lookup, or a cross-section or pattern with fewer than two parts,
                    ' ends here with every box at "0".
                    txtMAHeight.Text = "0"
                    txtMALength.Text = "0"
                    txtMAWidth.Text = "0"
                End Try
            End If

        Else
            ' An empty cross-section gives zero allowances in all three dimensions.
            txtMAHeight.Text = "0"
            txtMALength.Text = "0"
            txtMAWidth.Text = "0"
        End If
    End Sub

End Class
