Option Strict Off
Option Explicit On

Imports System.Runtime.CompilerServices
Imports SWCONST = SolidWorks.Interop.swconst
Imports SW = SolidWorks.Interop.sldworks
Imports VESTCavityGraphics985
Imports VESTCavityStructure985
Imports VESTReadCavityData985


Friend Class frmSelectFace
    Inherits System.Windows.Forms.Form

    Private isInitialised As Boolean = False

    'this variable is used to check if the user selected the face.
    'it is used to communicate between code behind module and UI
    Public IsCancel As Boolean = False
    Public IsSelected As Boolean = False
    Public IsLoaded As Boolean = False

    Private oApp As SW.SldWorks

    Dim swSelMgr As SW.SelectionMgr
    Dim Model As SW.ModelDoc2
    Dim swMathUtil As SW.MathUtility
    Dim oFrame As SW.Frame

    ' added to show insert preview
    Private oPreviewBody As CreateGraphics
    Private LengthUnit As SWCONST.swLengthUnit_e

    'to preserve the object in the context when closing the form
    Dim bEnableSelectionThruTransparency As Boolean

    Private Shared resManager As VestLocalization.ResManager

    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New(ByRef value As SW.SldWorks, ByRef oDocument As SW.ModelDoc2, ByVal nLengthUnit As SWCONST.swLengthUnit_e)

        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)


        ' Unless both objects are given and the document is a part, the form stays uninitialised,
        ' and showForm and Load then do nothing.
        If value IsNot Nothing And oDocument IsNot Nothing Then
            If oDocument.GetType = SWCONST.swDocumentTypes_e.swDocPART Then
                oApp = value
                swMathUtil = oApp.GetMathUtility
                oFrame = oApp.Frame
                Model = oDocument
                swSelMgr = Model.SelectionManager
                ' The user's selection filters are captured here and restored in FormClosed once
                ' the face filter has been applied.
                vCurrentSelectionFilter = oApp.GetSelectionFilters
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter


                LengthUnit = nLengthUnit

                oPreviewBody = New CreateGraphics(oApp, Model, LengthUnit)

                isInitialised = True
            End If
        End If
    End Sub

    Private Sub chkFace_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFace.CheckStateChanged
        'When the user clicks on this check box, this part of code allows the user to select a face.
        'and then the face is selected when the face is single selected.
        On Error Resume Next

        If chkFace.CheckState = CheckState.Checked Then


            oApp.SetUserPreferenceToggle(SWCONST.swUserPreferenceToggle_e.swSketchSelectionThruTransparency, True)
            oApp.SetSelectionFilter(SWCONST.swSelectFilters_e.swSelFACES, True)
            IsSelected = False

            'this loop will run even after the user closes the form. To prevent this before user clicks on OK or Cancel button it sets IsSelected = True or IsCancel = True 

            'do not loop if the user clicked on the Cancel button
            Do Until IsSelected = True Or IsCancel = True

                Model.ClearSelection2(True)
                'this line enables single select of a face and removes the need to press esc key and click elsewhere in the drawing area to release warning symbols
                Model.SetPickMode()

                ' Pump messages while waiting for a pick so that OK, Cancel or closing the form
                ' can set IsSelected or IsCancel and end this wait.
                Do While swSelMgr.GetSelectedObjectCount = 0 And IsCancel = False And IsSelected = False
                    Application.DoEvents()
                    'We must quit if the user canceled pick loop.
                    If swSelMgr Is Nothing Then
                        Exit Sub
                    End If
                Loop

                ' The Cancel handler has already turned the selection filter off and removed the
                ' preview.
                If IsCancel = True Then
                    Exit Sub
                End If

                If swSelMgr.GetSelectedObjectCount > 0 Then
                    ' The newest pick sits at index GetSelectedObjectCount, because selection
                    ' indices start at 1; only a face is taken from it.
                    Dim oPicked As SW.Face2 = Nothing
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = SWCONST.swSelectType_e.swSelFACES Then
                        oPicked = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    End If

                    If oPicked IsNot Nothing Then
                        ' OK is enabled and the preview drawn only for a planar face; other faces
                        ' leave the previous choice in place.
                        If oPicked.GetSurface.IsPlane Then
                            oSelFace = oPicked
                            oSelPt = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount))
                            cmdOK.Enabled = True
                            ' Clearing the selection makes the outer loop wait for a fresh pick,
                            ' while oSelFace and oSelPt keep the accepted face for the preview and
                            ' the caller.
                            Model.ClearSelection2(True)
                            'we need to update the Preview
                            oPreviewBody.CreateGraphicsFromData(Nothing, oCavityS, oFPS, oSelPt, oSelFace, False, False)
                            oPreviewBody.showGraphics()

                        End If
                    End If

                End If

            Loop

            ' Reached only after OK, because a cancel leaves through Exit Sub above.
            oApp.SetApplySelectionFilter(False)

        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        chkFace.CheckState = 0
        If oPreviewBody IsNot Nothing Then
            oPreviewBody.CleanUP()
        End If
        oPreviewBody = Nothing

        'this variable indicates if the user clicked on Cancel button or not
        oSelFace = Nothing
        oSelPt = Nothing
        IsCancel = True
        If oApp IsNot Nothing Then
            oApp.SetApplySelectionFilter(False)
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Set before unchecking so that the running pick loop stops on its next pass.
        IsSelected = True
        chkFace.CheckState = 0
        If oPreviewBody IsNot Nothing Then
            oPreviewBody.CleanUP()
        End If
        oPreviewBody = Nothing

        If oApp IsNot Nothing Then
            oApp.SetApplySelectionFilter(False)
        End If

    End Sub


    Private Sub frmSelectFace_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        IsLoaded = True
        ' OK stays disabled after every activation until a planar face has been picked.
        cmdOK.Enabled = False

        ' Cleared so that a new pick loop can run after an earlier cancel.
        IsCancel = False

    End Sub

    Public Sub showForm()
        If isInitialised Then
            MyBase.Show()
        End If
    End Sub

    Private Sub frmSelectFace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        If isInitialised Then

            ' Saved before chkFace turns selection through transparency on, so FormClosed can put
            ' the user's setting back.
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(SWCONST.swUserPreferenceToggle_e.swSketchSelectionThruTransparency)
            ' Makes the dialog a child window of the SolidWorks main frame.
            SetParent(Me.Handle.ToInt32, oApp.Frame.gethwnd)


        End If


    End Sub

    Private Sub frmSelectFace_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'this should run if we are closing the form without clicking on Cancel button
        'IsCancel must be set as True if the user clicks on Cancel button
        Try
            'To prevent error report, because sometimes this form is pre loaded before opening any part file. 
            IsCancel = True
            IsLoaded = False

            If Model IsNot Nothing Then
                Model.ClearSelection2(True)
            End If
            If oPreviewBody IsNot Nothing Then
                oPreviewBody.CleanUP()
            End If
            oPreviewBody = Nothing
            If oApp IsNot Nothing Then
                oApp.SetUserPreferenceToggle(SWCONST.swUserPreferenceToggle_e.swSketchSelectionThruTransparency, bEnableSelectionThruTransparency)
                oApp.SetSelectionFilters(oApp.GetSelectionFilters(), False)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, True)
            End If

            oApp = Nothing
            oFrame = Nothing
            resManager = Nothing
            GC.Collect()

        Catch ex As Exception
            GC.Collect()
        End Try


    End Sub

    Private Sub lblFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFace.Click
        chkFace.Checked = Not chkFace.Checked
    End Sub

    Private Sub frmSelectFace_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Closing from the title bar goes through the Cancel logic, so the flags and the
            ' preview are handled as for Cancel.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                cmdCancel_Click(sender, Nothing)
            End If
            Me.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub frmSelectFace_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        Try
            Dim oGraphics As System.Drawing.Graphics = Me.CreateGraphics
            Dim dsf As Single = oGraphics.DpiX / _4kUtils.StandardDpi
            oGraphics.Dispose()


            ' The high-resolution button image is used only when the display scale reaches
            ' _4kUtils.HighScaleFactor.
            If dsf >= _4kUtils.HighScaleFactor Then
                _4kUtils.SetControlBackgroundImage(chkFace, My.Resources.chkCavity_high)
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
