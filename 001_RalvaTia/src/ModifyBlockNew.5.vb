' Builds or resizes the manifold block solid in the open SolidWorks part from the dialog's
' dimension fields, and fills the material combo from the material library. DrawManifoldBlock
' subtracts the machining allowances from the entered sizes and converts the results to internal
' units. It then either sketches and extrudes a new rectangular block, or, when the block's
' attribute feature already exists, rewrites the three stored driving dimensions. Each path that
' gets that far records the dimension names and form values through setPartComponentDefAttribute.
' PopulateMaterialNameList opens the library for the current database unit, lists its materials
' into ComboMaterialName and closes the connection.
Imports System.Text
Imports System.EventArgs
Imports SolidWorks.Interop
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes
Imports VESTColorCavity985
Imports VESTDatabaseutility985
Imports VestLocalization
Imports VESTCavityGraphics985

Imports System.IO
Imports VestLocking

Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False when the form has no SolidWorks application, when a computed size exceeds its
    ''' limit, when the new sketch fails its feature-use check, or when a dimension update is
    ''' rejected; True otherwise.
    ''' </summary>
    Private Function DrawManifoldBlock() As Boolean

        ' With no application object the dialog cannot work, so it closes itself before anything
        ' touches oModel.
        If IsNothing(swApp) Then
            Me.Close()
            Return False
        End If

        Dim bt As String
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double
        Dim maw As Double
        Dim mah As Double
        Dim mal As Double
        ' Allowances come from the initial values when drawing a fresh block and from the current
        ' values when resizing.
        If isDrawBlock Then
            maw = initialMAW
            mah = initialMAH
            mal = initialMAL
        Else
            maw = currentMAW
            mah = currentMAH
            mal = currentMAL
        End If

        ' Each size is block minus allowance: an entered width of 100 with maw 5 gives dx = 95
        ' before unit conversion. Drawing mode parses the initial values as strings through
        ' EvaluateToDouble; resizing uses the numeric current values.
        If isDrawBlock Then
            bt = initialW
            Dim bh As String = initialH
            Dim bl As String = initialL
            dx = EvaluateToDouble(bt) - maw
            dz = EvaluateToDouble(bl) - mal
            dy = EvaluateToDouble(bh) - mah
        Else
            dx = currentW - currentMAW
            dy = currentH - currentMAH
            dz = currentL - currentMAL


            'function to store current points before new block is created
            '' with this collection new back plane of through cavities will be calculated based on new block dimension while updating dims
            ThroughCavityCollection = New Collection
            ' Replacing both collections discards points stored by an earlier update, and they are
            ' created before StoreCavityDataBeforeUpdate runs, while the block still has its old
            ' size.
            OppThroughCavityCollection = New Collection
            StoreCavityDataBeforeUpdate()
        End If


        ' Values are converted from LengthUnit to the model's internal unit and rounded to 6
        ' decimals, so the limits below are compared in internal units.
        dz = Math.Round(oUtil.ChangeValueInInternalUnit(dz, LengthUnit), 6)
        dx = Math.Round(oUtil.ChangeValueInInternalUnit(dx, LengthUnit), 6)
        dy = Math.Round(oUtil.ChangeValueInInternalUnit(dy, LengthUnit), 6)


        'Check input daimension for block creation

        If dy > 999999 Then
            MsgBox(resManager.GetString("BlockHeightIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        End If

        ' Width has a lower ceiling (99999) than height and length (999999); a size equal to its
        ' limit still passes because each test is strictly greater-than.
        If dx > 99999 Then
            MsgBox(resManager.GetString("BlockWidthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        End If

        If dz > 999999 Then
            MsgBox(resManager.GetString("BlockLengthIsTooLargeToCreateTheBlock"), MsgBoxStyle.Information, DIALOGBOXCAPTION1)
            Return False
        End If

        Dim Sketch As SldWorks.Sketch
        Dim swSketchBlockFeat As SldWorks.Feature
        Dim swDim As SldWorks.Dimension
        Dim swFeature As SldWorks.Feature
        Dim swCompdefAtt As SldWorks.Attribute
        Dim swParam As SldWorks.Parameter
        ' Three cases: a part with no sketch gets a new sketched and extruded block; a part
        ' carrying the block attribute feature has its existing dimensions resized; any other part
        ' gets a new block as in the first case, but without the fixed constraint on Point1.
        If FManifoldResize.IsSomeSketchExistsInPart(oModel) = False Then
            oModel.ClearSelection2(True)
            ' The rectangle lies on the XY plane from the origin to (dz, -dy), so length runs
            ' along X, height grows downward along Y, and the later extrusion depth dx gives the
            ' width.
            XYPlane.Select2(False, 0)
            oModel.InsertSketch2(True)
            oModel.ClearSelection2(True)

            'Draw sketch on selected plane
            oModel.SketchRectangle(CDbl(0), CDbl(0), CDbl(0), dz, -dy, CDbl(0), True)
            oModel.ClearSelection2(True)

            ' Fixing the rectangle's first corner keeps it anchored at the origin when the
            ' dimensions are changed later.
            ModelExt.SelectByID2("Point1", "SKETCHPOINT", 0.0#, CDbl(0), CDbl(0), False, 0, Nothing, 0)
            oModel.SketchAddConstraints("sgFIXED")

            ' The code treats Line1 as the length edge and Line2 as the height edge; the FullName
            ' values captured here are what the resize branch later reads back from the block
            ' attribute.
            ModelExt.SelectByID2("Line1", "SKETCHSEGMENT", 0.0#, CDbl(0), CDbl(0), False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(CDbl(0), CDbl(0), CDbl(0)), SldWorks.DisplayDimension).GetDimension
            strBlockLengthDimnName = swDim.FullName

            ModelExt.SelectByID2("Line2", "SKETCHSEGMENT", 0.0#, CDbl(0), CDbl(0), False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(CDbl(0), CDbl(0), CDbl(0)), SldWorks.DisplayDimension).GetDimension
            strBlockHeightDimnName = swDim.FullName
            swDim = Nothing

            oModel.InsertSketch2(False)
            oModel.ClearSelection2(True)
            ' Once the sketch is closed, the last added feature is that sketch, and its Sketch
            ' object is taken from it.
            swFeature = ModelExt.GetLastFeatureAdded()
            Sketch = swFeature.GetSpecificFeature2()
            swFeature = Nothing
            Dim errorCode As Integer ' errorcode is an error dummy, it will be used to record error
            Dim warning As Integer
            Dim sketchSegmentArray
            Dim i As Integer

            ' Only when CheckFeatureUse returns 0 are all sketch segments added to the selection
            ' and extruded blind by dx; otherwise the function returns False. The 0.01745329251994
            ' arguments equal one degree in radians.
            If Sketch.CheckFeatureUse(1, errorCode, warning) = 0 Then
                sketchSegmentArray = Sketch.GetSketchSegments
                For i = 0 To UBound(sketchSegmentArray)
                    CType(sketchSegmentArray(i), SldWorks.SketchSegment).Select4(True, swSelData)
                Next

                swFeature = swFeatMngr.FeatureExtrusion2(True, False, True,
                                                        0, 0, dx, CDbl(1), False, False, False, False,
                                                        0.01745329251994, 0.01745329251994, False, False, False, False, True, True, True, 0, CDbl(0), False)
                swSketchBlockFeat = swFeature
            Else
                Return False
            End If

            ' The code takes the extrusion's first display dimension as the width dimension and
            ' keeps its full name.
            swDim = CType(swFeature.GetFirstDisplayDimension(), SldWorks.DisplayDimension).GetDimension()
            strBlockWidthDimnName = swDim.FullName

            Sketch = Nothing
            swDim = Nothing
            swFeature = Nothing

            ' Records allowances, material selections, mounting face and the three dimension names
            ' just captured.
            setPartComponentDefAttribute(maw, mah, mal, _
                Trim(ComboMaterialName.Text), cmbMountingFaceText, strBlockLengthDimnName, _
            strBlockHeightDimnName, strBlockWidthDimnName, Trim(ComboMaterialSize.Text), _
            Trim(ComboDimension.Text), IsAllowanceFromLibrary, MaterialType)

        ElseIf FManifoldResize.IsPartComponentDefAttributExist(oModel) = True Then

            ' The attribute feature is looked up under the name with the _1 suffix first, then
            ' without it.
            swFeature = CObj(oModel).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET_1")
            If swFeature Is Nothing Then
                swFeature = CObj(oModel).featurebyname("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            End If

            swCompdefAtt = swFeature.GetSpecificFeature2

            Dim arr
            Dim index As Integer

            Dim StrAssemblyName As String
            StrAssemblyName = oModel.GetTitle

            swParam = swCompdefAtt.GetParameter("BlockLength")
            strBlockLengthDimnName = swParam.GetStringValue

            If strBlockLengthDimnName <> "" Then
                arr = Split(strBlockLengthDimnName, "@")

                If UBound(arr) > 1 Then
                    strBlockLengthDimnName = arr(0) & "@"
                    For index = 1 To UBound(arr) - 1
                        strBlockLengthDimnName = strBlockLengthDimnName & arr(index) & "@"
                    Next index
                    strBlockLengthDimnName += (StrAssemblyName)
                End If
            End If


            swParam = swCompdefAtt.GetParameter("BlockWidth")
            strBlockWidthDimnName = swParam.GetStringValue

            If strBlockWidthDimnName <> "" Then

                arr = Split(strBlockWidthDimnName, "@")

                If UBound(arr) > 1 Then
                    strBlockWidthDimnName = arr(0) & "@"
                    For index = 1 To UBound(arr) - 1
                        strBlockWidthDimnName = strBlockWidthDimnName & arr(index) & "@"
                    Next index
                    strBlockWidthDimnName += (StrAssemblyName)
                End If
            End If

            swParam = swCompdefAtt.GetParameter("BlockHeight")
            strBlockHeightDimnName = swParam.GetStringValue

            If strBlockHeightDimnName <> "" Then

                arr = Split(strBlockHeightDimnName, "@")

                If UBound(arr) > 1 Then
                    strBlockHeightDimnName = arr(0) & "@"
                    For index = 1 To UBound(arr) - 1
                        strBlockHeightDimnName = strBlockHeightDimnName & arr(index) & "@"
                    Next index
                    strBlockHeightDimnName += (StrAssemblyName)
                End If
            End If

            'Get dimension for block
            swDim = oModel.Parameter(strBlockLengthDimnName)
            ' A dimension that cannot be found is skipped without a message; a nonzero
            ' SetSystemValue3 result aborts with an error, and any dimension already set in this
            ' configuration keeps its new value.
            If Not swDim Is Nothing Then
                If swDim.SetSystemValue3(CDbl(dz), swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "") <> 0 Then
                    MsgBox(resManager.GetString("ErrorWhileUpdating") & resManager.GetString("BlockLength1"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Return False
                End If
            End If

            swDim = oModel.Parameter(strBlockWidthDimnName)
            If Not swDim Is Nothing Then
                If swDim.SetSystemValue3(CDbl(dx), swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "") <> 0 Then
                    MsgBox(resManager.GetString("ErrorWhileUpdating") & resManager.GetString("BlockWidth1"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Return False
                End If
            End If

            swDim = oModel.Parameter(strBlockHeightDimnName)
            If Not swDim Is Nothing Then
                If swDim.SetSystemValue3(CDbl(dy), swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "") <> 0 Then
                    MsgBox(resManager.GetString("ErrorWhileUpdating") & resManager.GetString("BlockHeight1"), MsgBoxStyle.Critical, DIALOGBOXCAPTION1)
                    Return False
                End If
            End If

            ' The attribute is rewritten with the current allowances and the rebuilt dimension
            ' names.
            setPartComponentDefAttribute(maw, mah, mal, Trim(ComboMaterialName.Text), _
                            cmbMountingFaceText, strBlockLengthDimnName, _
                            strBlockHeightDimnName, strBlockWidthDimnName, Trim(ComboMaterialSize.Text), _
                            Trim(ComboDimension.Text), IsAllowanceFromLibrary, MaterialType)
        Else

            ' Same creation steps as the no-sketch case, except that the first corner is not
            ' fixed.
            oModel.ClearSelection2(True)
            XYPlane.Select2(False, 0)
            oModel.InsertSketch2(True)
            oModel.ClearSelection2(True)

            'Draw sketch on selected plane
            oModel.SketchRectangle(CDbl(0), CDbl(0), CDbl(0), dz, -dy, CDbl(0), True)
            oModel.ClearSelection2(True)

            ModelExt.SelectByID2("Line1", "SKETCHSEGMENT", 0.0#, CDbl(0), CDbl(0), False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(CDbl(0), CDbl(0), CDbl(0)), SldWorks.DisplayDimension).GetDimension
            strBlockLengthDimnName = swDim.FullName

            ModelExt.SelectByID2("Line2", "SKETCHSEGMENT", 0.0#, CDbl(0), CDbl(0), False, 0, Nothing, 0)
            swDim = CType(oModel.AddDimension2(CDbl(0), CDbl(0), CDbl(0)), SldWorks.DisplayDimension).GetDimension
            strBlockHeightDimnName = swDim.FullName
            swDim = Nothing

            oModel.InsertSketch2(False)
            oModel.ClearSelection2(True)
            swFeature = ModelExt.GetLastFeatureAdded()
            Sketch = swFeature.GetSpecificFeature2()
            swFeature = Nothing
            Dim errorCode As Integer ' errorcode is an error dummy, it will be used to record error
            Dim warning As Integer
            Dim sketchSegmentArray
            Dim i As Integer

            If Sketch.CheckFeatureUse(1, errorCode, warning) = 0 Then
                sketchSegmentArray = Sketch.GetSketchSegments
                For i = 0 To UBound(sketchSegmentArray)
                    CType(sketchSegmentArray(i), SldWorks.SketchSegment).Select4(True, swSelData)
                Next

                swFeature = swFeatMngr.FeatureExtrusion2(True, False, True,
                                                        0, 0, dx, CDbl(1), False, False, False, False,
                                                        0.01745329251994, 0.01745329251994, False, False, False, False, True, True, True, 0, CDbl(0), False)
                swSketchBlockFeat = swFeature
            Else
                Return False
            End If

            swDim = CType(swFeature.GetFirstDisplayDimension(), SldWorks.DisplayDimension).GetDimension()
            strBlockWidthDimnName = swDim.FullName

            Sketch = Nothing
            swDim = Nothing
            swFeature = Nothing

            setPartComponentDefAttribute(maw, mah, mal, _
                Trim(ComboMaterialName.Text), cmbMountingFaceText, strBlockLengthDimnName, _
            strBlockHeightDimnName, strBlockWidthDimnName, Trim(ComboMaterialSize.Text), _
            Trim(ComboDimension.Text), IsAllowanceFromLibrary, MaterialType)

        End If

        ' The nine values are applied to the block extrusion in all configurations.
        ' swSketchBlockFeat is set only in the two creation branches, so a resize leaves the
        ' existing material values untouched.
        Dim matPropertyValues(8) As Double
        matPropertyValues(0) = 192
        matPropertyValues(1) = 192
        matPropertyValues(2) = 192
        matPropertyValues(3) = 1
        matPropertyValues(4) = 1
        matPropertyValues(5) = 1
        matPropertyValues(6) = 1
        matPropertyValues(7) = 1
        matPropertyValues(8) = 1

        If Not swSketchBlockFeat Is Nothing Then
            swSketchBlockFeat.SetMaterialPropertyValues2((matPropertyValues), swInConfigurationOpts_e.swAllConfiguration, "")

        End If

        Sketch = Nothing
        swDim = Nothing
        swFeature = Nothing
        swSketchBlockFeat = Nothing
        swCompdefAtt = Nothing
        swParam = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Fills frm.ComboMaterialName with the material names of the library for the submitted
    ''' database unit; a missing path or a library that fails to open shows a message and leaves the
    ''' list as it was.
    ''' </summary>
    Sub PopulateMaterialNameList(ByRef frm As ModifyBlockNew)
        Dim LayoutVarRef As New LayoutVariables(Nothing, Nothing)
        Dim strDBunit As String = LayoutVarRef.GetDatabaseUnit(swApp, Nothing, True) 'get submitted library unit
        Dim LibraryPath As String = LayoutVarRef.LibraryPath
        ' A single trailing backslash is removed before the emptiness test, so a path of just "\"
        ' counts as missing.
        If Microsoft.VisualBasic.Right(LibraryPath, 1) = "\" Then
            LibraryPath = Microsoft.VisualBasic.Left(LibraryPath, Len(LibraryPath) - 1)
        End If
        If LibraryPath = "" Then
            MsgBox("Library path could not be found", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            Exit Sub
        End If
        Dim oMaterial As VESTDatabaseutility985.MaterialLibrary
        ' Any exception while opening the library is reported as an invalid path.
        Try
            oMaterial = New VESTDatabaseutility985.MaterialLibrary(LibraryPath, strDBunit) 'source DB path
        Catch ex As Exception
            MsgBox("Invalid library path." & vbCrLf & "Specify the correct value of database path", MsgBoxStyle.OkOnly, DIALOGBOXCAPTION1)
            Exit Sub
        End Try

        Dim strMaterialNames() As String
        strMaterialNames = Nothing
        ' GetMaterialList fills the array through its ByRef argument; the combo is cleared only
        ' after that and then filled in the returned order.
        oMaterial.GetMaterialList(strMaterialNames)

        frm.ComboMaterialName.Items.Clear()
        For Each strMateialName As String In strMaterialNames
            frm.ComboMaterialName.Items.Add(strMateialName)
        Next strMateialName

        ' The library connection is closed once the names are copied into the combo.
        oMaterial.CloseConn()
        oMaterial = Nothing
    End Sub
End Class
