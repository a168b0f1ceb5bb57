' Helpers that work on parts in SolidWorks through attribute features stored under fixed names,
' and on cavity data read from the cavity library. One group maps a UC's depth range onto a port
' of its parent cavity. Another reads and checks net names and net/port type compatibility. A
' third parses pressure strings and converts them between the part's pressure unit and the unit a
' value was written in. The pressure converters depend on GetpartPressureUnit: when the unit
' attribute feature is missing, it falls back to psi or bar based on the database unit. The
' functions keep no shared state and read only their arguments and the active document.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTLockCheck985.LockCheck985
Imports VESTReadCavityData985.Extensions.classes
Imports VESTLocalization985

Partial Public Module CommonFunctions

    ''' <summary>
    ''' Function returns the Parent Port Index for a UC because it has been drawn always on the first Parent Port. For Manifold this is not the case.
    ''' Depending on the UC depth and height, we will find out on which port this UC should be reconnected.
    ''' </summary>
    Public Function GetParentCavityPortIndexForUC(ByVal ParentCavityData As VESTReadCavityData985.Extensions.classes.CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False) As Short
        ' The result stays -1 unless some branch picks a port, so callers must treat -1 as "no
        ' port found". That happens for an unknown cavity type, an empty port list, or no port
        ' whose depth range the UC touches.
        Dim oUtility As New VESTReadCavityData985.Extensions.classes.Utility
        Dim PortIndex As Short = -1
        Dim lCurrentPortIndex As Short
        Dim ldCVDepthWithRadius As Double, ldCVDepthWithRadiusAbove As Double
        ' Converts the depth and height to inches and rounds them to 6 decimals. This stops tiny
        ' floating-point leftovers from the unit conversion from pushing a value just outside a
        ' port band in the comparisons below.
        If ValueIsInInternalUnits = True Then
            'SC-012159-> U.C.is wrongly assigned if depth value has more decimal place value.
            UCDepth = System.Math.Round(oUtility.GetValueFromInternalUnit(UCDepth, swLengthUnit_e.swINCHES), 6)
            UCHeight = System.Math.Round(oUtility.GetValueFromInternalUnit(UCHeight, swLengthUnit_e.swINCHES), 6)
        End If
        ' Cavity types are compared without regard to case. Only "cv" cavities scan several ports.
        ' "port" and "DH" cavities can only give port 1.
        If ParentCavityData.CavityType.ToUpperInvariant() = "cv".ToUpperInvariant() Then
            'Get the ports depth and diameter
            For lCurrentPortIndex = 1 To CShort(ParentCavityData.NumberOfPorts)
                ' A port with a non-zero diameter is treated as a band from its depth minus its
                ' radius to its depth plus its radius. For example, depth 2 and diameter 0.5 give
                ' the band 1.75 to 2.25.
                If EvaluateToDoubleT(ParentCavityData.GetPortDiameter(lCurrentPortIndex)) <> 0 Then

                    ' RA-12999-> Bug Fixing for One of the UC is not copy & paste. Multiple UC mapped for one UCMOdule ID. & New UC is added instead of selecting one from a port where it is removed.
                    ' We get the port depth with radius value form cavity 
                    ldCVDepthWithRadius = CDbl(ParentCavityData.GetPortDepth(lCurrentPortIndex)) - (EvaluateToDoubleT(CStr(ParentCavityData.GetPortDiameter(lCurrentPortIndex) / 2)))
                    ldCVDepthWithRadiusAbove = CDbl(ParentCavityData.GetPortDepth(lCurrentPortIndex)) + (EvaluateToDoubleT(CStr(ParentCavityData.GetPortDiameter(lCurrentPortIndex) / 2)))
                    ' A port matches when the UC's top (UCDepth) or bottom (UCDepth + UCHeight)
                    ' falls inside the band. With the 1.75 to 2.25 band, a UC at depth 1.5 with
                    ' height 0.5 ends at 2.0 and matches. The first matching port wins, so port
                    ' order decides ties.
                    If (UCDepth >= ldCVDepthWithRadius And UCDepth <= ldCVDepthWithRadiusAbove) Or (UCDepth + UCHeight >= ldCVDepthWithRadius And UCDepth + UCHeight <= ldCVDepthWithRadiusAbove) Then
                        PortIndex = lCurrentPortIndex
                        Exit For
                    ElseIf (UCDepth <= ldCVDepthWithRadius And UCDepth + UCHeight >= ldCVDepthWithRadiusAbove) Then
                        PortIndex = lCurrentPortIndex
                        Exit For
                    End If
                Else
                    ' A port with zero diameter has no band. It matches when the UC starts at or
                    ' below the port depth, or when the UC's end goes past it. For example, port
                    ' depth 3 with UC depth 1 and height 2.5 gives an end of 3.5, so it matches.
                    Dim lPortLen As Double = CDbl(ParentCavityData.GetPortDepth(lCurrentPortIndex))
                    If lPortLen <= UCDepth Or UCDepth + UCHeight > lPortLen Then
                        PortIndex = lCurrentPortIndex
                        Exit For
                    End If
                End If
            Next
        ElseIf ParentCavityData.CavityType.ToUpperInvariant() = "port".ToUpperInvariant() Then
            ' A single-port cavity uses its insertion depth in the same start-or-end test as a
            ' zero-diameter port, and answers port 1 or -1.
            Dim InsertionDepth As Double = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
            If InsertionDepth <= UCDepth Or UCDepth + UCHeight > InsertionDepth Then
                PortIndex = 1
            End If
        ElseIf ParentCavityData.CavityType.ToUpperInvariant() = "DH".ToUpperInvariant() Then
            ' A "DH" cavity always maps to port 1, whatever the depth and height.
            PortIndex = 1
        End If


        Return PortIndex
    End Function
    ''' <summary>
    ''' Same port-matching rules as GetParentCavityPortIndexForUC. The only difference is that
    ''' internal values are converted into the caller's LengthUnit instead of always into inches, so
    ''' the UC values are compared against cavity depths in that unit.
    ''' </summary>
    Public Function GetParentCavityPortIndexForUCV1(ByVal ParentCavityData As VESTReadCavityData985.Extensions.classes.CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swINCHES) As Short
        Dim oUtility As New VESTReadCavityData985.Extensions.classes.Utility
        ' -1 is returned when no branch assigns a port.
        Dim PortIndex As Short = -1
        Dim lCurrentPortIndex As Short
        Dim ldCVDepthWithRadius As Double, ldCVDepthWithRadiusAbove As Double
        If ValueIsInInternalUnits = True Then
            'SC-012159-> U.C.is wrongly assigned if depth value has more decimal place value.
            UCDepth = System.Math.Round(oUtility.GetValueFromInternalUnit(UCDepth, LengthUnit), 6)
            UCHeight = System.Math.Round(oUtility.GetValueFromInternalUnit(UCHeight, LengthUnit), 6)
        End If
        If ParentCavityData.CavityType.ToUpperInvariant() = "cv".ToUpperInvariant() Then
            'Get the ports depth and diameter
            For lCurrentPortIndex = 1 To CShort(ParentCavityData.NumberOfPorts)
                If EvaluateToDoubleT(ParentCavityData.GetPortDiameter(lCurrentPortIndex)) <> 0 Then
                    ' RA-12999-> Bug Fixing for One of the UC is not copy & paste. Multiple UC mapped for one UCMOdule ID. & New UC is added instead of selecting one from a port where it is removed.
                    ' We get the port depth with radius value form cavity 
                    ldCVDepthWithRadius = CDbl(ParentCavityData.GetPortDepth(lCurrentPortIndex)) - (EvaluateToDoubleT(CStr(ParentCavityData.GetPortDiameter(lCurrentPortIndex) / 2)))
                    ldCVDepthWithRadiusAbove = CDbl(ParentCavityData.GetPortDepth(lCurrentPortIndex)) + (EvaluateToDoubleT(CStr(ParentCavityData.GetPortDiameter(lCurrentPortIndex) / 2)))
                    ' The first port whose band holds either end of the UC is returned, and the
                    ' loop stops there.
                    If (UCDepth >= ldCVDepthWithRadius And UCDepth <= ldCVDepthWithRadiusAbove) Or (UCDepth + UCHeight >= ldCVDepthWithRadius And UCDepth + UCHeight <= ldCVDepthWithRadiusAbove) Then
                        PortIndex = lCurrentPortIndex
                        Exit For
                    ElseIf (UCDepth <= ldCVDepthWithRadius And UCDepth + UCHeight >= ldCVDepthWithRadiusAbove) Then
                        PortIndex = lCurrentPortIndex
                        Exit For
                    End If
                Else
                    Dim lPortLen As Double = CDbl(ParentCavityData.GetPortDepth(lCurrentPortIndex))
                    ' A zero-diameter port is matched by plain depth, the same way as in the
                    ' inch-only version.
                    If lPortLen <= UCDepth Or UCDepth + UCHeight > lPortLen Then
                        PortIndex = lCurrentPortIndex
                        Exit For
                    End If
                End If
            Next
        ElseIf ParentCavityData.CavityType.ToUpperInvariant() = "port".ToUpperInvariant() Then
            Dim InsertionDepth As Double = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
            If InsertionDepth <= UCDepth Or UCDepth + UCHeight > InsertionDepth Then
                PortIndex = 1
            End If
        ElseIf ParentCavityData.CavityType.ToUpperInvariant() = "DH".ToUpperInvariant() Then
            ' "DH" cavities need no depth test and always answer port 1.
            PortIndex = 1
        End If


        Return PortIndex
    End Function
    ''' <summary>
    ''' Returns 180 only when both Beta and Alpha are strictly greater than zero, and 0 otherwise.
    ''' For example, Alpha 30 with Beta 0 gives 0. Non-numeric angle text makes CDbl throw, and the
    ''' exception goes to the caller.
    ''' </summary>
    Public Function GetAlphaAngleCorrectonValue(ByVal ParentCavity As VESTReadCavityData985.Extensions.classes.CavityData) As Double
        If (CDbl(ParentCavity.AngleBeta) > 0 And CDbl(ParentCavity.AngleAlpha) > 0) Then
            Return 180
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The document is late-bound. Any exception while reading Extension or IsFutureVersion is
    ''' swallowed, so False means either "not a future version" or "could not be checked".
    ''' </summary>
    Public Function IsFutureVersionBlock(ByVal oPartDoc) As Boolean
        Try
            If CType(oPartDoc.Extension, ModelDocExtension).IsFutureVersion Then
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Used in AddNewNet, return true if the net color Name is already used in the manifold
    ''' </summary>
    ''' <param name="oPartDoc">the manifold Model doc</param>
    Public Function NetNameUsedInManifold(ByVal oPartDoc As ModelDoc2, ByVal NetName As String) As Boolean

        Dim oNetFeat As Feature

        ' Each net is stored as an attribute feature whose name is the "VESTNETCOLOR" prefix
        ' followed by the net name. The lookup therefore goes by exact feature name.
        oNetFeat = CType(oPartDoc.FeatureByName("VESTNETCOLOR" & NetName), Feature)

        If oNetFeat Is Nothing Then
            Return False
        End If
        ' The net counts as used only when the feature exists and its "VESTNETCOLOR" parameter
        ' holds a non-empty string. A feature with an empty value is treated as free.
        If CType(CType(oNetFeat.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute).GetParameter("VESTNETCOLOR"), Parameter).GetStringValue <> String.Empty Then
            Return True
        End If


        Return False
    End Function
    ''' <summary>
    ''' Used in Rep_Net used for getting the old Netname with version .
    ''' </summary>
    ''' <param name="oPartDoc">the manifold Model doc</param>
    Public Function NetNameUsedInManifoldforReplaceNet(ByVal oPartDoc As ModelDoc2, ByRef NetName As String) As Boolean
        Dim oNetFeat As Feature
        Dim oParam As Parameter
        Dim current As Object = Nothing
        ' Looks the net up by the same prefixed feature name as NetNameUsedInManifold.
        oNetFeat = CType(oPartDoc.FeatureByName("VESTNETCOLOR" & NetName), Feature)
        ' NetName is left untouched when no feature exists.
        If oNetFeat Is Nothing Then
            Return False
        End If
        oParam = CType(CType(oNetFeat.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute).GetParameter("VESTNETCOLOR"), Parameter)
        If oParam.GetStringValue <> String.Empty Then
            ' The caller's NetName is overwritten with the stored value, cut at the first
            ' uppercase "V". For example, a stored "P1V3" splits into "P1" and "3", and NetName
            ' becomes "P1".
            NetName = oParam.GetStringValue
            current = NetName.Split("V"c)
            NetName = current(0)
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' check the net type exist properly
    ''' </summary>
    Public Function ValidationForNetType(ByVal CurPortType As String, ByVal CurNetname As String, ByRef ErrorMsg As String, ByVal NetType As String) As Boolean
        Dim aErrorMsg As String = Nothing
        If CurNetname.Trim IsNot String.Empty AndAlso CurPortType.Trim IsNot String.Empty AndAlso NetType.Trim() IsNot String.Empty Then
            ' Identical types (ignoring case) never conflict. Only differing types reach the rule
            ' table.
            If NetType.ToLowerInvariant <> CurPortType.ToLowerInvariant Then
                ' True here means a conflict, and ErrorMsg is filled. Rules by net type: a Suction
                ' net rejects every other port type; Pilot rejects Suction; Pressure rejects Tank,
                ' Drain and Suction; Drain and Tank reject Pressure and Suction. Any pair not
                ' listed returns False.
                Select Case NetType.ToLowerInvariant
                    Case "Suction".ToLowerInvariant
                        ' The message uses the net type in proper case. For example, net "N1" of
                        ' type "pressure" against a Tank port yields "N1 contains Pressure type
                        ' ports."
                        aErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                        ErrorMsg = aErrorMsg
                        Return True
                    Case "Pilot".ToLowerInvariant
                        If CurPortType.ToLowerInvariant() = "Suction".ToLowerInvariant Then
                            aErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                            ErrorMsg = aErrorMsg
                            Return True
                        End If
                    Case "Pressure".ToLowerInvariant
                        If CurPortType.ToLowerInvariant() = "Tank".ToLowerInvariant Or CurPortType.ToLowerInvariant() = "Drain".ToLowerInvariant Or CurPortType.ToLowerInvariant() = "Suction".ToLowerInvariant Then
                            aErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                            ErrorMsg = aErrorMsg
                            Return True
                        End If
                    Case "Drain".ToLowerInvariant
                        If CurPortType.ToLowerInvariant() = "Pressure".ToLowerInvariant Or CurPortType.ToLowerInvariant() = "Suction".ToLowerInvariant Then
                            aErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                            ErrorMsg = aErrorMsg
                            Return True
                        End If
                    Case "Tank".ToLowerInvariant
                        If CurPortType.ToLowerInvariant() = "Pressure".ToLowerInvariant Or CurPortType.ToLowerInvariant() = "Suction".ToLowerInvariant Then
                            aErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                            ErrorMsg = aErrorMsg
                            Return True
                        End If
                End Select
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check the missmatch of the net and the current port type
    ''' </summary>
    Public Function CheckMisMatchInNet(ByVal CurCavityPortType As String, ByRef PortTypeOfNet As String) As Boolean
        ' Only Pilot and Drain nets can be retyped by a port. Suction, Tank and Pressure nets fall
        ' through their empty cases and return False with PortTypeOfNet unchanged.
        Select Case PortTypeOfNet.ToLowerInvariant
            Case "Suction".ToLowerInvariant

            Case "Tank".ToLowerInvariant

            Case "Pilot".ToLowerInvariant
                If CurCavityPortType.ToLowerInvariant() = "Pressure".ToLowerInvariant Or CurCavityPortType.ToLowerInvariant() = "Tank".ToLowerInvariant Or CurCavityPortType.ToLowerInvariant() = "Drain".ToLowerInvariant Then
                    ' A Pilot net takes on a Pressure, Tank or Drain port's type. The new type is
                    ' stored in lowercase.
                    PortTypeOfNet = CurCavityPortType.ToLowerInvariant()
                    Return True
                End If

            Case "pressure".ToLowerInvariant

            Case "Drain".ToLowerInvariant
                If CurCavityPortType.ToLowerInvariant() = "Tank".ToLowerInvariant Then
                    ' A Drain net meeting a Tank port becomes "Tank", capitalised. The two
                    ' branches therefore produce differently cased values, and callers should
                    ' compare them without case.
                    PortTypeOfNet = "Tank"
                    Return True
                End If
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Accepts a bare number, "value unit" or "value;unit". It returns the value in the part's
    ''' pressure unit and writes that unit to CurrentUnit. If no form yields a number, the result
    ''' stays at the default 0, and CurrentUnit may be left as the caller passed it.
    ''' </summary>
    Public Function ConvertPressureToCurrentUnit(ByVal oApp As SldWorks, ByVal PValue As String, ByRef CurrentUnit As String, ByVal SchematicUsed As Boolean, ByVal SchematicUnit As String) As Double
        Dim strLocaCurrentLen As String = PValue.Trim()
        Dim Pressure1 As String
        Dim Unit1 As String
        Dim LocaPartUnit As String
        Dim oPartDoc As ModelDoc2 = oApp.ActiveDoc
        Dim RParameters() As String
        ' The part unit comes from the unit attribute feature. If that feature is absent, it falls
        ' back to psi or bar according to the database unit.
        LocaPartUnit = GetpartPressureUnit(oApp, oPartDoc).Trim()
        ' An empty input gives 0 in the part unit.
        If strLocaCurrentLen = "" Then
            ConvertPressureToCurrentUnit = 0
            CurrentUnit = LocaPartUnit
        Else
            If (IsNumeric(strLocaCurrentLen)) Then
                ' A bare number from a schematic is assumed to be psi for an INCH schematic and
                ' bar otherwise, then converted to the part unit. Without a schematic, it is taken
                ' as already in the part unit. Bare numbers skip the 2-decimal rounding applied to
                ' the text forms.
                If SchematicUsed Then
                    If SchematicUnit.ToUpperInvariant.Trim = "INCH".ToUpperInvariant Then
                        Unit1 = "psi"
                    Else
                        Unit1 = "bar"
                    End If

                    If Unit1 = LocaPartUnit Then
                        CurrentUnit = Unit1
                        ConvertPressureToCurrentUnit = CDbl(strLocaCurrentLen)
                    Else
                        CurrentUnit = LocaPartUnit
                        ConvertPressureToCurrentUnit = (New VESTReadCavityData985.Extensions.classes.Utility).ConvertPressureValue(CDbl(strLocaCurrentLen), Unit1, LocaPartUnit)
                    End If
                Else
                    CurrentUnit = LocaPartUnit
                    ConvertPressureToCurrentUnit = CDbl(strLocaCurrentLen)
                End If
            Else
                ' The space form must split into exactly two tokens. "100 bar" qualifies, but "100
                ' bar" with two spaces gives three tokens and falls through to the semicolon test.
                RParameters = Split(strLocaCurrentLen, " ")
                If UBound(RParameters) = 1 Then
                    Pressure1 = RParameters(0)
                    Unit1 = RParameters(1)
                    If IsNumeric(Pressure1) Then
                        If Unit1 <> " " Then
                            ' A unit equal to the part unit is passed through. Any other unit is
                            ' converted from that unit into the part unit.
                            If Unit1 = LocaPartUnit Then
                                CurrentUnit = Unit1
                                ConvertPressureToCurrentUnit = CDbl(Pressure1)
                            Else
                                CurrentUnit = LocaPartUnit
                                ConvertPressureToCurrentUnit = (New VESTReadCavityData985.Extensions.classes.Utility).ConvertPressureValue(CDbl(Pressure1), Unit1, LocaPartUnit)
                            End If
                        Else
                            If SchematicUsed Then
                                If SchematicUnit.ToUpperInvariant.Trim = "INCH".ToUpperInvariant Then
                                    Unit1 = "psi"
                                Else
                                    Unit1 = "bar"
                                End If
                                If Unit1 = LocaPartUnit Then
                                    CurrentUnit = Unit1
                                    ConvertPressureToCurrentUnit = CDbl(Pressure1)
                                Else
                                    CurrentUnit = LocaPartUnit
                                    ConvertPressureToCurrentUnit = (New VESTReadCavityData985.Extensions.classes.Utility).ConvertPressureValue(CDbl(Pressure1), Unit1, LocaPartUnit)
                                End If
                            Else
                                ConvertPressureToCurrentUnit = CDbl(Pressure1)
                            End If
                        End If
                    End If
                Else
                    ' The semicolon form is the one ConvertCurrentUnitPressureToOtherUnits writes,
                    ' so values it produced parse back here.
                    RParameters = Split(strLocaCurrentLen, ";")
                    If UBound(RParameters) = 1 Then
                        Pressure1 = RParameters(0)
                        Unit1 = RParameters(1)
                        If (IsNumeric(Pressure1)) Then
                            If Unit1 <> " " Then
                                If Unit1 = LocaPartUnit Then
                                    CurrentUnit = Unit1
                                    ConvertPressureToCurrentUnit = CDbl(Pressure1)
                                Else
                                    CurrentUnit = LocaPartUnit
                                    ConvertPressureToCurrentUnit = (New VESTReadCavityData985.Extensions.classes.Utility).ConvertPressureValue(CDbl(Pressure1), Unit1, LocaPartUnit)
                                End If
                            Else
                                ConvertPressureToCurrentUnit = CDbl(Pressure1)
                            End If
                        End If
                    Else
                        ' A single token that is numeric is taken as already in the part unit.
                        Pressure1 = RParameters(0)
                        If IsNumeric(Pressure1) Then
                            ConvertPressureToCurrentUnit = CDbl(Pressure1)
                            CurrentUnit = GetpartPressureUnit(oApp, oPartDoc).Trim()
                        End If
                    End If
                End If
                oPartDoc = Nothing
                ' Text inputs are rounded to 2 decimals. For example, 14.5038 becomes 14.5.
                ConvertPressureToCurrentUnit = Math.Round(ConvertPressureToCurrentUnit, 2)
            End If
        End If
    End Function
    ''' <summary>
    ''' Reverse of ConvertPressureToCurrentUnit. NewPressureValue is in the part unit, and it is
    ''' re-expressed in the unit carried by oldPressueValue, then formatted as "value;unit". If no
    ''' form of the old string matches, the default Nothing is returned.
    ''' </summary>
    Public Function ConvertCurrentUnitPressureToOtherUnits(ByVal oApp As SldWorks, ByVal oldPressueValue As String, ByVal NewPressureValue As String) As String
        Dim strLocaCurrentLen As String = oldPressueValue.Trim()
        Dim Pressure1 As String
        Dim Unit1 As String
        Dim oPartDoc As ModelDoc2
        Dim LocaPartUnit As String
        Dim RParameters() As String
        ' With an empty or bare-number old value there is no unit to keep, so the new value is
        ' returned as given.
        If strLocaCurrentLen = "" Then
            ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
        Else
            If (IsNumeric(strLocaCurrentLen)) Then
                ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
            Else
                oPartDoc = oApp.ActiveDoc
                RParameters = Split(strLocaCurrentLen, " ")
                If UBound(RParameters) = 1 Then
                    Pressure1 = RParameters(0)
                    Unit1 = RParameters(1)
                    If IsNumeric(Pressure1) Then
                        If Unit1 <> " " Then
                            LocaPartUnit = GetpartPressureUnit(oApp, oPartDoc).Trim()
                            ' When the old unit already equals the part unit, only the ";unit"
                            ' suffix is added.
                            If Unit1 = LocaPartUnit Then
                                ConvertCurrentUnitPressureToOtherUnits = NewPressureValue.ToString & ";" & LocaPartUnit
                            Else
                                ' Converts from the part unit into the old string's unit, the
                                ' opposite direction to ConvertPressureToCurrentUnit. The result
                                ' keeps the old unit so the stored value still reads in the unit
                                ' the user entered.
                                ConvertCurrentUnitPressureToOtherUnits = (New VESTReadCavityData985.Extensions.classes.Utility).ConvertPressureValue(CDbl(NewPressureValue), LocaPartUnit, Unit1).ToString & ";" & Unit1
                            End If
                        Else
                            ' The Double result is turned back into a String by implicit
                            ' conversion.
                            ConvertCurrentUnitPressureToOtherUnits = CDbl(NewPressureValue)
                        End If
                    End If
                Else
                    RParameters = Split(strLocaCurrentLen, ";")
                    If UBound(RParameters) = 1 Then
                        Pressure1 = RParameters(0)
                        Unit1 = RParameters(1)
                        If (IsNumeric(Pressure1)) Then
                            If Unit1 <> " " Then
                                LocaPartUnit = GetpartPressureUnit(oApp, oPartDoc).Trim()
                                ' Same rule as the space form: values whose unit matches the part
                                ' unit are not converted.
                                If Unit1 = LocaPartUnit Then
                                    ConvertCurrentUnitPressureToOtherUnits = CDbl(NewPressureValue).ToString & ";" & LocaPartUnit
                                Else
                                    ConvertCurrentUnitPressureToOtherUnits = (New VESTReadCavityData985.Extensions.classes.Utility).ConvertPressureValue(CDbl(NewPressureValue), LocaPartUnit, Unit1).ToString & ";" & Unit1
                                End If
                            Else
                                ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
                            End If
                        End If
                    Else
                        ' A single numeric token had no unit, so the new value replaces it as is.
                        If IsNumeric(RParameters(0)) Then
                            ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
                        End If
                    End If
                End If
                oPartDoc = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' This overload returns an empty string when the unit attribute feature is missing. It does no
    ''' database fallback, unlike the overload that takes the application.
    ''' </summary>
    Public Function GetpartPressureUnit(ByVal oModel As ModelDoc2) As String

        Dim swFeat As Feature
        Dim swLengthParam As Parameter

        ' The unit lives in the "PartPressureUnit" parameter of an attribute feature with this
        ' fixed name.
        Dim strFeatureName As String = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
        Dim strNameAttributeDef As String = "PartPressureUnit"
        swFeat = CType(oModel.FeatureByName(strFeatureName), Feature)

        If Not swFeat Is Nothing Then
            swLengthParam = CType(CType(swFeat.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter(strNameAttributeDef), Parameter)
            GetpartPressureUnit = swLengthParam.GetStringValue
        Else
            GetpartPressureUnit = ""
        End If
    End Function
    ''' <summary>
    ''' Reads the same attribute as the single-argument overload. When the feature is absent, it
    ''' answers psi or bar instead of an empty string.
    ''' </summary>
    Public Function GetpartPressureUnit(ByVal swAppObj As SldWorks, ByVal oModel As ModelDoc2) As String

        Dim swFeat As Feature
        Dim swLengthParam As Parameter

        Dim strFeatureName As String = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
        Dim strNameAttributeDef As String = "PartPressureUnit"
        swFeat = CType(oModel.FeatureByName(strFeatureName), Feature)

        If Not swFeat Is Nothing Then
            swLengthParam = CType(CType(swFeat.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter(strNameAttributeDef), Parameter)
            GetpartPressureUnit = swLengthParam.GetStringValue
        Else
            ' Without a stored unit, an Inch database unit means psi, and anything else means bar.
            If New LayoutVariables(Nothing, Nothing).GetDatabaseUnit(swAppObj, oModel, False).ToUpperInvariant = "Inch".ToUpperInvariant Then
                Return "psi"
            Else
                Return "bar"
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the "ManifoldData" string from the "VESTSchematicData" attribute feature. Any
    ''' exception on the way is caught, so an empty result means the data is either absent or
    ''' unreadable.
    ''' </summary>
    Public Function GetStoredManifoldDataHI(ByVal oPartDoc As ModelDoc2) As String
        Try
            If oPartDoc.FeatureByName("VESTSchematicData") Is Nothing Then
                Return String.Empty
            End If
            Return CType(CType(oPartDoc.FeatureByName("VESTSchematicData").GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute).GetParameter("ManifoldData"), Parameter).GetStringValue
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Module
