Imports System.Math
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' This class represents the dialog box for cavity selection.
''' </summary>
Friend Class frmSelectCavity
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The base document
    ''' </summary>
    Dim oApp As SldWorks

    ''' <summary>
    ''' The current model document
    ''' </summary>
    Dim Model As ModelDoc2

    ''' <summary>
    ''' The selection manager
    ''' </summary>
    Dim swSelMgr As SelectionMgr

    Dim oCavdata As CavityData

    ''' <summary>
    ''' The selected feature
    ''' </summary>
    Dim oSelectedCavity As Feature

    ''' <summary>
    ''' Current length unit
    ''' </summary>
    Dim LengthUnit As swLengthUnit_e

    ''' <summary>
    ''' Selection thru transparency setting
    ''' </summary>
    Dim bEnableSelectionThruTransparency As Boolean

    Public IsRotateFPCommand As Boolean = False
    ''' <summary>
    ''' Flag to know if Form is initialised.
    ''' </summary>
    ''' <remarks></remarks>
    Dim isInitialised As Boolean = False

    ''' <summary>
    ''' Flag to mark status when Command is cancelled.
    ''' </summary>
    ''' <remarks></remarks>
    Public IsCancel As Boolean = False

    ''' <summary>
    ''' Flag to mark status whether form has been loaded or not.
    ''' </summary>
    ''' <remarks></remarks>
    Public IsLoaded As Boolean = False

    ''' <summary>
    ''' Flag to mark status when Command is successfully executed.
    ''' </summary>
    ''' <remarks></remarks>
    Public IsOK As Boolean = False

    ''' <summary>
    ''' Creates the form.
    ''' </summary>
    ''' <param name="value">The base document.</param>
    ''' <param name="oDocument">The model document.</param>
    ''' <param name="nLengthUnit">Length unit setting for the document</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, nLengthUnit As swLengthUnit_e)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim ow As New ResWriter
        Dim col As New Collection
        col.Add(ToolTip1)

        ow.SaveToResourceFile(Controls, Text, col)
        'Store references and extract basic information
        If Not value Is Nothing And Not oDocument Is Nothing Then
            ' Only part documents initialise the form. For anything else isInitialised stays
            ' False, and ShowForm and the Load handler then do nothing.
            If oDocument.GetType = swDocumentTypes_e.swDocPART Then
                oApp = value
                Model = oDocument
                swSelMgr = Model.SelectionManager

                'Get the saved current selection filter setting
                vCurrentSelectionFilter = oApp.GetSelectionFilters()
                ' The filters and their on/off state are saved here so that FormClosed can put
                ' them back after the command changes them.
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter()

                LengthUnit = nLengthUnit

                ' Everything went well, so mark the form as initialised.
                isInitialised = True

            End If
        End If
    End Sub

    Private Shared myInstance As frmSelectCavity
    Private Shared resManager As ResManager
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, nLengthUnit As swLengthUnit_e) As frmSelectCavity

        If myInstance Is Nothing Then
            myInstance = New frmSelectCavity(value, oDocument, nLengthUnit)
            Dim oForm As frmSelectCavity = myInstance
            If Not myInstance.isInitialised Then myInstance = Nothing
            Return oForm
        End If

        ' Only one dialog may exist at a time. While one is open this returns Nothing, so callers
        ' must check the result. FormClosed clears myInstance, which lets the next call create a
        ' new dialog.
        Return Nothing

    End Function

    ''' <summary>
    ''' Displays the form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowForm()

        If isInitialised Then
            ' The dialog is shown modeless with the main window as its owner.
            Me.Show(New SolidWorksWindow(oApp.Frame().GetHWnd()))

            ' Set the dialog window position
            MGeneralFunctions.SetDialogPosition(Me, oApp, False, False)
        End If

    End Sub


    Public Sub SelectCavity(ByRef strCommandName As String)
        strSelectedCommand = strCommandName
        ' resManager is shared and must be set through SetResourceManager before this runs.
        ' FormClosed sets it to Nothing, so it has to be set again before the next dialog.
        If strSelectedCommand <> resManager.GetString("Rotate_Footprint") Then
            Me.Text = resManager.GetString("SelectCavity") + ":" + strSelectedCommand
        Else
            Me.Text = strSelectedCommand
        End If
    End Sub

    ''' <summary>
    ''' Handles the Cancel Click event
    ''' </summary>
    ''' <param name="eventSender">The object raising the event.</param>
    ''' <param name="eventArgs">Arguments associated with the event.</param>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        IsCancel = True
        oApp.SetApplySelectionFilter(False)
    End Sub

    ''' <summary>
    ''' Handles the OK Click event
    ''' </summary>
    ''' <param name="eventSender">The object raising the event.</param>
    ''' <param name="eventArgs">Arguments associated with the event.</param>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If IsRotateFPCommand Then

            If TxtRotationAngle.Text = "" Then
                MsgBox(resManager.GetString("RotationAngleCannotBeNull"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            ' This check must come before the range checks below, because those compare the text
            ' with a number and convert it, which fails on non-numeric text.
            If Not IsNumeric(TxtRotationAngle.Text) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            ' The bounds are inclusive: 360 and -360 pass, while 360.5 and -400 are rejected.
            If TxtRotationAngle.Text > 360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeGreaterThan360Degrees"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            If TxtRotationAngle.Text < -360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeLessThan360Degrees"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If


            ' The angle is kept as the text the user entered, for example the default "90".
            strRotationAngle = TxtRotationAngle.Text
            IsOK = True

            IsCancel = True
        End If
        ' This is reached only for other commands, or when the angle passed every check. A failed
        ' check exits earlier, so filtering stays applied.
        oApp.SetApplySelectionFilter(False)
    End Sub
    Dim strSelectedCommand As String
    ''' <summary>
    ''' Handles the form Load event
    ''' </summary>
    ''' <param name="eventSender">The object raising the event.</param>
    ''' <param name="eventArgs">Arguments associated with the event.</param>
    Private Sub frmSelectCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If isInitialised Then
            ' The user's setting is read before anything changes it, and FormClosed writes it
            ' back.
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swEnableSelectThruTransparency)
            IsLoaded = True
            IsOK = False
            IsCancel = False
            If strSelectedCommand <> resManager.GetString("Rotate_Footprint") Then
                cmdOK.Enabled = False
            ElseIf showTextBox = True Then
                cmdOK.Enabled = False
            Else
                chkCavity.Enabled = False
                cmdOK.Enabled = True
            End If

            ' This disables the checkbox whichever branch above ran.
            chkCavity.Enabled = False

            SetParent(Me.Handle.ToInt32, oApp.Frame().gethwnd)
        End If
    End Sub

    ''' <summary>
    ''' Handles the form close event.
    ''' </summary>
    ''' <param name="eventSender">The object raising the event.</param>
    ''' <param name="eventArgs">Arguments associated with the event.</param>
    Private Sub frmSelectCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            IsCancel = True
            IsLoaded = False

            If Not Model Is Nothing Then
                ' The selection is cleared before the user's settings are restored.
                Model.ClearSelection2(True)
            End If

            If Not oApp Is Nothing Then
                SetForegroundWindow(oApp.Frame().GetHwnd())
                oApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swEnableSelectThruTransparency, bEnableSelectionThruTransparency)
                oApp.SetSelectionFilters(oApp.GetSelectionFilters(), False)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, True)
                oApp.SetApplySelectionFilter(False)
            End If

            ' Clean up
            oApp = Nothing
            Model = Nothing
            swSelMgr = Nothing
            oSelectedCavity = Nothing
            oCavdata = Nothing
            myInstance = Nothing
            resManager = Nothing
            GC.Collect()

        Catch ex As Exception

            ' Clean up
            GC.Collect()

        End Try

    End Sub


    Private Sub TxtRotationAngle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtRotationAngle.TextChanged

        ' The red colour only marks bad input. It does not block it, and the OK handler checks the
        ' value again.
        If IsNumeric(TxtRotationAngle.Text) Then
            TxtRotationAngle.ForeColor = Color.Black
        Else
            TxtRotationAngle.ForeColor = Color.Red
        End If

    End Sub

    Private Sub lblCavity_Click(sender As Object, e As EventArgs) Handles lblCavity.Click
        ' Clicking the label toggles the checkbox, the same as clicking its button.
        chkCavity.Checked = Not chkCavity.Checked
    End Sub



    Private Sub frmSelectCavity_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                ' Closing from the title bar goes through the cancel path, so IsCancel is set and
                ' filtering is switched off just like with the Cancel button.
                cmdCancel_Click(sender, Nothing)
            End If
            MyBase.Dispose()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Set the VEST Localization resource manager.
    ''' </summary>
    ''' <param name="oResourceManager">The VEST Localization resource manager.</param>
    ''' <remarks></remarks>
    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub frmSelectCavity_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        Try
            ' HighDPI Settings
            Dim dpiGraphics As Graphics = CreateGraphics()
            Dim dpiScaleFactor As Single = dpiGraphics.DpiX / VESTReadCavityData985._4kUtils.StandardDpi
            dpiGraphics.Dispose()

            ' The high-resolution image is used only at or above HighScaleFactor. Any error leaves
            ' the default image in place.
            If dpiScaleFactor >= VESTReadCavityData985._4kUtils.HighScaleFactor Then

                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkCavity, My.Resources.chkCavity_high)

            End If

        Catch

        End Try
    End Sub

End Class
