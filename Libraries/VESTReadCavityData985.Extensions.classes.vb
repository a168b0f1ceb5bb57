' VESTReadCavityData985.Extensions.classes: the maker's cavity library, written for this project.
' It is the add-in's own code, not a stand-in for the host program: it reads and changes the part
' only through the SolidWorks API (features, sketches, dimensions, attributes).
'
' HOW A CAVITY IS KEPT IN THE PART (the one layout this library reads and writes)
' ---------------------------------------------------------------------------------
' A cavity is one feature of type "RevCut" (a drilled cavity; "Cut" for a slot) whose
' sub-features are, in this order:
'   1. its location sketch: a "ProfileFeature" whose sketch holds, as its FIRST sketch point
'      (Point1), the cavity centre on the block face. Its coordinates are sketch coordinates;
'      Sketch.ModelToSketchTransform maps model coordinates (metres) to them. No sketch dimension
'      drives that point (the library moves it). The sketch may also hold the revolve profile.
'      Optional dimensions on this sketch, found with Feature.Parameter(name), drive the cut:
'      "Dia<n>" (diameter of step n) and "Depth<n>" (depth of the bottom of step n from the block
'      face), n = 0..12, in metres. A slot ("Cut") has its depth in the cut's own dimension "D1".
'   2. its attribute: an "Attribute" sub-feature made as the add-in makes attributes
'      (SldWorks.DefineAttribute(CavityAttributeDefinition) -> AttributeDef.AddParameter (string
'      parameters) -> Register -> CreateInstance5(part, cavity feature, "CavityAttribute-" &
'      feature name, 0, swAllConfiguration)). Its string parameters (all optional except CavityID):
'        CavityID            the cavity's GUID (this parameter marks the attribute as a cavity's)
'        FootPrintID         GUID of the footprint the cavity belongs to ("" = none). The
'                            footprint's parent cavity has CavityID = FootPrintID; the other
'                            cavities of the footprint follow it when it moves.
'        ComponentID, CavityType (e.g. "PORT", "BH", "LP", "DH", "CV", "SLOT", "UNDERCUT", "ORING"),
'        PortApplicationName, CavityVersion (integer: 2 = current layout, the value when the
'                            parameter is absent; the block tools refuse cavities below 2)
'        FaceLocation        the block face letter A-F (outward normal A +Y, B +Z, C -Y, D -X,
'                            E +X, F -Z: the letters of CommonFunctions.DecideFaceSide); when
'                            absent, the letter of the block face nearest to the centre. The
'                            drilling axis is the face's inward normal.
'        ApparentFaceLocation the face letter the cavity counts as on ("" = FaceLocation)
'        IsVirtual, IsActiveCavity, IsSunCavity, IsAdvanceHoleCavity, IsFootPrint
'                            "True"/"False" (or 1/0). IsActiveCavity defaults to True,
'                            IsFootPrint to FootPrintID <> "".
'        Circle<n>Dia, Circle<n>Depth, Circle<n>Angle, n = 0..12: the steps. Dia and Depth are
'                            lengths in metres. Circle 0 is the top step and circle 12 the drill;
'                            the depths of circles 0 and 12 are measured from the block face,
'                            those of circles 1-11 from the bottom of circle 0. Angle is the half
'                            angle of the step's bottom cone in degrees (90 = flat bottom).
'        AngleAlpha, AngleBeta (degrees), InsertionDepth, OffsetDistance, LSDepth (metres),
'        LSCircleNumber, NumberOfPorts, Centeroffset, Free1..Free6 (text; Free3 and Free5 hold
'                            lengths in metres when numeric), ThreadCircle, ThreadClass,
'                            ThreadPitch, ThreadSize and the same with suffix 1 (text)
'        Port<i>Diameter, Port<i>Depth (metres), Port<i>Flow (number), Port<i>Type, Port<i>Rank
'                            (integer), Port<i>NetName, i = 1..NumberOfPorts
' Stored numbers use "." as decimal point. CavityData shows every length in the unit given to
' its constructor and writes it back in metres. Where a "Dia<n>"/"Depth<n>" dimension exists it
' is the value read (the model wins over the attribute), and it is written with the attribute.
'
' Engravings (LayoutVariables.GetEmbossTextCollection) are the add-in's text sketches: the part
' attribute VESTEMBOSSATTRIBUTECOUNTNUMBER (parameter VESTEMPOSSVALUEPARAM_1 = count N) and the
' attribute features VESTATTRIBUTEEMBOSS1..N, each owned by its text sketch, with VESTPARAM_2 =
' the GUID of the cavity the text belongs to.
'
' The block (LayoutVariables.GetManifoldSize) is read from the part attribute
' VESTSWMDTOOLSBLOCKATTRIBUTESET_1 (or VESTSWMDTOOLSBLOCKATTRIBUTESET): BlockLength, BlockWidth,
' BlockHeight hold the full names of the block's dimensions, MachiningAllowanceLength/Width/Height
' the allowances, as FManifoldResize and ModifyBlockNew write them.
Imports System.Globalization
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTReadCavityData985.Extensions.classes

    ''' <summary>
    ''' Names and small helpers shared by the cavity classes.
    ''' </summary>
    Friend Module CavityLayout

        Public Const CavityAttributeDefinition As String = "MDToolsS / WCCavityAttributes5_1"
        Public Const CavityAttributePrefix As String = "CavityAttribute-"
        Public Const CavityIDParameter As String = "CavityID"
        Public Const BlockAttribute As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET"
        Public Const BlockAttribute1 As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET_1"
        Public Const VirtualPartAttribute As String = "VESTVIRTUALPART"
        Public Const EmbossCountAttribute As String = "VESTEMBOSSATTRIBUTECOUNTNUMBER"
        Public Const EmbossCountParameter As String = "VESTEMPOSSVALUEPARAM_1"
        Public Const EmbossAttribute As String = "VESTATTRIBUTEEMBOSS"
        Public Const TypeCut As String = "Cut"
        Public Const TypeProfileFeature As String = "ProfileFeature"

        ' swUserPreferenceIntegerValue_e as the API numbers them.
        Public Const swDetailingLinearDimPrecision As Integer = 24
        Public Const swUnitsLinear As Integer = 47
        Public Const swUnitsLinearDecimalPlaces As Integer = 49

        ''' <summary>Parameters that hold lengths (metres in the part).</summary>
        Public Function IsLengthParameter(ByVal strName As String) As Boolean
            Dim s As String = strName.ToUpperInvariant
            If s.StartsWith("CIRCLE") AndAlso (s.EndsWith("DIA") OrElse s.EndsWith("DEPTH")) Then Return True
            If s.StartsWith("PORT") AndAlso (s.EndsWith("DIAMETER") OrElse s.EndsWith("DEPTH")) Then Return True
            Select Case s
                Case "INSERTIONDEPTH", "OFFSETDISTANCE", "LSDEPTH", "FREE3", "FREE5"
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Reads a number written by a user or stored by the library: "12.5", "12,5" (current
        ''' culture), "3/8", "1-1/2". Empty or unreadable text gives False.
        ''' </summary>
        Public Function TryParseNumber(ByVal strValue As String, ByRef dValue As Double) As Boolean
            dValue = 0
            If strValue Is Nothing Then Return False
            Dim s As String = strValue.Trim
            If s = "" Then Return False
            If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, dValue) Then Return True
            If Double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, dValue) Then Return True
            ' Fractions: "3/8" and "1-1/2".
            If s.Contains("/") Then
                Dim dWhole As Double = 0
                Dim strFraction As String = s
                Dim nDash As Integer = s.IndexOf("-"c, 1)
                If nDash > 0 Then
                    If Not Double.TryParse(s.Substring(0, nDash), NumberStyles.Float, CultureInfo.InvariantCulture, dWhole) Then Return False
                    strFraction = s.Substring(nDash + 1)
                End If
                Dim parts() As String = strFraction.Split("/"c)
                Dim dNum, dDen As Double
                If parts.Length = 2 AndAlso Double.TryParse(parts(0), NumberStyles.Float, CultureInfo.InvariantCulture, dNum) _
                    AndAlso Double.TryParse(parts(1), NumberStyles.Float, CultureInfo.InvariantCulture, dDen) AndAlso dDen <> 0 Then
                    dValue = If(dWhole < 0, dWhole - dNum / dDen, dWhole + dNum / dDen)
                    Return True
                End If
            End If
            Return False
        End Function

        Public Function ToNumber(ByVal strValue As String) As Double
            Dim d As Double
            TryParseNumber(strValue, d)
            Return d
        End Function

        ''' <summary>A number as the library stores it: "." decimal point, no grouping.</summary>
        Public Function StoredText(ByVal dValue As Double) As String
            Return Math.Round(dValue, 12).ToString("R", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A number as the callers read it (CDbl, current culture).</summary>
        Public Function DisplayText(ByVal dValue As Double) As String
            Return CStr(Math.Round(dValue, 10))
        End Function

        Public Function ToBoolean(ByVal strValue As String, ByVal bDefault As Boolean) As Boolean
            If strValue Is Nothing Then Return bDefault
            Select Case strValue.Trim.ToUpperInvariant
                Case "TRUE", "1", "YES", "-1"
                    Return True
                Case "FALSE", "0", "NO"
                    Return False
            End Select
            Return bDefault
        End Function

        ''' <summary>Metres per unit of a length unit.</summary>
        Public Function MetresPerUnit(ByVal LengthUnit As swLengthUnit_e) As Double
            Select Case CInt(LengthUnit)
                Case 0 : Return 0.001            ' mm
                Case 1 : Return 0.01             ' cm
                Case 2 : Return 1.0              ' m
                Case 3 : Return 0.0254           ' inch
                Case 4, 5 : Return 0.3048        ' foot, feet-inches (values in feet)
                Case 6 : Return 0.0000000001     ' angstrom
                Case 7 : Return 0.000000001      ' nanometre
                Case 8 : Return 0.000001         ' micron
                Case 9 : Return 0.0000254        ' mil
                Case 10 : Return 0.0000000254    ' micro-inch
            End Select
            Return 0.001
        End Function

        ''' <summary>Outward normal of a block face letter (as DecideFaceSide names the faces).</summary>
        Public Function FaceNormal(ByVal strFace As String) As Double()
            If strFace Is Nothing Then Return Nothing
            Select Case strFace.Trim.ToUpperInvariant
                Case "A" : Return New Double() {0, 1, 0}
                Case "B" : Return New Double() {0, 0, 1}
                Case "C" : Return New Double() {0, -1, 0}
                Case "D" : Return New Double() {-1, 0, 0}
                Case "E" : Return New Double() {1, 0, 0}
                Case "F" : Return New Double() {0, 0, -1}
            End Select
            Return Nothing
        End Function

        ''' <summary>The face letter of an outward normal, in DecideFaceSide's order.</summary>
        Public Function FaceLetter(ByVal vNormal As Object) As String
            Dim n() As Double = ToDoubles(vNormal)
            If n Is Nothing OrElse n.Length < 3 Then Return ""
            If n(1) > 0.707 Then Return "A"
            If n(2) > 0.707 Then Return "B"
            If n(0) > 0.707 Then Return "E"
            If n(0) < -0.707 Then Return "D"
            If n(2) < -0.707 Then Return "F"
            If n(1) < -0.707 Then Return "C"
            Return ""
        End Function

        ''' <summary>An API array (Double(), Object() ...) as doubles; Nothing stays Nothing.</summary>
        Public Function ToDoubles(ByVal vArray As Object) As Double()
            If vArray Is Nothing Then Return Nothing
            If TypeOf vArray Is Double() Then Return DirectCast(vArray, Double())
            If TypeOf vArray Is IEnumerable AndAlso Not TypeOf vArray Is String Then
                Dim lst As New List(Of Double)
                For Each o As Object In DirectCast(vArray, IEnumerable)
                    lst.Add(If(o Is Nothing, 0.0, Convert.ToDouble(o, CultureInfo.InvariantCulture)))
                Next
                Return lst.ToArray()
            End If
            Try
                Return New Double() {Convert.ToDouble(vArray, CultureInfo.InvariantCulture)}
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>The items of an API array (Object() of features, points ...).</summary>
        Public Function ToObjects(ByVal vArray As Object) As List(Of Object)
            Dim lst As New List(Of Object)
            If vArray Is Nothing Then Return lst
            If TypeOf vArray Is IEnumerable AndAlso Not TypeOf vArray Is String Then
                For Each o As Object In DirectCast(vArray, IEnumerable)
                    If o IsNot Nothing Then lst.Add(o)
                Next
            Else
                lst.Add(vArray)
            End If
            Return lst
        End Function

        ''' <summary>The features of the part, in tree order.</summary>
        Public Function PartFeatures(ByVal model As ModelDoc2) As List(Of Feature)
            Dim lst As New List(Of Feature)
            If model Is Nothing Then Return lst
            Dim oFeat As Feature = Nothing
            Try
                oFeat = model.FirstFeature()
            Catch ex As Exception
            End Try
            Dim nGuard As Integer = 0
            While oFeat IsNot Nothing AndAlso nGuard < 100000
                lst.Add(oFeat)
                oFeat = oFeat.GetNextFeature()
                nGuard += 1
            End While
            Return lst
        End Function

        ''' <summary>The sub-features of a feature, in order.</summary>
        Public Function SubFeatures(ByVal oFeat As Feature) As List(Of Feature)
            Dim lst As New List(Of Feature)
            If oFeat Is Nothing Then Return lst
            Dim oSub As Feature = Nothing
            Try
                oSub = oFeat.GetFirstSubFeature()
            Catch ex As Exception
            End Try
            Dim nGuard As Integer = 0
            While oSub IsNot Nothing AndAlso nGuard < 10000
                lst.Add(oSub)
                oSub = oSub.GetNextSubFeature()
                nGuard += 1
            End While
            Return lst
        End Function

        ''' <summary>A parameter of an attribute, or Nothing.</summary>
        Public Function GetAttributeParameter(ByVal oAttribute As SolidWorks.Interop.sldworks.Attribute, ByVal strName As String) As Parameter
            If oAttribute Is Nothing Then Return Nothing
            Try
                Return oAttribute.GetParameter(strName)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>The string value of an attribute's parameter, "" when it has none.</summary>
        Public Function GetAttributeText(ByVal oAttribute As SolidWorks.Interop.sldworks.Attribute, ByVal strName As String) As String
            Dim oParam As Parameter = GetAttributeParameter(oAttribute, strName)
            If oParam Is Nothing Then Return ""
            Dim s As String = Nothing
            Try
                s = oParam.GetStringValue()
            Catch ex As Exception
            End Try
            If s Is Nothing Then Return ""
            Return s
        End Function

        ''' <summary>
        ''' The cavity attribute of a feature (an Attribute sub-feature with a CavityID parameter),
        ''' or Nothing.
        ''' </summary>
        Public Function FindCavityAttribute(ByVal oFeat As Feature, ByRef oAttributeFeature As Feature) As SolidWorks.Interop.sldworks.Attribute
            oAttributeFeature = Nothing
            For Each oSub As Feature In SubFeatures(oFeat)
                Dim strType As String = ""
                Try
                    strType = oSub.GetTypeName()
                Catch ex As Exception
                End Try
                If String.Equals(strType, VESTReadCavityData985.swTnAttribute, StringComparison.OrdinalIgnoreCase) Then
                    Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = Nothing
                    Try
                        oAttribute = TryCast(oSub.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute)
                    Catch ex As Exception
                    End Try
                    If oAttribute IsNot Nothing AndAlso GetAttributeParameter(oAttribute, CavityIDParameter) IsNot Nothing Then
                        oAttributeFeature = oSub
                        Return oAttribute
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The CavityID stored on a feature, "" when it is no cavity.</summary>
        Public Function CavityIDOf(ByVal oFeat As Feature) As String
            Dim oAttFeat As Feature = Nothing
            Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = FindCavityAttribute(oFeat, oAttFeat)
            If oAttribute Is Nothing Then Return ""
            Return GetAttributeText(oAttribute, CavityIDParameter).Trim
        End Function

        ''' <summary>The features of the part that carry a cavity attribute.</summary>
        Public Function CavityFeatures(ByVal model As ModelDoc2) As List(Of Feature)
            Dim lst As New List(Of Feature)
            For Each oFeat As Feature In PartFeatures(model)
                Dim oAttFeat As Feature = Nothing
                If FindCavityAttribute(oFeat, oAttFeat) IsNot Nothing Then lst.Add(oFeat)
            Next
            Return lst
        End Function

        ''' <summary>A dimension's value in metres (the first configuration's), or False.</summary>
        Public Function TryGetDimensionValue(ByVal oDim As Dimension, ByRef dValue As Double) As Boolean
            dValue = 0
            If oDim Is Nothing Then Return False
            Try
                Dim v As Object = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                Dim d() As Double = ToDoubles(v)
                If d Is Nothing OrElse d.Length = 0 Then Return False
                dValue = d(0)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>A dimension of a feature by its short name ("Depth0", "D1"), or Nothing.</summary>
        Public Function FeatureDimension(ByVal oFeat As Feature, ByVal strName As String) As Dimension
            If oFeat Is Nothing Then Return Nothing
            Try
                Return TryCast(oFeat.Parameter(strName), Dimension)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>The part the library works on: the one given, else the active document.</summary>
        Public Function ResolveModel(ByVal swApp As SldWorks, ByVal model As ModelDoc2) As ModelDoc2
            If model IsNot Nothing Then Return model
            If swApp Is Nothing Then Return Nothing
            Try
                Return swApp.ActiveDoc
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The document's length unit, from its unit setting; mm when the document does not tell.
        ''' </summary>
        Public Function DocumentLengthUnit(ByVal model As ModelDoc2) As swLengthUnit_e
            Dim nUnit As Integer = DocumentPreference(model, swUnitsLinear)
            If nUnit < 0 OrElse nUnit > 10 Then Return swLengthUnit_e.swMM
            Return CType(nUnit, swLengthUnit_e)
        End Function

        ''' <summary>A document integer setting (swUserPreferenceIntegerValue_e), or -1.</summary>
        Public Function DocumentPreference(ByVal model As ModelDoc2, ByVal nPreference As Integer) As Integer
            If model Is Nothing Then Return -1
            Try
                Return CInt(CObj(model).Extension.GetUserPreferenceInteger(nPreference, 0))
            Catch ex As Exception
                Return -1
            End Try
        End Function

    End Module

    ''' <summary>
    ''' One cavity of the part, read from its feature (see the layout at the top of this file).
    ''' Lengths are given in the unit passed to the constructor; the model keeps metres.
    ''' </summary>
    Public Class CavityData

        Private m_App As SldWorks
        Private m_Model As ModelDoc2
        Private m_Unit As swLengthUnit_e
        Private m_Feature As Feature
        Private m_Attribute As SolidWorks.Interop.sldworks.Attribute
        Private m_AttributeFeature As Feature
        Private m_SketchFeature As Feature
        Private m_Prepared As Boolean
        ' Parameter name -> value as shown to the callers (lengths in m_Unit).
        Private ReadOnly m_Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Private Shared ReadOnly GeneralNames() As String = {
            "CavityID", "FootPrintID", "ComponentID", "CavityType", "FaceLocation", "ApparentFaceLocation",
            "CavityVersion", "IsVirtual", "IsActiveCavity", "IsSunCavity", "IsAdvanceHoleCavity", "IsFootPrint",
            "AngleAlpha", "AngleBeta", "InsertionDepth", "OffsetDistance", "LSCircleNumber", "LSDepth",
            "NumberOfPorts", "PortApplicationName", "Centeroffset",
            "Free1", "Free2", "Free3", "Free4", "Free5", "Free6",
            "ThreadCircle", "ThreadClass", "ThreadPitch", "ThreadSize",
            "ThreadCircle1", "ThreadClass1", "ThreadPitch1", "ThreadSize1"}

        Private Shared ReadOnly PortFields() As String = {"Diameter", "Depth", "Flow", "Type", "Rank", "NetName"}

        Public Sub New(ByVal swApp As SldWorks, ByVal feat As Feature, Optional ByVal model As ModelDoc2 = Nothing,
                       Optional ByVal lengthUnit As swLengthUnit_e = swLengthUnit_e.swMM)
            m_App = swApp
            m_Feature = feat
            m_Model = model
            m_Unit = lengthUnit
        End Sub

