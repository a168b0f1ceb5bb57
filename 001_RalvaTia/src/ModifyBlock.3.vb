' Builds or resizes a rectangular manifold block in the active SolidWorks part, then fills the
' material combo box from the material library. DrawManifoldBlock first works out length, height
' and width from either the text boxes or the spin boxes, converts them to internal units and
' rejects oversize values. It then takes one of three paths: sketch and extrude a new block when
' the part has no sketch; push new values into the dimensions named in the block attribute when
' that attribute exists; otherwise sketch and extrude a new block anyway. Every path except a
' failed update rewrites the block attribute, so a later run can find the dimensions by name.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTDatabaseutility985
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization

Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its trimmed text is written into the block attribute by DrawManifoldBlock, and its items are
    ''' refilled by PopulateMaterialNameList.
    ''' </summary>
    Public WithEvents ComboMaterialName As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Draws  a block and also updates if existing block is found
    ''' </summary>
    ''' <returns>true if successed,false if unable to draw</returns>
    Private Function DrawManifoldBlock() As Boolean
        ' With no SolidWorks application, the form closes itself and nothing is drawn.
        If swApp Is Nothing Then
            Me.Close()
            Return False
        End If

        Dim BlockFeature As Feature

        Dim lnt As Integer
        Dim lnt1 As Integer

        Dim currentMAWInnerUnit As Double
        Dim currentMAHInnerUnit As Double
        Dim currentMALInnerUnit As Double


        Dim mystrMAW As String
        Dim mystrMAH As String

        ' The current sizes are captured here, before any change, and these captured values are
        ' later stored in the block attribute rather than the new sizes.
        currentMAWInnerUnit = currentMAW
        currentMAHInnerUnit = currentMAH
        currentMALInnerUnit = currentMAL

        Dim changeBy_mm_m As Double
        Dim changeBy_mm_h As Double
        Dim changeBy_mm_l As Double


        ' isDrawBlock picks the source of the sizes: typed expressions in draw mode, spin boxes
        ' plus direction options otherwise.
        If isDrawBlock = True Then
            mystrMAW = Trim(txtW.Text)
            mystrMAH = Trim(txtH.Text)
            Dim mystrMAL1 As String = Trim(txtL.Text)

            ' For example, if EvaluateToDouble gives 50 for the width text and currentMAW is 10,
            ' the width used for the block is 40.
            changeBy_mm_m = EvaluateToDouble(mystrMAW) - currentMAWInnerUnit
            changeBy_mm_h = EvaluateToDouble(mystrMAH) - currentMAHInnerUnit
            changeBy_mm_l = EvaluateToDouble(mystrMAL1) - currentMALInnerUnit
        Else
            ' For example, with currentW 100, currentMAW 10 and a spinner value of 5, the width is
            ' 90 plus 5 times whatever getMultiplier returns for optAddW.
            changeBy_mm_m = currentW - currentMAW + CDbl(NumericUpDownW.Value) * getMultiplier(optAddW)
            changeBy_mm_h = currentH - currentMAH + CDbl(NumericUpDownH.Value) * getMultiplier(optAddH)
            changeBy_mm_l = currentL - currentMAL + CDbl(NumericUpDownL.Value) * getMultiplier(optAddL)


            'faces wrt the cavities which either rising or going down 
            ThroughCavityCollection = New Collection
            OppThroughCavityCollection = New Collection

            ' Both cavity collections are replaced with empty ones just before this call, so it
            ' always starts from empty collections. It runs only in resize mode, before any
            ' dimension is touched.
            StoreCavityDataBeforeUpdate()
        End If

        ' The three sizes are converted from LengthUnit to internal units and rounded to 6
        ' decimals, so 0.0123456789 becomes 0.012346.
        changeBy_mm_l = System.Math.Round(oUtil.ChangeValueInInternalUnit(changeBy_mm_l, LengthUnit), 6)
        changeBy_mm_m = System.Math.Round(oUtil.ChangeValueInInternalUnit(changeBy_mm_m, LengthUnit), 6)
        changeBy_mm_h = System.Math.Round(oUtil.ChangeValueInInternalUnit(changeBy_mm_h, LengthUnit), 6)

        ' Height is tested first, then width, then length, so only the first oversize value is
        ' reported. Nothing in the model has changed yet when this returns False.
        If changeBy_mm_h > 999999 Then
            MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        ElseIf changeBy_mm_m > 999999 Then
            MsgBox(resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        ElseIf changeBy_mm_l > 999999 Then
            MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        End If

        Dim myAtt As SolidWorks.Interop.sldworks.Attribute
        Dim mypar As Parameter
        Dim swSketch As Sketch
        Dim swDimension As Dimension
        Dim swFeature As Feature
        Dim vSegments As Object
        Dim swSeg As SketchSegment
        Dim mystr As Object

        'checking existence fo sketch in part to know either user wants to draw the block or to re-draw it . 
        If FManifoldResize.IsSomeSketchExistsInPart(oModel) = False Then


            oModel.ClearSelection2(True)
            XYPlane.Select2(False, 0)
            oModel.InsertSketch2(True)
            oModel.ClearSelection2(True)
            ' The rectangle runs from the origin to (length, -height), so the block grows along +X
            ' and downward along -Y of the XY plane.
            oModel.SketchRectangle(0, 0, 0, changeBy_mm_l, -changeBy_mm_h, 0, True)
            oModel.ClearSelection2(True)

            'select the first point of the rectangle
            ModelExt.SelectByID2("Point1", "SKETCHPOINT", 0, 0, 0, False, 0, Nothing, 0)

            'add a ficed relation to the sketch point
            oModel.SketchAddConstraints("sgFIXED")

            ' The segment names Line1 and Line2 are those given to the rectangle's first two
            ' lines. The first dimension is recorded as the length and the second as the height.
            ModelExt.SelectByID2("Line1", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
            swDimension = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
            ' The full dimension name goes into a shared field, and from there into the block
            ' attribute, so an update run can look the dimension up by name.
            strBlockLengthDimnName = swDimension.FullName

            ModelExt.SelectByID2("Line2", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)

            swDimension = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
            strBlockHeightDimnName = swDimension.FullName

            swDimension = Nothing

            oModel.InsertSketch2(False)
            oModel.ClearSelection2(True)

            ' After the sketch is closed, the last feature added is that sketch, which is why its
            ' specific feature can be cast to Sketch.
            swFeature = ModelExt.GetLastFeatureAdded


            swSketch = swFeature.GetSpecificFeature2

            swFeature = Nothing

            ' CheckFeatureUse fills lnt and lnt1 as outputs. lnt is then reused as the loop
            ' counter. Only a return of 0 leads to an extrusion; any other result ends the method
            ' with False after the sketch has been made.
            If swSketch.CheckFeatureUse(1, lnt, lnt1) = 0 Then
                vSegments = swSketch.GetSketchSegments
                lnt = 0
                ' Select4 with True appends, so every segment of the sketch ends up selected
                ' together as the extrusion profile.
                Do While (lnt <= UBound(vSegments, 1))
                    swSeg = vSegments(lnt)
                    swSeg.Select4(True, swSelData)
                    lnt = lnt + 1
                Loop
                ' The width becomes the blind extrusion depth, so width is the only size that
                ' lives on the extrusion feature and not the sketch.
                swFeature = swFeatMngr.FeatureExtrusion2(True, False, True, swEndConditions_e.swEndCondBlind, swEndConditions_e.swEndCondBlind, changeBy_mm_m, 1, False, False, False, False, 0.01745329251994, 0.01745329251994, False, False, False, False, True, True, True, 0, 0, False)
                BlockFeature = swFeature
            Else
                Return False
            End If
            ' The extrusion's first display dimension is taken as its depth, giving the width
            ' dimension name.
            swDimension = CType(swFeature.GetFirstDisplayDimension, DisplayDimension).GetDimension
            strBlockWidthDimnName = swDimension.FullName
            'Release the variables.
            swSketch = Nothing
            swDimension = Nothing
            ' Next, the attribute is written with the three dimension names, the material text,
            ' the mounting face text and the sizes captured on entry.
            swFeature = Nothing
            'set component definition attribute with all properties
            setPartComponentDefAttribute(currentMAWInnerUnit, currentMAHInnerUnit, currentMALInnerUnit, Trim(ComboMaterialName.Text), cmbMountingFaceText, strBlockLengthDimnName, strBlockHeightDimnName, strBlockWidthDimnName)
        Else

            'if block attribute set is available in side the part then update block sketch 
            If FManifoldResize.IsPartComponentDefAttributExist(oModel) = True Then

                ' The attribute feature is looked up with the _1 suffix first, then without it.
                swFeature = CObj(oModel).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
                If swFeature Is Nothing Then swFeature = CObj(oModel).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")

                ' The BlockLength, BlockWidth and BlockHeight parameters of this attribute hold
                ' the dimension names saved when the block was drawn.
                myAtt = swFeature.GetSpecificFeature2
                ' The title of the open document becomes the last part of each rebuilt dimension
                ' name.
                Dim modelfullName As String = oModel.GetTitle()

                'code for getting Length  value
                mypar = myAtt.GetParameter("BlockLength")
                strBlockLengthDimnName = mypar.GetStringValue

                If strBlockLengthDimnName <> "" Then

                    'Block dimension after renaming will be orgDimname@ModelName.Part e.g. D1@28-123A.Part
                    'the above format is converted to D1@28-123A.Part@assemblyname.asm e.g. D1@28-123A.Part@122-1025CD.Asm
                    mystr = Split(strBlockLengthDimnName, "@")
                    ' Only names with at least three "@" parts are rebuilt. Every part but the
                    ' last is kept and the model title is appended, so "D1@Sketch1@Old" becomes
                    ' "D1@Sketch1@" plus the title. "D1@Sketch1" is left unchanged.
                    If UBound(mystr) > 1 Then
                        strBlockLengthDimnName = mystr(0) & "@"
                        For lnt = 1 To UBound(mystr) - 1
                            strBlockLengthDimnName = strBlockLengthDimnName & mystr(lnt) & "@"
                        Next lnt
                        strBlockLengthDimnName = strBlockLengthDimnName & modelfullName
                    End If
                End If

                'code for getting Width  value
                mypar = myAtt.GetParameter("BlockWidth")
                strBlockWidthDimnName = mypar.GetStringValue

                If strBlockWidthDimnName <> "" Then

                    'Block dimension after renaming will be orgDimname@ModelName.Part e.g. D1@28-123A.Part
                    'the above format is converted to D1@28-123A.Part@assemblyname.asm e.g. D1@28-123A.Part@122-1025CD.Asm
                    mystr = Split(strBlockWidthDimnName, "@")
                    ' Same rebuild as for the length name.
                    If UBound(mystr) > 1 Then
                        strBlockWidthDimnName = mystr(0) & "@"
                        For lnt = 1 To UBound(mystr) - 1
                            strBlockWidthDimnName = strBlockWidthDimnName & mystr(lnt) & "@"
                        Next lnt
                        strBlockWidthDimnName = strBlockWidthDimnName & modelfullName
                    End If
                End If

                'code for getting Height  value
                mypar = myAtt.GetParameter("BlockHeight")
                strBlockHeightDimnName = mypar.GetStringValue

                If strBlockHeightDimnName <> "" Then

                    'Block dimension after renaming will be orgDimname@ModelName.Part e.g. D1@28-123A.Part
                    'the above format is converted to D1@28-123A.Part@assemblyname.asm e.g. D1@28-123A.Part@122-1025CD.Asm
                    mystr = Split(strBlockHeightDimnName, "@")
                    ' Same rebuild as for the length name.
                    If UBound(mystr) > 1 Then
                        strBlockHeightDimnName = mystr(0) & "@"
                        For lnt = 1 To UBound(mystr) - 1
                            strBlockHeightDimnName = strBlockHeightDimnName & mystr(lnt) & "@"
                        Next lnt
                        strBlockHeightDimnName = strBlockHeightDimnName & modelfullName
                    End If
                End If

                ' A name that does not resolve gives Nothing, and that size is skipped without any
                ' message. Length, width and height are updated in that order.
                swDimension = CType(oModel.Parameter(strBlockLengthDimnName), Dimension)
                If swDimension IsNot Nothing Then
                    ' The value is set in all configurations. On failure the method returns at
                    ' once, leaving any earlier sizes already changed and the attribute not
                    ' rewritten.
                    If swDimension.SetSystemValue3(changeBy_mm_l, swSetValueInConfiguration_e.swSetValue_InAllConfigurations, "") <> swSetValueReturnStatus_e.swSetValue_Successful Then
                        MsgBox(resManager.GetString("ErrorWhileUpdating") & resManager.GetString("BlockLength1"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                        Return False
                    End If
                End If
                swDimension = CType(oModel.Parameter(strBlockWidthDimnName), Dimension)
                If swDimension IsNot Nothing Then
                    If swDimension.SetSystemValue3(changeBy_mm_m, swSetValueInConfiguration_e.swSetValue_InAllConfigurations, "") <> swSetValueReturnStatus_e.swSetValue_Successful Then
                        MsgBox(resManager.GetString("ErrorWhileUpdating") & resManager.GetString("BlockWidth1"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                        Return False
                    End If
                End If

                swDimension = CType(oModel.Parameter(strBlockHeightDimnName), Dimension)
                If swDimension IsNot Nothing Then
                    If swDimension.SetSystemValue3(changeBy_mm_h, swSetValueInConfiguration_e.swSetValue_InAllConfigurations, "") <> swSetValueReturnStatus_e.swSetValue_Successful Then
                        MsgBox(resManager.GetString("ErrorWhileUpdating") & resManager.GetString("BlockHeight1"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                        Return False
                    End If
                End If

                'set component definition attribute with all properties
                setPartComponentDefAttribute(currentMAWInnerUnit, currentMAHInnerUnit, currentMALInnerUnit, Trim(ComboMaterialName.Text), cmbMountingFaceText, strBlockLengthDimnName, strBlockHeightDimnName, strBlockWidthDimnName)
            Else
                ' Sketches exist but there is no block attribute, so a new block is drawn as in
                ' the first branch, except that Point1 is not given a fixed relation here.
                oModel.ClearSelection2(True)
                XYPlane.Select2(False, 0)
                oModel.InsertSketch2(True)
                oModel.ClearSelection2(True)
                oModel.SketchRectangle(0, 0, 0, changeBy_mm_l, -changeBy_mm_h, 0, True)
                oModel.ClearSelection2(True)

                ModelExt.SelectByID2("Line1", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
                swDimension = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
                strBlockLengthDimnName = swDimension.FullName

                ModelExt.SelectByID2("Line2", "SKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)

                swDimension = CType(oModel.AddDimension2(0, 0, 0), DisplayDimension).GetDimension
                strBlockHeightDimnName = swDimension.FullName

                swDimension = Nothing

                oModel.InsertSketch2(False)
                oModel.ClearSelection2(True)
                swFeature = ModelExt.GetLastFeatureAdded


                swSketch = swFeature.GetSpecificFeature2

                swFeature = Nothing

                If swSketch.CheckFeatureUse(1, lnt, lnt1) = 0 Then
                    vSegments = swSketch.GetSketchSegments
                    lnt = 0
                    Do While (lnt <= UBound(vSegments, 1))
                        swSeg = vSegments(lnt)
                        swSeg.Select4(True, swSelData)
                        lnt = lnt + 1
                    Loop
                    swFeature = swFeatMngr.FeatureExtrusion2(True, False, True, swEndConditions_e.swEndCondBlind, swEndConditions_e.swEndCondBlind, changeBy_mm_m, 1, False, False, False, False, 0.01745329251994, 0.01745329251994, False, False, False, False, True, True, True, 0, 0, False)
                    BlockFeature = swFeature
                Else
                    Return False
                End If

                swDimension = CType(swFeature.GetFirstDisplayDimension, DisplayDimension).GetDimension
                strBlockWidthDimnName = swDimension.FullName

                'Release the variables.
                swSketch = Nothing
                swDimension = Nothing
                swFeature = Nothing
                'set component definition attribute with all properties
                setPartComponentDefAttribute(currentMAWInnerUnit, currentMAHInnerUnit, currentMALInnerUnit, Trim(ComboMaterialName.Text), cmbMountingFaceText, strBlockLengthDimnName, strBlockHeightDimnName, strBlockWidthDimnName)

            End If
        End If


        'set material to the part
        Dim Props(8) As Double

        ' Nine values are passed as the material property array.
        Props(0) = 192
        Props(1) = 192
        Props(2) = 192
        Props(3) = 1
        Props(4) = 1.0#
        Props(5) = 1.0#
        Props(6) = 1.0#
        Props(7) = 1.0#
        Props(8) = 1.0#


        ' BlockFeature is set only when a new extrusion was made, so the update branch never
        ' applies these material values.
        If Not BlockFeature Is Nothing Then
            BlockFeature.SetMaterialPropertyValues2(Props, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        'Release the variables.
        swSketch = Nothing
        swDimension = Nothing

        swFeature = Nothing
        BlockFeature = Nothing
        myAtt = Nothing
        mypar = Nothing

        ' True is also returned when some stored dimension names did not resolve and were skipped.
        Return True

    End Function

    ''' <summary>
    ''' Populates material list from the database
    ''' </summary>
    Friend Sub PopulateMaterialNameList()
        ' The list is cleared first, so calling this again never leaves duplicate entries from an
        ' earlier fill.
        ComboMaterialName.Items.Clear()
        Dim cavMat() As String = Nothing
        ' cavMat is filled through its argument. If it stays Nothing, the combo box is left empty.
        ' Otherwise each entry is added trimmed, in library order, between its lower and upper
        ' bounds.
        oMaterialLib.GetMaterialList(cavMat)
        If cavMat IsNot Nothing Then
            For lnt As Integer = LBound(cavMat) To UBound(cavMat)
                ComboMaterialName.Items.Add(Trim(cavMat(lnt)))
            Next
        End If
    End Sub

End Class
