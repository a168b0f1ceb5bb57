Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization

''' <summary>
''' Runs one pick for Utility.SelectObject: shows the selection dialog, waits until the user
''' presses OK or Cancel, reads the result and closes the dialog.
''' </summary>
Friend Class clsSelectCavity
    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private LengthUnit As swLengthUnit_e
    Private oResManager As ResManager = New ResManager()
    Private oPickedPoint As MathPoint

    ' Command names by CommandIndex; the rotate-footprint command takes an angle.
    Private ReadOnly CommandNames() As String = {"EditCavity", "Rotate_Footprint"}

    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        oApp = value
        Model = oDocument
        LengthUnit = nLengthUnit
    End Sub

    Public ReadOnly Property PickedPoint() As MathPoint
        Get
            Return oPickedPoint
        End Get
    End Property

    ''' <summary>
    ''' The planar face the user picked and OK'd, or Nothing on Cancel.
    ''' </summary>
    Public Function PickFace() As Object
        frmSelectFace.SetResourceManager(oResManager)
        Dim oForm As New frmSelectFace(oApp, Model, LengthUnit)
        oSelFace = Nothing
        oSelPt = Nothing
        oForm.showForm()
        Do Until oForm.IsSelected Or oForm.IsCancel Or oForm.IsDisposed
            Application.DoEvents()
        Loop
        If oForm.IsSelected Then
            PickFace = oSelFace
            oPickedPoint = oSelPt
        Else
            PickFace = Nothing
        End If
        oForm.Close()
    End Function

    ''' <summary>
    ''' One cavity (a Feature), or when the caller asks for the footprint box (showOptionForFP)
    ''' or IsMultipleSelectionAllowed is set a Collection of cavities; Nothing on Cancel.
    ''' </summary>
    Public Function PickCavity() As Object
        Dim strCommand As String = oResManager.GetString(CommandNames(If(CommandIndex >= 0 And CommandIndex < CommandNames.Length, CommandIndex, 0)))
        PickCavity = Nothing

        If IsMultipleSelectionAllowed Or showOptionForFP Then
            frmSelectMultipleCavities.SetResourceManager(oResManager)
            Dim oMulti As New frmSelectMultipleCavities(oApp, Model, LengthUnit)
            oMulti.SelectCavity(strCommand, oApp)
            oMulti.ChkSelectFP.Visible = showOptionForFP
            oMulti.showForm()
            Do Until oMulti.IsOK Or oMulti.IsCancel Or oMulti.IsDisposed
                Application.DoEvents()
            Loop
            If oMulti.IsOK And Not oMulti.IsCancel Then PickCavity = oMulti.oCavityCollection
            oMulti.Close()
            Exit Function
        End If

        frmSelectCavity.SetResourceManager(oResManager)
        Dim oSingle As frmSelectCavity = frmSelectCavity.GetInstance(oApp, Model, LengthUnit)
        If oSingle Is Nothing Then Exit Function
        oSingle.IsRotateFPCommand = (strCommand = oResManager.GetString("Rotate_Footprint"))
        oSingle.SelectCavity(strCommand)
        oSingle.ShowForm()
        If oSingle.IsRotateFPCommand And showTextBox Then
            oSingle.TxtRotationAngle.Visible = True
            oSingle.LblRotationAngle.Visible = True
            oSingle.lblDeg.Visible = True
            ' The designer puts the angle row just below the frame's edge: the frame, the
            ' buttons and the dialog grow by that row so that it can be seen.
            Dim nGrow As Integer = oSingle.TxtRotationAngle.Bottom + 6 - oSingle.frameShowPorts.Height
            oSingle.frameShowPorts.Height += nGrow
            oSingle.cmdOK.Top += nGrow
            oSingle.cmdCancel.Top += nGrow
            oSingle.Height += nGrow
        End If

        ' The pick loop of the single-cavity dialog: a face of a cavity or the cavity feature.
        Dim swSelMgr As SelectionMgr = Model.SelectionManager
        Dim oHighLight As New LayoutVariables(oApp, Model)
        Dim nFilters(1) As Integer
        nFilters(0) = swSelectType_e.swSelFACES
        nFilters(1) = swSelectType_e.swSelBODYFEATURES
        oApp.SetSelectionFilters(nFilters, True)
        Model.ClearSelection2(True)
        Model.SetPickMode()
        Dim oFeat As Feature = Nothing
        Do While oFeat Is Nothing And Not oSingle.IsCancel And Not oSingle.IsDisposed
            Application.DoEvents()
            If swSelMgr.GetSelectedObjectCount > 0 Then
                Dim nLast As Integer = swSelMgr.GetSelectedObjectCount
                If swSelMgr.GetSelectedObjectType2(nLast) = swSelectType_e.swSelFACES Then
                    oFeat = CType(swSelMgr.GetSelectedObject5(nLast), Face2).GetFeature
                ElseIf swSelMgr.GetSelectedObjectType2(nLast) = swSelectType_e.swSelBODYFEATURES Then
                    oFeat = swSelMgr.GetSelectedObject5(nLast)
                End If
                If oFeat IsNot Nothing Then
                    Dim oCavdata As New CavityData(oApp, oFeat, Model, LengthUnit)
                    If Not (oCavdata.PrepareCavityForRead And (oFeat.GetTypeName() = "RevCut" Or (oFeat.GetTypeName() = "Cut" And UCaseN(Trim(oCavdata.CavityType)) = "SLOT"))) Then oFeat = Nothing
                End If
                Model.ClearSelection2(True)
            End If
        Loop

        If oFeat IsNot Nothing Then
            oHighLight.HighLightCavity(oApp, oFeat, True)
            If oSingle.IsRotateFPCommand Then
                ' The angle is confirmed with OK, which also ends the dialog.
                oSingle.cmdOK.Enabled = True
                Do Until oSingle.IsCancel Or oSingle.IsDisposed
                    Application.DoEvents()
                Loop
                If oSingle.IsOK Then PickCavity = oFeat
            Else
                PickCavity = oFeat
            End If
            oHighLight.HighLightCavity(oApp, oFeat, False)
        End If
        oSingle.Close()
    End Function
End Class
