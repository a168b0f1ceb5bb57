' Extends the FManifoldResize form with two jobs: storing the block's sizing settings in a
' SolidWorks attribute on the model in oModel, and recomputing the machining-allowance, delta and
' raw-stock fields when a material size is picked. The attribute is always addressed by the
' feature name "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", and isManifoldBlockSketchExist also accepts the
' same name without the suffix. setPartComponentDefAttribute creates that attribute on first use
' and overwrites its eight parameters afterwards. MaterialSizeDimensionClick reads and then
' rewrites the form fields initialMAW, initialMAH and initialMAL, so each call starts from the
' allowances left by the previous call.
Imports Microsoft.VisualBasic.Compatibility


Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Imports VESTLockCheck985
Imports VESTReadCavityData985
Imports VESTColorCavity985
Imports VESTDatabaseutility985
Imports VESTCreateSlot985
Imports VESTCavityGraphics985
Imports VestLocalization


Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Writes three machining allowances as doubles and five strings (material, mounting face and
    ''' the names of the length, height and width dimensions) into one attribute instance, scoped to
    ''' the active configuration. There are three paths: no feature yet, a fresh definition with no
    ''' parameters, or an instance missing its parameters. All three end with the same eight
    ''' SetDoubleValue2/SetStringValue2 calls, so a parameter added here must be added in every
    ''' path.
    ''' </summary>
    Private Sub setPartComponentDefAttribute(ByVal dMAW As Double, ByVal dMAH As Double, ByVal dMAL As Double, ByVal sMaterialName As String, ByVal strMountingFace As String, ByVal strBlockLengthDimnName As String, ByVal strBlockHeightDimnName As String, ByVal strBlockWidthDimnName As String)
        Dim swFeature As Feature
        Dim swAttribute As Attribute
        Dim swAttriParameter As Parameter
        Dim swAttributeDef As AttributeDef

        ' The attribute instance shows up as a feature, so a lookup by name tells whether it was
        ' created before.
        swFeature = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
        If swFeature Is Nothing Then
            ' With no feature found, the definition is fetched or started from the same name.
            ' CreateInstance5 below attaches it to the model document itself, as both owner and
            ' scope.
            swAttributeDef = swApp.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            swAttribute = swAttributeDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)

            ' A Nothing instance is taken to mean the definition has no registered parameters yet.
            ' The eight parameters are declared and registered, and only then is the instance
            ' created again.
            If swAttribute Is Nothing Then
                swAttributeDef.AddParameter("MachiningAllowanceWidth", swParamType_e.swParamTypeDouble, 0, 0)
                swAttributeDef.AddParameter("MachiningAllowanceHeight", swParamType_e.swParamTypeDouble, 0, 0)
                swAttributeDef.AddParameter("MachiningAllowanceLength", swParamType_e.swParamTypeDouble, 0, 0)
                swAttributeDef.AddParameter("MaterialOption", swParamType_e.swParamTypeString, 0, 0)
                swAttributeDef.AddParameter("MountingFace", swParamType_e.swParamTypeString, 0, 0)
                swAttributeDef.AddParameter("BlockLength", swParamType_e.swParamTypeString, 0, 0)
                swAttributeDef.AddParameter("BlockHeight", swParamType_e.swParamTypeString, 0, 0)
                swAttributeDef.AddParameter("BlockWidth", swParamType_e.swParamTypeString, 0, 0)
                ' Register must come after every AddParameter and before CreateInstance5.
                ' Otherwise the instance would lack the parameters that the GetParameter calls
                ' below depend on.
                swAttributeDef.Register()
                swAttribute = swAttributeDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
                swAttriParameter = swAttribute.GetParameter("MachiningAllowanceWidth")
                swAttriParameter.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MachiningAllowanceHeight")
                swAttriParameter.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MachiningAllowanceLength")
                swAttriParameter.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MaterialOption")
                swAttriParameter.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MountingFace")
                swAttriParameter.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("BlockLength")
                swAttriParameter.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("BlockWidth")
                swAttriParameter.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("BlockHeight")
                swAttriParameter.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                ' An instance exists, but its first parameter is probed to check that it carries
                ' the expected layout.
                swAttriParameter = swAttribute.GetParameter("MachiningAllowanceWidth")
                ' Without the width parameter, the instance is deleted and rebuilt from a
                ' re-registered definition. The re-created instance is then probed again, so the
                ' width value goes into the new one.
                If swAttriParameter Is Nothing Then
                    swAttribute.Delete(True)
                    swAttributeDef.AddParameter("MachiningAllowanceWidth", swParamType_e.swParamTypeDouble, 0, 0)
                    swAttributeDef.AddParameter("MachiningAllowanceHeight", swParamType_e.swParamTypeDouble, 0, 0)
                    swAttributeDef.AddParameter("MachiningAllowanceLength", swParamType_e.swParamTypeDouble, 0, 0)
                    swAttributeDef.AddParameter("MaterialOption", swParamType_e.swParamTypeString, 0, 0)
                    swAttributeDef.AddParameter("MountingFace", swParamType_e.swParamTypeString, 0, 0)
                    swAttributeDef.AddParameter("BlockLength", swParamType_e.swParamTypeString, 0, 0)
                    swAttributeDef.AddParameter("BlockHeight", swParamType_e.swParamTypeString, 0, 0)
                    swAttributeDef.AddParameter("BlockWidth", swParamType_e.swParamTypeString, 0, 0)
                    swAttributeDef.Register()

                    swAttribute = swAttributeDef.CreateInstance5(oModel, oModel, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", 1, swInConfigurationOpts_e.swThisConfiguration)
                    swAttriParameter = swAttribute.GetParameter("MachiningAllowanceWidth")
                End If
                ' swAttriParameter already holds the width parameter from one of the two paths
                ' above, so no GetParameter call is needed before this first write.
                swAttriParameter.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MachiningAllowanceHeight")
                swAttriParameter.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MachiningAllowanceLength")
                swAttriParameter.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MaterialOption")
                swAttriParameter.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("MountingFace")
                swAttriParameter.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("BlockLength")
                swAttriParameter.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("BlockWidth")
                swAttriParameter.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
                swAttriParameter = swAttribute.GetParameter("BlockHeight")
                swAttriParameter.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' When the feature already exists, its specific object is the attribute itself, and
            ' the eight values are overwritten in place with no structural checks.
            swAttribute = swFeature.GetSpecificFeature2
            swAttriParameter = swAttribute.GetParameter("MachiningAllowanceWidth")
            swAttriParameter.SetDoubleValue2(dMAW, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("MachiningAllowanceHeight")
            swAttriParameter.SetDoubleValue2(dMAH, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("MachiningAllowanceLength")
            swAttriParameter.SetDoubleValue2(dMAL, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("MaterialOption")
            swAttriParameter.SetStringValue2(sMaterialName, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("MountingFace")
            swAttriParameter.SetStringValue2(strMountingFace, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("BlockLength")
            swAttriParameter.SetStringValue2(strBlockLengthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("BlockWidth")
            swAttriParameter.SetStringValue2(strBlockWidthDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
            swAttriParameter = swAttribute.GetParameter("BlockHeight")
            swAttriParameter.SetStringValue2(strBlockHeightDimnName, swInConfigurationOpts_e.swThisConfiguration, "")
        End If
        ' The COM references are released explicitly so that SolidWorks objects are not held past
        ' this call.
        swFeature = Nothing
        swAttribute = Nothing
        swAttriParameter = Nothing
        swAttributeDef = Nothing


    End Sub




    ''' <summary>
    ''' Returns True when the model has the block attribute feature under either the suffixed or the
    ''' plain name, and False only if both lookups find nothing. It is Shared and takes the model as
    ''' an argument, so it can be called without a form instance.
    ''' </summary>
    Public Shared Function isManifoldBlockSketchExist(ByVal oModel As ModelDoc2) As Boolean
        Dim oFeature As Feature
        ' The suffixed name written by setPartComponentDefAttribute is tried first, and the plain
        ' name is the fallback.
        oFeature = oModel.featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
        If oFeature Is Nothing Then
            oFeature = oModel.featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
        End If
        If oFeature Is Nothing Then
            oFeature = Nothing
            isManifoldBlockSketchExist = False
        Else
            oFeature = Nothing
            isManifoldBlockSketchExist = True
        End If
    End Function


    ''' <summary>
    ''' Spreads a chosen cross-section over the block's width, height and length fields.
    ''' ComboDimension names two axes, as in "Width x Height", and ComboMaterialSize gives their two
    ''' sizes, as in "50 x 40". The first size goes to the first named axis and the second size to
    ''' the second. The third axis keeps its initial delta and allowance.
    ''' </summary>
    Private Sub MaterialSizeDimensionClick()
        Dim vLWHList() As String
        Dim strDimension, strMaterialSize As String
        Dim strBlank As String
        Dim vBasicWHLDimension() As String
        Dim strWHLDimension, strPBOption As String


        ' Both combo texts are trimmed, so surrounding spaces do not stop the blank check or the
        ' splits below.
        strDimension = Trim(ComboDimension.Text)
        strMaterialSize = Trim(ComboMaterialSize.Text)
        strBlank = ""

        Dim tempDeltaW As String
        Dim tempDeltaH As String


        ' If either combo is blank, the method does nothing at all and no message is shown.
        If strDimension <> strBlank And strMaterialSize <> strBlank Then
            ' Only the size text is checked for the "x" separator. The dimension text is split on
            ' the same separator without being checked.
            If InStr(strMaterialSize, "x") > 0 Then

                ' Each side of the split is trimmed below, so "Width x Height" yields "Width" and
                ' "Height".
                vLWHList = Split(strDimension, "x")
                vBasicWHLDimension = Split(strMaterialSize, "x")

                strWHLDimension = Trim(vLWHList(0))
                strPBOption = Trim(vLWHList(1))
                tempDeltaW = Trim(vBasicWHLDimension(0))
                tempDeltaH = Trim(vBasicWHLDimension(1))

                ' Sizes that are not numeric are ignored silently, and every field and initial
                ' value stays as it was.
                If IsNumeric(tempDeltaW) And IsNumeric(tempDeltaH) Then
                    tempDeltaW = MManifoldResize.FormatNumberVal(tempDeltaW, 3, False)
                    tempDeltaH = MManifoldResize.FormatNumberVal(tempDeltaH, 3, False)

                    ' Mapped axis rule: if the picked size is larger than that axis's current
                    ' allowance, the delta is the size minus the allowance. Otherwise the
                    ' allowance box is set to 0 and the whole size becomes the delta. Example:
                    ' sizes 50 x 40 with initialMAW 5 and initialMAH 3 give DeltaW 45 and DeltaH
                    ' 37, and RStockW 50 and RStockH 40.
                    If strWHLDimension = "Width" And strPBOption = "Height" Then
                        If tempDeltaW > Me.initialMAW Then
                            Me.LabelDeltaW.Text = tempDeltaW - Me.initialMAW
                        Else
                            ' With sizes 4 x 40 and initialMAW 5, txtMAW becomes 0 and DeltaW
                            ' becomes 4. Because of the rewrite at the end of the method, the next
                            ' call then starts with a width allowance of 0.
                            Me.txtMAW.Text = 0
                            Me.LabelDeltaW.Text = tempDeltaW
                        End If

                        If tempDeltaH > Me.initialMAH Then
                            Me.LabelDeltaH.Text = tempDeltaH - Me.initialMAH
                        Else
                            Me.txtMAH.Text = 0
                            Me.LabelDeltaH.Text = tempDeltaH
                        End If

                        ' Length is the axis left untouched here. Its delta stays initialDeltaL,
                        ' and its raw stock is delta plus allowance, for example 100 + 2 = 102.
                        Me.LabelDeltaL.Text = Me.initialDeltaL

                        Me.txtRStockW.Text = tempDeltaW
                        Me.txtRStockH.Text = tempDeltaH
                        ' Raw stock on the mapped axes is the picked size itself. On the free axis
                        ' it is rebuilt from the stored delta and allowance.
                        Me.txtRStockL.Text = Me.initialDeltaL + Me.initialMAL
                        Me.txtMAL.Text = Me.initialMAL

                        Me.LabelDeltaWShow.Text = "W = " & Me.LabelDeltaW.Text
                        Me.LabelDeltaHShow.Text = "H = " & Me.LabelDeltaH.Text
                        Me.LabelDeltaLShow.Text = "L = " & Me.LabelDeltaL.Text
                    ElseIf strWHLDimension = "Width" And strPBOption = "Length" Then
                        If tempDeltaW > Me.initialMAW Then
                            Me.LabelDeltaW.Text = tempDeltaW - Me.initialMAW
                        Else
                            Me.txtMAW.Text = 0
                            Me.LabelDeltaW.Text = tempDeltaW
                        End If

                        ' The unmapped height axis keeps initialDeltaH, and its raw stock below is
                        ' initialDeltaH + initialMAH.
                        Me.LabelDeltaH.Text = Me.initialDeltaH

                        If tempDeltaH > Me.initialMAL Then
                            Me.LabelDeltaL.Text = tempDeltaH - Me.initialMAL
                        Else
                            Me.txtMAL.Text = 0
                            Me.LabelDeltaL.Text = tempDeltaH
                        End If

                        Me.txtRStockW.Text = tempDeltaW
                        Me.txtRStockH.Text = Me.initialDeltaH + Me.initialMAH
                        Me.txtRStockL.Text = tempDeltaH
                        Me.txtMAH.Text = Me.initialMAH

                        Me.LabelDeltaWShow.Text = "W = " & Me.LabelDeltaW.Text
                        Me.LabelDeltaHShow.Text = "H = " & Me.LabelDeltaH.Text
                        Me.LabelDeltaLShow.Text = "L = " & Me.LabelDeltaL.Text

                    ElseIf strWHLDimension = "Height" And strPBOption = "Width" Then
                        ' Here the order is reversed: the second size drives width and the first
                        ' size drives height, so "Height x Width" with 50 x 40 gives RStockW 40
                        ' and RStockH 50.
                        If tempDeltaH > Me.initialMAW Then
                            Me.LabelDeltaW.Text = tempDeltaH - Me.initialMAW
                        Else
                            Me.txtMAW.Text = 0
                            Me.LabelDeltaW.Text = tempDeltaH
                        End If

                        If tempDeltaW > Me.initialMAH Then
                            Me.LabelDeltaH.Text = tempDeltaW - Me.initialMAH
                        Else
                            Me.txtMAH.Text = 0
                            Me.LabelDeltaH.Text = tempDeltaW
                        End If

                        Me.LabelDeltaL.Text = Me.initialDeltaL
                        Me.txtRStockW.Text = tempDeltaH
                        Me.txtRStockH.Text = tempDeltaW
                        Me.txtRStockL.Text = Me.initialDeltaL + Me.initialMAL
                        Me.txtMAL.Text = Me.initialMAL

                        Me.LabelDeltaWShow.Text = "W = " & Me.LabelDeltaW.Text
                        Me.LabelDeltaHShow.Text = "H = " & Me.LabelDeltaH.Text
                        Me.LabelDeltaLShow.Text = "L = " & Me.LabelDeltaL.Text
                    ElseIf strWHLDimension = "Height" And strPBOption = "Length" Then

                        ' Width is the free axis in this case. The first size feeds height and the
                        ' second feeds length.
                        Me.LabelDeltaW.Text = Me.initialDeltaW

                        If tempDeltaW > Me.initialMAH Then
                            Me.LabelDeltaH.Text = tempDeltaW - Me.initialMAH
                        Else
                            Me.txtMAH.Text = 0
                            Me.LabelDeltaH.Text = tempDeltaW
                        End If

                        If tempDeltaH > Me.initialMAL Then
                            Me.LabelDeltaL.Text = tempDeltaH - Me.initialMAL
                        Else
                            Me.txtMAL.Text = 0
                            Me.LabelDeltaL.Text = tempDeltaH
                        End If

                        Me.txtRStockW.Text = Me.initialDeltaW + Me.initialMAW
                        Me.txtRStockH.Text = tempDeltaW
                        Me.txtRStockL.Text = tempDeltaH
                        Me.txtMAW.Text = Me.initialMAW

                        Me.LabelDeltaWShow.Text = "W = " & Me.LabelDeltaW.Text
                        Me.LabelDeltaHShow.Text = "H = " & Me.LabelDeltaH.Text
                        Me.LabelDeltaLShow.Text = "L = " & Me.LabelDeltaL.Text
                    ElseIf strWHLDimension = "Length" And strPBOption = "Width" Then
                        ' The second size drives width and the first drives length, while height
                        ' stays at its initial values.
                        If tempDeltaH > Me.initialMAW Then
                            Me.LabelDeltaW.Text = tempDeltaH - Me.initialMAW
                        Else
                            Me.txtMAW.Text = 0
                            Me.LabelDeltaW.Text = tempDeltaH
                        End If

                        Me.LabelDeltaH.Text = initialDeltaH

                        If tempDeltaW > Me.initialMAL Then
                            Me.LabelDeltaL.Text = tempDeltaW - Me.initialMAL
                        Else
                            Me.txtMAL.Text = 0
                            Me.LabelDeltaL.Text = tempDeltaW
                        End If

                        Me.txtRStockW.Text = tempDeltaH
                        Me.txtRStockH.Text = Me.initialDeltaH + Me.initialMAH
                        Me.txtRStockL.Text = tempDeltaW
                        Me.txtMAH.Text = Me.initialMAH

                        Me.LabelDeltaWShow.Text = "W = " & Me.LabelDeltaW.Text
                        Me.LabelDeltaHShow.Text = "H = " & Me.LabelDeltaH.Text
                        Me.LabelDeltaLShow.Text = "L = " & Me.LabelDeltaL.Text
                    ElseIf strWHLDimension = "Length" And strPBOption = "Height" Then
                        ' Width stays free, the second size drives height and the first drives
                        ' length.
                        Me.LabelDeltaW.Text = Me.initialDeltaW

                        If tempDeltaH > Me.initialMAH Then
                            Me.LabelDeltaH.Text = tempDeltaH - Me.initialMAH
                        Else
                            Me.txtMAH.Text = 0
                            Me.LabelDeltaH.Text = tempDeltaH
                        End If

                        If tempDeltaW > Me.initialMAL Then
                            Me.LabelDeltaL.Text = tempDeltaW - Me.initialMAL
                        Else
                            Me.txtMAL.Text = 0
                            Me.LabelDeltaL.Text = tempDeltaW
                        End If

                        Me.txtRStockW.Text = Me.initialDeltaW + Me.initialMAW
                        Me.txtRStockH.Text = tempDeltaH
                        Me.txtRStockL.Text = tempDeltaW
                        Me.txtMAW.Text = Me.initialMAW

                        Me.LabelDeltaWShow.Text = "W = " & Me.LabelDeltaW.Text
                        Me.LabelDeltaHShow.Text = "H = " & Me.LabelDeltaH.Text
                        Me.LabelDeltaLShow.Text = "L = " & Me.LabelDeltaL.Text
                    End If
                    ' This step and the three assignments after it run even if no axis pair
                    ' matched above. In that case they simply restore the allowances from the
                    ' unchanged text boxes.
                    Me.LabelRowStock.Text = getRowStackLabel()
                    ' The text boxes, including any allowance forced to 0 above, become the new
                    ' baseline. Later calls compare against these values, not against the
                    ' allowances the form first had.
                    Me.initialMAW = Me.txtMAW.Text
                    Me.initialMAH = Me.txtMAH.Text
                    Me.initialMAL = Me.txtMAL.Text
                End If
            Else
                ' A size without the "x" separator is rejected with a localized message, and
                ' nothing else changes.
                MsgBox(resManager.GetString("XSectionIsNotInTheCorrectFormat"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            End If
        End If


    End Sub


    ''' <summary>
    ''' The close event is wired to an empty handler, so closing the form does nothing extra here
    ''' and is never cancelled.
    ''' </summary>
    Private Sub FManifoldResize_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub


End Class
