' Helpers for a SolidWorks add-in that read string parameters from attribute features, set a user
' preference toggle, screen text box keystrokes, and find cavity feature faces by the attributes
' on them. The three face routines share one scan. Each registers eight string parameters on a
' definition for ATTSET_GROUPBH, then walks the feature's faces. It skips any face whose owning
' feature name differs from the cavity feature's name once a suffix is cut off. It looks for an
' attribute from the ATTSET_GROUPBH set and falls back to ATTSET_GROUPBHNew with ten parameters.
' Two of the routines first read a footprint ID from XML stored on the feature and drop faces
' whose HoleFootprintID differs. Exceptions are mostly swallowed, so failure shows up as False, an
' empty collection or an unchanged ByRef argument.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath.XPathItem
Imports System.Windows.Forms
Partial Public Module CommonFunctions


    ''' <summary>
    ''' Finds the feature named AttributeSetName in the drawing, treats it as an Attribute and reads
    ''' its ATTBName parameter. Returns True and sets AttributeValue only when that parameter
    ''' exists. A failed cast or any other exception returns False and leaves AttributeValue
    ''' untouched.
    ''' </summary>
    Public Function isDrawingAttributeExist(ByVal oDrawingDoc As DrawingDoc, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oParameterValue As Parameter = Nothing
        Try
            Dim oSubFeature As Feature = Nothing
            ' FeatureByName gives Nothing for an unknown name, so oParameterValue stays Nothing
            ' and the function returns False.
            oSubFeature = oDrawingDoc.FeatureByName(AttributeSetName)
            If oSubFeature IsNot Nothing Then
                oParameterValue = DirectCast(oSubFeature.GetSpecificFeature2(), Attribute).GetParameter(ATTBName)
            End If
            oSubFeature = Nothing
            If Not oParameterValue Is Nothing Then
                AttributeValue = oParameterValue.GetStringValue
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Walks the sub-features of ofeat and reads ATTBName from each one whose type name is
    ''' "Attribute", compared case-insensitively. Each such sub-feature overwrites the result, so
    ''' the last attribute sub-feature decides the outcome, even if it lacks the parameter.
    ''' </summary>
    Public Function isDrawingAttributeExistForSWTable(ByVal oDrawingDoc As DrawingDoc, ByVal ofeat As SolidWorks.Interop.sldworks.Feature, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oParameterValue As Parameter = Nothing
        Try
            Dim oSubFeature As Feature
            Dim oSWAttributes As Attribute
            ' An exception partway through the walk ends it but keeps any parameter already found,
            ' so a partial scan can still return True.
            Try
                oSubFeature = ofeat.GetFirstSubFeature
                While Not oSubFeature Is Nothing
                    If LCase(oSubFeature.GetTypeName) = LCase("Attribute") Then
                        oSWAttributes = DirectCast(oSubFeature.GetSpecificFeature2(), Attribute)
                        If Not oSubFeature Is Nothing Then
                            oParameterValue = DirectCast(oSWAttributes.GetParameter(ATTBName), Parameter)
                        End If
                    End If
                    oSubFeature = oSubFeature.GetNextSubFeature
                End While
            Catch ex As Exception

            End Try

            ' ofeat is passed ByVal, so clearing it only drops this method's reference; the
            ' caller's variable is unaffected.
            ofeat = Nothing
            oSWAttributes = Nothing
            If Not oParameterValue Is Nothing Then
                AttributeValue = oParameterValue.GetStringValue
                Return True
            End If

        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same sub-feature walk as isDrawingAttributeExistForSWTable: the last sub-feature named
    ''' "Attribute" supplies ATTBName's string value, and True is returned only if that parameter
    ''' was found.
    ''' </summary>
    Public Function isDrawingAttributeExistForSWDimension(ByVal oDrawingDoc As DrawingDoc, ByVal ofeat As SolidWorks.Interop.sldworks.Feature, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oParameterValue As Parameter = Nothing
        Try
            Dim oSubFeature As Feature
            Dim oSWAttributes As Attribute
            Try
                oSubFeature = ofeat.GetFirstSubFeature
                While Not oSubFeature Is Nothing
                    If LCase(oSubFeature.GetTypeName) = LCase("Attribute") Then
                        oSWAttributes = DirectCast(oSubFeature.GetSpecificFeature2(), Attribute)
                        If Not oSubFeature Is Nothing Then
                            oParameterValue = DirectCast(oSWAttributes.GetParameter(ATTBName), Parameter)
                        End If
                    End If
                    oSubFeature = oSubFeature.GetNextSubFeature
                End While
            Catch ex As Exception

            End Try

            ofeat = Nothing
            oSWAttributes = Nothing
            If Not oParameterValue Is Nothing Then
                AttributeValue = oParameterValue.GetStringValue
                Return True
            End If

        Catch ex As Exception

        End Try
        Return False
    End Function


    ''' <summary>
    ''' Reads user preference toggle 0 and converts it with CInt, so True becomes -1 and False
    ''' becomes 0. With no application object the result is the default 0.
    ''' </summary>
    Public Function GetDocumentDimensionsSettings(ByVal SwAppObj As SldWorks) As Integer
        Dim Value As Integer
        If Not SwAppObj Is Nothing Then
            Value = CInt(SwAppObj.GetUserPreferenceToggle(0))
        End If
        Return Value
    End Function


    ''' <summary>
    ''' Picks toggle ID 0, 1 or 2 to match ArrowSlidevalue and uses toggle 3 for every other value
    ''' (for example 5 or -1), always setting it to True. Unlike the getter, there is no check for a
    ''' missing application object.
    ''' </summary>
    Public Sub SetDocumentDimensionsSettings(ByVal SwAppObj As SldWorks, ByVal ArrowSlidevalue As Integer)
        If ArrowSlidevalue = 0 Then
            SwAppObj.SetUserPreferenceToggle(0, True)
        ElseIf ArrowSlidevalue = 1 Then
            SwAppObj.SetUserPreferenceToggle(1, True)
        ElseIf ArrowSlidevalue = 2 Then
            SwAppObj.SetUserPreferenceToggle(2, True)
        Else
            SwAppObj.SetUserPreferenceToggle(3, True)
        End If
    End Sub
    ''' <summary>
    ''' Tests one typed character against an allow-list: ASCII letters, digits, the symbols listed
    ''' in the class, backspace (\b inside a character class), comma, space, period and hyphen.
    ''' Returns True for a disallowed character, for example '@', so the caller can reject the key.
    ''' For an allowed character such as 'a' the function falls through and returns the default
    ''' False.
    ''' </summary>
    Public Function IntFeild_onkeyPress(ByRef KeyAscii As Char, ByVal textBoxFeild As System.Windows.Forms.TextBox) As [Boolean]
        Dim okValidationRegex As Regex = New Regex("^[a-zA-Z0-9#*()_+=[\]{}|\\\/""\b, . -]*$")
        Dim m As Match = okValidationRegex.Match(KeyAscii)

        If (Not (m.Success)) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the cavity feature's faces keyed by their HoleCavityID, one face per ID. Only faces
    ''' whose HoleFootprintID matches the footprint stored on the feature are kept; a face with no
    ''' HoleFootprintID parameter is also kept.
    ''' </summary>
    Function GetUniqueCavitiesFaceFromGroupBHFeature(ByRef oApplication As SldWorks, ByRef oCavityFeature As Feature) As Collection

        Dim pCol As New Collection
        Dim sFeaCavityStructure As String
        Dim sFootPrintID As String = ""
        ' The stored value is XML; if it is Nothing, sFootPrintID stays "", so only faces with an
        ' empty or missing HoleFootprintID pass the filter.
        sFeaCavityStructure = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)

        If Not sFeaCavityStructure Is Nothing Then
            Try
                Dim oXmlDoc As New Xml.XmlDocument()
                ' Malformed XML, or a FootPrintID element with no child node, throws here; the
                ' handler below leaves sFootPrintID as "".
                oXmlDoc.LoadXml(sFeaCavityStructure)
                Dim oXmlNodeList As Xml.XmlNodeList
                oXmlNodeList = oXmlDoc.GetElementsByTagName("FootPrintID")
                If oXmlNodeList.Count > 0 Then
                    ' Only the first FootPrintID element is used, and its first child's text is
                    ' trimmed before comparison.
                    sFootPrintID = oXmlNodeList(0).ChildNodes.Item(0).InnerText.Trim
                End If

            Catch ex As Exception

            End Try

        End If

        Dim pObject As Object
        pObject = oCavityFeature.GetFaces()
        If Not pObject Is Nothing Then

            Dim oGroupBHDef As AttributeDef

            Dim pEntity As Entity
            Dim oGroupBHAttb As Attribute = Nothing
            Dim oGroupBHParameter As Parameter = Nothing
            Dim pFace As Face2
            ' oGroupBHOldDef keeps this first definition for the lookup on every face, even after
            ' oGroupBHDef is reassigned to the newer set inside the loop.
            oGroupBHDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            Dim oGroupBHOldDef As AttributeDef = oGroupBHDef

            oGroupBHDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)

            For Each pFace In pObject
                Try
                    ' Cuts the last Len(GROUPBHNAME)+2 characters off both names and compares the
                    ' rest trimmed and uppercased. With a suffix length of 9, "Port A" followed by
                    ' any 9 characters matches the cavity feature "Port A" plus any other 9
                    ' characters. A name shorter than the suffix gives Left a negative length,
                    ' which throws; the face is then skipped, as it is when GetFeature fails.
                    If Left(pFace.GetFeature.Name, Len(pFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper Then
                        Continue For
                    End If
                Catch ex As Exception
                    Continue For
                End Try

                pEntity = pFace
                ' The ATTSET_GROUPBH set is tried first; ATTSET_GROUPBHNew is consulted only when
                ' no such attribute is on this face.
                oGroupBHAttb = pEntity.FindAttribute(oGroupBHOldDef, 0)

                If oGroupBHAttb Is Nothing Then
                    ' The newer set is defined again for each face that lacks an ATTSET_GROUPBH
                    ' attribute, and it carries two more parameters than the first definition.
                    oGroupBHDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)


                    oGroupBHDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("Free", swParamType_e.swParamTypeString, 0, 0)


                    oGroupBHAttb = pEntity.FindAttribute(oGroupBHDef, 0)
                End If

                If Not oGroupBHAttb Is Nothing Then
                    oGroupBHParameter = oGroupBHAttb.GetParameter("HoleFootprintID")
                    ' Comparison is trimmed and case-insensitive; a face whose attribute has no
                    ' HoleFootprintID parameter is accepted without comparison.
                    If oGroupBHParameter Is Nothing OrElse sFootPrintID.Trim.ToUpperInvariant = oGroupBHParameter.GetStringValue.ToUpperInvariant.Trim Then
                        oGroupBHParameter = oGroupBHAttb.GetParameter("HoleCavityID")
                        ' The Collection is keyed by HoleCavityID, and its keys are
                        ' case-insensitive. A later face with an ID already present is skipped, so
                        ' the first face in GetFaces order wins.
                        If Not oGroupBHParameter Is Nothing AndAlso Not pCol.Contains(oGroupBHParameter.GetStringValue) Then
                            pCol.Add(pFace, oGroupBHParameter.GetStringValue)
                        End If
                    End If
                End If
            Next
        End If

        Return pCol

    End Function
    ''' <summary>
    ''' Sets BHFace to the first face of the cavity feature whose HoleCavityID matches CavityID
    ''' (trimmed, case-insensitive), then returns at once. There is no footprint filter here. If
    ''' nothing matches, BHFace keeps whatever the caller passed in.
    ''' </summary>
    Sub GetBHCavityFaceFromGroupBHFeature(ByRef oApplication As SldWorks, ByRef oCavityFeature As Feature, ByVal CavityID As String, ByRef BHFace As Face2)

        Dim pCol As New Collection

        Dim pObject As Object
        pObject = oCavityFeature.GetFaces()
        If Not pObject Is Nothing Then

            Dim oGroupBHDef As AttributeDef

            Dim pEntity As Entity
            Dim oGroupBHAttb As Attribute = Nothing
            Dim oGroupBHParameter As Parameter = Nothing
            Dim pFace As Face2
            oGroupBHDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            Dim oGroupBHOldDef As AttributeDef = oGroupBHDef

            oGroupBHDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)

            For Each pFace In pObject
                Try
                    ' Same suffix-stripped name comparison as in
                    ' GetUniqueCavitiesFaceFromGroupBHFeature; any failure while getting or
                    ' cutting the names skips the face.
                    If Left(pFace.GetFeature.Name, Len(pFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper Then
                        Continue For
                    End If
                Catch ex As Exception
                    Continue For
                End Try
                pEntity = pFace
                ' The ATTSET_GROUPBH set is tried first and ATTSET_GROUPBHNew only when that
                ' fails, matching the other face routines.
                oGroupBHAttb = pEntity.FindAttribute(oGroupBHOldDef, 0)
                If oGroupBHAttb Is Nothing Then
                    oGroupBHDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    oGroupBHDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("Free", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHAttb = pEntity.FindAttribute(oGroupBHDef, 0)
                End If
                If Not oGroupBHAttb Is Nothing Then
                    oGroupBHParameter = oGroupBHAttb.GetParameter("HoleCavityID")
                    ' Both sides are uppercased before trimming, so " abc" and "ABC " match.
                    If Not oGroupBHParameter Is Nothing AndAlso Trim(CavityID.ToUpperInvariant) = Trim(oGroupBHParameter.GetStringValue.ToUpperInvariant) Then
                        BHFace = pFace
                        Exit Sub
                    End If
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Collects every face of the cavity feature that passes the footprint filter and whose
    ''' HoleCavityID equals CavityID, ignoring case and outer spaces. Faces are listed in GetFaces
    ''' order.
    ''' </summary>
    Function GetAllCavityFacesOfBHFromGroupBHFeature(ByRef oApplication As SldWorks, ByRef oCavityFeature As Feature, ByRef CavityID As String) As Collection

        Dim pCol As New Collection

        Dim sFeaCavityStructure As String
        Dim sFootPrintID As String = ""
        ' Footprint extraction matches GetUniqueCavitiesFaceFromGroupBHFeature: with no stored
        ' XML, or XML that will not parse, the footprint is "" and only faces with an empty or
        ' missing HoleFootprintID pass.
        sFeaCavityStructure = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)

        If Not sFeaCavityStructure Is Nothing Then
            Try
                Dim oXmlDoc As New Xml.XmlDocument()
                oXmlDoc.LoadXml(sFeaCavityStructure)
                Dim oXmlNodeList As Xml.XmlNodeList
                oXmlNodeList = oXmlDoc.GetElementsByTagName("FootPrintID")
                If oXmlNodeList.Count > 0 Then
                    sFootPrintID = oXmlNodeList(0).ChildNodes.Item(0).InnerText.Trim
                End If

            Catch ex As Exception

            End Try

        End If

        Dim pObject As Object
        pObject = oCavityFeature.GetFaces()
        If Not pObject Is Nothing Then

            Dim oGroupBHDef As AttributeDef

            Dim pEntity As Entity
            Dim oGroupBHAttb As Attribute = Nothing
            Dim oGroupBHParameter As Parameter = Nothing
            Dim pFace As Face2
            oGroupBHDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            Dim oGroupBHOldDef As AttributeDef = oGroupBHDef

            oGroupBHDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
            oGroupBHDef.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)

            For Each pFace In pObject
                Try
                    ' Same suffix-stripped name comparison as the other face routines; a face
                    ' whose name is too short, or whose feature cannot be read, is skipped.
                    If Left(pFace.GetFeature.Name, Len(pFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper Then
                        Continue For
                    End If
                Catch ex As Exception
                    Continue For
                End Try

                pEntity = pFace
                oGroupBHAttb = pEntity.FindAttribute(oGroupBHOldDef, 0)
                If oGroupBHAttb Is Nothing Then
                    oGroupBHDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    oGroupBHDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHDef.AddParameter("Free", swParamType_e.swParamTypeString, 0, 0)
                    oGroupBHAttb = pEntity.FindAttribute(oGroupBHDef, 0)
                End If
                If Not oGroupBHAttb Is Nothing Then
                    oGroupBHParameter = oGroupBHAttb.GetParameter("HoleFootprintID")
                    ' A face passes the footprint test when its attribute has no HoleFootprintID
                    ' parameter or its trimmed, case-insensitive value equals sFootPrintID.
                    If oGroupBHParameter Is Nothing OrElse sFootPrintID.Trim.ToUpperInvariant = oGroupBHParameter.GetStringValue.ToUpperInvariant.Trim Then
                        oGroupBHParameter = oGroupBHAttb.GetParameter("HoleCavityID")
                        If Not oGroupBHParameter Is Nothing AndAlso Trim(CavityID.ToUpperInvariant) = Trim(oGroupBHParameter.GetStringValue.ToUpperInvariant) Then
                            ' Faces are added without a key, so several faces with the same cavity
                            ' ID are all returned, unlike the keyed, one-per-ID collection built
                            ' by GetUniqueCavitiesFaceFromGroupBHFeature.
                            pCol.Add(pFace)
                        End If
                    End If
                End If
            Next
        End If

        Return pCol

    End Function

End Module
