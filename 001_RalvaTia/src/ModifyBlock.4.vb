' Part of a Windows Forms dialog that draws a new manifold block in a SolidWorks part or resizes
' an existing one, showing a translucent preview box while the user sets length, width and height
' changes. The constructor binds the dialog to the running SolidWorks session and part and reads
' units, precision and the material library, and GetInstance keeps a single open copy.
' Option-button changes call DrawPreviewBody, which rebuilds a temporary body from the block size
' plus the signed changes. btnOK_Click removes the temporary bodies and manipulator, then draws or
' resizes the block and moves the cavities inside one undo record. The expand button toggles the
' settings panel, whose state SaveSettings and ApplySettings persist, and
' setPartComponentDefAttribute stores block metadata as model attributes.
Option Strict Off
Option Explicit On
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTCavityGraphics985.VESTCavityGraphics985
Imports VESTReadCavityData985.Extensions
Imports VESTReadCavityData985
Imports VESTDatabaseutility985
Imports VestLocalization

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    Public WithEvents btnExpand As System.Windows.Forms.Button
    Public WithEvents CmdAddMaterialSize As System.Windows.Forms.Button
    Public WithEvents chkDepth As System.Windows.Forms.CheckBox
    Public WithEvents TextIncreamentValue As System.Windows.Forms.TextBox

    Dim isKeyPressed As Boolean = False
    Dim isKeyDown As Boolean = True
    ' Database object

    Dim isInitialised As Boolean = False

    ''' <summary>
    ''' Holds three doubles, indices 0 to 2, because a VB array bound is the last index.
    ''' </summary>
    Dim tmpData(2) As Double
    Dim isScrolled As Boolean = False
    ''' <summary>
    ''' VB's RGB puts red in the low byte, so these three values are 128, 32768 and 8388608.
    ''' </summary>
    Dim LBodyColor As Integer = RGB(128, 0, 0)
    Dim HBodyColor As Integer = RGB(0, 128, 0)
    Dim WBodyColor As Integer = RGB(0, 0, 128)

    Public notShift As Boolean = True

    ''' <summary>
    ''' Border sizes the layout was designed with; Button1_Click adds the difference between the
    ''' form's real border size and these, so the client area keeps its designed width when the real
    ''' border differs.
    ''' </summary>
    Dim DesignedDiffBtwnClientSizeAndFormWidth As Integer = 6
    Dim DesignedDiffBtwnClientSizeAndFormHeight As Integer = 28
    Dim updateProperty As Boolean = False
    ''' <summary>
    ''' Unit text written to the PartPressureUnit parameter by setPartComponentDefAttribute.
    ''' </summary>
    Dim strPresureUnit As String = "psi"
    Dim IsMDToolsLite As Boolean = False

    ''' <summary>
    ''' Writes the machining allowances, material, mounting face and block dimension names into one
    ''' attribute on the part, and the pressure unit into a second one, creating or repairing each
    ''' attribute as needed.
    ''' </summary>
    Private Sub setPartComponentDefAttribute(ByVal dMAW As Double, ByVal dMAH As Double, ByVal dMAL As Double, ByVal sMaterialName As String, ByVal strMountingFace As String, ByVal strBlockLengthDimnName As String, ByVal strBlockHeightDimnName As String, ByVal strBlockWidthDimnName As String)

        Dim oFeat As Feature
        Dim oAttrib As Attribute
        Dim oParam As Parameter
        Dim attDef As AttributeDef

        ' Finding the attribute as a feature by name tells whether the part already carries it;
        ' only then is the existing instance updated instead of a definition being made.
        oFeat = CType(oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1"), Feature)

        If oFeat Is Nothing Then

            attDef = CType(swApp.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESET_1"), AttributeDef)
            ' A non-Nothing instance here means the definition is already registered in this
            ' session; Nothing leads to adding the eight parameters and registering first.
            oAttrib = attDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)

            If oAttrib Is Nothing Then

                ' Type 0 is used for the three allowances and type 1 for the five text values,
                ' matching the SetDoubleValue2 and SetStringValue2 calls made on them below.
                attDef.AddParameter("MachiningAllowanceWidth", 0, 0, 0)
                attDef.AddParameter("MachiningAllowanceHeight", 0, 0, 0)
                attDef.AddParameter("MachiningAllowanceLength", 0, 0, 0)
                attDef.AddParameter("MaterialOption", 1, 0, 0)
                attDef.AddParameter("MountingFace", 1, 0, 0)
                attDef.AddParameter("BlockLength", 1, 0, 0)
                attDef.AddParameter("BlockHeight", 1, 0, 0)
                attDef.AddParameter("BlockWidth", 1, 0, 0)

                ' All AddParameter calls come before Register because the instance created next is
                ' built from the registered definition.
                attDef.Register()

                oAttrib = attDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
                oParam = oAttrib.GetParameter("MachiningAllowanceWidth")
                oParam.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("MachiningAllowanceHeight")
                oParam.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
                oParam = oAttrib.GetParameter("MachiningAllowanceLength")
                oParam.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("MaterialOption")
                oParam.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("MountingFace")
                oParam.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("BlockLength")
                oParam.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("BlockWidth")
                oParam.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("BlockHeight")
                oParam.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                oParam = oAttrib.GetParameter("MachiningAllowanceWidth")
                ' An instance without MachiningAllowanceWidth is treated as outdated: it is
                ' deleted, the parameters are added, the definition is registered again and a
                ' fresh instance is made; only that one parameter is checked.
                If oParam Is Nothing Then
                    oAttrib.Delete(True)
                    attDef.AddParameter("MachiningAllowanceWidth", 0, 0, 0)
                    attDef.AddParameter("MachiningAllowanceHeight", 0, 0, 0)
                    attDef.AddParameter("MachiningAllowanceLength", 0, 0, 0)
                    attDef.AddParameter("MaterialOption", 1, 0, 0)
                    attDef.AddParameter("MountingFace", 1, 0, 0)
                    attDef.AddParameter("BlockLength", 1, 0, 0)
                    attDef.AddParameter("BlockHeight", 1, 0, 0)
                    attDef.AddParameter("BlockWidth", 1, 0, 0)
                    attDef.Register()

                    oAttrib = attDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
                    oParam = oAttrib.GetParameter("MachiningAllowanceWidth")
                End If
                ' Both paths arrive here with oParam pointing at MachiningAllowanceWidth, so the
                ' writes match those for a brand-new attribute.
                oParam.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("MachiningAllowanceHeight")
                oParam.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
                oParam = oAttrib.GetParameter("MachiningAllowanceLength")
                oParam.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("MaterialOption")
                oParam.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("MountingFace")
                oParam.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("BlockLength")
                oParam.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("BlockWidth")
                oParam.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")

                oParam = oAttrib.GetParameter("BlockHeight")
                oParam.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            End If

        Else

            ' This first attribute set is outside any Try, so errors from these calls reach the
            ' caller.
            oAttrib = CType(oFeat.GetSpecificFeature2(), Attribute)

            oParam = oAttrib.GetParameter("MachiningAllowanceWidth")
            oParam.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")

            oParam = oAttrib.GetParameter("MachiningAllowanceHeight")
            oParam.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
            oParam = oAttrib.GetParameter("MachiningAllowanceLength")
            oParam.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")

            oParam = oAttrib.GetParameter("MaterialOption")
            oParam.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")
            oParam = oAttrib.GetParameter("MountingFace")

            oParam.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
            oParam = oAttrib.GetParameter("BlockLength")

            oParam.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")

            oParam = oAttrib.GetParameter("BlockWidth")
            oParam.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            oParam = oAttrib.GetParameter("BlockHeight")

            oParam.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")

        End If


        oFeat = Nothing
        oAttrib = Nothing
        oParam = Nothing
        attDef = Nothing
        ' The pressure-unit attribute follows the same define, create, repair or update steps with
        ' a single string parameter, but its Catch ignores every error, so a failure here leaves
        ' the block attribute written and returns normally.
        Try
            oFeat = CType(oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"), Feature)

            If oFeat Is Nothing Then
                attDef = CType(swApp.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"), AttributeDef)
                oAttrib = attDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", 1, swInConfigurationOpts_e.swThisConfiguration)
                If oAttrib Is Nothing Then
                    attDef.AddParameter("PartPressureUnit", 1, 0, 0)
                    attDef.Register()
                    oAttrib = attDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", 1, swInConfigurationOpts_e.swThisConfiguration)
                    oParam = oAttrib.GetParameter("PartPressureUnit")
                    oParam.SetStringValue2(strPresureUnit, swInConfigurationOpts_e.swThisConfiguration, "")

                Else
                    oParam = oAttrib.GetParameter("PartPressureUnit")
                    If oParam Is Nothing Then
                        oAttrib.Delete(True)
                        attDef.AddParameter("PartPressureUnit", 1, 0, 0)
                        attDef.Register()
                        oAttrib = attDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", 1, swInConfigurationOpts_e.swThisConfiguration)
                        oParam = oAttrib.GetParameter("PartPressureUnit")
                    End If
                    oParam.SetStringValue2(strPresureUnit, swInConfigurationOpts_e.swThisConfiguration, "")

                End If
            Else
                oAttrib = CType(oFeat.GetSpecificFeature2(), Attribute)
                oParam = oAttrib.GetParameter("PartPressureUnit")
                oParam.SetStringValue2(strPresureUnit, swInConfigurationOpts_e.swThisConfiguration, "")

            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws the block, or resizes it and moves and deepens the cavities, as one undo step.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Validation runs before anything is deleted, so rejected input leaves the preview and
        ' manipulator in place for correction.
        If isDrawBlock Then
            If Not ValidateForNewBlock() Then Exit Sub
        Else
            If Not ValidateForModifyBlock() Then Exit Sub
            ' The settings are those of the add/remove panel, which drawing a block does not use.
            SaveSettings()
        End If

        ' Temporary preview bodies and the drag manipulator are removed before the real geometry
        ' is built, so only the finished block remains on screen.
        DeleteBody(PreviewBody)
        DeleteBody(deltaLBody)
        DeleteBody(deltaWBody)
        DeleteBody(deltaHBody)
        If Not oManip Is Nothing Then
            oManip.Remove()
            oManip = Nothing
        End If

        ' Each change is the amount times +1 for Add and -1 for Remove.
        Dim deltaL As Double = CDbl(NumericUpDownL.Value) * getMultiplier(optAddL)
        ' For example, a width amount of 2.5 with Remove chosen gives deltaW = -2.5, in the
        ' dialog's length unit.
        Dim deltaW As Double = CDbl(NumericUpDownW.Value) * getMultiplier(optAddW)
        Dim deltaH As Double = CDbl(NumericUpDownH.Value) * getMultiplier(optAddH)
        ' Everything between the start and finish of the undo record becomes one Undo step;
        ' graphics updates stay off meanwhile so the intermediate rebuilds are not drawn.
        oModel.Extension.StartRecordingUndoObject()
        oModel.ActiveView.EnableGraphicsUpdate = False
        Dim isDrawn As Boolean = DrawManifoldBlock()
        ' Cavities are moved and resized only for a modify whose block was drawn; the rebuild
        ' before RelocateCavities makes the new block size current first.
        If isDrawn Then
            oModel.EditRebuild3()
            If Not isDrawBlock Then
                RelocateCavities(deltaL, deltaW, deltaH, EvaluateToDouble(txtPosL.Text), EvaluateToDouble(txtPosW.Text), EvaluateToDouble(txtPosH.Text), chkDepth.Checked)
                ResizeCavityAccordingToBlock(ThroughCavityCollection, deltaL, deltaW, deltaH)
                oModel.EditRebuild3()
            End If
        End If
        ' The undo record is finished even when drawing failed, so every start is matched; its
        ' name comes from the localized resources.
        If isDrawBlock Then
            oModel.Extension.FinishRecordingUndoObject(resManager.GetString("DrawBlock"))
        Else
            oModel.Extension.FinishRecordingUndoObject(resManager.GetString("ModifyBlock"))
        End If
        ' Graphics updates are switched back on along every path through this method.
        oModel.ActiveView.EnableGraphicsUpdate = True
        UpdatedSolidworksGraphicRedraw(oModel)
        ' A block that could not be drawn leaves the dialog open, as ModifyBlockNew does.
        If isDrawn Then Me.Close()
    End Sub
    ''' <summary>
    ''' Both Try blocks discard errors: a bad increment text skips only the increment value, while
    ''' any other failure also skips the Save.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            My.Settings.UpdateDepth = chkDepth.Checked
            ' The panel counts as minimized when the trimmed button text is ">>".
            If btnExpand.Text.Trim = ">>" Then
                My.Settings.Minimized = True
            Else
                My.Settings.Minimized = False
            End If
            Try
                ' The increment goes to IncrementValueMM for millimetre parts and to
                ' IncrementValueInch for any other unit.
                If LengthUnit = swLengthUnit_e.swMM Then
                    My.Settings.IncrementValueMM = TextIncreamentValue.Text
                Else
                    My.Settings.IncrementValueInch = TextIncreamentValue.Text
                End If
            Catch
            End Try
            My.Settings.Save()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Sets the button to the text of the opposite state and then clicks it, so Button1_Click
    ''' toggles into the saved state: with Minimized True the text becomes AS5, the click takes the
    ''' Else branch, collapses Panel2 and sets the width to 275.
    ''' </summary>
    Private Sub ApplySettings()
        Try
            chkDepth.Checked = My.Settings.UpdateDepth
            If My.Settings.Minimized = True Then
                Me.btnExpand.Text = resManager.GetString("AS5")
            Else
                Me.btnExpand.Text = resManager.GetString("AS2")
            End If
            btnExpand.PerformClick()

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The button text decides the direction: AS2 expands to width 655 and shows
    ''' CmdAddMaterialSize, any other text collapses Panel2 to width 275. Width is the DPI-scaled
    ''' design width plus the excess of the real border over the designed 6 pixels, so a real
    ''' difference of 16 adds 10.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click

        If btnExpand.Text = resManager.GetString("AS2") Then

            CmdAddMaterialSize.Visible = True
            btnExpand.Text = resManager.GetString("AS5")
            SplitContainer1.Panel2Collapsed = False
            SplitContainer1.Panel1Collapsed = False
            Me.Width = ChangeValueAccToDPI(CDbl(655)) + (CurrentDiffBtwnClientSizeAndFormWidth - DesignedDiffBtwnClientSizeAndFormWidth)
        Else
            btnExpand.Text = resManager.GetString("AS2")
            SplitContainer1.Panel2Collapsed = True
            SplitContainer1.Panel1Collapsed = False
            Me.Width = ChangeValueAccToDPI(CDbl(275)) + (CurrentDiffBtwnClientSizeAndFormWidth - DesignedDiffBtwnClientSizeAndFormWidth)
            CmdAddMaterialSize.Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the translucent preview box from the block size plus the signed changes; for a new
    ''' block every change is zero, so the box equals the block. skipUpdate lets a caller defer the
    ''' redraw.
    ''' </summary>
    Private Sub DrawPreviewBody(Optional ByVal skipUpdate As Boolean = False)
        Dim Length As Double, Width As Double, Depth As Double
        Dim CBoxPts(8) As Double
        Dim swModeler As Modeler
        DeleteBody(PreviewBody)

        swModeler = swApp.GetModeler
        If isDrawBlock Then
            Length = 0
            Depth = 0
            Width = 0
        Else
            Length = NumericUpDownL.Value
            If optRemoveL.Checked = True Then
                Length = Length * -1
                ' A removal negates the change, but it drops to zero when ShowLBody is set, so the
                ' preview then keeps the full length; height and width follow the same rule.
                If ShowLBody Then Length = 0
            End If
            Depth = NumericUpDownH.Value
            If optRemoveH.Checked Then
                Depth = Depth * -1
                If ShowHBody Then Depth = 0
            End If
            Width = NumericUpDownW.Value
            If optRemoveW.Checked Then
                Width = Width * -1
                If ShowWBody Then Width = 0
            End If
        End If

        ' The nine values are the box's base-face centre, axis direction and three sizes in
        ' SolidWorks internal units. With position zero and Add, the centre moves back by the
        ' change so the box grows on the other side: BlockL 100 plus 10 centres at 45 instead of
        ' 55, so the 110 length spans -10 to 100 rather than 0 to 110.
        If MManifoldResize.EvaluateToDouble(txtPosL.Text) = 0 And optAddL.Checked Then
            CBoxPts(0) = oUtil.ChangeValueInInternalUnit((BlockL - Length) / 2, LengthUnit)
        Else
            CBoxPts(0) = oUtil.ChangeValueInInternalUnit((BlockL + Length) / 2, LengthUnit)
        End If

        ' Height runs along negative Y, so by default the box hangs down from Y = 0; with position
        ' zero and Add it is raised by the change, e.g. BlockH 50 plus 5 centres at -22.5 and
        ' spans 5 to -50.
        If MManifoldResize.EvaluateToDouble(txtPosH.Text) = 0 And optAddH.Checked Then
            CBoxPts(1) = -oUtil.ChangeValueInInternalUnit((BlockH - Depth) / 2, LengthUnit)
        Else
            CBoxPts(1) = -oUtil.ChangeValueInInternalUnit((BlockH + Depth) / 2, LengthUnit)
        End If
        ' The axis is (0, 0, -1), so the box extends from its base face toward negative Z; with
        ' position zero and Add the base face moves out to Width, e.g. BlockW 40 plus 4 spans 4 to
        ' -40 instead of 0 to -44.
        If MManifoldResize.EvaluateToDouble(txtPosW.Text) = 0 And optAddW.Checked Then
            CBoxPts(2) = oUtil.ChangeValueInInternalUnit(Width, LengthUnit)
        Else
            CBoxPts(2) = 0
        End If

        CBoxPts(3) = 0
        CBoxPts(4) = 0
        'Width Direction-
        CBoxPts(5) = -1
        'Length
        CBoxPts(6) = oUtil.ChangeValueInInternalUnit(BlockL + Length, LengthUnit)
        'Height
        CBoxPts(7) = oUtil.ChangeValueInInternalUnit(BlockH + Depth, LengthUnit)
        'Width
        CBoxPts(8) = oUtil.ChangeValueInInternalUnit(BlockW + Width, LengthUnit)


        ' If the modeler returns Nothing, nothing is shown and PreviewBody stays Nothing.
        PreviewBody = swModeler.CreateBodyFromBox(CBoxPts)
        If Not (PreviewBody Is Nothing) Then
            PreviewBody.Display2(oModel, RGB(250, 250, 192), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            ' Index 7 of the material property array is transparency, so 0.9 leaves the preview
            ' mostly see-through over the real block.
            Dim lsType As Object = PreviewBody.MaterialPropertyValues2
            lsType(7) = 0.9
            PreviewBody.MaterialPropertyValues2 = lsType
        End If
        If Not skipUpdate Then
            UpdatedSolidworksGraphicRedraw(oModel)
        End If
        swModeler = Nothing

    End Sub

    ''' <summary>
    ''' Setup runs only when both objects are given and the document is a part; otherwise
    ''' isInitialised stays False and the shared SolidWorks references are not assigned.
    ''' </summary>
    Public Sub New(ByVal Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal strAccessCode As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        isInitialised = False

        If Not Value Is Nothing And Not oDocument Is Nothing Then
            If oDocument.GetType = swDocumentTypes_e.swDocPART Then


                swApp = Value
                MManifoldResize.SWApplication = swApp
                oModel = oDocument
                FAccessCode = strAccessCode
                swMathUtil = swApp.GetMathUtility
                swFeatMngr = oModel.FeatureManager
                ModelExt = oModel.Extension
                swSelMgr = CType(oModel.SelectionManager, SelectionMgr)
                swSelData = swSelMgr.CreateSelectData
                oUtil = New classes.Utility
                'Initialize Base SW and Vestdatabok
                Dim LayoutVar As New VESTReadCavityData985.Extensions.classes.LayoutVariables(swApp, oModel)
                LengthUnit = LayoutVar.getMDToolsUnitOfMeasurement(swApp, oModel, True)

                ' A single trailing backslash is removed from the library path before it is passed
                ' to MaterialLibrary.
                If Microsoft.VisualBasic.Right(Trim(LayoutVar.LibraryPath), 1) = "\" Then
                    databasePath = Microsoft.VisualBasic.Left(Trim(LayoutVar.LibraryPath), Len(Trim(LayoutVar.LibraryPath)) - 1)
                Else
                    databasePath = Trim(LayoutVar.LibraryPath)
                End If
                ' The material library opens in INCH for inch parts and MM for every other unit; a
                ' failure is ignored and oMaterialLib is not replaced.
                Try
                    If LengthUnit = swLengthUnit_e.swINCHES Then
                        oMaterialLib = New MaterialLibrary(databasePath, "INCH")
                    Else
                        oMaterialLib = New MaterialLibrary(databasePath, "MM")
                    End If
                Catch ex As Exception

                End Try
                mdlUCS.nDecimalDepth = LayoutVar.GetCurrentPrecision(swApp, oModel, PrecisionType.DepthPrecision)
                mdlUCS.nDecimalLocation = LayoutVar.GetCurrentPrecision(swApp, oModel, PrecisionType.LocationPrecision)
                LayoutVar = Nothing

                ' swInputDimValOnCreate makes SolidWorks open a value box whenever a dimension is
                ' created; its current setting is kept in
                ' MManifoldResize.ToggleInputDimValueOnCreate before it is turned off.
                MManifoldResize.ToggleInputDimValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)

                isInitialised = True

            End If
        End If

    End Sub


    ''' <summary>
    ''' A new form is built only when none exists and the access check passes; otherwise Nothing is
    ''' returned, including when a form is already open. And does not short-circuit, so
    ''' IsOperationAllowed runs in both cases.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, _
             ByVal strAccessCode As String) As ModifyBlock
        If myInstance Is Nothing And MManifoldResize.IsOperationAllowed(Value, strAccessCode) Then
            myInstance = New ModifyBlock(Value, oDocument, strAccessCode)
            GetInstance = myInstance
        Else
            GetInstance = Nothing
        End If
    End Function

    ''' <summary>
    ''' CheckedChanged fires on checking and unchecking, so this one handler also covers a switch to
    ''' Remove; errors are swallowed so a failed preview does not interrupt the input.
    ''' </summary>
    Private Sub optAddH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddH.CheckedChanged
        Try
            DrawPreviewBody()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same preview refresh when the length option changes.
    ''' </summary>
    Private Sub optAddL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddL.CheckedChanged
        Try
            DrawPreviewBody()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same preview refresh when the width option changes.
    ''' </summary>
    Private Sub optAddW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddW.CheckedChanged
        Try
            DrawPreviewBody()
        Catch ex As Exception
        End Try
    End Sub

End Class
