' Helper routines for undercut and orifice cavities in a SolidWorks part. They work out an
' undercut's full depth from the part surface, its center offset and its dimension text, and they
' find the bottom-port net of an orifice's parent cavity. Cavity records come from the
' VESTReadCavityData985 layout data, and a cavity's Free1 field holds the GUID of its parent
' cavity, which GetCavity and GetOrificeParentCavBottomPortInfo resolve. Numeric cavity fields are
' stored as strings and go through EvaluateToDoubleT, which also accepts fractions. GetUnderOffset
' depends on GetSelectionSketch to find the profile sketch whose dimension it reads, and the
' attribute-set checks at the end report False on any error.
Imports System.Windows.Forms
Imports VestLocalization.Localization
Partial Public Module CommonFunctions

#Region "Undercut Functions"
    ''' <summary>
    ''' Full depth is the undercut's own depth plus its height plus the depth of the parent cavity
    ''' it sits under. For example, depth 2, height 1.5 and a non-sun parent with Circle0Depth 10
    ''' give 13.5. With no parent, or a parent of type DH, the parent term stays 0.
    ''' </summary>
    Private Function GetUnderFullDepthFromSurface(oApp As SolidWorks.Interop.sldworks.SldWorks, oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, UCData As VESTReadCavityData985.Extensions.classes.CavityData) As Double


        Dim UCDepth As Double = GetUndercutDepth(UCData)
        '============================================================================================================
        'ReCalculate Undercut Depth from Surface along Vector if Orifice under other undercut                      '
        '============================================================================================================
        Dim VectorOriginalDepth As Double = 0


        'Get Undercut Height
        Dim UCHeight As Double = GetUndercutHeight(UCData)

        ' Free1 holds the parent cavity's GUID; a blank value means the undercut is not nested
        ' under another cavity.
        If Not UCData.Free1.Trim = "" Then
            Dim ParentCavity As VESTReadCavityData985.Extensions.classes.CavityData = GetCavity(oApp, oPartDoc, UCData.Free1)
            If Not ParentCavity Is Nothing Then
                ' The comparison ignores case, so a parent typed "dh" is also skipped and
                ' contributes no depth.
                If Not ParentCavity.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then        ' added for kit case to maintain top level undercut offset distance for orifice bottom cavity
                    If ParentCavity.IsSunCavity Then

                        ' For a sun parent, the parent depth is the stored total depth minus the
                        ' depth of its LS circle. For example, Free3 "25" with an LS circle depth
                        ' of 5 gives 20. Free3 overrides LSDepth whenever it is filled in.
                        If String.IsNullOrEmpty(ParentCavity.Free3) Then ' s3p file is not available
                            VectorOriginalDepth = CType(ParentCavity.LSDepth, Double) - ParentCavity.GetCircleDepth(CType(ParentCavity.LSCircleNumber, Short))
                        Else
                            VectorOriginalDepth = CType(ParentCavity.Free3, Double) - ParentCavity.GetCircleDepth(CType(ParentCavity.LSCircleNumber, Short))
                        End If

                    Else
                        ' A parent that is not a sun cavity contributes its circle-0 depth
                        ' directly.
                        VectorOriginalDepth = CType(ParentCavity.Circle0Depth, Double)
                    End If
                End If
                ParentCavity = Nothing
            End If
        End If

        'Undercut depth from Surface finally as below. this situation is now same as if there is no undercut or orifice under undercut on top
        GetUnderFullDepthFromSurface = UCDepth + UCHeight + VectorOriginalDepth
    End Function

    ''' <summary>
    ''' Resolves a cavity by GUID through a fresh LayoutVariables instance. The result is Nothing
    ''' unless the cavity is found and PrepareCavityForRead succeeds, so callers must test for
    ''' Nothing.
    ''' </summary>
    Private Function GetCavity(oApp As SolidWorks.Interop.sldworks.SldWorks, oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oParentCavityID As String) As VESTReadCavityData985.Extensions.classes.CavityData

        Dim oTempCavityData As VESTReadCavityData985.Extensions.classes.CavityData = New VESTReadCavityData985.Extensions.classes.LayoutVariables(oApp, oPartDoc).GetCavityDataWithGUID(oApp, oPartDoc, oParentCavityID)
        If Not oTempCavityData Is Nothing AndAlso oTempCavityData.PrepareCavityForRead Then
            GetCavity = oTempCavityData
        End If

        oTempCavityData = Nothing
    End Function

    ''' <summary>
    ''' Turns a parameter token such as "$DIA", or a text mixing several tokens, into display text
    ''' for a table cell. IsDiaColumn and IsDepthColumn decide what "$STEP0" resolves to. Diameter
    ''' is ByRef and is trimmed and uppercased in place, so the caller's string changes too.
    ''' </summary>
    Private Function GetUndercutDimValuesFromMultipleParameter(InvAppObj As SolidWorks.Interop.sldworks.SldWorks, PartDocumentObj As SolidWorks.Interop.sldworks.ModelDoc2, ByRef Diameter As String, ByRef oCavityData As VESTReadCavityData985.Extensions.classes.CavityData, IsDiaColumn As Boolean, IsDepthColumn As Boolean, DecimalValue As Short, LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, Optional ByRef TrailingZero As Short = 0, Optional FormattedString As String = "####0.000") As String
        Dim i As Short = 0
        Dim Str As String = String.Empty
        Dim TempStr As String = String.Empty

        ' Uppercasing lets every token comparison below match whatever case the user typed.
        Diameter = Trim(UCase(Diameter))
        If Diameter = "" Then
            GetUndercutDimValuesFromMultipleParameter = ""

        ElseIf (Diameter = "$DIA" Or Diameter = "$STEP0") And IsDiaColumn Then
            GetUndercutDimValuesFromMultipleParameter = GetUnderCutDimValues(InvAppObj, PartDocumentObj, Diameter, oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)

        ElseIf (Diameter = "$DEPTH" Or Diameter = "$STEP0") And IsDepthColumn Then
            GetUndercutDimValuesFromMultipleParameter = GetUnderCutDimValues(InvAppObj, PartDocumentObj, Diameter, oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)

        ElseIf Diameter = "$STEP0" And Not IsDiaColumn And Not IsDepthColumn Then
            GetUndercutDimValuesFromMultipleParameter = Diameter

        ElseIf Diameter = "$Height" Then
            GetUndercutDimValuesFromMultipleParameter = GetUndercutHeight(oCavityData)

        ElseIf Diameter = "$OFFSET" Then
            GetUndercutDimValuesFromMultipleParameter = GetUnderOffset(oCavityData, LengthUnit)

        ElseIf InStr(Diameter, "$DIA") > 0 Or InStr(Diameter, "$HEIGHT") > 0 Or InStr(Diameter, "$DEPTH") > 0 Or InStr(Diameter, "$STEP0") > 0 Or InStr(Diameter, "$OFFSET") > 0 Then

            TempStr = ""

            ' The piece before the first "$" holds no token; for text starting with "$" that piece
            ' is empty.
            Dim S() As String = Diameter.Split(CChar("$"))
            For i = LBound(S) To UBound(S)
                Dim s1 As String = S(i)

                If InStr(s1, "DIA") > 0 Then
                    If TempStr.Trim = "" Then
                        TempStr = s1.Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        TempStr = TempStr & s1.Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If
                ElseIf InStr(s1, "HEIGHT") > 0 Then
                    If TempStr.Trim = "" Then
                        TempStr = s1.Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData, False, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        TempStr = TempStr & s1.Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData, False, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If
                ElseIf InStr(s1, "DEPTH") > 0 Then
                    If TempStr.Trim = "" Then
                        TempStr = s1.Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        TempStr = TempStr & s1.Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If

                ElseIf InStr(s1, "OFFSET") > 0 Then
                    If TempStr.Trim = "" Then
                        TempStr = s1.Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        TempStr = TempStr & s1.Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If


                ElseIf InStr(s1, "STEP0") > 0 Then
                    ' Inside composite text STEP0 follows the same column rule as the single
                    ' "$STEP0" token. Outside a diameter or depth column it is put back as plain
                    ' "STEP0".
                    Dim S0 As String
                    If IsDiaColumn Then
                        S0 = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
                    ElseIf IsDepthColumn Then
                        S0 = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
                    Else
                        S0 = "STEP0"
                    End If

                    If TempStr.Trim = "" Then
                        TempStr = s1.Replace("STEP0", S0)
                    Else
                        TempStr = TempStr + s1.Replace("STEP0", S0)
                    End If

                Else
                    TempStr = s1

                End If
            Next
            ' If the pieces produced only blank text, the uppercased input is returned unchanged.
            If TempStr.Trim = "" Then
                GetUndercutDimValuesFromMultipleParameter = Diameter
            Else
                GetUndercutDimValuesFromMultipleParameter = TempStr
            End If


        Else
            ' Text with no recognised token is returned as typed, after trimming and uppercasing.
            GetUndercutDimValuesFromMultipleParameter = Diameter
        End If

    End Function

    Private Function GetUndercutHeight(UCData As VESTReadCavityData985.Extensions.classes.CavityData) As Double

        ' The undercut height is kept in the Circle0Angle field, so this reads that field rather
        ' than an angle.
        Return EvaluateToDoubleT(UCData.Circle0Angle)


    End Function

    Private Function GetUndercutDepth(UCData As VESTReadCavityData985.Extensions.classes.CavityData) As Double
        Return EvaluateToDoubleT(UCData.Circle0Depth)
    End Function

    ''' <summary>
    ''' Returns the undercut's center offset in the given length unit. A virtual cavity takes it
    ''' from Free5. Otherwise the offset is read from the profile sketch dimension named in the
    ''' cavity's Centeroffset attribute. The result is 0 when nothing can be read.
    ''' </summary>
    Public Function GetUnderOffset(UCData As VESTReadCavityData985.Extensions.classes.CavityData, LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As Double
        Dim SubFeature As SolidWorks.Interop.sldworks.Feature
        Dim Sketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim Attribute As SolidWorks.Interop.sldworks.Attribute
        Dim Desc As String = ""
        Dim Pos As Short = 0
        Dim Str1 As String = ""
        Dim Diameter As Object
        Dim DiaVal As Double

        Dim oUtility As New VESTReadCavityData985.Extensions.classes.Utility

        ' The cavity feature's first sub-feature is expected to be its sketch and the second its
        ' attribute. If the second sub-feature is anything other than an attribute, the function
        ' exits and returns 0.
        SubFeature = UCData.swFeature.GetFirstSubFeature()
        Sketch = SubFeature.GetSpecificFeature2
        SubFeature = SubFeature.GetNextSubFeature()
        If Not SubFeature Is Nothing Then
            If Not SubFeature.GetTypeName = "Attribute" Then Exit Function
            Attribute = SubFeature.GetSpecificFeature2
        End If

        ' A virtual cavity has no profile, so the offset comes from Free5.
        If UCData.IsVirtual Then
            ' Cavity is being created by VEST.  It has no profile to read the center offset from, so it must
            ' be read from free5 dimension.
            DiaVal = UCData.Free5
            GetUnderOffset = DiaVal
        Else
            ' The attribute value has the form "dimensionName;savedOffset". The part before ";"
            ' names the sketch dimension and the part after is the offset saved when the cavity
            ' was made.
            Desc = Trim(Attribute.GetParameter("Centeroffset").GetStringValue())

            If Desc <> "" Then
                ' is SelectionSketch not equal to nothing then read for UCData other wise no need to read
                If Desc <> "" And Len(Desc) > 1 Then
                    Pos = InStr(1, Desc, ";")
                    Str1 = Right(Desc, Len(Desc) - Pos)  ' get real saved offset distance value which is further used to compare its 2nd half equal or not to gather dim.name for x coor
                    Desc = Left(Desc, Pos - 1)   ' get dim.name for x coordinate

                    ' GetSelectionSketch replaces Sketch with the cavity's profile sketch. If no
                    ' profile is found, DiaVal stays 0.
                    If Desc <> "" AndAlso GetSelectionSketch(UCData, Sketch) Then
                        ' GetSystemValue3 returns an array of values for the requested
                        ' configuration, so only element 0 is used below, after conversion out of
                        ' internal units.
                        Diameter = CType(CType(Sketch, SolidWorks.Interop.sldworks.Feature).Parameter(Desc), SolidWorks.Interop.sldworks.Dimension).GetSystemValue3(SolidWorks.Interop.swconst.swInConfigurationOpts_e.swThisConfiguration, "")

                        ' return offset distance here.
                        If Math.Abs((2 * oUtility.GetValueFromInternalUnit(Diameter(0), LengthUnit)) - EvaluateToDoubleT(Str1)) < 0.0001 Then
                            DiaVal = CDbl(Str1)
                        Else
                            DiaVal = oUtility.GetValueFromInternalUnit(Diameter(0), LengthUnit)   'Diameter(0) is offset distance from center point to arc start 
                        End If
                    End If
                End If
            End If
            GetUnderOffset = DiaVal

        End If

    End Function


    ''' <summary>
    ''' Looks up to two levels of parents of the cavity feature for a ProfileFeature whose first
    ''' sub-feature is an attribute named with the "Cavity-ID" prefix, with REFFEATUREID equal to
    ''' this cavity's ID. It returns True and sets oSketch at the first match. Otherwise it returns
    ''' False and leaves oSketch as passed in.
    ''' </summary>
    Public Function GetSelectionSketch(oCavity As VESTReadCavityData985.Extensions.classes.CavityData, ByRef oSketch As SolidWorks.Interop.sldworks.Sketch) As Boolean
        Dim oSubFeature As SolidWorks.Interop.sldworks.Feature
        Dim oAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter

        Dim iFeatureID As String = oCavity.CavityID
        ' DimName means "still searching"; setting it to False ends both loops at the first
        ' matching profile.
        Dim DimName As Boolean = True
        Dim CavityFeaturePrefix As String = "Cavity-ID"
        Dim Str1 As String

        Dim Objs As Object = oCavity.swFeature.GetParents()
        Dim feat As SolidWorks.Interop.sldworks.Feature
        DimName = True

        If Not IsNothing(Objs) Then
            Dim j As Object = LBound(Objs)
            While j <= UBound(Objs) And DimName
                Dim k As Short
                Dim Feats As Object = CType(Objs(j), SolidWorks.Interop.sldworks.Feature).GetParents()
                If Not IsNothing(Feats) Then
                    k = LBound(Feats)
                    While k <= UBound(Feats) And DimName
                        feat = Feats(k)
                        If feat.GetTypeName = "ProfileFeature" Then
                            oSubFeature = feat.GetFirstSubFeature()

                            If Not oSubFeature Is Nothing Then

                                oAttribute = oSubFeature.GetSpecificFeature2

                                If Not oAttribute Is Nothing Then

                                    oParameter = oAttribute.GetParameter("REFFEATUREID")

                                    If Not oParameter Is Nothing Then
                                        ' "Cavity-ID" is 9 characters long, so this takes exactly
                                        ' the prefix of the sub-feature's name.
                                        Str1 = Left(oSubFeature.Name, 9)
                                        'Checking the cavity feature
                                        If oParameter.GetStringValue = iFeatureID And Str1 = CavityFeaturePrefix Then
                                            DimName = False
                                            oSketch = feat.GetSpecificFeature2
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        k += 1
                    End While
                End If
                j += 1
            End While
        End If


        If DimName Then
            GetSelectionSketch = False
        Else
            GetSelectionSketch = True
        End If
        oAttribute = Nothing
        oParameter = Nothing
        oSubFeature = Nothing
    End Function


    ''' <summary>
    ''' Converts a stored dimension string to a number. An empty string gives 0, plain numbers are
    ''' parsed directly, "1-1/2" gives 1 + 1/2 = 1.5, and "3/4" gives 0.75.
    ''' </summary>
    Function EvaluateToDoubleT(ByVal CDia As String) As Double
        Dim TempArr() As String
        Dim Num As String
        Dim Den As String




        Select Case CDia
            Case Is = ""
                EvaluateToDoubleT = 0

            Case Else

                ' Signed values such as "-0.5" are numeric and are parsed here, so the "-" split
                ' below applies only to mixed fractions.
                If IsNumeric(CDia) Then
                    EvaluateToDoubleT = CDbl(CDia)
                ElseIf Not IsNumeric(CDia) Then
                    TempArr = Split(CDia, "-")


                    ' Exactly one "-" means a whole part followed by a fraction.
                    If UBound(TempArr) = 1 Then
                        Dim Wh As String = TempArr(0)
                        TempArr = Split(TempArr(1), "/")
                        Num = TempArr(0)
                        Den = TempArr(1)
                        EvaluateToDoubleT = CDbl(Wh) + CDbl(Num) / CDbl(Den)
                    Else
                        TempArr = Split(CDia, "/")
                        Num = TempArr(0)
                        Den = TempArr(1)
                        EvaluateToDoubleT = CDbl(Num) / CDbl(Den)
                    End If
                End If
        End Select
        Return EvaluateToDoubleT


    End Function

    ''' <summary>
    ''' Fills NetFlow, NetType and NetName from the bottom port of the orifice's parent cavity,
    ''' found through the GUID in Free1. The ByRef outputs are left untouched when the orifice or
    ''' its parent is missing.
    ''' </summary>
    Public Sub GetOrificeParentCavBottomPortInfo(ByVal swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal swModel As SolidWorks.Interop.sldworks.ModelDoc2, ByVal OrificeCavData As VESTReadCavityData985.Extensions.classes.CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        Dim ParentCavityId As String
        Dim ParentCavData As VESTReadCavityData985.Extensions.classes.CavityData
        If Not OrificeCavData Is Nothing Then
            ParentCavityId = OrificeCavData.Free1

            If Not ParentCavityId.Trim = "" Then
                ParentCavData = New VESTReadCavityData985.Extensions.classes.LayoutVariables(Nothing, Nothing).GetCavityDataWithGUID(swApp, swModel, ParentCavityId)
                If Not ParentCavData Is Nothing Then
                    GetBottomPortInfo(ParentCavData, NetFlow, NetType, NetName)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For a non-CV cavity the bottom port is taken to be port 1. For a CV cavity it is the first
    ''' port whose diameter evaluates to 0, and an empty diameter string also counts as 0. If no CV
    ''' port has a zero diameter, the outputs are left unchanged.
    ''' </summary>
    Private Sub GetBottomPortInfo(ByVal Cavity As VESTReadCavityData985.Extensions.classes.CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        Dim i As Integer
        Dim iPorts As Integer

        ' UCaseN is applied before the comparison, so "cv" and "CV" both take the CV branch.
        If Not UCaseN(Cavity.CavityType) = "CV" Then
            NetFlow = Cavity.GetPortFlow(1)
            NetType = Cavity.GetPortType(1)
            NetName = Cavity.GetPortNetName(1)
        Else
            iPorts = CInt(Cavity.NumberOfPorts)
            For i = 1 To iPorts
                Dim PortDia As Double = EvaluateToDoubleT(Cavity.GetPortDiameter(CShort(i)))
                If PortDia = 0 Then
                    NetFlow = Cavity.GetPortFlow(CShort(i))
                    NetType = Cavity.GetPortType(CShort(i))
                    NetName = Cavity.GetPortNetName(CShort(i))
                    Exit For
                End If

            Next i
        End If
    End Sub

    'function to check Mold Base Settings Browser tab Exists or not in solidworks
    Public Function IsMDToolsBrowserTabExists(ByVal ProductName As String, ByVal swModel As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean
        ' Compares ProductName with each FeatureManager tab title, ignoring case. Any exception
        ' while reading the tabs is swallowed, and the function then returns False.
        If swModel Is Nothing Or ProductName Is Nothing Then
            IsMDToolsBrowserTabExists = False
        Else
            Try
                Dim ModelViewMana As SolidWorks.Interop.sldworks.ModelViewManager = swModel.ModelViewManager
                Dim Arr() As Object = ModelViewMana.GetFeatureManagerTabs
                Dim TabCount As Integer = UBound(Arr) + 1
                For i = 0 To UBound(Arr)
                    If ProductName.ToUpperInvariant = Arr(i).ToString.ToUpperInvariant Then
                        Return True
                    End If
                Next
            Catch ex As Exception
            End Try
            Return False
        End If
    End Function

    ''' <summary>
    ''' Changes the decimal mark to the current culture's separator, but only when the text holds
    ''' exactly one kind of mark. For example, "1.5" under a "," culture becomes "1,5", while
    ''' "1,234.5" holds both marks and is returned as is. Nothing gives an empty string.
    ''' </summary>
    Friend Function ConvertToCurrentDecimalSeperator(ByVal InputStr As String) As String
        If InputStr Is Nothing Then Return String.Empty

        If InputStr.Contains(".") Xor (InputStr.Contains(",")) Then
            If InputStr.Contains(".") And Not System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                InputStr = InputStr.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If
            If InputStr.Contains(",") And Not System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                InputStr = InputStr.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If
            Return InputStr
        Else
            Return InputStr
        End If
    End Function
#End Region


#Region "isDocumentAttributeSetExist"
    '''<summary>
    ''' check whether a Part/Component Definition Attribute Set Exists or not - If exists return true otherwise false.
    '''</summary>
    Public Function isPartComponentDefAttributeSetExist(ByVal oModel As SolidWorks.Interop.sldworks.ModelDoc2, _
                                                        ByVal AttributeSetName As String) As Boolean

        'return false if some error to continue with old system since for this error we cannot perform any job
        Try

            'Check whether attribute set exist with proper name or not
            If Not CType(CType(oModel, Object).FeatureByName(AttributeSetName), SolidWorks.Interop.sldworks.Feature) Is Nothing Then
                ' FeatureByName is called late-bound through Object, so a missing method or COM
                ' failure raises an exception and lands in the Catch, returning False.
                isPartComponentDefAttributeSetExist = True
            Else
                isPartComponentDefAttributeSetExist = False
            End If

        Catch ex As Exception
            isPartComponentDefAttributeSetExist = False
        End Try

    End Function

    ''' <summary>
    ''' Returns True and sets AttributeValue when the named attribute set has a parameter named
    ''' ATTBName. AttributeValue is written only on success, and any error gives False.
    ''' </summary>
    Public Function isPartComponentDefAttributeExist(ByVal oModel As SolidWorks.Interop.sldworks.ModelDoc2, _
                                                     ByVal AttributeSetName As String, _
                                                     ByVal ATTBName As String, _
                                                     ByRef AttributeValue As String) As Boolean

        Dim oParameter As SolidWorks.Interop.sldworks.Parameter
        'return false if some error to continue with old system since for this error we cannot perform any job

        Try

            'Find Attribute Set exist with proper name - if yes then find parameter object with given name.
            Dim oCorePocketFeat As SolidWorks.Interop.sldworks.Feature = CType(oModel, Object).FeatureByName(AttributeSetName)
            ' When the set is missing, oParameter stays Nothing, so the check below returns False.
            If Not oCorePocketFeat Is Nothing Then
                oParameter = CType(oCorePocketFeat.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute).GetParameter(ATTBName)
            End If

            oCorePocketFeat = Nothing
            'If parameter object exist, then find value of parameter and set function value true..
            If Not oParameter Is Nothing Then
                AttributeValue = oParameter.GetStringValue
                isPartComponentDefAttributeExist = True
            Else
                isPartComponentDefAttributeExist = False
            End If

            'If some error return false value of function..
        Catch ex As Exception
            isPartComponentDefAttributeExist = False
        End Try

    End Function

    ''' <summary>
    ''' Check whether a Document Attribute Set Exists or not - If exists return true otherwise false.
    ''' </summary>
    ''' <param name="oDrawingDoc"></param>
    ''' <param name="AttributeSetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isDrawingAttributeSetExist(ByVal oDrawingDoc As SolidWorks.Interop.sldworks.DrawingDoc, _
                                                        ByVal AttributeSetName As String) As Boolean
        ' The drawing is used through its ModelDoc2 interface so that FeatureByName can be called
        ' the same way as for parts.
        Dim oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2 = oDrawingDoc
        'return false if some error to continue with old system since for this error we cannot perform any job
        Try

            'Check whether attribute set exist with proper name or not
            If Not CType(CType(oPartDoc, Object).FeatureByName(AttributeSetName), SolidWorks.Interop.sldworks.Feature) Is Nothing Then
                isDrawingAttributeSetExist = True
            Else
                isDrawingAttributeSetExist = False
            End If

        Catch ex As Exception
            isDrawingAttributeSetExist = False
        End Try

    End Function

#End Region

End Module
