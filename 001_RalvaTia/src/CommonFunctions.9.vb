' Reads and edits per-face attribute data on SolidWorks cavity features, and provides small
' helpers for plane rebuilding, logging, checkbox styling, cavity-browser ordering and footprint
' suppression checks. The three face-attribute routines share one lookup pattern: they build an
' attribute definition for the ATTSET_GROUPBH set with eight string parameters and look it up on a
' face. If that finds nothing, they retry with the ATTSET_GROUPBHNew set, which has the same eight
' parameters plus two more. Footprint matching compares a face's HoleFootprintID parameter against
' the FootPrintID element of the XML string that GetStoredVirtualCavAttribute returns for the
' cavity feature.
Imports System.IO
Imports VESTReadCavityData985.Extensions.classes
Imports VESTLockCheck985.LockCheck
Imports VESTDatabaseUtility985.Extensions.classes
Imports VestLocalization.LocalizationResourceManager
Imports VESTReadCavityData985

Partial Public Module CommonFunctions
    Public Enum VirtualEntityType
        CV
        oring
        Slot
        UnderCut
        Envelope
        ComponentOutline
        MoveBodyFeature
        VESTSuppressCircle
    End Enum
    ''' <summary>
    ''' Four 32-bit edges declared in Left, Top, Right, Bottom order, the same field order and sizes
    ''' as the Win32 RECT layout; keep that order if the structure is passed to native calls.
    ''' </summary>
    Public Structure RECT
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32
    End Structure
    ''' <summary>
    ''' Sets HoleMachiningID on every face of the cavity feature whose owning feature shares the
    ''' cavity's base name, whose footprint ID matches, and whose HoleCavityID equals CavityID.
    ''' Faces that fail any test are left unchanged.
    ''' </summary>
    Public Sub UpdateBHMachIDForGroupBH(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal NewMachID As String, ByVal CavityID As String)
        Dim CavityFacesList As Collection = New Collection
        Dim vFaces As Object
        Dim oFace As SolidWorks.Interop.sldworks.Face2
        Dim oEnt As SolidWorks.Interop.sldworks.Entity
        Dim oMDToolsAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim oMDToolsAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim strCavityFeature As String
        Dim strFootPrintID As String = ""

        ' When no stored XML comes back, or it fails to parse, or the FootPrintID element has no
        ' child node, strFootPrintID stays empty. Only faces with no footprint parameter, or an
        ' empty one, then pass the test further down.
        strCavityFeature = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)
        If strCavityFeature IsNot Nothing Then
            Try
                Dim xmlNode As System.Xml.XmlDocument = New System.Xml.XmlDocument
                xmlNode.LoadXml(strCavityFeature)
                Dim objList As System.Xml.XmlNodeList = xmlNode.GetElementsByTagName("FootPrintID")
                If objList.Count > 0 Then
                    strFootPrintID = objList.Item(0).ChildNodes.Item(0).InnerText.Trim
                End If
            Catch ex As Exception

            End Try
        Else
        End If
        ' GetFaces returns an untyped array, so the For Each below casts each element to Face2 as
        ' it goes.
        vFaces = oCavityFeature.GetFaces

        If vFaces IsNot Nothing Then
            Dim oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2
            ' The definition is rebuilt on each call with the older parameter set. Faces are
            ' checked against it first, and the newer set is tried only as a fallback.
            oMDToolsAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            oMDToolsAttDef.AddParameter("HoleCavityID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("PortApplicationName", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("HoleFootprintID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityVersion", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("PersistentID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("HoleMachiningID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityXDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityYDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            For Each oFace In vFaces
                Try
                    ' Both names have their last Len(GROUPBHNAME)+2 characters cut off before
                    ' comparing. For a constant of length 5, a 12-character name keeps its first 5
                    ' characters. A name shorter than the cut makes Left throw on a negative
                    ' length, and the Catch below skips that face.
                    If Left(oFace.GetFeature.Name, Len(oFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper = Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper Then

                    Else
                        Continue For
                    End If
                Catch ex As Exception
                    Continue For
                End Try

                oEnt = oFace
                oMDToolsAtt = oEnt.FindAttribute(oMDToolsAttDef, 0)
                If oMDToolsAtt Is Nothing Then
                    ' The older definition is kept so that it can be restored after the fallback
                    ' lookup. The next face then again tries the older set first.
                    Dim oGroupBHAttDef As SolidWorks.Interop.sldworks.AttributeDef = oMDToolsAttDef
                    oMDToolsAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    oMDToolsAttDef.AddParameter("HoleCavityID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("PortApplicationName", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("HoleFootprintID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("CavityVersion", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("PersistentID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("HoleMachiningID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("CavityXDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("CavityYDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("IsDimensionFromThisCavity", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAttDef.AddParameter("Free", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    oMDToolsAtt = oEnt.FindAttribute(oMDToolsAttDef, 0)
                    oMDToolsAttDef = oGroupBHAttDef
                End If
                If oMDToolsAtt IsNot Nothing Then
                    oParameter = oMDToolsAtt.GetParameter("HoleFootprintID")
                    ' OrElse keeps GetStringValue from running on a missing parameter. A face
                    ' without HoleFootprintID is treated as matching any footprint. Both sides are
                    ' trimmed and upper-cased, so "fp1 " matches "FP1".
                    If oParameter Is Nothing OrElse strFootPrintID.Trim.ToUpperInvariant = oParameter.GetStringValue().ToUpperInvariant.Trim Then
                        oParameter = oMDToolsAtt.GetParameter("HoleCavityID")
                        If oParameter IsNot Nothing Then
                            If Trim(CavityID.ToUpperInvariant) = Trim(oParameter.GetStringValue().ToUpperInvariant()) Then
                                oParameter = Nothing
                                oParameter = oMDToolsAtt.GetParameter("HoleMachiningID")
                                If oParameter IsNot Nothing Then
                                    ' An empty NewMachID is written as a single space rather than
                                    ' an empty string. swAllConfiguration applies the value in
                                    ' every configuration of the part.
                                    oParameter.SetStringValue2(IIf(NewMachID = "", " ", NewMachID), SolidWorks.Interop.swconst.swInConfigurationOpts_e.swAllConfiguration, "")
                                End If
                            End If
                        End If
                        ' Clears any pending error left on the legacy VB Err object, because a
                        ' nonzero Number counts as True here, so later Err checks start clean.
                        If Err.Number Then
                            Err.Clear()
                        End If
                        oParameter = Nothing
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds a reference plane by re-applying its own definition unchanged. The plane is first
    ''' selected, with append set to True so that the current selection is kept.
    ''' </summary>
    Public Sub RefreshPlane(ByVal oPlane As SolidWorks.Interop.sldworks.RefPlane, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        Dim oFeatureData As SolidWorks.Interop.sldworks.RefPlaneFeatureData = Nothing
        Dim oSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        oSelMgr = oPartDoc.SelectionManager
        CType(oPlane, SolidWorks.Interop.sldworks.Entity).Select2(True, 0)
        With CType(oPlane, SolidWorks.Interop.sldworks.Feature)
            oFeatureData = .GetDefinition
            ' AccessSelections must come before ModifyDefinition. It rolls the model back so that
            ' the definition's selections can be used again when the modified definition is
            ' applied.
            oFeatureData.AccessSelections(oPartDoc, Nothing)
            .ModifyDefinition(oFeatureData, oPartDoc, Nothing)
        End With
    End Sub
    ''' <summary>
    ''' Appends one line per call to a fixed log file under C:\VEST, prefixed with the local long
    ''' time in brackets and a tab. Any failure, such as a missing folder or a locked file, is
    ''' swallowed, so logging never throws to the caller.
    ''' </summary>
    Public Sub WriteToLog(ByVal txtToWrite As String)
        Try
            Dim LogLocation As String = My.Computer.FileSystem.CombinePath("C:\VEST", "SpeedNets.log")
            Using sw As StreamWriter = New StreamWriter(LogLocation, True)
                sw.WriteLine("[" & Now.ToLongTimeString & "]" & vbTab & txtToWrite)
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Takes an untyped control and uses late binding, so any control with FlatStyle, Checked,
    ''' BackColor and FlatAppearance works. It reads Checked only once, so it must be called again
    ''' after the check state changes. On systems other than Windows 11 the control is left
    ''' untouched.
    ''' </summary>
    Public Sub ChangeAppearanceOfCheckBoxForWin11(oChkboxOrRadioBtn)
        Dim oUtility As New VESTReadCavityData985.Extensions.classes.Utility
        If oUtility.CheckIfWindows11 Then
            oChkboxOrRadioBtn.FlatStyle = FlatStyle.Flat
            If oChkboxOrRadioBtn.Checked = True Then
                ' A checked control gets a light blue fill with a darker blue border. An unchecked
                ' one gets a white fill with a grey border.
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(99, 184, 255)
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(65, 105, 225)
            Else
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(255, 255, 255)
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(189, 189, 189)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the face carries a group attribute whose HoleFootprintID equals,
    ''' after trimming and upper-casing, the FootPrintID stored on the cavity feature. It returns
    ''' False in every other case, including a Nothing face, no attribute in either set, or no
    ''' footprint parameter, because the function result defaults to False.
    ''' </summary>
    Public Function IsBHFaceHasOwnerFeatureofSameFP(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, oFace As SolidWorks.Interop.sldworks.Face2) As Boolean
        Dim CavityFacesList As Collection = New Collection
        Dim oEnt As SolidWorks.Interop.sldworks.Entity
        Dim oMDToolsAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim oMDToolsAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim strCavityFeature As String
        Dim strBHFootPrintID As String = ""

        ' The footprint ID is extracted exactly as in UpdateBHMachIDForGroupBH. A missing or
        ' unparsable XML leaves it empty, so only an empty face value can match.
        strCavityFeature = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)
        If strCavityFeature IsNot Nothing Then
            Try
                Dim xmlNode As System.Xml.XmlDocument = New System.Xml.XmlDocument
                xmlNode.LoadXml(strCavityFeature)
                Dim objList As System.Xml.XmlNodeList = xmlNode.GetElementsByTagName("FootPrintID")
                If objList.Count > 0 Then
                    strBHFootPrintID = objList.Item(0).ChildNodes.Item(0).InnerText.Trim
                End If
            Catch ex As Exception

            End Try
        Else
        End If

        If oFace IsNot Nothing Then
            oMDToolsAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            oMDToolsAttDef.AddParameter("HoleCavityID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("PortApplicationName", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("HoleFootprintID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityVersion", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("PersistentID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("HoleMachiningID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityXDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityYDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)

            oEnt = oFace
            oMDToolsAtt = oEnt.FindAttribute(oMDToolsAttDef, 0)
            If oMDToolsAtt Is Nothing Then
                ' Unlike UpdateBHMachIDForGroupBH, the older definition is not restored here,
                ' because only one face is examined.
                oMDToolsAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                oMDToolsAttDef.AddParameter("HoleCavityID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("PortApplicationName", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("HoleFootprintID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("CavityVersion", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("PersistentID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("HoleMachiningID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("CavityXDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("CavityYDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("IsDimensionFromThisCavity", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("Free", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAtt = oEnt.FindAttribute(oMDToolsAttDef, 0)
            End If
            If oMDToolsAtt IsNot Nothing Then
                oParameter = oMDToolsAtt.GetParameter("HoleFootprintID")
                ' Not binds looser than the comparisons, so this reads Not ((oParameter Is
                ' Nothing) = True), which is true exactly when the parameter exists.
                If Not oParameter Is Nothing = True Then
                    ' For example, a stored FootPrintID of " fp1 " trims to "fp1", a face value of
                    ' "FP1 " upper-cases and trims to "FP1", and the two compare equal, giving
                    ' True.
                    If Not strBHFootPrintID.Trim.ToUpperInvariant = oParameter.GetStringValue().ToUpperInvariant.Trim Then
                        IsBHFaceHasOwnerFeatureofSameFP = False
                    Else
                        IsBHFaceHasOwnerFeatureofSameFP = True
                    End If
                Else
                    If Err.Number Then
                        Err.Clear()
                    End If
                    oParameter = Nothing
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the trimmed HoleCavityID of the face's group attribute, trying the older attribute
    ''' set first and then the newer one. If the face is Nothing, or carries neither attribute, or
    ''' lacks the parameter, the result is Nothing, because no assignment happens.
    ''' </summary>
    Public Function GetCavityIDFromBHFace(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, oFace As SolidWorks.Interop.sldworks.Face2) As String
        Dim CavityFacesList As Collection = New Collection
        Dim oEnt As SolidWorks.Interop.sldworks.Entity
        Dim oMDToolsAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim oMDToolsAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter = Nothing


        If oFace IsNot Nothing Then
            oMDToolsAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            oMDToolsAttDef.AddParameter("HoleCavityID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("PortApplicationName", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("HoleFootprintID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityVersion", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("PersistentID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("HoleMachiningID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityXDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
            oMDToolsAttDef.AddParameter("CavityYDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)

            oEnt = oFace
            oMDToolsAtt = oEnt.FindAttribute(oMDToolsAttDef, 0)
            If oMDToolsAtt Is Nothing Then
                oMDToolsAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                oMDToolsAttDef.AddParameter("HoleCavityID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("PortApplicationName", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("HoleFootprintID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("CavityVersion", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("PersistentID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("HoleMachiningID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("CavityXDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("CavityYDim", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("IsDimensionFromThisCavity", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAttDef.AddParameter("Free", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                oMDToolsAtt = oEnt.FindAttribute(oMDToolsAttDef, 0)
            End If
            If oMDToolsAtt IsNot Nothing Then
                oParameter = oMDToolsAtt.GetParameter("HoleCavityID")
                If oParameter IsNot Nothing Then
                    GetCavityIDFromBHFace = oParameter.GetStringValue.Trim
                End If
                If Err.Number Then
                    Err.Clear()
                End If
                oParameter = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Strict ordering test for cavity-browser position strings: it returns True only when
    ''' StringToComapre sorts after StringComapreWith, and equal inputs give False. Each string is
    ''' first split into a text part and a number part by SplitToTextAndNumberPart.
    ''' </summary>
    Public Function IsGreaterInPositionForCavityBrowser(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean

        Dim TextPart As String = String.Empty
        Dim NumberPart As String = String.Empty
        Dim TextPartforStringComapreWith As String = String.Empty
        Dim NumberPartStringComapreWith As String = String.Empty
        IsGreaterInPositionForCavityBrowser = False

        SplitToTextAndNumberPart(StringToComapre, TextPart, NumberPart)
        SplitToTextAndNumberPart(StringComapreWith, TextPartforStringComapreWith, NumberPartStringComapreWith)

        ' Both text parts numeric: they are compared as doubles, and a tie is passed to
        ' IsGreaterInPosition on the number parts.
        If IsNumeric(TextPart) = True And IsNumeric(TextPartforStringComapreWith) = True Then
            If CDbl(TextPart) > CDbl(TextPartforStringComapreWith) Then
                IsGreaterInPositionForCavityBrowser = True
                Exit Function
            ElseIf CDbl(TextPart) < CDbl(TextPartforStringComapreWith) Then
                IsGreaterInPositionForCavityBrowser = False
                Exit Function
            ElseIf CDbl(TextPart) = CDbl(TextPartforStringComapreWith) Then
                If IsGreaterInPosition(NumberPart, NumberPartStringComapreWith) Then
                    IsGreaterInPositionForCavityBrowser = True
                Else
                    IsGreaterInPositionForCavityBrowser = False
                End If
            End If
        ElseIf IsNumeric(TextPart) = False And IsNumeric(TextPartforStringComapreWith) = False Then
            If UCase(TextPart) > UCase(TextPartforStringComapreWith) Then
                IsGreaterInPositionForCavityBrowser = True
                Exit Function
            ElseIf UCase(TextPart) < UCase(TextPartforStringComapreWith) Then
                IsGreaterInPositionForCavityBrowser = False
                Exit Function
            ElseIf UCase(TextPart) = UCase(TextPartforStringComapreWith) Then
                ' When the text parts tie, numeric number parts compare by absolute value. With
                ' parts "10" and "9", 10 > 9 gives True, whereas the string fallback would rank
                ' "10" before "9". With "-3" and "2", 3 > 2 also gives True.
                If IsNumeric(NumberPart) = True And IsNumeric(NumberPartStringComapreWith) = True Then
                    If Math.Abs(CDbl(NumberPart)) > Math.Abs(CDbl(NumberPartStringComapreWith)) Then
                        IsGreaterInPositionForCavityBrowser = True
                    Else
                        IsGreaterInPositionForCavityBrowser = False
                    End If
                ElseIf UCase(NumberPart) > UCase(NumberPartStringComapreWith) Then
                    IsGreaterInPositionForCavityBrowser = True
                Else
                    IsGreaterInPositionForCavityBrowser = False
                End If
            End If
        Else
            ' One text part numeric and the other not: the whole original strings are compared
            ' upper-cased.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsGreaterInPositionForCavityBrowser = True
            Else
                IsGreaterInPositionForCavityBrowser = False
            End If
        End If

    End Function
    ''' <summary>
    ''' True only when Item is a footprint cavity, at least one of its cavities whose type is
    ''' neither BH nor LP reads successfully, and every such cavity's feature name is a key in
    ''' CavityCollection. Nothing inputs or an empty dictionary return False at once.
    ''' </summary>
    Public Function IsWholeFootprintSuppressed(ByVal oApplication As SolidWorks.Interop.sldworks.SldWorks, ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, ByVal Item As Object, ByVal CavityCollection As Dictionary(Of String, SolidWorks.Interop.sldworks.Feature)) As Boolean
        Dim FootPrintCavities As New Microsoft.VisualBasic.Collection
        Dim CavityInfo As CavityData

        If Item Is Nothing OrElse CavityCollection Is Nothing OrElse CavityCollection.Count = 0 Then
            IsWholeFootprintSuppressed = False
            Exit Function
        End If

        ' A With block evaluates its target once, so reassigning CavityInfo inside the loop does
        ' not change what the outer With refers to.
        CavityInfo = New CavityData(oApplication, Item)
        With CavityInfo
            Dim indx As Integer = 0
            ' If the footprint item cannot be read, indx stays 0 and the result below is False.
            If .PrepareCavityForRead Then
                If Not .IsFootPrint = True Then
                    IsWholeFootprintSuppressed = False
                    Exit Function
                End If
                .GetAllCavitiesOfFootprint(FootPrintCavities)

                ' For example, take a footprint of three cavities, one of type BH and two of other
                ' types. If both non-BH cavities are keys in CavityCollection, indx ends at 2 and
                ' the result is True. If either one is missing, the result is False immediately.
                For Each obj As SolidWorks.Interop.sldworks.Feature In FootPrintCavities
                    If obj IsNot Nothing Then
                        CavityInfo = New CavityData(oApplication, obj, , LengthUnit)
                        With CavityInfo
                            ' Cavities that fail to read are neither counted nor checked, so they
                            ' cannot make the result False.
                            If .PrepareCavityForRead Then
                                If Not (.CavityType.Trim.ToUpperInvariant = "BH".ToUpperInvariant Or
                                        .CavityType.Trim.ToUpperInvariant = "LP".ToUpperInvariant) Then
                                    indx = indx + 1
                                    If CavityCollection.ContainsKey(obj.Name) = False Then
                                        FootPrintCavities = Nothing
                                        IsWholeFootprintSuppressed = False
                                        Exit Function
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next
                FootPrintCavities = Nothing
            End If
            ' indx counts the non-BH, non-LP cavities that were checked. A footprint made only of
            ' BH and LP cavities therefore gives 0, and the result is False.
            IsWholeFootprintSuppressed = indx > 0
        End With

    End Function
End Module
