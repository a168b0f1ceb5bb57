' Helpers for SolidWorks part models. Face normals and reference planes are sorted into the side
' letters A to F. A six-bit mask of preferred sides is tested against a letter and spelled out as
' localized names. Port ranks are taken from cavity data. Flow is converted to velocity and back
' to drill diameter. Plain, mixed-number and fraction strings are parsed. Undercuts tied to a
' cavity are moved along its axis. The letters map to mask bits as A=1, B=2, C=4, D=8, E=16 and
' F=32, and PreferredFaces names those bits Top, Front, Bottom, Left, Right and Back.
Imports VESTDatabaseutility985
Imports VESTLockCheck985
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization
Imports System.Text
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Partial Public Module CommonFunctions

    'Decide on Plane
    Public Function DecideFlatFaceSide(InputFace As Face2) As Boolean
        On Error Resume Next
        ' Returns True only when the face normal lies along one of the six principal directions
        ' (±X, ±Y, ±Z) within 1e-6 per component, so a tilted face returns False even if it is
        ' planar.
        If InputFace Is Nothing = False Then
            Dim oVect As Object = DirectCast(InputFace, IFace2).Normal
            ' Each branch tests a single component against +1 or -1, so for a unit normal (0, 0,
            ' -1) the last test matches and the result is True.
            If Math.Abs(oVect(0) - 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(oVect(0) - -1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(oVect(1) - 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(oVect(1) - -1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(oVect(2) - 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(oVect(2) - -1) < 0.000001 Then
                DecideFlatFaceSide = True
            Else
                DecideFlatFaceSide = False
            End If
        Else
            DecideFlatFaceSide = False
        End If
    End Function


    ''' <summary>
    ''' Picks the letter for the axis the normal leans towards by more than 0.707 on one component,
    ''' which is roughly within 45 degrees of that axis. If no component passes, the result is left
    ''' as Nothing rather than "".
    ''' </summary>
    Public Function DecideFaceSide(InputFace As Face2) As String
        On Error Resume Next
        If InputFace Is Nothing = False Then
            Dim oVect As Object = DirectCast(InputFace, IFace2).Normal
            ' The order +Y, +Z, +X, -X, -Z, -Y decides near-ties: for a unit normal, two
            ' components can both sit just above 0.707, and the earlier test wins.
            If oVect(1) > 0.707 Then
                DecideFaceSide = "A"
            ElseIf oVect(2) > 0.707 Then
                DecideFaceSide = "B"
            ElseIf oVect(0) > 0.707 Then
                DecideFaceSide = "E"
            ElseIf oVect(0) < -0.707 Then
                DecideFaceSide = "D"
            ElseIf oVect(2) < -0.707 Then
                DecideFaceSide = "F"
            ElseIf oVect(1) < -0.707 Then
                DecideFaceSide = "C"
            End If
        Else
            DecideFaceSide = ""
        End If
    End Function
    ''' <summary>
    ''' Applies the DecideFaceSide thresholds and letter order to elements 6, 7 and 8 of the plane
    ''' parameters, which are taken in the roles of X, Y and Z.
    ''' </summary>
    Public Function DecideFaceSideFromRefPlane(InputFace As RefPlane) As String
        On Error Resume Next
        If InputFace Is Nothing = False Then
            Dim oVect As Object = DirectCast(InputFace, IRefPlane).GetRefPlaneParams
            If oVect(7) > 0.707 Then
                DecideFaceSideFromRefPlane = "A"
            ElseIf oVect(8) > 0.707 Then
                DecideFaceSideFromRefPlane = "B"
            ElseIf oVect(6) > 0.707 Then
                DecideFaceSideFromRefPlane = "E"
            ElseIf oVect(6) < -0.707 Then
                DecideFaceSideFromRefPlane = "D"
            ElseIf oVect(8) < -0.707 Then
                DecideFaceSideFromRefPlane = "F"
            ElseIf oVect(7) < -0.707 Then
                DecideFaceSideFromRefPlane = "C"
            End If
        Else
            DecideFaceSideFromRefPlane = ""
        End If
    End Function

    ''' <summary>
    ''' Treats intPreferredFaces as a bit mask and peels bits from the highest (32 = F) down to 1 (=
    ''' A), using Mod to strip each bit already tested. Example: mask 10 with "B" gives 10 Mod 32 =
    ''' 10, Mod 16 = 10, Mod 8 = 2, which is at least 2, so True.
    ''' </summary>
    Public Function IsOnPreferredFace(ByVal faceName As String, ByVal intPreferredFaces As Integer) As Boolean
        ' No mask (0 or negative) and the full mask 63 (all six bits) both mean every side is
        ' acceptable.
        If intPreferredFaces <= 0 Then
            Return True
        ElseIf intPreferredFaces >= 63 Then
            Return True
        ElseIf faceName Is Nothing OrElse faceName.Trim = String.Empty Then
            Return True
        ElseIf ((intPreferredFaces >= 32) And (faceName = "F")) Then
            Return True
        Else
            intPreferredFaces = intPreferredFaces Mod 32
            If ((intPreferredFaces >= 16) And (faceName = "E")) Then
                Return True
            Else
                intPreferredFaces = intPreferredFaces Mod 16
                If ((intPreferredFaces >= 8) And (faceName = "D")) Then
                    Return True
                Else
                    intPreferredFaces = intPreferredFaces Mod 8
                    If ((intPreferredFaces >= 4) And (faceName = "C")) Then
                        Return True
                    Else
                        intPreferredFaces = intPreferredFaces Mod 4
                        If ((intPreferredFaces >= 2) And (faceName = "B")) Then
                            Return True
                        Else
                            intPreferredFaces = intPreferredFaces Mod 2
                            If ((intPreferredFaces = 1) And (faceName = "A")) Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
            End If
    End Function

    ''' <summary>
    ''' Classifies the face with DecideFaceSide and then applies the bit-mask test to the letter.
    ''' </summary>
    Public Function IsOnPreferredFace(ByVal oFace As Face2, ByVal intPreferredFaces As Integer) As Boolean
        Return IsOnPreferredFace(DecideFaceSide(oFace), intPreferredFaces)
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of localized side names for a mask. Each lower bit is put in
    ''' front of the text so far, so the list reads from bit 1 upward. Example: 10 gives "Left"
    ''' first, and then "Front" is put in front, giving "Front, Left". Zero or negative gives "".
    ''' </summary>
    Public Function PreferredFaces(ByVal intFaces As Integer) As String
        Dim strFaces As String = String.Empty
        Dim objRes As New VestLocalization.ResManager

        ' Mod 32 also drops any bits above 32, so 96 yields only the Back name.
        If (intFaces >= 32) Then
            strFaces = objRes.GetString("Back") : intFaces = intFaces Mod 32
        End If
        If (intFaces >= 16) Then
            If (strFaces = String.Empty) Then
                strFaces = objRes.GetString("Right")
            Else
                strFaces = objRes.GetString("Right") + ", " + strFaces
            End If

            intFaces = intFaces Mod 16
        End If
        If (intFaces >= 8) Then
            If (strFaces = String.Empty) Then
                strFaces = objRes.GetString("Left")
            Else
                strFaces = objRes.GetString("Left") + ", " + strFaces
            End If

            intFaces = intFaces Mod 8
        End If
        If (intFaces >= 4) Then
            If (strFaces = String.Empty) Then
                strFaces = objRes.GetString("Bottom")
            Else
                strFaces = objRes.GetString("Bottom") + ", " + strFaces
            End If

            intFaces = intFaces Mod 4
        End If
        If (intFaces >= 2) Then
            If (strFaces = String.Empty) Then
                strFaces = objRes.GetString("Front")
            Else
                strFaces = objRes.GetString("Front") + ", " + strFaces
            End If

            intFaces = intFaces Mod 2
        End If
        If (intFaces >= 1) Then
            If (strFaces = String.Empty) Then
                strFaces = objRes.GetString("Top")
            Else
                strFaces = objRes.GetString("Top") + ", " + strFaces
            End If

            intFaces = intFaces Mod 1
        End If

        objRes = Nothing
        Return strFaces

    End Function

    ''' <summary>
    ''' Rank 1 goes to Port cavities, and to DH cavities that are footprints, unless Free6 is "1".
    ''' CV cavities get 1 when the port has no diameter and 0 otherwise. Everything else uses the
    ''' stored port rank when positive, else 3. Type names are compared case-insensitively through
    ''' UCase.
    ''' </summary>
    Public Function GetCavityRank(ByVal oCavity As CavityData, ByVal PortIndex As Integer) As Integer
        If (((UCase(oCavity.CavityType) = UCase("Port")) Or ((UCase(oCavity.CavityType) = UCase("DH")) And oCavity.IsFootPrint)) And (oCavity.Free6 <> "1")) Then
            Return 1
        ElseIf UCase(oCavity.CavityType) = UCase("CV") Then
            ' The diameter is a string, parsed with CDouble, so blank or unparsable text counts as
            ' zero.
            If (CDouble(oCavity.GetPortDiameter(PortIndex)) = 0) Then
                Return 1
            Else
                Return 0
            End If
        Else
            If (oCavity.GetPortRank(PortIndex) > 0) Then
                Return oCavity.GetPortRank(PortIndex)
            Else
                Return 3
            End If
        End If
    End Function
    ''' <summary>
    ''' Computes velocity only for ports with zero or blank diameter, using the cavity drill
    ''' diameter as the bore; ports with their own diameter give 0, as does non-positive flow.
    ''' </summary>
    Public Function Velocity(ByVal oCavity As CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double
        Dim dblVelocity As Double
        If (CDouble(oCavity.GetPortDiameter(PortIndex)) = 0) Then
            Dim Flow As Double = oCavity.GetPortFlow(PortIndex)
            Dim Radius As Double
            If Flow <= 0 Then Return 0
            ' The drill diameter is converted to the unit system the flow formula expects: inches
            ' when UnitImp is True, millimetres otherwise.
            Radius = CDouble(oCavity.GetDrillDia) / 2

            If UnitImp = True Then
                If PartUnit = swLengthUnit_e.swMM Then
                    Radius = Radius / 25.4
                End If
                Flow = Flow * 0.0022280092666666666
                ' Dividing the area in square inches by 144 gives square feet, so the scaled flow
                ' is divided by the bore area in square feet. The result is rounded to 3 decimals.
                dblVelocity = Flow / (Math.PI * Radius * Radius / 144.0)
                dblVelocity = Math.Round(dblVelocity, 3)
            Else
                If PartUnit = swLengthUnit_e.swINCHES Then
                    Radius = Radius * 25.4
                End If
                Flow = Flow * 0.00001666667
                ' Metric example: flow 60 times the factor gives about 0.001. A 10 mm bore gives
                ' π·25/1e6 = 7.854e-5 square metres. The velocity is therefore about 12.732.
                dblVelocity = Flow / (Math.PI * Radius * Radius / 1000000.0)
                dblVelocity = Math.Round(dblVelocity, 3)
            End If
        Else
            dblVelocity = 0
        End If
        Return dblVelocity
    End Function
    ''' <summary>
    ''' Same velocity formula as Velocity, with the diameter supplied directly instead of read from
    ''' a cavity. Non-positive flow gives 0.
    ''' </summary>
    Public Function VelocityFromDiaFlow(ByVal Diameter As Double, ByVal Flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double
        If Flow <= 0 Then Return 0
        Dim dblVelocity As Double
        Dim Radius As Double = Diameter / 2
        If UnitImp = True Then
            If PartUnit = swLengthUnit_e.swMM Then
                Radius = Radius / 25.4
            End If
            Flow = Flow * 0.0022280092666666666
            dblVelocity = Flow / (Math.PI * Radius * Radius / 144.0)
            dblVelocity = Math.Round(dblVelocity, 3)
            Return (dblVelocity)
        Else
            If PartUnit = swLengthUnit_e.swINCHES Then
                Radius = Radius * 25.4
            End If
            Flow = Flow * 0.00001666667
            dblVelocity = Flow / (Math.PI * Radius * Radius / 1000000.0)
            dblVelocity = Math.Round(dblVelocity, 3)
            Return (dblVelocity)
        End If
    End Function

    ''' <summary>
    ''' Combines the ports of two connecting cavities. The lower of the two GetCavityRank values is
    ''' taken, plus 1, capped at 3: for example ranks 1 and 3 give 2. Flow and strType are passed
    ''' ByRef and overwritten with the chosen port's flow and type.
    ''' </summary>
    Public Function GetNewCavityRank(ByVal oConnectingCavity1 As CavityData, ByVal Port1Index As Integer, ByVal oConnectingCavity2 As CavityData, ByVal Port2Index As Integer, ByRef Flow As Double, ByRef strType As String) As Integer
        Dim intNewRank As Integer = 3
        If oConnectingCavity1 Is Nothing = False Then
            ' Each read from the first cavity has its own Try, so a failure leaves the earlier
            ' value: rank 3, or the caller's Flow and strType.
            Try
                intNewRank = GetCavityRank(oConnectingCavity1, Port1Index)
            Catch ex As Exception
            End Try
            Try
                Flow = oConnectingCavity1.GetPortFlow(Port1Index)
            Catch ex As Exception

            End Try
            Try
                strType = oConnectingCavity1.GetPortType(Port1Index)
            Catch ex As Exception

            End Try

        End If
        If oConnectingCavity2 Is Nothing = False Then
            ' Unlike the first cavity, the rank of the second is not wrapped in Try, so an
            ' exception here reaches the caller.
            If intNewRank > GetCavityRank(oConnectingCavity2, Port2Index) Then intNewRank = GetCavityRank(oConnectingCavity2, Port2Index)
            Try
                ' The second port's flow replaces the first when it is positive and smaller. It
                ' also replaces it whenever the current Flow is exactly 0, even if the second flow
                ' is not positive.
                If (((oConnectingCavity2.GetPortFlow(Port2Index) < Flow) And (oConnectingCavity2.GetPortFlow(Port2Index) > 0)) Or Flow = 0) Then
                    Flow = oConnectingCavity2.GetPortFlow(Port2Index)
                    strType = oConnectingCavity2.GetPortType(Port2Index)
                End If
            Catch ex As Exception
            End Try

        End If
        ' A minimum rank of 2 or more maps to 3, rank 1 maps to 2, and rank 0 maps to 1.
        If intNewRank >= 2 Then
            Return (3)
        Else
            Return (intNewRank + 1)
        End If

    End Function

    ''' <summary>
    ''' Reads the port flow and solves for the drill diameter that would give NominalVelocity;
    ''' non-positive flow gives 0.
    ''' </summary>
    Public Function GetXDrillDiaFromNominalVelocity(ByVal oCavity As CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal NominalVelocity As Double) As Double
        Dim Flow As Double = oCavity.GetPortFlow(PortIndex)
        If Flow <= 0 Then Return 0

        Return GetXDrillDiaFromVelocity(Flow, PartUnit, UnitImp, NominalVelocity)

    End Function
    ''' <summary>
    ''' Inverts the velocity formula: radius = sqrt(flow / velocity × area factor / π). Example:
    ''' metric flow 60 at 12.732 gives sqrt(7.854e-5 × 1e6 / π) = 5 mm, so diameter 10.
    ''' </summary>
    Public Function GetXDrillDiaFromVelocity(ByVal flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal Velocity As Double) As Double
        If flow <= 0 Then Return 0
        Dim Radius As Double
        Dim RadiusInch As Double
        If UnitImp = True Then
            flow = flow * 0.0022280092666666666
            ' The radius is first found in inches (144 converts square feet back to square inches)
            ' and converted to millimetres only for metric parts.
            RadiusInch = Math.Sqrt(flow / Velocity * 144.0 / Math.PI)
            If PartUnit = swLengthUnit_e.swMM Then
                Radius = RadiusInch * 25.4
            Else
                Radius = RadiusInch
            End If
        Else
            flow = flow * 0.00001666667
            ' The metric radius is found in millimetres and divided by 25.4 for inch parts.
            Dim radMM As Double = Math.Sqrt(flow / Velocity * 1000000.0 / Math.PI)
            If PartUnit = swLengthUnit_e.swINCHES Then
                Radius = radMM / 25.4
            Else
                Radius = radMM
            End If
        End If

        ' Returns a diameter, not a radius, rounded to 3 decimals in the part's length unit.
        Return Math.Round(Radius * 2, 3)
    End Function

    ''' <summary>
    ''' Parses plain numbers, mixed numbers written "whole-num/den" and fractions "num/den"; blank,
    ''' Nothing or unparsable text gives 0. Examples: "1-1/2" gives (1·2+1)/2 = 1.5 and "3/4" gives
    ''' 0.75.
    ''' </summary>
    Public Function CDouble(ByVal Value As String) As Double
        If Value Is Nothing Then : Value = String.Empty : End If

        ' Only leading spaces are removed here; inner parts are trimmed later.
        Dim strValue As String = LTrim(Value)
        If strValue = "" Then
            Return 0
        ElseIf IsNumeric(strValue) Then
            Return CDbl(strValue)
        Else
            Dim arrValue() As String
            Dim strWholeNumber, strNumerator, strDenominator As String

            ' Text that is not numeric but contains one hyphen is read as a mixed number. A
            ' leading minus on a fraction, as in "-1/2", splits into "" and "1/2", neither
            ' numeric, so the result is 0.
            arrValue = Split(strValue, "-")
            If (UBound(arrValue) = 1) Then
                If (Not IsNumeric(arrValue(0)) And Not IsNumeric(arrValue(1))) Then
                    'Two non-numeric parts
                    Return 0
                ElseIf (IsNumeric(arrValue(0)) And Not IsNumeric(arrValue(1))) Then
                    'First is Numeric and the second is not numeric
                    strWholeNumber = Trim(arrValue(0))
                    'Split the second part into num and den
                    arrValue = Split(arrValue(1), "/")
                    If (UBound(arrValue) = 1) Then
                        If (Not IsNumeric(arrValue(0)) And Not IsNumeric(arrValue(1))) Then
                            'Two non-numeric parts
                            Return 0
                        ElseIf (IsNumeric(arrValue(0)) And Not IsNumeric(arrValue(1))) Then
                            'First part is numeric and the second is not numeric
                            Return 0
                        ElseIf (Not IsNumeric(arrValue(0)) And IsNumeric(arrValue(1))) Then
                            'First part is non-numeric and the second is numeric
                            Return 0
                        ElseIf (IsNumeric(arrValue(0)) And IsNumeric(arrValue(1))) Then
                            'Two Numeric parts
                            strNumerator = Trim(arrValue(0))
                            strDenominator = Trim(arrValue(1))

                            ' whole × den + num over den, e.g. "2-3/4" gives (2·4+3)/4 = 2.75.
                            Return ((CDbl(strWholeNumber) * CDbl(strDenominator)) + CDbl(strNumerator)) / CDbl(strDenominator)
                        Else
                            Return 0
                        End If
                    Else
                        Return 0
                    End If
                ElseIf (Not IsNumeric(arrValue(0)) And IsNumeric(arrValue(1))) Then
                    'First is non-numeric and the second is numeric
                    Return 0
                ElseIf (IsNumeric(arrValue(0)) And IsNumeric(arrValue(1))) Then
                    'Two numeric parts
                    Return 0
                Else
                    Return 0
                End If
            Else
                'Get Num and Den
                arrValue = Split(strValue, "/")
                ' Without exactly one hyphen, the whole text must split on "/" into exactly two
                ' numeric parts; "1/2/3" or "1-2-3/4" give 0.
                If (UBound(arrValue) = 1) Then
                    If (Not IsNumeric(arrValue(0)) And Not IsNumeric(arrValue(1))) Then
                        'Two non-numeric parts
                        Return 0
                    ElseIf (IsNumeric(arrValue(0)) And Not IsNumeric(arrValue(1))) Then
                        'First part is numeric and the second is not numeric
                        Return 0
                    ElseIf (Not IsNumeric(arrValue(0)) And IsNumeric(arrValue(1))) Then
                        'First part is non-numeric and the second is numeric
                        Return 0
                    ElseIf (IsNumeric(arrValue(0)) And IsNumeric(arrValue(1))) Then
                        'Two Numeric parts
                        strNumerator = Trim(arrValue(0))
                        strDenominator = Trim(arrValue(1))

                        Return (CDbl(strNumerator) / CDbl(strDenominator))
                    End If
                Else
                    Return 0
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Nothing or whitespace-only input becomes "". Other text is upper-cased with the invariant
    ''' culture, keeping its spaces.
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        If Input Is Nothing Then
            Return ""
        ElseIf Input.Trim = "" Then
            Return ""
        Else
            Return Input.ToUpperInvariant
        End If
    End Function

    ''' <summary>
    ''' Same rules as UCaseN, but lower-casing.
    ''' </summary>
    Public Function LCaseN(ByVal Input As String) As String
        If Input Is Nothing Then
            Return ""
        ElseIf Input.Trim = "" Then
            Return ""
        Else
            Return Input.ToLowerInvariant
        End If
    End Function
    ''' <summary>
    ''' Reports whether the model has a feature under either block attribute-set name. Lookup
    ''' exceptions are swallowed and count as not found.
    ''' </summary>
    Public Function isManifoldBlockSketchExist(oModel As ModelDoc2) As Boolean
        Dim oFeat As Feature = Nothing
        Try
            ' FeatureByName is called late-bound through CObj, and the second name is tried only
            ' if the first finds nothing.
            oFeat = CObj(oModel).FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            If oFeat Is Nothing Then
                oFeat = CObj(oModel).FeatureByName(VESTMDTOOLSBLOCKATTRIBUTESET_1)
            End If
        Catch ex As Exception
        End Try
        If oFeat Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Moves every stored virtual undercut whose parent feature ID matches the given cavity's
    ''' feature. Each one is shifted from its current centre along the cavity's unit axis by
    ''' DeltaSpotfaceDepth, so a negative value moves it the other way along the axis.
    ''' </summary>
    Public Function MovedAttachedUnderCut(swApp As SldWorks, oPartDoc As ModelDoc2, CavityData As CavityData, DeltaSpotfaceDepth As Double) As Boolean

        ' The attribute holds feature IDs separated by ";". An empty attribute splits into one
        ' blank entry, which GetFeature turns into Nothing, so the loop does nothing.
        Dim strVirtualUCs() As String = GetStoredVirtualPartAttribute(swApp, oPartDoc, ATTB_VESTVIRTUALUNDERCUTS).Split(";"c)
        Dim oMathUtil As MathUtility = DirectCast(swApp.GetMathUtility, MathUtility)

        Dim iLastFeat As Short = LBound(strVirtualUCs)
        Dim i As Short
        For i = iLastFeat To UBound(strVirtualUCs)

            Dim swCavFeat As Feature = GetFeature(strVirtualUCs(i), oPartDoc)

            If swCavFeat Is Nothing = False Then

                ' IDs are compared as upper-cased strings: the stored parent-ID attribute against
                ' the cavity feature's numeric ID.
                If GetStoredVirtualCavAttribute(swApp, oPartDoc, swCavFeat, ATTB_PARENTFEATUREID).ToUpperInvariant = DirectCast(CavityData.swFeature, IFeature).GetID.ToString.ToUpperInvariant Then
                    ' Only entries tagged as UnderCut are moved; other virtual entity types with
                    ' the same parent are left alone.
                    If GetStoredVirtualCavAttribute(swApp, oPartDoc, swCavFeat, ATTB_ENTITYTYPE).ToUpperInvariant = VirtualEntityType.UnderCut.ToString.ToUpperInvariant Then
                        Dim vAxisVector As MathVector
                        CavityData.CavityAxis(vAxisVector)
                        Dim vUnitAxisVector As MathVector = vAxisVector.Normalise
                        Dim oData As New CavityData(swApp, swCavFeat, oPartDoc, swLengthUnit_e.swMETER)

                        Dim ptLoc As MathPoint
                        Dim mPoint As MathPoint
                        oData.CavityCenterModelCord(ptLoc)
                        ' The axis is normalised first so that DeltaSpotfaceDepth is the actual
                        ' distance moved, not a multiple of the axis vector's length.
                        mPoint = ptLoc.AddVector(vUnitAxisVector.Scale(DeltaSpotfaceDepth))

                        oData.MoveCavity(mPoint, False)

                    End If
                End If
            End If
        Next

        ' The result is False on every path, whether or not anything was moved.
        Return False
    End Function


    ''' <summary>
    ''' Resolves a feature from its numeric ID text; blank or non-numeric text gives Nothing without
    ''' calling FeatureById.
    ''' </summary>
    Private Function GetFeature(FeatureID As String, oPartDoc As ModelDoc2) As Feature
        If FeatureID.Trim <> "" Then
            If IsNumeric(FeatureID) Then
                Dim oFeature As Feature = DirectCast(oPartDoc, IPartDoc).FeatureById(CInt(FeatureID))
                If (oFeature Is Nothing) = False Then
                    Return oFeature
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

End Module
