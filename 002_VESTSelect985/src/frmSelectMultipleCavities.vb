Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985
Imports VESTReadCavityData985.Extensions
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization
'
'   Multiple Cavities Selection (for implementing OB_EDITCAV)
'
Friend Class frmSelectMultipleCavities


    Public IsOK As Boolean = False 'such that Cancel "X" button is treated same as command button Cancel

    Public IsCancel As Boolean = False

    ''' <summary>
    ''' Filled only by OK, in list order, with the features still found by name.
    ''' </summary>
    Public oCavityCollection As Collection
    Private isInitialised As Boolean = False
    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private swSelMgr As SelectionMgr
    Private oFrame As SolidWorks.Interop.sldworks.Frame
    Private oCavdata As CavityData

    Private LengthUnit As swLengthUnit_e

    Private strSelectedCommand As String
    Private bEnableSelectionThruTransparency As Boolean

    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Needs a shared resource manager set beforehand. Without a non-null application and an open
    ''' part document, isInitialised stays False and showForm shows nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Localization
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        If Not value Is Nothing And Not oDocument Is Nothing Then

            If oDocument.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then

                oApp = value
                Model = oDocument


                swSelMgr = Model.SelectionManager

                oFrame = oApp.Frame
                ' The current filters and their on/off state are captured before this dialog
                ' changes them, so FormClosed can restore both.
                vCurrentSelectionFilter = oApp.GetSelectionFilters
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter


                oCavityCollection = New Collection

                LengthUnit = nLengthUnit

                isInitialised = True

            End If

        End If
    End Sub

    Public Sub showForm()
        ' A form built without a valid part document is never shown.
        If isInitialised Then
            Me.Show()
        End If
    End Sub

    Private Sub chkCavity_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCavity.CheckStateChanged

        ' A failing call ends the handling of the current pick only; the selection is cleared and
        ' the picking loop goes on.
        Try


        If chkCavity.CheckState = System.Windows.Forms.CheckState.Checked Then

            Dim iCount As Short
            Dim ofeat As Feature
            Dim moFace As Face2

            Dim oHighLightCavity As LayoutVariables = New LayoutVariables(oApp, Model)

            Dim nFilters(1) As Integer
            nFilters(0) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES
            nFilters(1) = SolidWorks.Interop.swconst.swSelectType_e.swSelBODYFEATURES

            ' Lets faces behind transparent geometry be picked. The previous setting was saved at
            ' Load and is put back in FormClosed.
            oApp.SetUserPreferenceToggle(SolidWorks.Interop.swconst.swUserPreferenceToggle_e.swDetailingSelectionThruTransparency, True)

            ' Only faces and body features can be picked. A face is mapped to its owning feature;
            ' a feature comes straight from the tree.
            oApp.SetSelectionFilters(nFilters, True)

            'unselect all previously selected entities
            Model.ClearSelection2(True)

            'Turn on pick mode
            Model.SetPickMode()

            ' This loop keeps the handler running while the dialog stays live. DoEvents pumps
            ' messages so the OK, Cancel and close handlers can set IsOK or IsCancel, and either
            ' flag ends picking.
            While IsOK = False And IsCancel = False
                Try

                While IsOK = False And IsCancel = False And swSelMgr.GetSelectedObjectCount = 0
                    System.Windows.Forms.Application.DoEvents()

                    ' Leaves the handler if the selection manager is released while waiting.
                    If swSelMgr Is Nothing Then Exit Sub

                End While

                If IsCancel = False Then

                    If swSelMgr.GetSelectedObjectCount > 0 Then

                        ' SolidWorks selection indices start at 1, so an index equal to the count
                        ' is the most recently picked item.
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then

                            moFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                            'get the feature from the face
                            ofeat = moFace.GetFeature

                            'deselect face
                            swSelMgr.DeSelect(swSelMgr.GetSelectedObjectCount)
                            moFace = Nothing
                            Dim bFound As Boolean = False

                            'check if we are trying to add a feature that already exists
                            'in the list. if so - remove it from the list and discard
                            'changes
                            For iCount = 0 To ListCavity.Items.Count - 1
                                ' Picking a listed feature again toggles it off: it loses its
                                ' highlight and leaves the list instead of being added twice.
                                If ListCavity.GetItemText(ListCavity.Items(iCount)) = ofeat.Name Then
                                    oHighLightCavity.HighLightCavity(oApp, ofeat, False)
                                    ListCavity.Items.RemoveAt(iCount)
                                    bFound = True
                                End If
                            Next iCount 'check the whole list

                            'we dont have this cavity feature in the list yet, so
                            'check if it is a revolution cut
                            If Not bFound Then
                                ' Only revolved cuts that CavityData accepts, and plain cuts whose
                                ' cavity type is SLOT, are listed. Anything else is dropped
                                ' without a message.
                                If ofeat.GetTypeName() = "RevCut" Then
                                    'revolution cut
                                    'create a new cavity data class
                                    oCavdata = New CavityData(oApp, ofeat, Model, LengthUnit)
                                    'check to see that it is a PR cavity
                                    If (oCavdata.PrepareCavityForRead = True) Then
                                        'add the feature name to the listcavity
                                        oHighLightCavity.HighLightCavity(oApp, ofeat, True)

                                        ofeat.Select2(True, 0)
                                        ListCavity.Items.Add(ofeat.Name)
                                        'clean the feature
                                        ofeat = Nothing
                                    End If
                                    'clean the cavitydata class
                                    oCavdata = Nothing
                                ElseIf ofeat.GetTypeName() = "Cut" Then
                                    'Linear Cut
                                    'create a new cavity data class
                                    oCavdata = New CavityData(oApp, ofeat, Model, LengthUnit)
                                    'check if is a PR cavity
                                    If (oCavdata.PrepareCavityForRead = True) Then
                                        'check to see that it is a slot cavity
                                        If UCaseN(Trim(oCavdata.CavityType)) = "SLOT" Then
                                            oHighLightCavity.HighLightCavity(oApp, ofeat, True)

                                            ofeat.Select2(True, 0)
                                            ListCavity.Items.Add(ofeat.Name)
                                            'clean the feature
                                            ofeat = Nothing
                                        End If
                                    End If
                                    'clean the cavitydata class
                                    oCavdata = Nothing
                                Else
                                    'any other feature-type not RevCut or Slot
                                    'deselect feature

                                    ofeat.DeSelect()
                                    ofeat = Nothing
                                End If
                            Else
                                'feature exists in list
                                'already
                                'deselect feature

                                ofeat.DeSelect()
                            End If

                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then

                            ' A feature picked in the tree is deselected before it is checked. It
                            ' is selected again only if it is accepted into the list.
                            ofeat = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                            ofeat.DeSelect()


                            'make sure we dont have duplicate names

                            Dim bFound As Boolean = False

                            'check if we are trying to add a feature that already
                            'exists in the list.

                            For iCount = 0 To ListCavity.Items.Count - 1
                                If ListCavity.GetItemText(ListCavity.Items(iCount)) = ofeat.Name Then
                                    oHighLightCavity.HighLightCavity(oApp, ofeat, False)
                                    ListCavity.Items.RemoveAt(iCount)
                                    bFound = True

                                End If
                            Next iCount

                            'we dont have this cavity feature in the list yet,
                            'so check if it is a revolution cut
                            If Not bFound Then
                                If ofeat.GetTypeName() = "RevCut" Then
                                    'revolution cut

                                    'create a new cavitydata class
                                    oCavdata = New CavityData(oApp, ofeat, Model, LengthUnit)

                                    'check if is a PR cavity
                                    If (oCavdata.PrepareCavityForRead = True) Then

                                        oHighLightCavity.HighLightCavity(oApp, ofeat, True)

                                        ofeat.Select2(True, 0)
                                        ListCavity.Items.Add(ofeat.Name)

                                        'clean the feature
                                        ofeat = Nothing
                                    End If
                                    'clean the cavitydata class
                                    oCavdata = Nothing

                                ElseIf ofeat.GetTypeName() = "Cut" Then
                                    'Linear Cut

                                    'create a new cavitydata class
                                    oCavdata = New CavityData(oApp, ofeat, Model, LengthUnit)

                                    'check if is a PR cavity
                                    If (oCavdata.PrepareCavityForRead = True) Then

                                        'check to see that it is a slot cavity
                                        If UCaseN(Trim(oCavdata.CavityType)) = "SLOT" Then
                                            oHighLightCavity.HighLightCavity(oApp, ofeat, True)

                                            ofeat.Select2(True, 0)
                                            ListCavity.Items.Add(ofeat.Name)

                                            'clean the feature
                                            ofeat = Nothing
                                        End If

                                    End If
                                    'clean the cavitydata class
                                    oCavdata = Nothing
                                Else

                                    'any other feature- type not RevCut or Slot

                                    'deselect feature
                                    ofeat.DeSelect()
                                    'clean feature
                                    ofeat = Nothing
                                End If

                            Else
                                'feature exists in list already

                                'deselect feature
                                ofeat.DeSelect()

                            End If

                        End If

                    End If

                    ' Clearing the selection after each pick lets the inner loop block until the
                    ' next pick. Without it, the count stays above zero and the same item is
                    ' handled again on every pass.
                    Model.ClearSelection2(True)

                End If
                Catch
                    Model.ClearSelection2(True)
                End Try

            End While

            oHighLightCavity = Nothing
            ofeat = Nothing
            moFace = Nothing

        End If
        Catch ex As Exception
        End Try

    End Sub


    Public Sub SelectCavity(ByRef strCommandName As String, ByRef swApp As SldWorks)


        strSelectedCommand = strCommandName

        Me.Text = resManager.GetString("SelectCavities") & " : " & strSelectedCommand

    End Sub

    Private Sub ChkSelectFP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSelectFP.CheckStateChanged

        If ChkSelectFP.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            CheckBoxChecked = False
        Else
            CheckBoxChecked = True
        End If


    End Sub

    ''' <summary>
    ''' Turns filtering off and removes highlights. The flag set here ends the picking loop. The
    ''' form is not closed here.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        oApp.SetApplySelectionFilter(False)

        Dim oFeat As Feature

        Dim oHighLightCavity As LayoutVariables = New LayoutVariables(oApp, Model)

        Dim iCount As Short

        For iCount = 0 To ListCavity.Items.Count - 1

            ' The list holds only names, so features are looked up again. FeatureByName is a
            ' part-document call, so it is late-bound through Object. The constructor only accepts
            ' part documents.
            oFeat = CObj(Model).FeatureByName(ListCavity.GetItemText(ListCavity.Items(iCount)))

            If Not oFeat Is Nothing Then
                oHighLightCavity.HighLightCavity(oApp, oFeat, False)

            End If

            oFeat = Nothing

        Next iCount

        'clean
        oHighLightCavity = Nothing
        oFeat = Nothing

        'We clicking cancel: Reset the color refernces back to the original
        IsCancel = True

        oCavdata = Nothing

    End Sub

    ''' <summary>
    ''' The collection is built before IsOK is set, so the picking loop ends only once the result is
    ''' complete.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click


        oApp.SetApplySelectionFilter(False)

        Dim iCount As Short ' For counting ListCavity Items
        Dim oFeat As Feature

        For iCount = 0 To ListCavity.Items.Count - 1
            ' Names that no longer resolve to a feature are skipped, so the collection can hold
            ' fewer items than the list.
            oFeat = CObj(Model).FeatureByName(ListCavity.GetItemText(ListCavity.Items(iCount)))

            If Not oFeat Is Nothing Then
                oCavityCollection.Add(oFeat)
            End If


            oFeat = Nothing
        Next iCount


        IsOK = True

        oCavdata = Nothing

    End Sub
    '    Paso la variable del evento de cerrar
    'E=e.Cancel=True NO cierra la ventana
    'E=False permite cerrar la ventana
    Private Sub frmSelectMultipleCavities_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' Closing with the title-bar button while no choice has been made is stopped and
            ' routed through the Cancel logic, which removes highlights and sets IsCancel.
            If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
                If Not IsOK And Not IsCancel Then
                    ' CANCELA LA OPERACION
                    e.Cancel = True
                    ' HACE LA OPERACION DE SALIDA
                    Call cmdCancel_Click(sender, Nothing)

                End If
            End If
            If Not e.Cancel Then Me.Dispose()

        Catch ex As Exception

            Exit Sub

        End Try
    End Sub

    Private Sub frmSelectMultipleCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If isInitialised Then
            ' Saved here, before the check button can change it, so FormClosed restores the user's
            ' own setting.
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDetailingSelectionThruTransparency)

            cmdOK.Enabled = True

            MGeneralFunctions.SetParent(Me.Handle.ToInt32, CInt(oApp.Frame.gethwnd))

        End If

    End Sub

    ' Make sure that the origin SolidWorks selection filters are restored 
    ' when closing is completed.

    Private Sub frmSelectMultipleCavities_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Restores transparency picking and the selection filters, then removes every
            ' highlight this dialog added.
            If oApp Is Nothing = False Then

                MGeneralFunctions.SetForegroundWindow(oApp.Frame.GetHwnd())

                oApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDetailingSelectionThruTransparency, bEnableSelectionThruTransparency)

                oApp.SetSelectionFilters(oApp.GetSelectionFilters(), False)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, True)

                Dim oFeat As Feature

                Dim iCount As Short

                Dim oHighLightCavity As LayoutVariables = New LayoutVariables(oApp, Model)

                For iCount = 0 To ListCavity.Items.Count - 1

                    oFeat = CObj(Model).FeatureByName(ListCavity.GetItemText(ListCavity.Items(iCount)))

                    If Not oFeat Is Nothing Then
                        oHighLightCavity.HighLightCavity(oApp, oFeat, False)

                    End If

                    oFeat = Nothing

                Next iCount

                'clean
                oHighLightCavity = Nothing
                oFeat = Nothing


            End If

            If Not Model Is Nothing Then
                Model.ClearSelection2(True)
            End If

            'Set the status flag to ensure that the command will exit gracefully.
            IsCancel = True
            IsOK = True

            oFrame = Nothing

            ' resManager is shared by all instances. SetResourceManager must be called again
            ' before the next form is constructed, because the constructor localizes through it.
            resManager = Nothing


            ' Make sure to free up any resources, particualy objects!
            GC.Collect()

        Catch ex As Exception
            'Ignore the exception
            GC.Collect()


        End Try


    End Sub

    Private Sub lblCavity_Click(sender As Object, e As EventArgs) Handles lblCavity.Click
        ' Clicking the label toggles the button-style check box, which starts or stops picking.
        chkCavity.Checked = Not chkCavity.Checked

    End Sub

    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub frmSelectMultipleCavities_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        Try
            Dim oGraph As Graphics = Me.CreateGraphics()
            ' When the screen scale reaches the high-scale threshold, the check button uses its
            ' high-resolution image. Any error is ignored so layout continues.
            Dim dpiFactor As Single = oGraph.DpiX / _4kUtils.StandardDpi
            oGraph.Dispose()
            If (dpiFactor >= _4kUtils.HighScaleFactor) Then
                _4kUtils.SetControlBackgroundImage(chkCavity, My.Resources.chkCavity_high)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