#Region "Reading"

        ''' <summary>
        ''' Reads the cavity from its feature: its attribute, then the dimensions of its location
        ''' sketch. False when the feature is no cavity of this layout.
        ''' </summary>
        Public Function PrepareCavityForRead() As Boolean
            m_Prepared = False
            m_Values.Clear()
            m_Attribute = Nothing
            m_AttributeFeature = Nothing
            m_SketchFeature = Nothing
            If m_Feature Is Nothing Then Return False

            m_Attribute = FindCavityAttribute(m_Feature, m_AttributeFeature)
            If m_Attribute Is Nothing Then Return False
            If GetAttributeText(m_Attribute, CavityIDParameter).Trim = "" Then Return False

            For Each oSub As Feature In SubFeatures(m_Feature)
                Dim strType As String = ""
                Try
                    strType = oSub.GetTypeName()
                Catch ex As Exception
                End Try
                If String.Equals(strType, TypeProfileFeature, StringComparison.OrdinalIgnoreCase) Then
                    m_SketchFeature = oSub
                    Exit For
                End If
            Next

            For Each strName As String In AllParameterNames()
                m_Values(strName) = FromStored(strName, GetAttributeText(m_Attribute, strName))
            Next
            For Each strName As String In PortParameterNames(NumberOfPortsValue())
                m_Values(strName) = FromStored(strName, GetAttributeText(m_Attribute, strName))
            Next

            ReadDimensions()
            m_Prepared = True

            ' No face letter stored: the block face the centre lies on gives it.
            If GetValue("FaceLocation").Trim = "" Then
                Dim oCenter As MathPoint = Nothing
                If CavityCenterModelCord(oCenter) Then
                    Dim oFace As Face2 = FindBlockFace(ToDoubles(oCenter.ArrayData), Nothing, Double.MaxValue)
                    If oFace IsNot Nothing Then
                        Try
                            m_Values("FaceLocation") = FaceLetter(oFace.Normal)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
            Return True
        End Function

        ' The model's dimensions win over the attribute's copy.
        Private Sub ReadDimensions()
            Dim dValue As Double
            Dim dDepth0 As Double = 0
            If m_SketchFeature IsNot Nothing Then
                If TryGetDimensionValue(FeatureDimension(m_SketchFeature, "Depth0"), dValue) Then
                    dDepth0 = dValue
                Else
                    dDepth0 = ToNumber(GetAttributeText(m_Attribute, "Circle0Depth"))
                End If
                For n As Integer = 0 To 12
                    If TryGetDimensionValue(FeatureDimension(m_SketchFeature, "Dia" & n), dValue) Then
                        m_Values("Circle" & n & "Dia") = DisplayText(dValue / MetresPerUnit(m_Unit))
                    End If
                    If TryGetDimensionValue(FeatureDimension(m_SketchFeature, "Depth" & n), dValue) Then
                        ' Circles 1-11 are kept relative to the bottom of circle 0.
                        If n >= 1 AndAlso n <= 11 Then dValue -= dDepth0
                        m_Values("Circle" & n & "Depth") = DisplayText(dValue / MetresPerUnit(m_Unit))
                    End If
                Next
            End If
            If IsSlotFeature() Then
                If TryGetDimensionValue(FeatureDimension(m_Feature, "D1"), dValue) Then
                    m_Values("Circle0Depth") = DisplayText(dValue / MetresPerUnit(m_Unit))
                End If
            End If
        End Sub

        Private Function IsSlotFeature() As Boolean
            If m_Feature Is Nothing Then Return False
            Try
                Return String.Equals(m_Feature.GetTypeName(), TypeCut, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Function AllParameterNames() As List(Of String)
            Dim lst As New List(Of String)(GeneralNames)
            For n As Integer = 0 To 12
                lst.Add("Circle" & n & "Dia")
                lst.Add("Circle" & n & "Depth")
                lst.Add("Circle" & n & "Angle")
            Next
            Return lst
        End Function

        Private Shared Function PortParameterNames(ByVal nPorts As Integer) As List(Of String)
            Dim lst As New List(Of String)
            For i As Integer = 1 To nPorts
                For Each strField As String In PortFields
                    lst.Add("Port" & i & strField)
                Next
            Next
            Return lst
        End Function

        Private Function NumberOfPortsValue() As Integer
            Dim d As Double = ToNumber(GetValue("NumberOfPorts"))
            If d < 0 Then Return 0
            If d > 99 Then Return 99
            Return CInt(Math.Floor(d))
        End Function

        ' Stored text (metres) -> shown text (m_Unit).
        Private Function FromStored(ByVal strName As String, ByVal strStored As String) As String
            If strStored Is Nothing Then Return ""
            If Not IsLengthParameter(strName) Then Return strStored
            Dim d As Double
            If Not TryParseNumber(strStored, d) Then Return strStored
            Return DisplayText(d / MetresPerUnit(m_Unit))
        End Function

        ' Shown text (m_Unit) -> stored text (metres).
        Private Function ToStored(ByVal strName As String, ByVal strShown As String) As String
            If strShown Is Nothing Then Return ""
            If Not IsLengthParameter(strName) Then Return strShown
            Dim d As Double
            If Not TryParseNumber(strShown, d) Then Return strShown
            Return StoredText(d * MetresPerUnit(m_Unit))
        End Function

        Private Function GetValue(ByVal strName As String) As String
            Dim s As String = Nothing
            If m_Values.TryGetValue(strName, s) AndAlso s IsNot Nothing Then Return s
            Return ""
        End Function

        Private Sub SetValue(ByVal strName As String, ByVal strValue As String)
            m_Values(strName) = If(strValue, "")
        End Sub

        Private Function GetLength(ByVal strName As String) As Double
            Return ToNumber(GetValue(strName))
        End Function

        Private Sub SetLength(ByVal strName As String, ByVal dValue As Double)
            m_Values(strName) = DisplayText(dValue)
        End Sub

#End Region

#Region "Stored values (parameters of the cavity attribute)"

        Public ReadOnly Property CavityID As String
            Get
                Return GetValue("CavityID")
            End Get
        End Property

        Public ReadOnly Property FootPrintID As String
            Get
                Return GetValue("FootPrintID")
            End Get
        End Property

        Public ReadOnly Property ComponentID As String
            Get
                Return GetValue("ComponentID")
            End Get
        End Property

        Public ReadOnly Property CavityType As String
            Get
                Return GetValue("CavityType")
            End Get
        End Property

        Public ReadOnly Property FaceLocation As String
            Get
                Return GetValue("FaceLocation")
            End Get
        End Property

        Public ReadOnly Property AngleAlpha As String
            Get
                Return GetValue("AngleAlpha")
            End Get
        End Property

        Public ReadOnly Property AngleBeta As String
            Get
                Return GetValue("AngleBeta")
            End Get
        End Property

        Public ReadOnly Property InsertionDepth As String
            Get
                Return GetValue("InsertionDepth")
            End Get
        End Property

        Public ReadOnly Property OffsetDistance As String
            Get
                Return GetValue("OffsetDistance")
            End Get
        End Property

        Public ReadOnly Property LSCircleNumber As String
            Get
                Return GetValue("LSCircleNumber")
            End Get
        End Property

        Public ReadOnly Property LSDepth As String
            Get
                Return GetValue("LSDepth")
            End Get
        End Property

        Public ReadOnly Property NumberOfPorts As String
            Get
                Return GetValue("NumberOfPorts")
            End Get
        End Property

        Public ReadOnly Property PortApplicationName As String
            Get
                Return GetValue("PortApplicationName")
            End Get
        End Property

        Public ReadOnly Property Free1 As String
            Get
                Return GetValue("Free1")
            End Get
        End Property

        Public ReadOnly Property Free3 As String
            Get
                Return GetValue("Free3")
            End Get
        End Property

        Public ReadOnly Property Free5 As String
            Get
                Return GetValue("Free5")
            End Get
        End Property

        Public ReadOnly Property Free6 As String
            Get
                Return GetValue("Free6")
            End Get
        End Property

        Public ReadOnly Property ThreadCircle As String
            Get
                Return GetValue("ThreadCircle")
            End Get
        End Property

        Public ReadOnly Property ThreadClass As String
            Get
                Return GetValue("ThreadClass")
            End Get
        End Property

        Public ReadOnly Property ThreadPitch As String
            Get
                Return GetValue("ThreadPitch")
            End Get
        End Property

        Public ReadOnly Property ThreadSize As String
            Get
                Return GetValue("ThreadSize")
            End Get
        End Property

        Public ReadOnly Property ThreadCircle1 As String
            Get
                Return GetValue("ThreadCircle1")
            End Get
        End Property

        Public ReadOnly Property ThreadClass1 As String
            Get
                Return GetValue("ThreadClass1")
            End Get
        End Property

        Public ReadOnly Property ThreadPitch1 As String
            Get
                Return GetValue("ThreadPitch1")
            End Get
        End Property

        Public ReadOnly Property ThreadSize1 As String
            Get
                Return GetValue("ThreadSize1")
            End Get
        End Property

        Public ReadOnly Property Circle0Dia As String
            Get
                Return GetValue("Circle0Dia")
            End Get
        End Property

        Public Property Circle0Depth As String
            Get
                Return GetValue("Circle0Depth")
            End Get
            Set(value As String)
                SetValue("Circle0Depth", value)
            End Set
        End Property

        Public ReadOnly Property Circle0Angle As String
            Get
                Return GetValue("Circle0Angle")
            End Get
        End Property

        Public ReadOnly Property Circle1Dia As String
            Get
                Return GetValue("Circle1Dia")
            End Get
        End Property

        Public ReadOnly Property Circle1Depth As String
            Get
                Return GetValue("Circle1Depth")
            End Get
        End Property

        Public ReadOnly Property Circle1Angle As String
            Get
                Return GetValue("Circle1Angle")
            End Get
        End Property

        Public ReadOnly Property Circle2Dia As String
            Get
                Return GetValue("Circle2Dia")
            End Get
        End Property

        Public ReadOnly Property Circle2Depth As String
            Get
                Return GetValue("Circle2Depth")
            End Get
        End Property

        Public ReadOnly Property Circle2Angle As String
            Get
                Return GetValue("Circle2Angle")
            End Get
        End Property

        Public ReadOnly Property Circle3Dia As String
            Get
                Return GetValue("Circle3Dia")
            End Get
        End Property

        Public ReadOnly Property Circle3Depth As String
            Get
                Return GetValue("Circle3Depth")
            End Get
        End Property

        Public ReadOnly Property Circle3Angle As String
            Get
                Return GetValue("Circle3Angle")
            End Get
        End Property

        Public ReadOnly Property Circle4Dia As String
            Get
                Return GetValue("Circle4Dia")
            End Get
        End Property

        Public ReadOnly Property Circle4Depth As String
            Get
                Return GetValue("Circle4Depth")
            End Get
        End Property

        Public ReadOnly Property Circle4Angle As String
            Get
                Return GetValue("Circle4Angle")
            End Get
        End Property

        Public ReadOnly Property Circle5Dia As String
            Get
                Return GetValue("Circle5Dia")
            End Get
        End Property

        Public ReadOnly Property Circle5Depth As String
            Get
                Return GetValue("Circle5Depth")
            End Get
        End Property

        Public ReadOnly Property Circle5Angle As String
            Get
                Return GetValue("Circle5Angle")
            End Get
        End Property

        Public ReadOnly Property Circle6Dia As String
            Get
                Return GetValue("Circle6Dia")
            End Get
        End Property

        Public ReadOnly Property Circle6Depth As String
            Get
                Return GetValue("Circle6Depth")
            End Get
        End Property

        Public ReadOnly Property Circle6Angle As String
            Get
                Return GetValue("Circle6Angle")
            End Get
        End Property

        Public ReadOnly Property Circle7Dia As String
            Get
                Return GetValue("Circle7Dia")
            End Get
        End Property

        Public ReadOnly Property Circle7Depth As String
            Get
                Return GetValue("Circle7Depth")
            End Get
        End Property

        Public ReadOnly Property Circle7Angle As String
            Get
                Return GetValue("Circle7Angle")
            End Get
        End Property

        Public ReadOnly Property Circle8Dia As String
            Get
                Return GetValue("Circle8Dia")
            End Get
        End Property

        Public ReadOnly Property Circle8Depth As String
            Get
                Return GetValue("Circle8Depth")
            End Get
        End Property

        Public ReadOnly Property Circle8Angle As String
            Get
                Return GetValue("Circle8Angle")
            End Get
        End Property

        Public ReadOnly Property Circle9Dia As String
            Get
                Return GetValue("Circle9Dia")
            End Get
        End Property

        Public ReadOnly Property Circle9Depth As String
            Get
                Return GetValue("Circle9Depth")
            End Get
        End Property

        Public ReadOnly Property Circle9Angle As String
            Get
                Return GetValue("Circle9Angle")
            End Get
        End Property

        Public ReadOnly Property Circle10Dia As String
            Get
                Return GetValue("Circle10Dia")
            End Get
        End Property

        Public ReadOnly Property Circle10Depth As String
            Get
                Return GetValue("Circle10Depth")
            End Get
        End Property

        Public ReadOnly Property Circle10Angle As String
            Get
                Return GetValue("Circle10Angle")
            End Get
        End Property

        Public ReadOnly Property Circle11Dia As String
            Get
                Return GetValue("Circle11Dia")
            End Get
        End Property

        Public ReadOnly Property Circle11Depth As String
            Get
                Return GetValue("Circle11Depth")
            End Get
        End Property

        Public ReadOnly Property Circle11Angle As String
            Get
                Return GetValue("Circle11Angle")
            End Get
        End Property

        Public ReadOnly Property Circle12Dia As String
            Get
                Return GetValue("Circle12Dia")
            End Get
        End Property

        Public Property Circle12Depth As String
            Get
                Return GetValue("Circle12Depth")
            End Get
            Set(value As String)
                SetValue("Circle12Depth", value)
            End Set
        End Property

        Public ReadOnly Property Circle12Angle As String
            Get
                Return GetValue("Circle12Angle")
            End Get
        End Property

#End Region

#Region "Properties"

        ''' <summary>The cavity's feature.</summary>
        Public ReadOnly Property swFeature As Feature
            Get
                Return m_Feature
            End Get
        End Property

        ''' <summary>The face letter the cavity counts as on; its own face when none is stored.</summary>
        Public ReadOnly Property ApparentFaceLocation As String
            Get
                Dim s As String = GetValue("ApparentFaceLocation")
                If s.Trim = "" Then s = FaceLocation
                Return s
            End Get
        End Property

        ''' <summary>The layout version of the cavity; 2 (the current one) when none is stored.</summary>
        Public ReadOnly Property CavityVersion As Integer
            Get
                If GetValue("CavityVersion").Trim = "" Then Return 2
                Return CInt(Math.Floor(ToNumber(GetValue("CavityVersion"))))
            End Get
        End Property

        Public ReadOnly Property IsVirtual As Boolean
            Get
                Return ToBoolean(GetValue("IsVirtual"), False)
            End Get
        End Property

        Public ReadOnly Property IsActiveCavity As Boolean
            Get
                Return ToBoolean(GetValue("IsActiveCavity"), True)
            End Get
        End Property

        Public ReadOnly Property IsSunCavity As Boolean
            Get
                Return ToBoolean(GetValue("IsSunCavity"), False)
            End Get
        End Property

        Public ReadOnly Property IsAdvanceHoleCavity As Boolean
            Get
                Return ToBoolean(GetValue("IsAdvanceHoleCavity"), False)
            End Get
        End Property

        ''' <summary>True for a cavity of a footprint (FootPrintID set), unless stored otherwise.</summary>
        Public ReadOnly Property IsFootPrint As Boolean
            Get
                Return ToBoolean(GetValue("IsFootPrint"), FootPrintID.Trim <> "")
            End Get
        End Property

        ''' <summary>The library is the full MDTools, not the Lite edition.</summary>
        Public Shared ReadOnly Property IsMDToolsLite As Boolean
            Get
                Return False
            End Get
        End Property

#End Region

#Region "Location, axis, face"

        ''' <summary>The cavity's location sketch (its first ProfileFeature sub-feature).</summary>
        Public Function GetCavitySelectionSketch(ByRef SelectionSketch As Sketch) As Boolean
            If Not EnsurePrepared() Then Return False
            If m_SketchFeature Is Nothing Then Return False
            Dim oSketch As Sketch = Nothing
            Try
                oSketch = TryCast(m_SketchFeature.GetSpecificFeature2(), Sketch)
            Catch ex As Exception
            End Try
            If oSketch Is Nothing Then Return False
            SelectionSketch = oSketch
            Return True
        End Function

        ''' <summary>The cavity centre in model coordinates (metres).</summary>
        Public Function CavityCenterModelCord(ByRef Center As MathPoint) As Boolean
            Dim oPoint As SketchPoint = Nothing
            Dim oSketch As Sketch = Nothing
            If Not GetLocationPoint(oSketch, oPoint) Then Return False
            Dim oMathUtil As MathUtility = MathUtil()
            If oMathUtil Is Nothing Then Return False
            Dim oPt As MathPoint = oMathUtil.CreatePoint(New Double() {oPoint.X, oPoint.Y, oPoint.Z})
            Dim oXform As MathTransform = Nothing
            Try
                oXform = oSketch.ModelToSketchTransform
            Catch ex As Exception
            End Try
            If oXform IsNot Nothing Then
                oPt = oPt.MultiplyTransform(oXform.Inverse())
            End If
            Center = oPt
            Return True
        End Function

        ''' <summary>
        ''' The drilling direction (a unit vector into the block): A -Y, B -Z, C +Y, D +X, E -X,
        ''' F +Z, as MManifoldResize.GetVectorAccToFace.
        ''' </summary>
        Public Sub CavityAxis(ByRef Axis As MathVector)
            Dim oMathUtil As MathUtility = MathUtil()
            If oMathUtil Is Nothing Then Exit Sub
            Dim n() As Double = FaceNormal(FaceLocation)
            If n Is Nothing Then
                ' No letter: the face the centre lies on tells.
                Dim oFace As Face2 = Nothing
                GetCavityFace(oFace)
                If oFace IsNot Nothing Then
                    Try
                        n = ToDoubles(oFace.Normal)
                    Catch ex As Exception
                        n = Nothing
                    End Try
                End If
            End If
            If n Is Nothing OrElse n.Length < 3 Then Exit Sub
            Dim dLen As Double = Math.Sqrt(n(0) * n(0) + n(1) * n(1) + n(2) * n(2))
            If dLen = 0 Then Exit Sub
            Axis = oMathUtil.CreateVector(New Double() {-n(0) / dLen, -n(1) / dLen, -n(2) / dLen})
        End Sub

        ''' <summary>
        ''' The block face the cavity is drilled from: the planar face, not the cavity's own, on
        ''' which the centre lies and whose outward normal is that of the cavity's face letter.
        ''' </summary>
        Public Sub GetCavityFace(ByRef Face As Face2)
            Dim oCenter As MathPoint = Nothing
            If Not CavityCenterModelCord(oCenter) Then Exit Sub
            Dim oFace As Face2 = FindBlockFace(ToDoubles(oCenter.ArrayData), FaceNormal(GetValue("FaceLocation")), 0.00001)
            If oFace IsNot Nothing Then Face = oFace
        End Sub

        ' The planar face (not of this cavity) nearest to c, with the outward normal vNormal when
        ' given, no farther than dTolerance (metres).
        Private Function FindBlockFace(ByVal c() As Double, ByVal vNormal() As Double, ByVal dTolerance As Double) As Face2
            Dim oModel As ModelDoc2 = ModelDoc()
            If oModel Is Nothing OrElse c Is Nothing Then Return Nothing
            Dim oBest As Face2 = Nothing
            Dim dBest As Double = Double.MaxValue
            For Each oFeat As Feature In PartFeatures(oModel)
                If oFeat Is m_Feature Then Continue For
                Dim vFaces As Object = Nothing
                Try
                    vFaces = oFeat.GetFaces()
                Catch ex As Exception
                End Try
                For Each o As Object In ToObjects(vFaces)
                    Dim oFace As Face2 = TryCast(o, Face2)
                    If oFace Is Nothing Then Continue For
                    Dim n() As Double = Nothing
                    Try
                        n = ToDoubles(oFace.Normal)
                    Catch ex As Exception
                    End Try
                    If n Is Nothing OrElse n.Length < 3 Then Continue For
                    ' Curved faces have no normal.
                    If n(0) * n(0) + n(1) * n(1) + n(2) * n(2) < 0.25 Then Continue For
                    If vNormal IsNot Nothing Then
                        If n(0) * vNormal(0) + n(1) * vNormal(1) + n(2) * vNormal(2) < 0.999 Then Continue For
                    End If
                    Dim dDist As Double = DistanceToFace(oFace, c)
                    If dDist < dBest Then
                        dBest = dDist
                        oBest = oFace
                    End If
                Next
            Next
            If dBest <= dTolerance Then Return oBest
            Return Nothing
        End Function

        Private Shared Function DistanceToFace(ByVal oFace As Face2, ByVal c() As Double) As Double
            Try
                Dim p() As Double = ToDoubles(oFace.GetClosestPointOn(c(0), c(1), c(2)))
                If p Is Nothing OrElse p.Length < 3 Then Return Double.MaxValue
                Return Math.Sqrt((p(0) - c(0)) ^ 2 + (p(1) - c(1)) ^ 2 + (p(2) - c(2)) ^ 2)
            Catch ex As Exception
                Return Double.MaxValue
            End Try
        End Function

        ''' <summary>
        ''' The centre of the cavity this one hangs on: the footprint's parent cavity, else the
        ''' cavity named in Free1 (the parent cavity of a footprint gives its own centre). False
        ''' when there is none.
        ''' </summary>
        Public Function GetParentCavityCenterPointV1(ByVal swApp As SldWorks, ByRef CenterPoint As MathPoint) As Boolean
            If Not EnsurePrepared() Then Return False
            If swApp IsNot Nothing AndAlso m_App Is Nothing Then m_App = swApp
            Dim lstIDs As New List(Of String)
            If FootPrintID.Trim <> "" AndAlso FootPrintID.Trim <> CavityID.Trim Then lstIDs.Add(FootPrintID.Trim)
            If Free1.Trim <> "" AndAlso Free1.Trim <> CavityID.Trim Then lstIDs.Add(Free1.Trim)
            For Each strID As String In lstIDs
                For Each oFeat As Feature In CavityFeatures(ModelDoc())
                    If oFeat Is m_Feature Then Continue For
                    If String.Equals(CavityIDOf(oFeat), strID, StringComparison.OrdinalIgnoreCase) Then
                        Dim oParent As New CavityData(m_App, oFeat, ModelDoc(), m_Unit)
                        If oParent.PrepareCavityForRead() Then
                            Dim oPt As MathPoint = Nothing
                            If oParent.CavityCenterModelCord(oPt) Then
                                CenterPoint = oPt
                                Return True
                            End If
                        End If
                    End If
                Next
            Next
            ' The footprint's parent cavity is its own parent.
            If FootPrintID.Trim <> "" AndAlso String.Equals(FootPrintID.Trim, CavityID.Trim, StringComparison.OrdinalIgnoreCase) Then
                Return CavityCenterModelCord(CenterPoint)
            End If
            Return False
        End Function

        ''' <summary>
        ''' The features of every cavity of this cavity's footprint (this one included), added to
        ''' Cavities (made when Nothing). Nothing is added for a cavity of no footprint.
        ''' </summary>
        Public Sub GetAllCavitiesOfFootprint(ByRef Cavities As Collection)
            If Cavities Is Nothing Then Cavities = New Collection
            If Not EnsurePrepared() Then Exit Sub
            For Each oFeat As Feature In FootprintFeatures()
                Cavities.Add(oFeat)
            Next
        End Sub

        Private Function FootprintFeatures() As List(Of Feature)
            Dim lst As New List(Of Feature)
            Dim strFP As String = FootPrintID.Trim
            If strFP = "" Then Return lst
            For Each oFeat As Feature In CavityFeatures(ModelDoc())
                Dim oAttFeat As Feature = Nothing
                Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = FindCavityAttribute(oFeat, oAttFeat)
                If String.Equals(GetAttributeText(oAttribute, "FootPrintID").Trim, strFP, StringComparison.OrdinalIgnoreCase) Then
                    lst.Add(oFeat)
                End If
            Next
            Return lst
        End Function

#End Region

#Region "Moving"

        ''' <summary>
        ''' Moves the cavity so that its centre is NewCenter (model coordinates, metres): its
        ''' location sketch point is set there. A footprint's parent cavity takes the other cavities
        ''' of the footprint with it. Flag: rebuild the part afterwards.
        ''' </summary>
        Public Sub MoveCavity(ByVal NewCenter As MathPoint, Optional ByVal Flag As Boolean = True)
            MoveWithFootprint(NewCenter, Nothing)
            If Flag Then Rebuild()
        End Sub

        ''' <summary>
        ''' MoveCavity for the block tools: also moves the engravings of EmbossTextColl (from
        ''' LayoutVariables.GetEmbossTextCollection) that belong to a moved cavity, by the same
        ''' amount. Flag: rebuild the part afterwards.
        ''' </summary>
        Public Sub MoveCavityStretchAndModifyBlock(ByVal NewCenter As MathPoint, ByVal EmbossTextColl As Object, ByVal Flag As Boolean)
            MoveWithFootprint(NewCenter, EmbossTextColl)
            If Flag Then Rebuild()
        End Sub

        ''' <summary>
        ''' Puts the cavity at NewCenter again with its current data: moves it and writes its
        ''' attribute. Flag: rebuild the part afterwards.
        ''' </summary>
        Public Sub ReCreateAtNewLocation(ByVal NewCenter As MathPoint, ByVal Flag As Boolean)
            MoveWithFootprint(NewCenter, Nothing)
            Update(Flag)
        End Sub

        Private Sub MoveWithFootprint(ByVal NewCenter As MathPoint, ByVal EmbossTextColl As Object)
            If NewCenter Is Nothing Then Exit Sub
            If Not EnsurePrepared() Then Exit Sub
            Dim oOld As MathPoint = Nothing
            If Not CavityCenterModelCord(oOld) Then Exit Sub
            Dim a() As Double = ToDoubles(oOld.ArrayData)
            Dim b() As Double = ToDoubles(NewCenter.ArrayData)
            Dim delta() As Double = {b(0) - a(0), b(1) - a(1), b(2) - a(2)}
            If Math.Abs(delta(0)) < 0.000000001 AndAlso Math.Abs(delta(1)) < 0.000000001 AndAlso Math.Abs(delta(2)) < 0.000000001 Then Exit Sub

            Dim lstMoved As New List(Of String)
            If Not SetLocation(b) Then Exit Sub
            lstMoved.Add(CavityID.Trim)

            ' The other cavities of a footprint hang on its parent cavity.
            If FootPrintID.Trim <> "" AndAlso String.Equals(FootPrintID.Trim, CavityID.Trim, StringComparison.OrdinalIgnoreCase) Then
                For Each oFeat As Feature In FootprintFeatures()
                    If oFeat Is m_Feature Then Continue For
                    Dim oChild As New CavityData(m_App, oFeat, ModelDoc(), m_Unit)
                    If Not oChild.PrepareCavityForRead() Then Continue For
                    If String.Equals(oChild.CavityID.Trim, CavityID.Trim, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim oChildCenter As MathPoint = Nothing
                    If oChild.CavityCenterModelCord(oChildCenter) Then
                        Dim c() As Double = ToDoubles(oChildCenter.ArrayData)
                        If oChild.SetLocation(New Double() {c(0) + delta(0), c(1) + delta(1), c(2) + delta(2)}) Then
                            lstMoved.Add(oChild.CavityID.Trim)
                        End If
                    End If
                Next
            End If

            If EmbossTextColl IsNot Nothing Then
                MoveEngravings(EmbossTextColl, lstMoved, delta)
            End If
        End Sub

        ''' <summary>Sets the location sketch point to the model point p (metres).</summary>
        Friend Function SetLocation(ByVal p() As Double) As Boolean
            Dim oPoint As SketchPoint = Nothing
            Dim oSketch As Sketch = Nothing
            If Not GetLocationPoint(oSketch, oPoint) Then Return False
            Dim s() As Double = ModelToSketch(oSketch, p)
            If s Is Nothing Then Return False
            EditSketchPoints(m_SketchFeature, New List(Of SketchPoint) From {oPoint}, New List(Of Double()) From {s})
            Return True
        End Function

        Private Sub MoveEngravings(ByVal EmbossTextColl As Object, ByVal lstMoved As List(Of String), ByVal delta() As Double)
            For Each o As Object In ToObjects(EmbossTextColl)
                Dim oText As EmbossText = TryCast(o, EmbossText)
                If oText Is Nothing OrElse oText.SketchFeature Is Nothing Then Continue For
                If oText.CavityID.Trim = "" Then Continue For
                Dim bMine As Boolean = False
                For Each strID As String In lstMoved
                    If String.Equals(strID, oText.CavityID.Trim, StringComparison.OrdinalIgnoreCase) Then bMine = True
                Next
                If Not bMine Then Continue For
                Dim oSketch As Sketch = Nothing
                Try
                    oSketch = TryCast(oText.SketchFeature.GetSpecificFeature2(), Sketch)
                Catch ex As Exception
                End Try
                If oSketch Is Nothing Then Continue For
                Dim lstPoints As New List(Of SketchPoint)
                Dim lstCoords As New List(Of Double())
                For Each op As Object In ToObjects(SafeSketchPoints(oSketch))
                    Dim oPt As SketchPoint = TryCast(op, SketchPoint)
                    If oPt Is Nothing Then Continue For
                    Dim m() As Double = SketchToModel(oSketch, New Double() {oPt.X, oPt.Y, oPt.Z})
                    If m Is Nothing Then Continue For
                    Dim s() As Double = ModelToSketch(oSketch, New Double() {m(0) + delta(0), m(1) + delta(1), m(2) + delta(2)})
                    If s Is Nothing Then Continue For
                    lstPoints.Add(oPt)
                    lstCoords.Add(s)
                Next
                If lstPoints.Count > 0 Then EditSketchPoints(oText.SketchFeature, lstPoints, lstCoords)
            Next
        End Sub

        ' Edits the sketch as the block tools do: select it, EditSketch, set the points, close it.
        Private Sub EditSketchPoints(ByVal oSketchFeature As Feature, ByVal lstPoints As List(Of SketchPoint), ByVal lstCoords As List(Of Double()))
            Dim oModel As ModelDoc2 = ModelDoc()
            Dim bEditing As Boolean = False
            Try
                If oModel IsNot Nothing AndAlso oSketchFeature IsNot Nothing Then
                    oModel.ClearSelection2(True)
                    If oSketchFeature.Select2(False, 0) Then
                        oModel.EditSketch()
                        bEditing = True
                    End If
                End If
            Catch ex As Exception
            End Try
            For i As Integer = 0 To lstPoints.Count - 1
                Dim s() As Double = lstCoords(i)
                lstPoints(i).SetCoords(s(0), s(1), s(2))
            Next
            Try
                If bEditing Then oModel.InsertSketch2(False)
                If oModel IsNot Nothing Then oModel.ClearSelection2(True)
            Catch ex As Exception
            End Try
        End Sub

        Private Function GetLocationPoint(ByRef oSketch As Sketch, ByRef oPoint As SketchPoint) As Boolean
            If Not GetCavitySelectionSketch(oSketch) Then Return False
            Dim lst As List(Of Object) = ToObjects(SafeSketchPoints(oSketch))
            If lst.Count = 0 Then Return False
            oPoint = TryCast(lst(0), SketchPoint)
            Return oPoint IsNot Nothing
        End Function

        Private Shared Function SafeSketchPoints(ByVal oSketch As Sketch) As Object
            Try
                Return oSketch.GetSketchPoints()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function ModelToSketch(ByVal oSketch As Sketch, ByVal p() As Double) As Double()
            Dim oMathUtil As MathUtility = MathUtil()
            If oMathUtil Is Nothing Then Return Nothing
            Dim oPt As MathPoint = oMathUtil.CreatePoint(New Double() {p(0), p(1), p(2)})
            Try
                Dim oXform As MathTransform = oSketch.ModelToSketchTransform
                If oXform IsNot Nothing Then oPt = oPt.MultiplyTransform(oXform)
            Catch ex As Exception
            End Try
            Return ToDoubles(oPt.ArrayData)
        End Function

        Private Function SketchToModel(ByVal oSketch As Sketch, ByVal p() As Double) As Double()
            Dim oMathUtil As MathUtility = MathUtil()
            If oMathUtil Is Nothing Then Return Nothing
            Dim oPt As MathPoint = oMathUtil.CreatePoint(New Double() {p(0), p(1), p(2)})
            Try
                Dim oXform As MathTransform = oSketch.ModelToSketchTransform
                If oXform IsNot Nothing Then oPt = oPt.MultiplyTransform(oXform.Inverse())
            Catch ex As Exception
            End Try
            Return ToDoubles(oPt.ArrayData)
        End Function

#End Region


#Region "Circles and drill"

        Private Shared Function CircleName(ByVal Index As Short, ByVal strField As String) As String
            Return "Circle" & Index & strField
        End Function

        Private Shared Function ValidIndex(ByVal Index As Short) As Boolean
            Return Index >= 0 AndAlso Index <= 12
        End Function

        ''' <summary>Diameter of step Index (0 when the step has none).</summary>
        Public Function GetCircleDia(ByVal Index As Short) As Double
            If Not ValidIndex(Index) Then Return 0
            Return GetLength(CircleName(Index, "Dia"))
        End Function

        ''' <summary>
        ''' Depth of step Index as stored: from the block face for circles 0 and 12, from the bottom
        ''' of circle 0 for circles 1-11.
        ''' </summary>
        Public Function GetCircleDepth(ByVal Index As Short) As Double
            If Not ValidIndex(Index) Then Return 0
            Return GetLength(CircleName(Index, "Depth"))
        End Function

        ''' <summary>Half angle of step Index's bottom cone, in degrees.</summary>
        Public Function GetCircleAngle(ByVal Index As Short) As Double
            If Not ValidIndex(Index) Then Return 0
            Return ToNumber(GetValue(CircleName(Index, "Angle")))
        End Function

        ''' <summary>Depth of the bottom of step Index from the block face.</summary>
        Public Function GetCircleDepthFromFace(ByVal Index As Short) As Double
            If Not ValidIndex(Index) Then Return 0
            If Index >= 1 AndAlso Index <= 11 Then Return GetCircleDepth(0) + GetCircleDepth(Index)
            Return GetCircleDepth(Index)
        End Function

        Private Function HasCircle(ByVal Index As Short) As Boolean
            Return GetCircleDia(Index) > 0
        End Function

        ''' <summary>
        ''' The drill: circle 12 when it has a diameter, else the last step that has one (0 when
        ''' none has).
        ''' </summary>
        Public Function GetDrillIndex() As Short
            For n As Short = 12 To 0 Step -1
                If HasCircle(n) Then Return n
            Next
            Return 0
        End Function

        ''' <summary>The drill's depth from the block face.</summary>
        Public Function GetDrillDepth() As String
            Return DisplayText(GetCircleDepthFromFace(GetDrillIndex()))
        End Function

        ''' <summary>The drill's diameter.</summary>
        Public Function GetDrillDia() As String
            Return DisplayText(GetCircleDia(GetDrillIndex()))
        End Function

        ''' <summary>
        ''' The least depth (from the block face) the drill may have: the bottom of the deepest
        ''' other step. 0 when the drill is the only step.
        ''' </summary>
        Public Function GetMinDrillDepth() As Double
            Dim nDrill As Short = GetDrillIndex()
            Dim dMin As Double = 0
            For n As Short = 0 To 11
                If n = nDrill Then Continue For
                If n > nDrill AndAlso nDrill <> 12 Then Continue For
                If HasCircle(n) Then dMin = Math.Max(dMin, GetCircleDepthFromFace(n))
            Next
            Return dMin
        End Function

        ''' <summary>
        ''' GetMinDrillDepth as a value of the drill circle's own depth (circles 1-11 count from
        ''' the bottom of circle 0).
        ''' </summary>
        Public ReadOnly Property GetMinDrillDepth2 As Double
            Get
                Dim nDrill As Short = GetDrillIndex()
                Dim dMin As Double = GetMinDrillDepth()
                If nDrill >= 1 AndAlso nDrill <= 11 Then dMin = Math.Max(0, dMin - GetCircleDepth(0))
                Return dMin
            End Get
        End Property

        ''' <summary>
        ''' Sets the stored depth of step Index (as GetCircleDepth gives it) and writes it to the
        ''' part: the attribute and the cut's dimensions. The part is rebuilt by the caller.
        ''' </summary>
        Public Sub SetCircleDepth(ByVal Index As Short, ByVal Depth As Double)
            If Not ValidIndex(Index) Then Exit Sub
            EnsurePrepared()
            SetLength(CircleName(Index, "Depth"), Depth)
            WriteToPart()
        End Sub

        ''' <summary>Sets the drill's depth from the block face and writes it to the part.</summary>
        Public Sub SetDrillDepth(ByVal Depth As Double)
            EnsurePrepared()
            Dim nDrill As Short = GetDrillIndex()
            Dim dValue As Double = Depth
            If nDrill >= 1 AndAlso nDrill <= 11 Then dValue = Depth - GetCircleDepth(0)
            SetLength(CircleName(nDrill, "Depth"), dValue)
            WriteToPart()
        End Sub

#End Region

#Region "Ports"

        Private Function PortValue(ByVal PortIndex As Short, ByVal strField As String) As String
            Return GetValue("Port" & PortIndex & strField)
        End Function

        Public Function GetPortDiameter(ByVal PortIndex As Short) As String
            Return PortValue(PortIndex, "Diameter")
        End Function

        Public Function GetPortDepth(ByVal PortIndex As Short) As String
            Return PortValue(PortIndex, "Depth")
        End Function

        Public Function GetPortFlow(ByVal PortIndex As Short) As Double
            Return ToNumber(PortValue(PortIndex, "Flow"))
        End Function

        Public Function GetPortType(ByVal PortIndex As Short) As String
            Return PortValue(PortIndex, "Type")
        End Function

        Public Function GetPortRank(ByVal PortIndex As Short) As Integer
            Return CInt(Math.Floor(ToNumber(PortValue(PortIndex, "Rank"))))
        End Function

        Public Function GetPortNetName(ByVal PortIndex As Short) As String
            Return PortValue(PortIndex, "NetName")
        End Function

#End Region

#Region "Writing"

        ''' <summary>
        ''' Writes every value back to the cavity's attribute and dimensions. Flag: rebuild the
        ''' part afterwards.
        ''' </summary>
        Public Sub Update(ByVal Flag As Boolean)
            If Not EnsurePrepared() Then Exit Sub
            WriteToPart()
            If Flag Then Rebuild()
        End Sub

        Private Sub WriteToPart()
            If m_Attribute Is Nothing Then Exit Sub
            Dim lstNames As List(Of String) = AllParameterNames()
            lstNames.AddRange(PortParameterNames(NumberOfPortsValue()))
            Dim lstMissing As New List(Of String)
            For Each strName As String In lstNames
                Dim strStored As String = ToStored(strName, GetValue(strName))
                Dim oParam As Parameter = GetAttributeParameter(m_Attribute, strName)
                If oParam Is Nothing Then
                    If strStored <> "" Then lstMissing.Add(strName)
                    Continue For
                End If
                If oParam.GetStringValue() <> strStored Then
                    oParam.SetStringValue2(strStored, swInConfigurationOpts_e.swAllConfiguration, "")
                End If
            Next
            If lstMissing.Count > 0 Then RemakeAttribute(lstNames)
            WriteDimensions()
        End Sub

        ' The attribute lacks parameters that now have values: it is made again with all of them.
        Private Sub RemakeAttribute(ByVal lstNames As List(Of String))
            Dim oModel As ModelDoc2 = ModelDoc()
            If m_App Is Nothing OrElse oModel Is Nothing Then Exit Sub
            Dim strInstance As String = CavityAttributePrefix & m_Feature.Name
            Try
                If m_AttributeFeature IsNot Nothing AndAlso m_AttributeFeature.Name <> "" Then strInstance = m_AttributeFeature.Name
            Catch ex As Exception
            End Try

            ' The current values go to the new attribute.
            Dim dicOld As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each strName As String In lstNames
                dicOld(strName) = ToStored(strName, GetValue(strName))
            Next

            ' The registered definition may lack parameters: one named by their number holds them all.
            m_Attribute.Delete(False)
            Dim oDef As AttributeDef = m_App.DefineAttribute(CavityAttributeDefinition & "_" & lstNames.Count)
            For Each strName As String In lstNames
                oDef.AddParameter(strName, swParamType_e.swParamTypeString, 0, 0)
            Next
            oDef.Register()
            m_Attribute = oDef.CreateInstance5(oModel, m_Feature, strInstance, 0, swInConfigurationOpts_e.swAllConfiguration)
            If m_Attribute Is Nothing Then Exit Sub
            For Each kv As KeyValuePair(Of String, String) In dicOld
                GetAttributeParameter(m_Attribute, kv.Key).SetStringValue2(kv.Value, swInConfigurationOpts_e.swAllConfiguration, "")
            Next
            FindCavityAttribute(m_Feature, m_AttributeFeature)
        End Sub

        ' The cut's dimensions follow the data.
        Private Sub WriteDimensions()
            If m_SketchFeature IsNot Nothing Then
                For n As Short = 0 To 12
                    Dim oDim As Dimension = FeatureDimension(m_SketchFeature, "Depth" & n)
                    If oDim IsNot Nothing AndAlso GetValue(CircleName(n, "Depth")).Trim <> "" Then
                        SetDimension(oDim, GetCircleDepthFromFace(n) * MetresPerUnit(m_Unit))
                    End If
                    oDim = FeatureDimension(m_SketchFeature, "Dia" & n)
                    If oDim IsNot Nothing AndAlso GetValue(CircleName(n, "Dia")).Trim <> "" Then
                        SetDimension(oDim, GetCircleDia(n) * MetresPerUnit(m_Unit))
                    End If
                Next
            End If
            If IsSlotFeature() AndAlso GetValue("Circle0Depth").Trim <> "" Then
                Dim oDim As Dimension = FeatureDimension(m_Feature, "D1")
                If oDim IsNot Nothing Then SetDimension(oDim, GetCircleDepth(0) * MetresPerUnit(m_Unit))
            End If
        End Sub

        Private Shared Sub SetDimension(ByVal oDim As Dimension, ByVal dMetres As Double)
            Dim dOld As Double
            If TryGetDimensionValue(oDim, dOld) AndAlso Math.Abs(dOld - dMetres) < 0.000000000001 Then Exit Sub
            Try
                oDim.SetSystemValue3(dMetres, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, Nothing)
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Helpers"

        Private Function EnsurePrepared() As Boolean
            If m_Prepared Then Return True
            Return PrepareCavityForRead()
        End Function

        Private Function ModelDoc() As ModelDoc2
            If m_Model Is Nothing Then m_Model = ResolveModel(m_App, Nothing)
            Return m_Model
        End Function

        Private Function MathUtil() As MathUtility
            If m_App Is Nothing Then Return Nothing
            Try
                Return m_App.GetMathUtility()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Sub Rebuild()
            Dim oModel As ModelDoc2 = ModelDoc()
            If oModel Is Nothing Then Exit Sub
            Try
                oModel.EditRebuild3()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' A length in pixels drawn for 96 DPI, scaled to the DPI of the screen Form is on.
        ''' </summary>
        Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal Form As Form) As Double
            If Form Is Nothing Then Return Value
            Try
                Using g As Graphics = Form.CreateGraphics()
                    Return Value * g.DpiX / VESTReadCavityData985._4kUtils.StandardDpi
                End Using
            Catch ex As Exception
                Return Value
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' One engraving (text sketch) of the part and the cavity it belongs to.
    ''' </summary>
    Public Class EmbossText
        ''' <summary>The attribute feature VESTATTRIBUTEEMBOSS(k).</summary>
        Public Property AttributeFeature As Feature
        ''' <summary>The text sketch that owns the attribute.</summary>
        Public Property SketchFeature As Feature
        ''' <summary>The engraving made from the sketch (its first child), or Nothing.</summary>
        Public Property EngravingFeature As Feature
        ''' <summary>GUID of the cavity the text belongs to, "" when none.</summary>
        Public Property CavityID As String = ""
    End Class

    ''' <summary>
    ''' The part-wide settings of the cavity tools (units, precision, block size, library folder)
    ''' and the search for cavities.
    ''' </summary>
    Public Class LayoutVariables

        ''' <summary>Environment variable that, when set, names the material library folder.</summary>
        Public Const LibraryPathVariable As String = "VEST_MDTOOLS_LIBRARYPATH"
        ''' <summary>Folder of the material library next to this assembly.</summary>
        Public Const LibraryFolderName As String = "Library"

        Private m_App As SldWorks
        Private m_Model As ModelDoc2

        ' Highlight colour of HighLightCavity and the colours it replaced (by feature).
        Private Shared ReadOnly HighlightColour() As Double = {1.0, 0.5, 0.0, 1.0, 1.0, 0.5, 0.4, 0.0, 0.0}
        Private Shared ReadOnly m_SavedColours As New Dictionary(Of Feature, Object)

        Public Sub New(Optional ByVal swApp As SldWorks = Nothing, Optional ByVal model As ModelDoc2 = Nothing)
            m_App = swApp
            m_Model = model
        End Sub

#Region "Settings"

        ''' <summary>
        ''' The folder of the material library: the environment variable VEST_MDTOOLS_LIBRARYPATH
        ''' when set, else the folder "Library" next to this assembly (Libraries.dll), which the
        ''' build ships.
        ''' </summary>
        Public ReadOnly Property LibraryPath As String
            Get
                Dim strPath As String = Environment.GetEnvironmentVariable(LibraryPathVariable)
                If Not String.IsNullOrEmpty(strPath) Then Return strPath
                Return Path.Combine(Path.GetDirectoryName(GetType(LayoutVariables).Assembly.Location), LibraryFolderName)
            End Get
        End Property

        ''' <summary>
        ''' The document's length unit. Flag: give the unit the tools work in, mm or inch (inch
        ''' for the inch-based units, mm for the metric ones).
        ''' </summary>
        Public Function getMDToolsUnitOfMeasurement(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal Flag As Boolean) As swLengthUnit_e
            Dim oModel As ModelDoc2 = ResolveModel(If(swApp, m_App), If(model, m_Model))
            Dim eUnit As swLengthUnit_e = DocumentLengthUnit(oModel)
            If Not Flag Then Return eUnit
            Select Case CInt(eUnit)
                Case 3, 4, 5, 9, 10          ' inch, foot, feet-inches, mil, micro-inch
                    Return swLengthUnit_e.swINCHES
                Case Else
                    Return swLengthUnit_e.swMM
            End Select
        End Function

        ''' <summary>
        ''' The unit of the material library's numbers, "MM" or "INCH": the unit of the document
        ''' (the active one when model is Nothing).
        ''' </summary>
        Public Function GetDatabaseUnit(ByVal swApp As SldWorks, ByVal model As ModelDoc2, Optional ByVal Flag As Boolean = False) As String
            If getMDToolsUnitOfMeasurement(swApp, model, True) = swLengthUnit_e.swINCHES Then Return "INCH"
            Return "MM"
        End Function

        ''' <summary>
        ''' Decimals the tools round to: the document's dimension precision for depths, the
        ''' decimals of its length unit for locations.
        ''' </summary>
        Public Function GetCurrentPrecision(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal Type As VESTReadCavityData985.PrecisionType) As Integer
            Dim oModel As ModelDoc2 = ResolveModel(If(swApp, m_App), If(model, m_Model))
            Dim nPreference As Integer = If(Type = VESTReadCavityData985.PrecisionType.DepthPrecision, swDetailingLinearDimPrecision, swUnitsLinearDecimalPlaces)
            Dim nDecimals As Integer = DocumentPreference(oModel, nPreference)
            If nDecimals < 0 AndAlso Type = VESTReadCavityData985.PrecisionType.DepthPrecision Then
                nDecimals = DocumentPreference(oModel, swUnitsLinearDecimalPlaces)
            End If
            If nDecimals < 0 OrElse nDecimals > 8 Then
                ' The document does not tell: the host's defaults, 2 decimals in mm, 3 in inch.
                nDecimals = If(getMDToolsUnitOfMeasurement(swApp, oModel, True) = swLengthUnit_e.swINCHES, 3, 2)
            End If
            Return nDecimals
        End Function

        ''' <summary>The drill depth rounded to Decimals (see Utility.GetDrillDepthAccToPrecision).</summary>
        Public Function GetDrillDepthAccToPrecision(ByVal DrillDepth As Double, ByVal DrillDia As Double, ByVal DrillAngle As Double, ByVal Decimals As Integer) As Double
            Return New Utility(m_App, m_Model).GetDrillDepthAccToPrecision(DrillDepth, DrillDia, DrillAngle, Decimals)
        End Function

#End Region

#Region "Block"

        ''' <summary>
        ''' The block's length, width and height in the document's unit (from the dimensions the
        ''' block attribute names) and its machining allowances as stored in the block attribute.
        ''' </summary>
        Public Sub GetManifoldSize(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByRef L As Double, ByRef W As Double, ByRef H As Double,
                                   ByRef MAL As Double, ByRef MAW As Double, ByRef MAH As Double)
            Dim oModel As ModelDoc2 = ResolveModel(If(swApp, m_App), If(model, m_Model))
            If oModel Is Nothing Then Exit Sub
            Dim dFactor As Double = MetresPerUnit(getMDToolsUnitOfMeasurement(swApp, oModel, True))

            Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = GetBlockAttribute(oModel)
            L = Math.Round(BlockDimension(oModel, oAttribute, "BlockLength") / dFactor, 10)
            W = Math.Round(BlockDimension(oModel, oAttribute, "BlockWidth") / dFactor, 10)
            H = Math.Round(BlockDimension(oModel, oAttribute, "BlockHeight") / dFactor, 10)

            If oAttribute IsNot Nothing Then
                MAL = AllowanceValue(oAttribute, "MachiningAllowanceLength")
                MAW = AllowanceValue(oAttribute, "MachiningAllowanceWidth")
                MAH = AllowanceValue(oAttribute, "MachiningAllowanceHeight")
            End If
        End Sub

        Private Shared Function GetBlockAttribute(ByVal oModel As ModelDoc2) As SolidWorks.Interop.sldworks.Attribute
            Dim oFeat As Feature = Nothing
            Try
                oFeat = oModel.FeatureByName(BlockAttribute1)
                If oFeat Is Nothing Then oFeat = oModel.FeatureByName(BlockAttribute)
            Catch ex As Exception
            End Try
            If oFeat Is Nothing Then Return Nothing
            Try
                Return TryCast(oFeat.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ' A block dimension named in the attribute, in metres. The stored name ends with the title
        ' of the part it was made in; the current title is put in its place. 0 when it names none.
        Private Shared Function BlockDimension(ByVal oModel As ModelDoc2, ByVal oAttribute As SolidWorks.Interop.sldworks.Attribute, ByVal strParameter As String) As Double
            Dim strName As String = GetAttributeText(oAttribute, strParameter).Trim
            If strName = "" Then Return 0
            Dim lstNames As New List(Of String) From {strName}
            Dim parts() As String = strName.Split("@"c)
            If parts.Length > 2 Then
                Dim strTitle As String = ""
                Try
                    strTitle = oModel.GetTitle()
                Catch ex As Exception
                End Try
                lstNames.Add(String.Join("@", parts, 0, parts.Length - 1) & "@" & strTitle)
                lstNames.Add(String.Join("@", parts, 0, parts.Length - 1))
            End If
            For Each strTry As String In lstNames
                Dim oDim As Dimension = Nothing
                Try
                    oDim = TryCast(oModel.Parameter(strTry), Dimension)
                Catch ex As Exception
                End Try
                Dim dValue As Double
                If TryGetDimensionValue(oDim, dValue) Then Return dValue
            Next
            Return 0
        End Function

        Private Shared Function AllowanceValue(ByVal oAttribute As SolidWorks.Interop.sldworks.Attribute, ByVal strName As String) As Double
            Dim oParam As Parameter = GetAttributeParameter(oAttribute, strName)
            If oParam Is Nothing Then Return 0
            Try
                Dim d As Double = oParam.GetDoubleValue()
                If d <> 0 Then Return d
            Catch ex As Exception
            End Try
            Try
                Return ToNumber(oParam.GetStringValue())
            Catch ex As Exception
                Return 0
            End Try
        End Function

#End Region

#Region "Cavities"

        ''' <summary>Every cavity of the part (cavities, slots, footprint cavities), read.</summary>
        Public Function GetAllCavityDataCollection(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal lengthUnit As swLengthUnit_e) As Collection
            Dim oApp As SldWorks = If(swApp, m_App)
            Dim oModel As ModelDoc2 = ResolveModel(oApp, If(model, m_Model))
            Dim coll As New Collection
            For Each oFeat As Feature In CavityFeatures(oModel)
                Dim oCavity As New CavityData(oApp, oFeat, oModel, lengthUnit)
                If oCavity.PrepareCavityForRead() Then coll.Add(oCavity)
            Next
            Return coll
        End Function

        ''' <summary>
        ''' The drilled cavities of the part (no slots), read. Flag: also the suppressed ones.
        ''' </summary>
        Public Function GetCavitiesOnlyCollection(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal lengthUnit As swLengthUnit_e, ByVal Flag As Boolean) As Collection
            Dim oApp As SldWorks = If(swApp, m_App)
            Dim oModel As ModelDoc2 = ResolveModel(oApp, If(model, m_Model))
            Dim coll As New Collection
            For Each oFeat As Feature In CavityFeatures(oModel)
                If Not Flag AndAlso IsSuppressed(oFeat) Then Continue For
                Dim oCavity As New CavityData(oApp, oFeat, oModel, lengthUnit)
                If Not oCavity.PrepareCavityForRead() Then Continue For
                If String.Equals(oCavity.CavityType.Trim, "SLOT", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim strType As String = ""
                Try
                    strType = oFeat.GetTypeName()
                Catch ex As Exception
                End Try
                If String.Equals(strType, TypeCut, StringComparison.OrdinalIgnoreCase) Then Continue For
                coll.Add(oCavity)
            Next
            Return coll
        End Function

        Private Shared Function IsSuppressed(ByVal oFeat As Feature) As Boolean
            Try
                Dim o As Object = oFeat.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                For Each b As Object In ToObjects(o)
                    If CBool(b) Then Return True
                Next
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>The cavity with this GUID, read in the document's unit; Nothing when none.</summary>
        Public Function GetCavityDataWithGUID(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal CavityGUID As String) As CavityData
            Dim oApp As SldWorks = If(swApp, m_App)
            Dim oModel As ModelDoc2 = ResolveModel(oApp, If(model, m_Model))
            Dim oFeat As Feature = FindCavity(oModel, CavityGUID)
            If oFeat Is Nothing Then Return Nothing
            Dim oCavity As New CavityData(oApp, oFeat, oModel, getMDToolsUnitOfMeasurement(oApp, oModel, True))
            If Not oCavity.PrepareCavityForRead() Then Return Nothing
            Return oCavity
        End Function

        ''' <summary>The feature of the cavity with this GUID, or Nothing.</summary>
        Public Function GetCavityWithGUID(ByVal swApp As SldWorks, ByVal CavityGUID As String) As Feature
            Dim oModel As ModelDoc2 = ResolveModel(If(swApp, m_App), m_Model)
            Return FindCavity(oModel, CavityGUID)
        End Function

        Private Shared Function FindCavity(ByVal oModel As ModelDoc2, ByVal CavityGUID As String) As Feature
            If CavityGUID Is Nothing OrElse CavityGUID.Trim = "" Then Return Nothing
            For Each oFeat As Feature In CavityFeatures(oModel)
                If String.Equals(CavityIDOf(oFeat), CavityGUID.Trim, StringComparison.OrdinalIgnoreCase) Then Return oFeat
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The engravings of the part (EmbossText items, keyed by attribute name); empty when the
        ''' part holds none.
        ''' </summary>
        Public Function GetEmbossTextCollection(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal lengthUnit As swLengthUnit_e) As Collection
            Dim oModel As ModelDoc2 = ResolveModel(If(swApp, m_App), If(model, m_Model))
            Dim coll As New Collection
            If oModel Is Nothing Then Return coll
            Dim nCount As Integer = 0
            Try
                Dim oCountFeat As Feature = oModel.FeatureByName(EmbossCountAttribute)
                If oCountFeat IsNot Nothing Then
                    nCount = CInt(Math.Floor(ToNumber(GetAttributeText(TryCast(oCountFeat.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute), EmbossCountParameter))))
                End If
            Catch ex As Exception
            End Try
            For k As Integer = 1 To nCount
                Try
                    Dim oAttFeat As Feature = oModel.FeatureByName(EmbossAttribute & k)
                    If oAttFeat Is Nothing Then Continue For
                    Dim oText As New EmbossText
                    oText.AttributeFeature = oAttFeat
                    oText.SketchFeature = oAttFeat.GetOwnerFeature()
                    oText.CavityID = GetAttributeText(TryCast(oAttFeat.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute), "VESTPARAM_2").Trim
                    If oText.SketchFeature IsNot Nothing Then
                        Dim lstChildren As List(Of Object) = ToObjects(oText.SketchFeature.GetChildren())
                        If lstChildren.Count > 0 Then oText.EngravingFeature = TryCast(lstChildren(0), Feature)
                    End If
                    coll.Add(oText, EmbossAttribute & k)
                Catch ex As Exception
                End Try
            Next
            Return coll
        End Function

        ''' <summary>
        ''' Suppresses (or unsuppresses) a cavity; for a footprint's parent cavity, the whole
        ''' footprint.
        ''' </summary>
        Public Sub SuppressUnSuppressCavityOrFP(ByVal swApp As SldWorks, ByVal feat As Feature, ByVal Suppress As Boolean)
            If feat Is Nothing Then Exit Sub
            Dim oApp As SldWorks = If(swApp, m_App)
            Dim oModel As ModelDoc2 = ResolveModel(oApp, m_Model)
            If oModel Is Nothing Then Exit Sub
            Dim lstFeatures As New List(Of Feature) From {feat}
            Dim oCavity As New CavityData(oApp, feat, oModel, swLengthUnit_e.swMETER)
            If oCavity.PrepareCavityForRead() AndAlso oCavity.FootPrintID.Trim <> "" AndAlso
                String.Equals(oCavity.FootPrintID.Trim, oCavity.CavityID.Trim, StringComparison.OrdinalIgnoreCase) Then
                Dim coll As New Collection
                oCavity.GetAllCavitiesOfFootprint(coll)
                For Each o As Object In coll
                    Dim f As Feature = TryCast(o, Feature)
                    If f IsNot Nothing AndAlso Not lstFeatures.Contains(f) Then lstFeatures.Add(f)
                Next
            End If
            oModel.ClearSelection2(True)
            Dim bAny As Boolean = False
            For Each f As Feature In lstFeatures
                If f.Select2(True, 0) Then bAny = True
            Next
            If bAny Then
                If Suppress Then
                    oModel.EditSuppress2()
                Else
                    oModel.EditUnsuppress2()
                End If
            End If
            oModel.ClearSelection2(True)
        End Sub

        ''' <summary>
        ''' True when the part is in the virtual design mode (its VESTVIRTUALPART attribute says
        ''' "Virtual"). Flag: also when any cavity of the part is virtual.
        ''' </summary>
        Public Shared Function IsVirtualMode(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal Flag As Boolean) As Boolean
            Dim oModel As ModelDoc2 = ResolveModel(swApp, model)
            If oModel Is Nothing Then Return False
            Try
                Dim oFeat As Feature = oModel.FeatureByName(VirtualPartAttribute)
                If oFeat IsNot Nothing Then
                    Dim strMode As String = GetAttributeText(TryCast(oFeat.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute), "Virtual")
                    If String.Equals(strMode.Trim, "Virtual", StringComparison.OrdinalIgnoreCase) Then Return True
                End If
            Catch ex As Exception
            End Try
            If Flag Then
                For Each oFeat As Feature In CavityFeatures(oModel)
                    Dim oCavity As New CavityData(swApp, oFeat, oModel, swLengthUnit_e.swMETER)
                    If oCavity.PrepareCavityForRead() AndAlso oCavity.IsVirtual Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Shows a cavity highlighted (in the highlight colour) or as it was before.
        ''' </summary>
        Public Sub HighLightCavity(ByVal swApp As SldWorks, ByVal feat As Feature, ByVal highlight As Boolean)
            If feat Is Nothing Then Exit Sub
            SyncLock m_SavedColours
                If highlight Then
                    If Not m_SavedColours.ContainsKey(feat) Then
                        Dim vOld As Object = Nothing
                        Try
                            vOld = CObj(feat).GetMaterialPropertyValues2(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                        Catch ex As Exception
                            vOld = Nothing
                        End Try
                        m_SavedColours(feat) = vOld
                    End If
                    Try
                        feat.SetMaterialPropertyValues2(HighlightColour.Clone(), swInConfigurationOpts_e.swThisConfiguration, Nothing)
                    Catch ex As Exception
                    End Try
                Else
                    If Not m_SavedColours.ContainsKey(feat) Then Exit Sub
                    Dim vOld As Object = m_SavedColours(feat)
                    m_SavedColours.Remove(feat)
                    Dim bRestored As Boolean = False
                    If vOld Is Nothing OrElse ToObjects(vOld).Count = 0 Then
                        ' The feature had no colour of its own: it is taken off again.
                        Try
                            CObj(feat).RemoveMaterialProperty2(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                            bRestored = True
                        Catch ex As Exception
                        End Try
                    End If
                    If Not bRestored Then
                        Try
                            feat.SetMaterialPropertyValues2(vOld, swInConfigurationOpts_e.swThisConfiguration, Nothing)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End SyncLock
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Unit conversions and small services of the cavity tools.
    ''' </summary>
    Public Class Utility

        Private m_App As SldWorks
        Private m_Model As ModelDoc2

        ' Documents whose events are attached (AttachSWEvents), with the number of attaches.
        Private Shared ReadOnly m_Attached As New Dictionary(Of ModelDoc2, Integer)

        Public Sub New(Optional ByVal swApp As SldWorks = Nothing, Optional ByVal model As ModelDoc2 = Nothing)
            m_App = swApp
            m_Model = model
        End Sub

        ''' <summary>The largest block size the tools accept, in metres (the host's model limit).</summary>
        Public Shared ReadOnly Property dMaxDimension As Double
            Get
                Return 1000.0
            End Get
        End Property

        ''' <summary>A length in LengthUnit as metres (the API's unit).</summary>
        Public Function ChangeValueInInternalUnit(ByVal Value As Double, ByVal LengthUnit As swLengthUnit_e) As Double
            Return Value * MetresPerUnit(LengthUnit)
        End Function

        ''' <summary>A length in metres as LengthUnit.</summary>
        Public Function GetValueFromInternalUnit(ByVal Value As Double, ByVal LengthUnit As swLengthUnit_e) As Double
            Return Value / MetresPerUnit(LengthUnit)
        End Function

        ''' <summary>
        ''' A pressure from one unit to another: bar, mbar, psi, ksi, Pa, kPa, MPa, atm, kgf/cm2
        ''' (any letter case). An unknown unit leaves the value as it is.
        ''' </summary>
        Public Function ConvertPressureValue(ByVal Value As Double, ByVal FromUnit As String, ByVal ToUnit As String) As Double
            Dim dFrom As Double = PascalPerUnit(FromUnit)
            Dim dTo As Double = PascalPerUnit(ToUnit)
            If dFrom <= 0 OrElse dTo <= 0 Then Return Value
            Return Value * dFrom / dTo
        End Function

        Private Shared Function PascalPerUnit(ByVal strUnit As String) As Double
            If strUnit Is Nothing Then Return 0
            Select Case strUnit.Trim.ToUpperInvariant.Replace(" ", "")
                Case "PA" : Return 1.0
                Case "KPA" : Return 1000.0
                Case "MPA", "N/MM2", "N/MM^2" : Return 1000000.0
                Case "BAR" : Return 100000.0
                Case "MBAR" : Return 100.0
                Case "PSI", "LBF/IN2", "LB/IN2" : Return 6894.757293168
                Case "KSI" : Return 6894757.293168
                Case "ATM" : Return 101325.0
                Case "KGF/CM2", "KG/CM2", "KGF/CM^2", "AT" : Return 98066.5
            End Select
            Return 0
        End Function

        ''' <summary>
        ''' Attaches (Mode 1, the default) or detaches (Mode 0) the tools' handling of the
        ''' document's events around a change of a cavity. The calls nest: the document counts as
        ''' attached until every attach has been undone.
        ''' </summary>
        Public Sub AttachSWEvents(ByVal model As ModelDoc2, Optional ByVal Mode As Integer = 1)
            If model Is Nothing Then Exit Sub
            SyncLock m_Attached
                Dim n As Integer = 0
                m_Attached.TryGetValue(model, n)
                If Mode <> 0 Then
                    m_Attached(model) = n + 1
                ElseIf n > 1 Then
                    m_Attached(model) = n - 1
                Else
                    m_Attached.Remove(model)
                End If
            End SyncLock
        End Sub

        ''' <summary>True on Windows 11 (Windows NT build 22000 and later).</summary>
        Public ReadOnly Property CheckIfWindows11 As Boolean
            Get
                Dim os As OperatingSystem = Environment.OSVersion
                Return os.Platform = PlatformID.Win32NT AndAlso os.Version.Major >= 10 AndAlso os.Version.Build >= 22000
            End Get
        End Property

        ''' <summary>
        ''' A drill depth (to the shoulder, as the cavity keeps it) rounded to Decimals, half away
        ''' from zero, as the depths are shown. The diameter and cone angle do not change the
        ''' shoulder depth; a negative or unreadable result keeps the depth as given.
        ''' </summary>
        Public Function GetDrillDepthAccToPrecision(ByVal DrillDepth As Double, ByVal DrillDia As Double, ByVal DrillAngle As Double, ByVal Decimals As Integer) As Double
            If Decimals < 0 Then Decimals = 0
            If Decimals > 15 Then Decimals = 15
            If Double.IsNaN(DrillDepth) OrElse Double.IsInfinity(DrillDepth) Then Return DrillDepth
            Dim dRounded As Double = Math.Round(DrillDepth, Decimals, MidpointRounding.AwayFromZero)
            If dRounded < 0 Then Return DrillDepth
            Return dRounded
        End Function

    End Class

End Namespace
