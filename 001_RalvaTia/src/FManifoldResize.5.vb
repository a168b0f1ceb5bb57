' Creates or resizes a rectangular manifold block in the open SolidWorks part. The size deltas
' come from the form's labels and are converted to internal units before use. If the part has no
' sketch, or has sketches but no block attribute feature, the code sketches a rectangle on the XY
' plane, dimensions it, extrudes it and records each dimension's full name. If the attribute
' feature exists, it reads the stored dimension names from it, points them at the current document
' title and sets new values. Both paths then rewrite the attribute through
' setPartComponentDefAttribute, and a freshly extruded base also gets material property values.
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTColorCavity985.ColorCavity
Imports VESTCavityGraphics985.CavityGraphics.Classes
Imports VESTCreateSlot985.CreateSlot.Classes
Imports VESTLockCheck985.LockCheck
Imports VESTReadCavityData985.Extensions.classes
Imports VESTReadCavityData985

Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form

#Region " Draw Manifold Block "

    ''' <summary>
    ''' Reads the delta labels, validates them, picks a branch from the part's current state and
    ''' leaves the chosen dimension names in the form-level strBlock*DimnName fields for
    ''' setPartComponentDefAttribute.
    ''' </summary>
    Private Sub DrawManifoldBlock()

        Dim swSketch As Sketch
        Dim swBaseExt As Feature
        Dim FeatCount As Integer
        Dim BadBits As Integer
        Dim vSketches As Object
        Dim swDim As Dimension
        Dim j As Integer
        Dim i As Integer
        Dim swAttDef As SolidWorks.Interop.sldworks.Attribute
        Dim swParam As Parameter
        Dim swBase As Feature
        Dim swFeat As Feature
        Dim strDeltaW As String
        Dim strDeltaH As String
        Dim strDeltaL As String
        Dim W As Double
        Dim H As Double
        Dim L As Double
        Dim bReturnStatus As Boolean

        ' Without a SolidWorks application object the form closes and nothing is drawn.
        If swApp Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        strDeltaW = Trim(LabelDeltaW.Text)
        strDeltaH = Trim(LabelDeltaH.Text)
        strDeltaL = Trim(LabelDeltaL.Text)
        ' CDbl parses with the current culture, so empty or non-numeric label text throws here
        ' before any model change.
        W = CDbl(strDeltaW)
        H = CDbl(strDeltaH)
        L = CDbl(strDeltaL)
        ' The attribute is later written with these initial sizes, not with the converted W, H and
        ' L values.
        Dim maniblkWidth As Double = initialMAW
        Dim maniblkHeight As Double = initialMAH
        Dim maniblkLength As Double = initialMAL

        ' Conversion happens before the size checks, so the limits below compare internal-unit
        ' values. Width has a limit of 99999 while height and length use 999999.
        L = oUtil.ChangeValueInInternalUnit(L, LengthUnit)
        W = oUtil.ChangeValueInInternalUnit(W, LengthUnit)
        H = oUtil.ChangeValueInInternalUnit(H, LengthUnit)
        ' Each oversize check shows a message and exits before the model is touched.
        If H > 999999 Then
            MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If
        If W > 99999 Then
            MsgBox(resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If
        If L > 999999 Then
            MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Exit Sub
        End If

        ' A part with no sketch gets a new block. A part with the attribute feature gets its
        ' dimensions resized. A part with sketches but no attribute also falls to the final Else
        ' and gets a new block.
        If IsSomeSketchExistsInPart(oModel) = False Then

            ' Selection is cleared first so the XY plane is the only selection when InsertSketch2
            ' opens the sketch.
            oModel.ClearSelection2(True)
            XYPlane.Select2(False, 0)
            oModel.InsertSketch2(True)
            oModel.ClearSelection2(True)
            'Draw the rectangle
            oModel.SketchRectangle(0, 0, 0, L, -H, 0, True)
            oModel.ClearSelection2(True)
            'Add dimension
            ModelExt.SelectByID2("Point1", "SKETCHPOINT", 0, 0, 0, False, 0, Nothing, 0)
            oModel.SketchAddConstraints("sgFIXED")

            ModelExt.SelectByID2("Line1", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
            ' Line1 is dimensioned as the length and Line2 as the height. Their FullName strings
            ' are kept so a later resize can find them again through Parameter.
            swDim = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
            strBlockLengthDimnName = swDim.FullName

            ModelExt.SelectByID2("Line2", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
            strBlockHeightDimnName = swDim.FullName

            swDim = Nothing

            ' Calling InsertSketch2 again closes the sketch, so GetLastFeatureAdded returns the
            ' sketch feature.
            oModel.InsertSketch2(True)
            'Select the sketch
            oModel.ClearSelection2(True)

            swFeat = ModelExt.GetLastFeatureAdded()

            swSketch = swFeat.GetSpecificFeature2
            swFeat = Nothing
            'Make sure sketch1 is fully defined and not used in another feautre
            If swSketch.CheckFeatureUse(1, FeatCount, BadBits) = 0 Then
                'Select sketch segments
                vSketches = swSketch.GetSketchSegments

                ' Each segment is appended to the selection with swSelData so the extrusion takes
                ' the whole rectangle as its profile.
                For j = 0 To UBound(vSketches) Step 1
                    CType(vSketches(j), SketchSegment).Select4(True, swSelData)
                Next j
                'Extrude
                swBaseExt = swFeatMngr.FeatureExtrusion2(True, False, True, 0, 0, W, 1#, False, _
                                                                        False, False, False, 0.01745329251994, _
                                                                        0.01745329251994, False, False, False, False, True, True, True, 0, 0, False)
                swBase = swBaseExt
                ' The extrusion's first display dimension is its depth, so its full name becomes
                ' the width dimension name.
                swDim = CType(swBaseExt.GetFirstDisplayDimension, DisplayDimension).GetDimension
                strBlockWidthDimnName = swDim.FullName
                swSketch = Nothing
                swDim = Nothing
                swFeat = Nothing

                setPartComponentDefAttribute(maniblkWidth, maniblkHeight, maniblkLength, Trim(ComboMaterialName.Text), ComboMountingFace.Text, strBlockLengthDimnName, strBlockHeightDimnName, _
                                          strBlockWidthDimnName)
            End If
        ElseIf IsPartComponentDefAttributExist(oModel) = True Then
            ' The "_1" suffixed feature name is tried before the plain name.
            swFeat = oModel.featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            If swFeat Is Nothing Then
                swFeat = oModel.featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            End If
            ' This branch runs only after IsPartComponentDefAttributExist found one of the two
            ' names, so swFeat is set here.
            swAttDef = swFeat.GetSpecificFeature2
            Dim strTitle As String
            strTitle = oModel.GetTitle()
            ' Each stored name keeps everything up to its last "@", and the final segment is
            ' replaced by the current title. For example, "D1@Sketch1@Old" splits into three
            ' parts; UBound is 2, so the name becomes "D1@Sketch1@" plus the title. A name with
            ' only one "@" is left unchanged.
            swParam = swAttDef.GetParameter("BlockLength")
            strBlockLengthDimnName = swParam.GetStringValue()
            Dim a As Object
            If strBlockLengthDimnName <> "" Then
                a = Split(strBlockLengthDimnName, "@")

                If UBound(a) > 1 Then
                    strBlockLengthDimnName = a(0) & "@"
                    For i = 1 To UBound(a) - 1
                        strBlockLengthDimnName = strBlockLengthDimnName & a(i) & "@"
                    Next
                    strBlockLengthDimnName = strBlockLengthDimnName & strTitle
                End If
            End If
            swParam = swAttDef.GetParameter("BlockWidth")
            strBlockWidthDimnName = swParam.GetStringValue()
            If strBlockWidthDimnName <> "" Then
                a = Split(strBlockWidthDimnName, "@")

                If UBound(a) > 1 Then
                    strBlockWidthDimnName = a(0) & "@"
                    For i = 1 To UBound(a) - 1
                        strBlockWidthDimnName = strBlockWidthDimnName & a(i) & "@"
                    Next
                    strBlockWidthDimnName = strBlockWidthDimnName & strTitle
                End If
            End If
            swParam = swAttDef.GetParameter("BlockHeight")
            strBlockHeightDimnName = swParam.GetStringValue()
            If strBlockHeightDimnName <> "" Then
                a = Split(strBlockHeightDimnName, "@")

                If UBound(a) > 1 Then
                    strBlockHeightDimnName = a(0) & "@"
                    For i = 1 To UBound(a) - 1
                        strBlockHeightDimnName = strBlockHeightDimnName & a(i) & "@"
                    Next
                    strBlockHeightDimnName = strBlockHeightDimnName & strTitle
                End If
            End If
            ' When a name no longer resolves, Parameter gives Nothing and that dimension is
            ' skipped without a message.
            swDim = oModel.Parameter(strBlockLengthDimnName)
            If swDim IsNot Nothing Then
                ' Any nonzero status shows an error and exits. Any later dimensions stay unchanged
                ' and the attribute is not rewritten.
                bReturnStatus = swDim.SetSystemValue3(L, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                If bReturnStatus <> 0 Then
                    MsgBox(resManager.GetString("ErrorUpdating") & resManager.GetString("BlockLength1"), _
                                    MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Exit Sub
                End If
            End If

            swDim = oModel.Parameter(strBlockWidthDimnName)
            If swDim IsNot Nothing Then
                bReturnStatus = swDim.SetSystemValue3(W, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                If bReturnStatus <> 0 Then
                    MsgBox(resManager.GetString("ErrorUpdating") & resManager.GetString("BlockWidth1"), _
                                     MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Exit Sub
                End If
            End If
            swDim = oModel.Parameter(strBlockHeightDimnName)
            If swDim IsNot Nothing Then
                bReturnStatus = swDim.SetSystemValue3(H, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                If bReturnStatus <> 0 Then
                    MsgBox(resManager.GetString("ErrorUpdating") & resManager.GetString("BlockHeight1"), _
                                    MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Exit Sub
                End If
            End If

            ' The attribute now stores the names rebuilt with the current title.
            setPartComponentDefAttribute(maniblkWidth, maniblkHeight, maniblkLength, Trim(ComboMaterialName.Text), ComboMountingFace.Text, strBlockLengthDimnName, strBlockHeightDimnName, _
                                         strBlockWidthDimnName)

        Else

            ' Same steps as the first branch, except that Point1 is not fixed here.
            oModel.ClearSelection2(True)
            XYPlane.Select2(False, 0)
            oModel.InsertSketch2(True)
            oModel.ClearSelection2(True)
            'Draw the rectangle
            oModel.SketchRectangle(0, 0, 0, L, -H, 0, True)
            oModel.ClearSelection2(True)

            'Add dimension

            ModelExt.SelectByID2("Line1", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension

            strBlockLengthDimnName = swDim.FullName

            ModelExt.SelectByID2("Line2", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
            strBlockHeightDimnName = swDim.FullName
            swDim = Nothing

            oModel.InsertSketch2(True)
            'Select the sketch
            oModel.ClearSelection2(True)

            swFeat = ModelExt.GetLastFeatureAdded()

            swSketch = swFeat.GetSpecificFeature2
            swFeat = Nothing
            'Make sure sketch1 is fully defined and not used in another feautre
            If swSketch.CheckFeatureUse(1, FeatCount, BadBits) = 0 Then
                'Select sketch segments
                vSketches = swSketch.GetSketchSegments

                For j = 0 To UBound(vSketches) Step 1
                    CType(vSketches(j), SketchSegment).Select4(True, swSelData)
                Next j
                'Extrude
                swBaseExt = swFeatMngr.FeatureExtrusion2(True, False, True, 0, 0, W, 1#, False, _
                                                                        False, False, False, 0.01745329251994, _
                                                                        0.01745329251994, False, False, False, False, True, True, True, 0, 0, False)
                swBase = swBaseExt
                swDim = CType(swBaseExt.GetFirstDisplayDimension, DisplayDimension).GetDimension
                strBlockWidthDimnName = swDim.FullName

                swSketch = Nothing
                swDim = Nothing
                swFeat = Nothing

                setPartComponentDefAttribute(maniblkWidth, maniblkHeight, maniblkLength, Trim(ComboMaterialName.Text), ComboMountingFace.Text, strBlockLengthDimnName, strBlockHeightDimnName, _
                                          strBlockWidthDimnName)

            End If

        End If

        ' Nine values are passed to SetMaterialPropertyValues2. Only a base extruded during this
        ' call receives them; in the resize branch swBase stays Nothing, so the existing
        ' appearance is kept.
        Dim ampColorRef(8) As Double
        ampColorRef(0) = 192
        ampColorRef(1) = 192
        ampColorRef(2) = 192
        ampColorRef(3) = 1
        ampColorRef(4) = 1
        ampColorRef(5) = 1
        ampColorRef(6) = 1
        ampColorRef(7) = 1
        ampColorRef(8) = 1
        If swBase IsNot Nothing Then
            ' swAllConfiguration applies the values to every configuration of the part.
            swBase.SetMaterialPropertyValues2(ampColorRef, swInConfigurationOpts_e.swAllConfiguration, "")
        End If
        ' The COM references are released once drawing is finished.
        swSketch = Nothing
        swDim = Nothing
        swFeat = Nothing
        swBase = Nothing
        swAttDef = Nothing
        swParam = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Returns True when a feature with either block attribute name exists. Being Shared, it can be
    ''' called without a form instance, as DrawManifoldBlock does when choosing the resize branch.
    ''' </summary>
    Public Shared Function IsPartComponentDefAttributExist(ByVal oModel As ModelDoc2) As Boolean

        Dim swFeat As Feature
        swFeat = oModel.featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
        If swFeat Is Nothing Then
            swFeat = oModel.featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
        End If
        If (swFeat Is Nothing) Then
            IsPartComponentDefAttributExist = False

        Else
            IsPartComponentDefAttributExist = True
        End If
        swFeat = Nothing


    End Function
End Class
