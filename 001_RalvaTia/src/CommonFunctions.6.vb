' Provides shared helpers that tag a part or cavity feature with a named string attribute, and
' that turn a dimension template holding tokens such as $DIA, $DEPTH, $WIDTH, $HEIGHT, $OFFSET or
' $STEP0 into display text for slot and undercut cavities. The two dimension functions share one
' pattern: upper-case and trim the template, return it unchanged when no token applies, split off
' "&"-separated prefix and suffix text, replace the single token with a rounded measured value
' from the CavityData, then rejoin the prefix and suffix. When the multi-parameter flag is set,
' the slot path hands the token part to a splitter that resolves each "$" token by calling
' GetSlotDimValues again with that flag cleared. The undercut path calls its own multi-parameter
' helper, which is not defined among these methods.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports RalvaTia.Classes
Imports VESTDatabaseutility985
Imports VESTReadCavityData985
Imports VESTReadCavityData985.Extensions.classes
Imports VESTCavityGraphics985.clsCreateCylinder985
Imports VESTLockCheck985.Classes
Imports VESTColorCavity985
Imports VESTCavityGraphics985
Imports VESTCreateSlot985.Utility
Imports RalvaTia.Forms

Partial Public Module CommonFunctions

    ''' <summary>
    ''' Writes ATTBValue into the ATTBName parameter of the model-level attribute named
    ''' ATTB_SET_VESTMDTOOLSVIRTUALPART, creating the attribute definition, the parameter or the
    ''' instance as needed so the value always ends up set in the current configuration only.
    ''' </summary>
    Public Sub SetVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, _
      ByVal ATTBName As String, ByVal ATTBVaule As String)
        Dim FirstFeat As Feature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
        Dim Attribute As Attribute
        Dim AttributeParam As Parameter
        Dim AttributeDef As AttributeDef

        ' No feature with the attribute's name exists yet, so an instance has to be created from a
        ' definition first.
        If FirstFeat Is Nothing Then
            AttributeDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            ' A first CreateInstance5 is tried before any parameter is added; a Nothing result is
            ' the signal that the definition still needs the parameter and a Register call before
            ' an instance can be made.
            Attribute = AttributeDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, _
                 1, swInConfigurationOpts_e.swThisConfiguration)
            'Attribute not found, adding the parameter
            If Attribute Is Nothing Then
                AttributeDef.AddParameter(ATTBName, _
                        swParamType_e.swParamTypeInteger, 0, 0)
                AttributeDef.Register()
                Attribute = AttributeDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, _
                 1, swInConfigurationOpts_e.swThisConfiguration)
                AttributeParam = Attribute.GetParameter(ATTBName)
                AttributeParam.SetStringValue2(ATTBVaule, _
                 swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                AttributeParam = Attribute.GetParameter(ATTBName)
                ' An existing instance without the requested parameter cannot gain one, so it is
                ' deleted and rebuilt after the parameter is added to the definition and the
                ' definition is registered again.
                If AttributeParam Is Nothing Then
                    Attribute.Delete(True)

                    AttributeDef.AddParameter(ATTBName, _
                     swParamType_e.swParamTypeInteger, 0, 0)
                    AttributeDef.Register()
                    Attribute = AttributeDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, _
                         1, swInConfigurationOpts_e.swThisConfiguration)
                    AttributeParam = Attribute.GetParameter(ATTBName)
                End If

                AttributeParam.SetStringValue2(ATTBVaule, _
                 swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' The attribute already exists as a feature, so its parameter is written directly with
            ' no definition work.
            Attribute = FirstFeat.GetSpecificFeature2()
            AttributeParam = Attribute.GetParameter(ATTBName)
            AttributeParam.SetStringValue2(ATTBVaule, _
             swInConfigurationOpts_e.swThisConfiguration, "")
        End If
        FirstFeat = Nothing
        Attribute = Nothing
        AttributeParam = Nothing
        AttributeDef = Nothing
    End Sub

    ''' <summary>
    ''' Sets ATTBValue on the first attribute sub-feature of oFeature that exposes a parameter named
    ''' ATTBName, then stops, so attributes later in the sub-feature list are left untouched.
    ''' </summary>
    Public Sub SetVirtualCavAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal oFeature As Object, _
             ByVal ATTBName As String, ByVal ATTBVaule As String)
        Dim AttributeParam As Parameter
        Dim Attribute As Attribute
        ' Every failure is swallowed, so when no matching attribute is found or a COM call throws,
        ' the method simply returns without setting anything.
        Try
            Dim swSubFeat As Feature
            swSubFeat = oFeature.GetFirstSubFeature()
            While Not swSubFeat Is Nothing
                ' Type names are compared case-insensitively so that only attribute sub-features
                ' are inspected.
                If LCase(swSubFeat.GetTypeName) = LCase(swTnAttribute) Then
                    If Not swSubFeat Is Nothing Then
                        Attribute = swSubFeat.GetSpecificFeature2()
                        AttributeParam = Nothing
                        ' GetParameter may throw for an attribute that lacks the name; the inner
                        ' catch leaves AttributeParam as Nothing so the walk moves on to the next
                        ' sub-feature.
                        Try
                            AttributeParam = Attribute.GetParameter(ATTBName)
                        Catch ex As Exception

                        End Try
                        If Not AttributeParam Is Nothing Then
                            AttributeParam.SetStringValue2(ATTBVaule, _
                             swInConfigurationOpts_e.swThisConfiguration, "")
                            Exit While
                        End If
                    End If
                End If
                ' Advancing happens on every pass, including non-attribute sub-features, so the
                ' loop ends once GetNextSubFeature returns Nothing.
                swSubFeat = swSubFeat.GetNextSubFeature()
            End While
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Return the slot dimension after formatting in the string for the common dimension
    ''' </summary>
    Public Function GetSlotDimValues(ByVal PartDocumentObj As ModelDoc2, ByRef InValue As String, _
           ByRef oCavityData As CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, _
           ByVal IsMultiParameterSupported As Boolean, ByRef ShowTrailingZero As Int16, _
           ByVal Decimalvalue As Int16, Optional ByVal FormattedString As String = "####0.000") As String

        ' DimValue is only assigned inside the token branches below, so its value at the end
        ' depends on which token was found.
        Dim DimValue As String
        Dim sStr() As String
        Dim PrefixString As String = String.Empty
        Dim PostFixString As String = String.Empty
        Dim StrTemp As String

        ' InValue is ByRef, so the caller's string comes back upper-cased and trimmed, and later
        ' it may be reduced to the token part between the "&" separators.
        InValue = Trim(UCase(InValue))

        ' Templates that are empty or carry none of the four slot tokens are returned as they are,
        ' for example "N/A" stays "N/A".
        If InValue = "" Or (InStr(InValue, "$DEPTH") <= 0 And _
         InStr(InValue, "$DIA") <= 0 And InStr(InValue, "$WIDTH") <= 0 And InStr(InValue, "$STEP0") <= 0) Then
            Return InValue
        End If

        ' Counts distinct token kinds rather than occurrences: "$DIA X $DIA" gives 1, while "$DIA
        ' X $DEPTH" gives 2.
        Dim STEPCounter As Int16 = 0
        If InStr(InValue, "$DEPTH") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$DIA") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$WIDTH") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$STEP0") > 0 Then
            STEPCounter = STEPCounter + 1
        End If

        ' Without multi-parameter support only a single token kind can be substituted, so a
        ' template mixing two kinds is returned with its tokens unreplaced.
        If STEPCounter >= 2 And Not IsMultiParameterSupported Then
            Return InValue
        End If

        ' The limit of 3 yields at most prefix, token part and suffix; for example "R&$DIA&MM"
        ' gives prefix "R", token "$DIA" and suffix "MM", and any further "&" stays in the suffix.
        sStr = Split(InValue, "&", 3)
        ' With only two pieces, whichever piece holds a token is the value and the other piece
        ' becomes suffix or prefix; "$DIA&MM" puts "MM" after the value, while "R&$DIA" puts "R"
        ' before it.
        If UBound(sStr) = 1 Then
            If InStr(sStr(0), "$DEPTH") > 0 Or InStr(sStr(0), "$DIA") > 0 Or InStr(sStr(0), "$WIDTH") > 0 Or InStr(sStr(0), "$STEP0") > 0 Then
                InValue = sStr(0)
                PostFixString = sStr(1)
            Else
                InValue = sStr(1)
                PrefixString = sStr(0)
            End If
        Else
            If UBound(sStr) = 2 Then
                InValue = sStr(1)
                PrefixString = sStr(0)
                PostFixString = sStr(2)
            End If
        End If


        ' $STEP0 takes its meaning from the column: the first circle's diameter in a diameter
        ' column and its depth in a depth column; in any other column the text is kept as is.
        If InStr(InValue, "$STEP") > 0 Then
            If (IsDiaColumn Or IsDepthColumn) And Not IsMultiParameterSupported Then
                If IsDiaColumn Then
                    ' When ShowTrailingZero is 1 the rounded value is padded by FormattedString,
                    ' so 5.2468 with two decimals rounds to 5.25 and prints "5.250"; otherwise the
                    ' implicit conversion gives "5.25", and 5.2 would give "5.2".
                    If ShowTrailingZero = 1 Then
                        StrTemp = Format(Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString)
                    Else
                        StrTemp = Math.Round(oCavityData.GetCircleDia(0), Decimalvalue)
                    End If
                    DimValue = InValue.Replace("$STEP0", StrTemp)
                Else
                    If ShowTrailingZero = 1 Then
                        StrTemp = Format(Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue), FormattedString)
                    Else
                        StrTemp = Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue)
                    End If
                    DimValue = InValue.Replace("$STEP0", StrTemp)
                End If
            Else
                DimValue = InValue
            End If
        End If

        ' If multiparameter supported for dimension
        If IsMultiParameterSupported Then
            DimValue = GetSlotDimValuesFromMultipleParameter(PartDocumentObj, InValue, oCavityData, _
             IsDiaColumn, IsDepthColumn, Decimalvalue, ShowTrailingZero, FormattedString)
        Else
            ' Only the first matching token kind is replaced, checked in the order depth,
            ' diameter, width, since the single-kind rule above means at most one is present.
            If InStr(InValue, "$DEPTH") > 0 Then
                If ShowTrailingZero = 1 Then
                    StrTemp = Format(Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue)
                End If
                DimValue = InValue.Replace("$DEPTH", StrTemp)
            ElseIf InStr(InValue, "$DIA") > 0 Then
                If ShowTrailingZero = 1 Then
                    StrTemp = Format(Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(oCavityData.GetCircleDia(0), Decimalvalue)
                End If
                DimValue = InValue.Replace("$DIA", StrTemp)
            ElseIf InStr(InValue, "$WIDTH") > 0 Then
                If ShowTrailingZero = 1 Then
                    ' Slot width is read as text from the cavity data and converted with CDbl
                    ' before rounding.
                    StrTemp = Format(Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue)
                End If
                DimValue = InValue.Replace("$WIDTH", StrTemp)
            End If
        End If
        ' The prefix and suffix removed by the "&" split are put back around the substituted
        ' value.
        If DimValue <> "" Then
            DimValue = PrefixString & DimValue & PostFixString
        End If

        Return DimValue
    End Function

    ''' <summary>
    ''' Resolves a multi-token slot template for GetSlotDimValues; exact single-token templates go
    ''' straight back through GetSlotDimValues with multi-parameter off, and mixed ones are split on
    ''' "$" and rebuilt token by token.
    ''' </summary>
    Private Function GetSlotDimValuesFromMultipleParameter(ByVal PartDocumentObj As ModelDoc2, _
             ByRef Diameter As String, ByRef oCavityData As CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, _
             ByVal DecimalValue As Int16, Optional ByVal TrailingZero As Int16 = 0, Optional ByVal FormattedString As String = "####0.000") As String

        Dim tempDiameter As String = String.Empty
        Dim ArrayValue As String = String.Empty
        Dim STEPVALUE As String

        Diameter = Trim(UCase(Diameter))

        ' The slot branches below apply only to cavities whose CavityType is SLOT.
        If oCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Then
            If Diameter = "" Then
                Return ""
            ElseIf (Diameter = "$DIA" Or Diameter = "$STEP0") And IsDiaColumn Then
                Return GetSlotDimValues(PartDocumentObj, Diameter, oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString)
            ElseIf (Diameter = "$DEPTH" Or Diameter = "$STEP0") And IsDiaColumn Then
                Return GetSlotDimValues(PartDocumentObj, Diameter, oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString)
            ElseIf Diameter = "$STEP0" And Not IsDiaColumn And Not IsDepthColumn Then
                Return Diameter
            ElseIf Diameter = "$WIDTH" Then
                Return GetSlotDimValues(PartDocumentObj, Diameter, oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString)
            ElseIf InStr(Diameter, "$DIA") > 0 Or InStr(Diameter, "$WIDTH") > 0 Or InStr(Diameter, "$DEPTH") > 0 Or InStr(Diameter, "$STEP0") > 0 Then
                Dim tempVal As String = ""
                ' Splitting on "$" leaves each token at the start of its piece: "$DIA X $DEPTH"
                ' becomes "", "DIA X " and "DEPTH", and the leading empty piece falls to the final
                ' Else.
                Dim sStr() As String = Diameter.Split(CChar("$"))
                For CounrValue As Int16 = LBound(sStr) To UBound(sStr)
                    Dim TempParam As String = sStr(CounrValue)
                    ' Each piece has its token name replaced by a single-token GetSlotDimValues
                    ' result and is appended to tempVal, so with a 10 mm diameter and 5 mm depth
                    ' under trailing zeros the example gives "10.000 X 5.000".
                    If InStr(TempParam, "DIA") > 0 Then
                        If tempVal.Trim = "" Then
                            tempVal = TempParam.Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                        Else
                            tempVal = tempVal & TempParam.Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                        End If
                    ElseIf InStr(TempParam, "WIDTH") > 0 Then
                        If tempVal.Trim = "" Then
                            tempVal = TempParam.Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                        Else
                            tempVal = tempVal & TempParam.Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                        End If
                    ElseIf InStr(TempParam, "DEPTH") > 0 Then
                        If tempVal.Trim = "" Then
                            tempVal = TempParam.Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                        Else
                            tempVal = tempVal & TempParam.Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                        End If
                    ElseIf InStr(TempParam, "STEP0") > 0 Then
                        ' In a mixed template $STEP0 follows the column kind, reusing the diameter
                        ' or depth lookup; elsewhere it is printed as the literal text STEP0.
                        If IsDiaColumn Then
                            STEPVALUE = GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString)
                        ElseIf IsDepthColumn Then
                            STEPVALUE = GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString)
                        Else
                            STEPVALUE = "STEP0"
                        End If

                        If tempVal.Trim = "" Then
                            tempVal = TempParam.Replace("STEP0", STEPVALUE)
                        Else
                            tempVal = tempVal & TempParam.Replace("STEP0", STEPVALUE)
                        End If
                    Else
                        tempVal = TempParam
                    End If
                Next
                ' When no piece produced text, the upper-cased template is returned instead of an
                ' empty string.
                If tempVal.Trim = "" Then
                    Return Diameter
                Else
                    Return tempVal
                End If
            Else
                Return Diameter
            End If
        End If

    End Function

    ''' <summary>
    ''' The slot width is stored in the cavity data's Circle0Angle field; it is returned trimmed as
    ''' text for the caller to convert.
    ''' </summary>
    Private Function GetSlotWidth(ByVal PartDocumentObj As ModelDoc2, ByVal oCavityData As CavityData) As String
        Return Trim(oCavityData.Circle0Angle)
    End Function

    ''' <summary>
    ''' Undercut counterpart of GetSlotDimValues that follows the same prefix/suffix and
    ''' single-token rules, but recognises $HEIGHT and $OFFSET in place of $WIDTH and needs the
    ''' application object and length unit for depth and offset.
    ''' </summary>
    Public Function GetUnderCutDimValues(ByVal AppObj As SldWorks, ByVal PartDocumentObj As ModelDoc2, ByRef InValue As String, _
            ByRef oCavityData As CavityData, ByVal IsDiaColumn As Boolean, _
            ByVal IsDepthColumn As Boolean, ByVal IsMultiParameterSupported As Boolean, _
            ByRef ShowTrailingZero As Int16, ByVal Decimalvalue As Int16, _
            ByVal LengthUnit As swLengthUnit_e, Optional ByVal FormattedString As String = "####0.000") As String

        Dim DimValue As String
        Dim sStr() As String
        Dim PrefixString As String = String.Empty
        Dim PostFixString As String = String.Empty
        Dim StrTemp As String

        InValue = Trim(UCase(InValue))

        ' Undercut templates are passed through unchanged unless they contain at least one of the
        ' five undercut tokens.
        If InValue = "" Or (InStr(InValue, "$DEPTH") <= 0 And _
         InStr(InValue, "$DIA") <= 0 And InStr(InValue, "$HEIGHT") <= 0 And InStr(InValue, "$STEP0") <= 0 _
         And InStr(InValue, "$OFFSET") <= 0) Then
            Return InValue
        End If

        Dim STEPCounter As Int16 = 0
        If InStr(InValue, "$DEPTH") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$DIA") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$HEIGHT") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$OFFSET") > 0 Then
            STEPCounter = STEPCounter + 1
        End If
        If InStr(InValue, "$STEP0") > 0 Then
            STEPCounter = STEPCounter + 1
        End If


        ' As for slots, two or more distinct token kinds are only substituted in multi-parameter
        ' mode.
        If STEPCounter >= 2 And Not IsMultiParameterSupported Then
            Return InValue
        End If

        ' Same three-way "&" split as the slot version, with $HEIGHT and $OFFSET also marking the
        ' token piece.
        sStr = Split(InValue, "&", 3)
        If UBound(sStr) = 1 Then
            If InStr(sStr(0), "$DEPTH") > 0 Or InStr(sStr(0), "$DIA") > 0 Or InStr(sStr(0), "$HEIGHT") > 0 Or InStr(sStr(0), "$STEP0") > 0 Or InStr(sStr(0), "$OFFSET") > 0 Then
                InValue = sStr(0)
                PostFixString = sStr(1)
            Else
                InValue = sStr(1)
                PrefixString = sStr(0)
            End If
        Else
            If UBound(sStr) = 2 Then
                InValue = sStr(1)
                PrefixString = sStr(0)
                PostFixString = sStr(2)
            End If
        End If


        ' For undercuts, $STEP0 in a depth column uses GetUndercutDepth, not the full depth from
        ' the surface that the $DEPTH token uses.
        If InStr(InValue, "$STEP") > 0 Then
            If (IsDiaColumn Or IsDepthColumn) And Not IsMultiParameterSupported Then
                If IsDiaColumn Then
                    If ShowTrailingZero = 1 Then
                        StrTemp = Format(Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString)
                    Else
                        StrTemp = Math.Round(oCavityData.GetCircleDia(0), Decimalvalue)
                    End If
                    DimValue = InValue.Replace("$STEP0", StrTemp)
                Else
                    If ShowTrailingZero = 1 Then
                        StrTemp = Format(Math.Round(GetUndercutDepth(oCavityData), Decimalvalue), FormattedString)
                    Else
                        StrTemp = Math.Round(GetUndercutDepth(oCavityData), Decimalvalue)
                    End If
                    DimValue = InValue.Replace("$STEP0", StrTemp)
                End If
            Else
                DimValue = InValue
            End If
        End If

        ' If multiparameter supported for dimension
        If IsMultiParameterSupported Then
            ' Multi-parameter undercut templates are handed on with the length unit, so the offset
            ' can be computed in the caller's unit.
            DimValue = GetUndercutDimValuesFromMultipleParameter(AppObj, PartDocumentObj, InValue, oCavityData, _
             IsDiaColumn, IsDepthColumn, Decimalvalue, LengthUnit, ShowTrailingZero, FormattedString)
        Else
            ' $DEPTH is measured through GetUnderFullDepthFromSurface, which takes the application
            ' and part document, unlike the other tokens that read only the cavity data.
            If InStr(InValue, "$DEPTH") > 0 Then
                If ShowTrailingZero = 1 Then
                    StrTemp = Format(Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue)
                End If
                DimValue = InValue.Replace("$DEPTH", StrTemp)
            ElseIf InStr(InValue, "$DIA") > 0 Then
                If ShowTrailingZero = 1 Then
                    StrTemp = Format(Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(oCavityData.GetCircleDia(0), Decimalvalue)
                End If
                DimValue = InValue.Replace("$DIA", StrTemp)
            ElseIf InStr(InValue, "$HEIGHT") > 0 Then
                If ShowTrailingZero = 1 Then
                    StrTemp = Format(Math.Round(GetUndercutHeight(oCavityData), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(GetUndercutHeight(oCavityData), Decimalvalue)
                End If
                DimValue = InValue.Replace("$HEIGHT", StrTemp)
            ElseIf InStr(InValue, "$OFFSET") > 0 Then
                ' The offset is the only value here that depends on LengthUnit.
                If ShowTrailingZero = 1 Then
                    StrTemp = Format(Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue), FormattedString)
                Else
                    StrTemp = Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue)
                End If
                DimValue = InValue.Replace("$OFFSET", StrTemp)
            End If
        End If
        ' The stripped prefix and suffix are reattached around any non-empty result, for example
        ' "H=&$HEIGHT" becomes "H=" followed by the rounded height.
        If DimValue <> "" Then
            DimValue = PrefixString & DimValue & PostFixString
        End If

        Return DimValue
    End Function

End Module
