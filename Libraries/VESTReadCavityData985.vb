' VESTReadCavityData985: the maker's cavity library (its root namespace), written for this project.
' It is the add-in's own code, not a stand-in for the host program: it reads and writes the part
' only through the SolidWorks API.
'
' Here: the precision kinds, the events switch, the part's change mark for the drawings, and the
' feature type name of an attribute. The cavity classes are in
' VESTReadCavityData985.Extensions.classes.vb, the DPI helpers in VESTReadCavityData985._4kUtils.vb.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTReadCavityData985

    ''' <summary>
    ''' Which precision LayoutVariables.GetCurrentPrecision reads. The callers spell each kind three
    ''' ways; the spellings of one kind have the same value.
    ''' Depth: the document's dimension precision. Location: the decimals of its length unit.
    ''' </summary>
    Public Enum PrecisionType
        Dimension = 0
        DepthPrecision = 0
        DEPTH = 0
        BaseUnit = 1
        LocationPrecision = 1
        LOCATION = 1
    End Enum

    ''' <summary>
    ''' Second argument of Utility.AttachSWEvents: 1 attaches the document's events, 0 detaches
    ''' them (the callers also pass 1 and 0 directly).
    ''' </summary>
    Public Enum swAttachSWEvents_e
        DETACH_MODELDOC = 0
        ATTACH_MODELDOC = 1
    End Enum

    ''' <summary>
    ''' Feature type names that the library compares with Feature.GetTypeName.
    ''' </summary>
    Public Module FeatureTypeNames
        ''' <summary>Type name of an attribute feature (the owner feature's sub-feature).</summary>
        Public Const swTnAttribute As String = "Attribute"
    End Module

    ''' <summary>
    ''' Keeps on the part a mark of the last change a block tool made, so that the drawings of the
    ''' part know their annotations must be brought up to date.
    ''' The mark is the part attribute VESTDRAWINGCHANGEIDENTIFIER (an attribute feature of that
    ''' name owned by the part) with string parameters:
    '''   LastChange  name of the last change (eChangeInPart), e.g. "BlockStretch"
    '''   Changes     every change not yet taken up by a drawing, ";"-separated, each once
    '''   ChangeCount number of changes stored since the mark was made
    '''   Options     the eight option flags of the last call, as eight "0"/"1" characters
    ''' </summary>
    Public NotInheritable Class DrawingAnnotations

        Public Const ChangeAttributeName As String = "VESTDRAWINGCHANGEIDENTIFIER"

        Private Shared ReadOnly ParameterNames() As String = {"LastChange", "Changes", "ChangeCount", "Options"}

        Public Enum eChangeInPart
            ModifyBlock = 1
            BlockStretch = 2
        End Enum

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Records Change (and the eight option flags) in the part's change mark, making the mark
        ''' when the part has none.
        ''' </summary>
        Public Shared Sub StoreChangeIdentifier(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal Change As eChangeInPart,
                                                ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean,
                                                ByVal b5 As Boolean, ByVal b6 As Boolean, ByVal b7 As Boolean, ByVal b8 As Boolean)
            If model Is Nothing AndAlso swApp IsNot Nothing Then model = swApp.ActiveDoc
            If model Is Nothing Then Exit Sub

            Dim oAttribute As Attribute = GetChangeAttribute(swApp, model)
            If oAttribute Is Nothing Then Exit Sub

            Dim strChange As String = [Enum].GetName(GetType(eChangeInPart), Change)
            If strChange Is Nothing Then strChange = CStr(CInt(Change))

            ' The list keeps each change once, in the order they first happened.
            Dim strChanges As String = ReadParameter(oAttribute, "Changes")
            Dim lstChanges As New List(Of String)
            For Each s As String In strChanges.Split(";"c)
                If s.Trim <> "" AndAlso Not lstChanges.Contains(s.Trim) Then lstChanges.Add(s.Trim)
            Next
            If Not lstChanges.Contains(strChange) Then lstChanges.Add(strChange)

            Dim nCount As Integer = 0
            Integer.TryParse(ReadParameter(oAttribute, "ChangeCount"), nCount)

            Dim strOptions As String = ""
            For Each b As Boolean In New Boolean() {b1, b2, b3, b4, b5, b6, b7, b8}
                strOptions &= If(b, "1", "0")
            Next

            WriteParameter(oAttribute, "LastChange", strChange)
            WriteParameter(oAttribute, "Changes", String.Join(";", lstChanges.ToArray()))
            WriteParameter(oAttribute, "ChangeCount", CStr(nCount + 1))
            WriteParameter(oAttribute, "Options", strOptions)
        End Sub

        Private Shared Function GetChangeAttribute(ByVal swApp As SldWorks, ByVal model As ModelDoc2) As Attribute
            Dim oFeat As Feature = model.FeatureByName(ChangeAttributeName)
            If oFeat IsNot Nothing Then
                Return TryCast(oFeat.GetSpecificFeature2(), Attribute)
            End If
            If swApp Is Nothing Then Return Nothing

            ' The definition gets its parameters and is registered, then the part's instance is
            ' made (owned by the part, named as the definition).
            Dim oDef As AttributeDef = swApp.DefineAttribute(ChangeAttributeName)
            If oDef Is Nothing Then Return Nothing
            For Each strName As String In ParameterNames
                oDef.AddParameter(strName, swParamType_e.swParamTypeString, 0, 0)
            Next
            oDef.Register()
            Dim oAttribute As Attribute = oDef.CreateInstance5(model, model, ChangeAttributeName, 0, swInConfigurationOpts_e.swAllConfiguration)
            If oAttribute Is Nothing Then Return Nothing
            If oAttribute.GetParameter(ParameterNames(0)) Is Nothing Then
                oAttribute.Delete(False)
                Return Nothing
            End If
            Return oAttribute
        End Function

        Private Shared Function ReadParameter(ByVal oAttribute As Attribute, ByVal strName As String) As String
            Dim oParam As Parameter = Nothing
            Try
                oParam = oAttribute.GetParameter(strName)
            Catch ex As Exception
            End Try
            If oParam Is Nothing Then Return ""
            Dim strValue As String = oParam.GetStringValue()
            If strValue Is Nothing Then Return ""
            Return strValue
        End Function

        Private Shared Sub WriteParameter(ByVal oAttribute As Attribute, ByVal strName As String, ByVal strValue As String)
            Dim oParam As Parameter = Nothing
            Try
                oParam = oAttribute.GetParameter(strName)
            Catch ex As Exception
            End Try
            If oParam IsNot Nothing Then
                oParam.SetStringValue2(strValue, swInConfigurationOpts_e.swAllConfiguration, "")
            End If
        End Sub

    End Class

End Namespace
