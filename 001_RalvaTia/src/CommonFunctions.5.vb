' Reads and writes SolidWorks attributes that mark a part and its features as virtual cavity data.
' A single part-level attribute holds five list parameters plus a "Virtual" marker. Its instance
' and the feature that carries it share the name in ATTB_SET_VESTMDTOOLSVIRTUALPART.
' StoreVirtualPartAttribute creates or resets it, VirtualPartAttributeRemoveCavID edits one of its
' semicolon-separated lists, and GetStoredVirtualPartAttribute reads one back. Per-feature
' attributes are named ATTB_SET_VESTMDTOOLSVIRTUAL plus the feature ID;
' StoreVirtualCavityAttribute writes them and GetStoredVirtualCavAttribute finds them among a
' feature's sub-features. Each path that creates an instance follows one pattern: DefineAttribute,
' try CreateInstance5, and if that gives Nothing, add the parameters, Register and create again.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes

Partial Public Module CommonFunctions
    ' attribute store in virtual components
    Public Const ATTB_SET_VESTMDTOOLSVIRTUAL As String = "VESTVIRTUALFEATRUE"
    ''' <summary>
    ''' The part-level attribute definition and its instance are both created under this name, and
    ''' the other methods find the instance with oModel.FeatureByName using the same string.
    ''' </summary>
    Public Const ATTB_SET_VESTMDTOOLSVIRTUALPART As String = "VESTVIRTUALPART"
    ''' <summary>
    ''' These parameter names, down to ATTB_ROTATION, make up each per-feature attribute. When
    ''' CavityData.IsMDToolsLite is set, the structure parameter is named "VirtualCavityStructureL"
    ''' instead.
    ''' </summary>
    Public Const ATTB_VIRTUALCAVITYSTRUCTURE As String = "VirtualCavityStructure"
    Public Const ATTB_CAVITYNORMAL As String = "VirtualCavityNormal"
    Public Const ATTB_CHILDFEATUREID As String = "VirtualChildFeatureID"
    Public Const ATTB_CENTERPOINT As String = "VirtualCenterPoint"
    Public Const ATTB_PARENTFEATUREID As String = "VirtualParentFeatureID"
    Public Const ATTB_ENTITYTYPE As String = "VirtualEntityType"
    Public Const ATTB_ROTATION As String = "VirtualCavityRotation"
    ''' <summary>
    ''' These five names are the list parameters on the part-level attribute, and
    ''' VirtualPartAttributeRemoveCavID treats their values as IDs joined by ";". All parameters
    ''' here are added as swParamTypeDouble, yet the code only reads and writes them through the
    ''' string accessors.
    ''' </summary>
    Public Const ATTB_VESTVIRTUALCAVITIES As String = "VESTVirtualCavities"
    Public Const ATTB_VESTVIRTUALENVELOPES As String = "VESTVirtualEnvelopes"
    Public Const ATTB_VESTVIRTUALSLOTS As String = "VESTVirtualSlots"
    Public Const ATTB_VESTVIRTUALUNDERCUTS As String = "VESTVirtualUCs"
    Public Const ATTB_VESTVIRTUALORING As String = "VESTVirtualOrings"
    'store virtual feature attributes in part

    Function GetStoredVirtualCavAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByRef oFeature As Object, ByVal ATTBName As String) As String
        ' Walks the sub-features of oFeature until the first one whose type name is "Attribute",
        ' then reads ATTBName from that attribute as a string. The result is "" when there is no
        ' such sub-feature or the parameter is missing. The Catch is empty, so an exception makes
        ' the function return Nothing rather than "".
        Try
            Dim valStr As String
            Dim swAttDef As AttributeDef
            Dim swAtt As Attribute
            Dim swFeat As Feature

            Dim swAttParameter As Parameter

            ' oFeature is a late-bound Object passed ByRef, so this call and the ones on it
            ' resolve at run time under Option Strict Off.
            swFeat = oFeature.GetFirstSubFeature

            Do While Not swFeat Is Nothing
                ' The type name is compared in lower case on both sides, so the match ignores
                ' case. Exit Do in the branches below means only the first matching sub-feature is
                ' read.
                If LCase$(swFeat.GetTypeName) = LCase$("Attribute") Then

                    If swFeat Is Nothing Then

                        swAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)

                        swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                        If swAtt Is Nothing Then
                            swAttDef.AddParameter(ATTBName, swParamType_e.swParamTypeDouble, 0, 0)
                            swAttDef.Register()
                            swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                            swAttParameter = swAtt.GetParameter(ATTBName)
                            Exit Do
                        Else
                            swAttParameter = swAtt.GetParameter(ATTBName)
                            If swAttParameter Is Nothing Then
                                swAtt.Delete(True)

                                swAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
                                swAttDef.Register()
                                swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                                swAttParameter = swAtt.GetParameter(ATTBName)
                                Exit Do
                            End If
                        End If
                    Else
                        ' GetSpecificFeature2 turns the attribute feature into its Attribute
                        ' object. If the parameter name is not defined on it, swAttParameter stays
                        ' Nothing and the result falls to "".
                        swAtt = swFeat.GetSpecificFeature2()
                        swAttParameter = swAtt.GetParameter(ATTBName)
                        Exit Do
                    End If
                End If
                swFeat = swFeat.GetNextSubFeature()
            Loop
            swFeat = Nothing
            swAtt = Nothing
            swAttDef = Nothing

            ' swAttParameter is still Nothing if the loop never hit an attribute sub-feature,
            ' which gives the empty-string result.
            If Not swAttParameter Is Nothing Then
                valStr = swAttParameter.GetStringValue
            Else
                valStr = ""
            End If

            Return valStr

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads one parameter of the part-level attribute as a string. It returns "" if the attribute
    ''' feature or the parameter is absent, and String.Empty on any exception.
    ''' </summary>
    Public Function GetStoredVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal ATTBName As String) As String
        Try
            Dim vatt As Parameter
            Dim vFeat As Feature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            ' When the feature is not found, vatt is never assigned and stays Nothing, so the next
            ' check returns "".
            If vFeat IsNot Nothing Then vatt = CType(vFeat.GetSpecificFeature2, Attribute).GetParameter(ATTBName)
            vFeat = Nothing
            If vatt Is Nothing Then Return ""
            Return vatt.GetStringValue
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Removes one ID from the semicolon-separated list stored in parameter ATTBName of the
    ''' part-level attribute, and writes the list back. If the attribute does not exist yet, it is
    ''' only created, and nothing is removed.
    ''' </summary>
    Public Sub VirtualPartAttributeRemoveCavID(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal ATTBName As String, ByVal IDtoRemove As String)
        Try
            Dim swAttDef As AttributeDef
            Dim swAtt As Attribute
            Dim vFeat As Feature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            Dim swAttParameter As Parameter
            ' This branch builds the part-level attribute the same way StoreVirtualPartAttribute
            ' does, except that it does not initialise any parameter values.
            If vFeat Is Nothing Then
                swAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                If swAtt Is Nothing Then
                    swAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter("Virtual", swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.Register()
                    swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                    swAttParameter = swAtt.GetParameter(ATTBName)
                Else
                    swAttParameter = swAtt.GetParameter(ATTBName)
                    ' An existing instance that lacks the requested parameter is deleted. It is
                    ' then re-created after the cavities parameter is added to the definition.
                    If swAttParameter Is Nothing Then
                        swAtt.Delete(True)
                        swAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
                        swAttDef.Register()
                        swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                    End If
                End If
            Else
                swAtt = vFeat.GetSpecificFeature2
                ' If ATTBName is not a parameter of the attribute, GetStringValue on Nothing
                ' throws. The empty Catch then ends the sub with nothing written.
                swAttParameter = swAtt.GetParameter(ATTBName)
                Dim strRes As String = swAttParameter.GetStringValue
                ' Contains is a case-sensitive substring test, so the rebuild only runs when
                ' IDtoRemove appears with its exact casing. For example, with "AB2;C3", removing
                ' "B2" passes this test, but no entry equals "B2", so the same list is rebuilt.
                If strRes.Contains(IDtoRemove) Then
                    Dim arr() As String = strRes.Split(";")
                    strRes = ""
                    For i As Int16 = LBound(arr) To UBound(arr)
                        ' Entries are compared whole and case-insensitively, and every entry equal
                        ' to the ID is dropped. For example, "A1;B2;C3" with IDtoRemove "B2" gives
                        ' "A1;C3".
                        If arr(i).ToUpperInvariant = IDtoRemove.ToUpperInvariant Then
                            Continue For
                        End If
                        ' The first kept entry starts the string with no leading separator. Any
                        ' blank entries kept while strRes is still blank are absorbed, so ";A1"
                        ' becomes "A1".
                        If strRes.Trim = "" Then
                            strRes = arr(i)
                        Else
                            strRes = strRes + ";" + arr(i)
                        End If
                    Next
                End If
                ' The value is written for all configurations, even when no ID was found. In that
                ' case the unchanged string is written back.
                swAttParameter.SetStringValue2(strRes, swInConfigurationOpts_e.swAllConfiguration, "")
            End If

            vFeat = Nothing
            swAtt = Nothing
            swAttDef = Nothing
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the part-level attribute exists and resets it. The five lists are set to "" and
    ''' the "Virtual" parameter to "Virtual". There is no Try, so any COM exception reaches the
    ''' caller.
    ''' </summary>
    Public Sub StoreVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2)

        Dim vfeat2 As Feature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
        Dim cutAttparams, varAttparams As Parameter
        Dim swAttDef As AttributeDef
        Dim swAtt As Attribute
        ' FeatureByName returns Nothing when the part has no attribute feature under this name
        ' yet, so a new instance is created.
        If vfeat2 Is Nothing Then
            swAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
            ' CreateInstance5 gives Nothing when the definition has not been registered in this
            ' session. The parameters are then added, the definition is registered and the
            ' instance is created again.
            If swAtt Is Nothing Then

                swAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter("Virtual", swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.Register()
                swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                ' A fresh instance gets every list cleared and the marker set, all in the active
                ' configuration only.
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALSLOTS)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALORING)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                varAttparams = swAtt.GetParameter("Virtual")
                varAttparams.SetStringValue2("Virtual", swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                ' An instance created from a definition that lacks the cavities parameter is
                ' deleted and rebuilt with the full parameter set, so the writes below find every
                ' parameter.
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                If cutAttparams Is Nothing Then
                    swAtt.Delete(True)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter("Virtual", swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.Register()
                    swAtt = swAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                    cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                End If
                ' This runs for both the reused and the rebuilt instance, so existing list values
                ' are cleared here as well.
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALSLOTS)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALORING)
                cutAttparams.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                varAttparams = swAtt.GetParameter("Virtual")
                varAttparams.SetStringValue2("Virtual", swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' When the attribute feature already exists, its stored values are left untouched.
            ' Only parameter names missing from the instance are added to the AttributeDef
            ' returned by DefineAttribute.
            swAtt = vfeat2.GetSpecificFeature2()
            swAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)

            cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALCAVITIES)
            If cutAttparams Is Nothing Then

                swAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)

            End If
            cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALENVELOPES)
            If cutAttparams Is Nothing Then

                swAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeDouble, 0, 0)

            End If
            cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALSLOTS)
            If cutAttparams Is Nothing Then

                swAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeDouble, 0, 0)

            End If
            cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
            If cutAttparams Is Nothing Then

                swAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeDouble, 0, 0)

            End If
            cutAttparams = swAtt.GetParameter(ATTB_VESTVIRTUALORING)
            If cutAttparams Is Nothing Then

                swAttDef.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeDouble, 0, 0)

            End If
            cutAttparams = swAtt.GetParameter("Virtual")
            If cutAttparams Is Nothing Then
                swAttDef.AddParameter("Virtual", swParamType_e.swParamTypeDouble, 0, 0)
            End If

        End If
        vfeat2 = Nothing
        swAtt = Nothing
        cutAttparams = Nothing
        swAttDef = Nothing


    End Sub


    ''' <summary>
    ''' Attaches a per-feature attribute named from the feature's ID to oFeature and sets all of its
    ''' seven parameters to "". It returns False only when the feature cannot be selected, and True
    ''' otherwise.
    ''' </summary>
    Function StoreVirtualCavityAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByRef oFeature As Object) As Boolean
        'IsMDToolsLite condition

        Dim swEnt As Entity
        Dim swAtt As Attribute
        Dim swAttParameter As Parameter
        Dim swAttDef As AttributeDef
        Dim keyStr As String

        ' The feature object is assigned to an Entity variable so it can be passed as the owner of
        ' the attribute instance.
        swEnt = oFeature
        ' The attribute name is the prefix followed by the feature ID. A feature with ID 42 gives
        ' "VESTVIRTUALFEATRUE42", so each feature gets its own definition.
        keyStr = ATTB_SET_VESTMDTOOLSVIRTUAL & oFeature.GetID

        ' Select2 with True appends the feature to the current selection and does not clear it
        ' afterwards. If selection fails, nothing is defined or written.
        If oFeature.Select2(True, 0) Then
            swAttDef = SwApp.DefineAttribute(keyStr)
            swAtt = swAttDef.CreateInstance5(oModel, swEnt, keyStr, 1, swInConfigurationOpts_e.swThisConfiguration)
            If swAtt Is Nothing Then

                ' The Lite flag picks which structure parameter name goes into the definition, so
                ' the parameter read later must be chosen with the same flag.
                If CavityData.IsMDToolsLite Then
                    swAttDef.AddParameter("VirtualCavityStructureL", swParamType_e.swParamTypeDouble, 0, 0)
                Else
                    swAttDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, swParamType_e.swParamTypeDouble, 0, 0)
                End If
                swAttDef.AddParameter(ATTB_CAVITYNORMAL, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_CENTERPOINT, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_ROTATION, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_CHILDFEATUREID, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_PARENTFEATUREID, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.AddParameter(ATTB_ENTITYTYPE, swParamType_e.swParamTypeDouble, 0, 0)
                swAttDef.Register()
                swAtt = swAttDef.CreateInstance5(oModel, swEnt, keyStr, 1, swInConfigurationOpts_e.swThisConfiguration)
                If CavityData.IsMDToolsLite Then
                    swAttParameter = swAtt.GetParameter("VirtualCavityStructureL")
                Else
                    swAttParameter = swAtt.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If
                ' A newly created instance starts with every parameter empty in the active
                ' configuration.
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_CAVITYNORMAL)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_CENTERPOINT)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_ROTATION)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_CHILDFEATUREID)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_PARENTFEATUREID)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_ENTITYTYPE)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
            Else

                If CavityData.IsMDToolsLite Then
                    swAttParameter = swAtt.GetParameter("VirtualCavityStructureL")
                Else
                    swAttParameter = swAtt.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If
                ' If the existing instance lacks the structure parameter for the current mode, for
                ' example one made while the Lite flag had the other value, it is deleted. It is
                ' then rebuilt with the full parameter set.
                If swAttParameter Is Nothing Then
                    swAtt.Delete(True)
                    If CavityData.IsMDToolsLite Then
                        swAttDef.AddParameter("VirtualCavityStructureL", swParamType_e.swParamTypeDouble, 0, 0)
                    Else
                        swAttDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, swParamType_e.swParamTypeDouble, 0, 0)
                    End If
                    swAttDef.AddParameter(ATTB_CAVITYNORMAL, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_CENTERPOINT, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_ROTATION, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_CHILDFEATUREID, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_PARENTFEATUREID, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.AddParameter(ATTB_ENTITYTYPE, swParamType_e.swParamTypeDouble, 0, 0)
                    swAttDef.Register()
                    swAtt = swAttDef.CreateInstance5(oModel, swEnt, keyStr, 1, swInConfigurationOpts_e.swThisConfiguration)
                    If CavityData.IsMDToolsLite Then
                        swAttParameter = swAtt.GetParameter("VirtualCavityStructureL")
                    Else
                        swAttParameter = swAtt.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                    End If
                End If
                ' This runs for both reused and rebuilt instances, so calling this again on a
                ' feature clears any values already stored in it.
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_CAVITYNORMAL)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_CENTERPOINT)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_ROTATION)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_CHILDFEATUREID)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_PARENTFEATUREID)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                swAttParameter = swAtt.GetParameter(ATTB_ENTITYTYPE)
                swAttParameter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            Return False
        End If

        swAtt = Nothing
        swAttParameter = Nothing
        swAttDef = Nothing

        ' True is returned after any successful selection, whether the attribute was created,
        ' reused or rebuilt.
        Return True
    End Function

End Module
