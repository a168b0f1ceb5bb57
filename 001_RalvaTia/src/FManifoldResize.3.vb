' A Windows Forms dialog inside SolidWorks that resizes a manifold block in the open part
' document, working with a material library of stock cross-sections. GetInstance and the
' constructor gate creation on a part document and an access check, then cache the SolidWorks
' services and the material library that the handlers use. The handlers keep each left/right check
' pair mutually exclusive and nudge the height, length and width deltas by a signed step. They
' also fill the size list for the chosen material and report which stock cross-sections match the
' resized block in any orientation. Most handlers finish by calling DrawBlockLines so the preview
' follows each change.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms

Imports VESTCreateSlot985
Imports VESTDatabaseutility985
Imports VESTLockCheck985
Imports VESTColorCavity985
Imports VestLocalization


Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form
    Private unhookRequired As Boolean = True
    ''' <summary>
    ''' Reset to False by CmdAddMaterialSize_Click before the material-size dialog opens, together
    ''' with isKeyDown being set to True.
    ''' </summary>
    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True
    ''' <summary>
    ''' Set to True only at the end of the constructor's successful path, after every service and
    ''' the material library step have been handled; every early exit leaves it False.
    ''' </summary>
    Private isInitialised As Boolean = False

    Private IsBlockNew As Boolean = True
    Private bFocusHBox As Boolean = False
    Private bFocusLBox As Boolean = False
    Private bFocusWBox As Boolean = False

    Private bFocusAllowanceHBox As Boolean = False
    Private bFocusAllowanceLBox As Boolean = False
    Private bFocusAllowanceWBox As Boolean = False
    Private ocancel As Boolean = False

    ''' <summary>
    ''' Being a HashSet, it holds each distinct string at most once, so adding a name that is
    ''' already present changes nothing.
    ''' </summary>
    Private featureNameColl As New HashSet(Of String)

    ''' <summary>
    ''' Single-instance gate: a new form is built only when none exists or the last one was
    ''' disposed. While a live instance exists this returns Nothing, so callers must check for
    ''' Nothing before calling ShowForm.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal strAccessCode As String) As FManifoldResize
        'did this function as an Singleton
        If IsNothing(myInstance) OrElse myInstance.IsDisposed Then
            myInstance = New FManifoldResize(Value, oDocument, strAccessCode)
            Return myInstance
        End If
        Return Nothing
    End Function
    Public Sub New(ByRef Value As SldWorks,
                   ByRef oDocument As ModelDoc2,
                   ByVal strAccessCode As String)
        InitializeComponent()
        ' Localized captions and tooltips are applied right after InitializeComponent, so every
        ' control already exists when its text is replaced.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        isInitialised = False
        ' Both the application and the document are required. A document whose type is not
        ' swDocPART skips all setup and leaves isInitialised False without closing the form.
        If (Not (Value) Is Nothing) And (Not (oDocument) Is Nothing) Then
            If oDocument.GetType() = swDocumentTypes_e.swDocPART Then
                swApp = Value
                MManifoldResize.SWApplication = swApp
                oModel = oDocument
                FAccessCode = strAccessCode
                ' On a failed access check the form is closed and the shared instance cleared, so
                ' the next GetInstance call can try again.
                If Not IsOperationAllowed(swApp, strAccessCode) Then
                    isInitialised = False
                    'unload form
                    Try
                        Me.Close()
                        myInstance = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    swMathUtil = swApp.GetMathUtility
                    swFeatMngr = oModel.FeatureManager
                    'Get the Model Doc Extension
                    ModelExt = oModel.Extension
                    swSelMgr = oModel.SelectionManager

                    swSelData = swSelMgr.CreateSelectData
                    oUtil = New VESTReadCavityData985.Extensions.classes.Utility
                    Dim oLayoutTable As New VESTReadCavityData985.Extensions.classes.LayoutVariables(swApp, oModel)
                    LengthUnit = oLayoutTable.getMDToolsUnitOfMeasurement(swApp, oModel, True)
                    ' A trailing backslash is stripped so that databasePath never ends in a
                    ' separator. For example, "Lib\" becomes "Lib", while "Lib" is kept unchanged.
                    If Strings.Right(Trim(oLayoutTable.LibraryPath), 1) = "\" Then
                        databasePath = Strings.Left(Trim(oLayoutTable.LibraryPath), Len(Trim(oLayoutTable.LibraryPath)) - 1)
                    Else
                        databasePath = Trim(oLayoutTable.LibraryPath)
                    End If

                    ' The library's unit string follows the model's length unit: "INCH" when it is
                    ' inches, and "MM" for every other unit. Any exception from the library
                    ' constructor is swallowed here.
                    Try
                        If LengthUnit = swLengthUnit_e.swINCHES Then
                            oMaterialLib = New VESTDatabaseutility985.MaterialLibrary(databasePath, "INCH")

                        Else
                            oMaterialLib = New VESTDatabaseutility985.MaterialLibrary(databasePath, "MM")

                        End If
                    Catch ex As Exception

                    End Try
                    oLayoutTable = Nothing


                    '////Create XY YZ XZ standard Planes if its not there
                    CreateAxisPlanes()
                    ' The user's current "input dimension value on create" setting is saved in
                    ' ToggleInputDimValueOnCreate before being turned off. This lets dimensions be
                    ' added without a value prompt and the saved value be restored later.
                    ToggleInputDimValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)


                    isInitialised = True


                End If
            End If
        Else
            isInitialised = False
            'unload form
            Try
                Me.Close()
                myInstance = Nothing
            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Sub ShowForm()
        ' The form is shown modeless, with the SolidWorks main frame as its owner, so it stays
        ' above that window.
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHwnd))
    End Sub


    ''' <summary>
    ''' Each delta label's Tag holds a baseline copy of its text. The result is True as soon as any
    ''' of the W, H or L labels has a Text that differs from its Tag, and False when all three still
    ''' match.
    ''' </summary>
    Private Function IsBlockDimensionChanged() As Boolean
        IsBlockDimensionChanged = False
        If (LabelDeltaWShow.Tag <> LabelDeltaWShow.Text) Then
            IsBlockDimensionChanged = True
        ElseIf LabelDeltaHShow.Tag <> LabelDeltaHShow.Text Then
            IsBlockDimensionChanged = True
        ElseIf LabelDeltaLShow.Tag <> LabelDeltaLShow.Text Then
            IsBlockDimensionChanged = True
        End If
    End Function


    ''' <summary>
    ''' The two H check boxes act as a pair of radio buttons. Unchecking one checks the other, whose
    ''' own handler then unchecks the first and redraws, so each change causes exactly one
    ''' DrawBlockLines call. For example, unchecking CheckHLeft checks CheckHRight, and
    ''' CheckHRight's handler does the redraw.
    ''' </summary>
    Private Sub CheckHLeft_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckHLeft.CheckStateChanged
        'only one can be checked
        If CheckHLeft.CheckState = CheckState.Checked Then
            CheckHRight.CheckState = CheckState.Unchecked
            Call DrawBlockLines()
        Else
            CheckHRight.CheckState = CheckState.Checked
        End If
    End Sub
    Private Sub CheckHRight_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckHRight.CheckStateChanged
        If CheckHRight.CheckState = CheckState.Checked Then
            CheckHLeft.CheckState = CheckState.Unchecked
            Call DrawBlockLines()
        Else
            CheckHLeft.CheckState = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same mutual exclusion as the H pair, applied to the L check boxes.
    ''' </summary>
    Private Sub CheckLLeft_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckLLeft.CheckStateChanged
        If CheckLLeft.CheckState = CheckState.Checked Then
            CheckLRight.CheckState = CheckState.Unchecked
            Call DrawBlockLines()
        Else
            CheckLRight.CheckState = CheckState.Checked
        End If
    End Sub
    Private Sub CheckLRight_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckLRight.CheckStateChanged
        If CheckLRight.CheckState = CheckState.Checked Then
            CheckLLeft.CheckState = CheckState.Unchecked
            Call DrawBlockLines()
        Else
            CheckLLeft.CheckState = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same mutual exclusion as the H pair, applied to the W check boxes.
    ''' </summary>
    Private Sub CheckWLeft_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckWLeft.CheckStateChanged
        If CheckWLeft.CheckState = CheckState.Checked Then
            CheckWRight.CheckState = CheckState.Unchecked
            Call DrawBlockLines()
        Else
            CheckWRight.CheckState = CheckState.Checked
        End If
    End Sub
    Private Sub CheckWRight_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckWRight.CheckStateChanged
        If CheckWRight.CheckState = CheckState.Checked Then

            CheckWLeft.CheckState = CheckState.Unchecked
            Call DrawBlockLines()
        Else
            CheckWLeft.CheckState = CheckState.Checked
        End If
    End Sub


    ''' <summary>
    ''' Opens the material-size dialog modally over SolidWorks and disposes it once it closes.
    ''' DoEvents lets pending window messages run before focus is handed back to the SolidWorks
    ''' frame. Any error during that hand-back is shown to the user.
    ''' </summary>
    Private Sub CmdAddMaterialSize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAddMaterialSize.Click
        isKeyPressed = False
        isKeyDown = True
        'ModifyBlock this form (Me)  calling form
        Dim oForm As New FMaterialSize(Me, Nothing, LengthUnit)
        oForm.ShowDialog(New SolidWorksWindow(swApp.Frame.GetHWnd))
        oForm.Dispose()
        Application.DoEvents()

        Try
            CommonFunctions.SetForegroundWindow(swApp.Frame().gethwnd)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CmdUpdateDimensions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdUpdateDimensions.Click
        ' Modify the current selected dimension
        MaterialSizeDimensionClick()
        Call DrawBlockLines()
    End Sub

    ''' <summary>
    ''' Refills the size list from the material library whenever the material changes. An empty
    ''' material name warns the user (48 is the exclamation style) and leaves the list untouched.
    ''' </summary>
    Private Sub ComboMaterialName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboMaterialName.SelectedIndexChanged
        Dim narray() As String
        Dim ptArray() As String
        Dim ldata As String = Trim(ComboMaterialName.Text)
        If ldata = "" Then
            MsgBox(resManager.GetString("PleaseSelectTheManifoldMaterial"), 48, DIALOGBOXCAPTION1)
            ComboMaterialName.Focus()
            Exit Sub
        End If

        oMaterialLib.PopulateXSectionList(ldata, ptArray, narray)
        ComboMaterialSize.Items.Clear()
        If Not ptArray Is Nothing Then
            ' Each library entry is text in the form "a;b". Both parts are parsed with Val and
            ' shown to three decimals, so "20;40" is listed as "20.000 x 40.000" if
            ' FormatNumberVal pads as its arguments suggest.
            For lCount As Integer = LBound(ptArray) To UBound(ptArray)
                ComboMaterialSize.Items.Add(FormatNumberVal(Val(Trim(ptArray(lCount).Split(";"c)(0))), 3, True) & " x " & FormatNumberVal(Val(Trim(ptArray(lCount).Split(";"c)(1))), 3, True))

            Next
        End If

    End Sub

    Private Sub ComboMountingFace_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboMountingFace.SelectedIndexChanged
        ComboMountingFace.Text = ComboMountingFace.SelectedItem
    End Sub
    ''' <summary>
    ''' The allowance boxes are validated in the order L, W, H. The first one flagged receives focus
    ''' and stops the apply, and the block is redrawn only when all three pass.
    ''' </summary>
    Private Sub CommandApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandApply.Click
        Dim Highlight As Boolean
        txtMAL_ValidateApply(Highlight)
        If Highlight Then
            txtMAL.Focus()
            Exit Sub
        End If
        txtMAW_ValidateApply(Highlight)
        If Highlight Then
            txtMAW.Focus()
            Exit Sub
        End If
        txtMAH_ValidateApply(Highlight)
        If Highlight Then
            txtMAH.Focus()
            Exit Sub
        End If

        Call DrawBlockLines()
    End Sub
    Private Sub CommandHMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandHMinus.Click
        ' A step typed in txtDeltaH takes precedence over the shared TextIncreamentValue. Empty or
        ' non-numeric text gives a step of 0, and this Minus button negates the step. For example,
        ' an empty txtDeltaH with an increment of "5" passes -5 to txtDeltaHIncreament.
        Dim IncrVal As Double
        Dim strIncrVal As String
        If Trim(txtDeltaH.Text) = "" Then
            strIncrVal = Trim(TextIncreamentValue.Text)
        Else
            strIncrVal = Trim(txtDeltaH.Text)
        End If
        If strIncrVal <> "" Then
            If IsNumeric(strIncrVal) Then
                IncrVal = -CDbl(strIncrVal)
            Else
                IncrVal = 0
            End If
        Else
            IncrVal = 0
        End If
        txtDeltaHIncreament(IncrVal)
    End Sub
    Private Sub CommandHPlus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandHPlus.Click
        ' Same step selection as CommandHMinus_Click, but the value is passed through unnegated.
        Dim IncrVal As Double
        Dim strIncrVal As String
        If Trim(txtDeltaH.Text) = "" Then
            strIncrVal = Trim(TextIncreamentValue.Text)
        Else
            strIncrVal = Trim(txtDeltaH.Text)
        End If
        If strIncrVal <> "" Then
            If IsNumeric(strIncrVal) Then
                IncrVal = CDbl(strIncrVal)
            Else
                IncrVal = 0
            End If
        Else
            IncrVal = 0
        End If
        txtDeltaHIncreament(IncrVal)
    End Sub
    Private Sub CommandLMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandLMinus.Click
        ' Same rule as the H buttons: txtDeltaL wins over TextIncreamentValue, and the negated
        ' step is passed to txtDeltaLIncreament.
        Dim IncrVal As Double
        Dim strIncrVal As String
        If Trim(txtDeltaL.Text) = "" Then
            strIncrVal = Trim(TextIncreamentValue.Text)
        Else
            strIncrVal = Trim(txtDeltaL.Text)
        End If
        If strIncrVal <> "" Then
            If IsNumeric(strIncrVal) Then
                IncrVal = -CDbl(strIncrVal)
            Else
                IncrVal = 0
            End If
        Else
            IncrVal = 0
        End If
        txtDeltaLIncreament(IncrVal)
    End Sub
    Private Sub CommandLPlus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandLPlus.Click
        ' Positive counterpart of CommandLMinus_Click.
        Dim IncrVal As Double
        Dim strIncrVal As String
        If Trim(txtDeltaL.Text) = "" Then
            strIncrVal = Trim(TextIncreamentValue.Text)
        Else
            strIncrVal = Trim(txtDeltaL.Text)
        End If
        If strIncrVal <> "" Then
            If IsNumeric(strIncrVal) Then
                IncrVal = CDbl(strIncrVal)
            Else
                IncrVal = 0
            End If
        Else
            IncrVal = 0
        End If
        txtDeltaLIncreament(IncrVal)
    End Sub
    Private Sub CommandWMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandWMinus.Click
        ' Same rule applied to width: txtDeltaW wins over TextIncreamentValue, and the negated
        ' step goes to txtDeltaWIncreament.
        Dim IncrVal As Double
        Dim StrIncrVal As String
        If Trim(txtDeltaW.Text) = "" Then
            StrIncrVal = Trim(TextIncreamentValue.Text)
        Else
            StrIncrVal = Trim(txtDeltaW.Text)
        End If
        If StrIncrVal <> "" Then
            If IsNumeric(StrIncrVal) Then
                IncrVal = -CDbl(StrIncrVal)
            Else
                IncrVal = 0
            End If
        Else
            IncrVal = 0
        End If
        txtDeltaWIncreament(IncrVal)
    End Sub
    Private Sub CommandWPlus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandWPlus.Click
        ' Positive counterpart of CommandWMinus_Click.
        Dim IncrVal As Double
        Dim strIncrVal As String
        If Trim(txtDeltaW.Text) = "" Then
            strIncrVal = Trim(TextIncreamentValue.Text)
        Else
            strIncrVal = Trim(txtDeltaW.Text)
        End If
        If strIncrVal <> "" Then
            If IsNumeric(strIncrVal) Then
                IncrVal = CDbl(strIncrVal)
            Else
                IncrVal = 0
            End If
        Else
            IncrVal = 0
        End If
        txtDeltaWIncreament(IncrVal)
    End Sub
    Private Sub CommandShowNearestXSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdShowNearestXSection.Click
        Dim dh, dl, dw As Double
        Dim w, h, lngth As Double
        Dim str As String
        ' Each delta label's text is converted implicitly to Double, and a blank label counts as
        ' 0.
        If Trim(LabelDeltaH.Text) <> "" Then
            dh = Trim(LabelDeltaH.Text)
        Else
            dh = 0
        End If
        If Trim(LabelDeltaL.Text) <> "" Then
            dl = Trim(LabelDeltaL.Text)
        Else
            dl = 0
        End If
        If Trim(LabelDeltaW.Text) <> "" Then
            dw = Trim(LabelDeltaW.Text)
        Else
            dw = 0
        End If

        w = initialMAW
        h = initialMAH
        lngth = initialMAL


        ' The target size is the initial block size plus each delta. For example, initialMAW of
        ' 100 with a width delta of 10 gives w = 110.
        w = dw + w
        h = dh + h
        lngth = dl + lngth
        str = Trim(ComboMaterialName.Text)
        If str <> "" Then
            Dim strCheck As String = ""

            ' All six orderings of the three sizes are checked against the material's
            ' cross-sections. Each reversed pair is skipped when its two sides are equal, because
            ' it would repeat the line above it. Every match adds one line to the message.
            If IsCombinationExist(w, h, str) Then
                If strCheck = "" Then
                    strCheck = strCheck & w & " x " & h & resManager.GetString("UsedasWidthxHeight") & vbCr
                Else
                    strCheck = strCheck & w & " x " & h & resManager.GetString("UsedasWidthxHeight") & vbCr
                End If
            End If
            If IsCombinationExist(h, w, str) And (h <> w) Then
                If strCheck = "" Then
                    strCheck = strCheck & h & " x " & w & resManager.GetString("UsedasHeightxWidth") & vbCr
                Else
                    strCheck = strCheck & h & " x " & w & resManager.GetString("UsedasHeightxWidth") & vbCr
                End If
            End If
            If IsCombinationExist(h, lngth, str) Then
                If strCheck = "" Then
                    strCheck = strCheck & h & " x " & lngth & resManager.GetString("UsedasHeightxLength") & vbCr
                Else
                    strCheck = strCheck & h & " x " & lngth & resManager.GetString("UsedasHeightxLength") & vbCr
                End If
            End If
            If IsCombinationExist(lngth, h, str) And (lngth <> h) Then
                If strCheck = "" Then
                    strCheck = strCheck & lngth & " x " & h & resManager.GetString("UsedasLengthxHeight") & vbCr
                Else
                    strCheck = strCheck & lngth & " x " & h & resManager.GetString("UsedasLengthxHeight") & vbCr
                End If
            End If

            If IsCombinationExist(lngth, w, str) Then
                If strCheck = "" Then
                    strCheck = strCheck & lngth & " x " & w & resManager.GetString("UsedasLengthxWidth") & vbCr
                Else
                    strCheck = strCheck & lngth & " x " & w & resManager.GetString("UsedasLengthxWidth") & vbCr
                End If
            End If
            If IsCombinationExist(w, lngth, str) And (w <> lngth) Then
                If strCheck = "" Then
                    strCheck = strCheck & w & " x " & lngth & resManager.GetString("UsedasWidthxLength") & vbCr
                Else
                    strCheck = strCheck & w & " x " & lngth & resManager.GetString("UsedasWidthxLength") & vbCr
                End If
            End If
            ' The information box (style 64) appears only when at least one orientation matched;
            ' otherwise nothing is shown.
            If strCheck <> "" Then
                MsgBox(strCheck, 64, DIALOGBOXCAPTION1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Both sizes arrive as String, so Double arguments are turned into text by the current culture
    ''' before comparison. The comparison is an exact text match against the two raw fields of each
    ''' "a;b" entry, so 110 matches "110" but not "110.0".
    ''' </summary>
    Function IsCombinationExist(ByVal dim1 As String, ByVal dim2 As String, ByVal selMaterial As String) As Boolean
        Dim narray() As String
        Dim ptArray() As String
        Dim length, width As String
        oMaterialLib.PopulateXSectionList(selMaterial, ptArray, narray)
        If Not ptArray Is Nothing Then
            For lCount As Integer = LBound(ptArray) To UBound(ptArray)
                Dim linearray() As String = Split(ptArray(lCount), ";")
                length = linearray(0)
                width = linearray(1)
                ' The first entry whose first field equals dim1 and whose second equals dim2 ends
                ' the search with True. A library that returns no entries gives False.
                If (length = dim1) And (width = dim2) Then
                    Return True
                End If
            Next
            Return False
        End If
        Return False


    End Function

End Class
