' Shows a small dialog that waits for the user to pick a face on the part and hands that face to
' the stretch dialog. GetInstance creates at most one dialog at a time, and only when
' IsOperationAllowed accepts the access code, which is then kept for the stretch dialog. Loading
' the form checks chkFace, which turns on the face selection filter. While the box stays checked,
' each new selection in the part reaches ProcessFaceSelection. Accepting a face opens
' StretchManifold and closes this form, and closing unchecks the box to reset the filters before
' the shared instance is released.
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData985._4kUtils
Public Class frmSelectFace

    Public swApp As SldWorks
    Private WithEvents PartDoc As PartDoc
    Private swSelectionMgr As SelectionMgr

    ''' <summary>
    ''' Holds the one open dialog; GetInstance fills it, and FormClosed disposes and clears it.
    ''' </summary>
    Private Shared myInstance As frmSelectFace
    Private Shared resourceManager As VestLocalization.ResManager

    Public objMDToolsBrowser As Object
    ''' <summary>
    ''' The access code GetInstance was given; the stretch dialog is opened with it.
    ''' </summary>
    Private AccessCode As String

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub chkFace_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFace.CheckedChanged
        ' Checking turns on the face selection filter, and unchecking restores the filters, so
        ' every path that unchecks the box, closing included, resets them.
        ChangeAppearanceOfCheckBoxForWin11(chkFace)
        If chkFace.Checked Then
            SetFaceSelectionFilters(swApp, False)
        Else
            ResetSelectionFilters(swApp)
        End If
    End Sub

    Private Sub frmSelectFace_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Unchecking must happen before swApp is cleared below, because the CheckedChanged handler
        ' passes swApp to ResetSelectionFilters.
        Try
            'Set chkFace.Checked = False to reset graphics.
            chkFace.Checked = False
        Catch ex As Exception
            Dim exc As Exception = ex
        End Try

        Try
            'Free all used object from memory
            swApp = Nothing
            PartDoc = Nothing
            resourceManager = Nothing
            swSelectionMgr = Nothing
        Catch ex As Exception
            Dim exc As Exception = ex
        End Try

        ' Disposing and clearing the shared instance lets the next GetInstance call build a fresh
        ' dialog.
        Try
            myInstance.Dispose()
            myInstance = Nothing
        Catch ex As Exception
            Dim exc As Exception = ex
        End Try
    End Sub

    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPressKeyCode and notShift are set by From_KeyDown, which fires before KeyPress for
        ' the same key. Enter is swallowed, Tab moves focus forward or, with Shift held, backward,
        ' and Escape acts as Cancel.
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub frmSelectFace_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    'Constructor
    Public Sub New(ByVal _swApp As SldWorks, ByVal _PartDoc As ModelDoc2)
        MyBase.New()
        InitializeComponent()

        ' The shared resource manager is kept if SetResourceManager or an earlier form supplied
        ' one; FormClosed clears it, so the next form creates its own.
        If resourceManager Is Nothing Then
            resourceManager = New VestLocalization.ResManager
        End If
        resourceManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        swApp = _swApp
        PartDoc = _PartDoc
        ' ProcessFaceSelection reads selections through this document's selection manager.
        swSelectionMgr = PartDoc.SelectionManager
    End Sub

    Public Shared Function GetInstance(ByVal _swApp As SldWorks, ByVal _PartDoc As ModelDoc2, ByVal _AccessCode As String) As frmSelectFace
        ' And evaluates both operands, so IsOperationAllowed runs even while a dialog is already
        ' open. Either an open dialog or a refused access code yields Nothing, which callers must
        ' check for.
        If myInstance Is Nothing And IsOperationAllowed(_swApp, _AccessCode) Then
            myInstance = New frmSelectFace(_swApp, _PartDoc)
            myInstance.AccessCode = _AccessCode
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' SolidWorks raises this for each new selection in the part. Selections are acted on only
    ''' while the box is checked, and errors are caught here.
    ''' </summary>
    Private Function PartDoc_NewSelectionNotify() As Integer Handles PartDoc.NewSelectionNotify
        Try
            If chkFace.Checked Then
                ProcessFaceSelection()
            End If
        Catch ex As Exception
            Dim e As Exception = ex
        End Try
    End Function

    ''' <summary>
    ''' Takes the last selected face, if it faces one of the block sides A to F and is no face of
    ''' a cavity, and opens the stretch dialog for it; this dialog then closes. The face filter is
    ''' reset first, so the stretch dialog saves and restores the user's own filters.
    ''' </summary>
    Private Function ProcessFaceSelection() As Boolean
        If swSelectionMgr.GetSelectedObjectCount < 1 Then Return False
        ' GetSelectedObject5 counts from 1, so passing the count picks the most recent selection;
        ' with three items selected it reads item 3.
        Dim swFace As Face2 = TryCast(swSelectionMgr.GetSelectedObject5(swSelectionMgr.GetSelectedObjectCount), Face2)
        If swFace Is Nothing OrElse DecideFaceSide(swFace) = "" OrElse New VESTReadCavityData985.Extensions.classes.CavityData(swApp, swFace.GetFeature).PrepareCavityForRead Then Return False
        chkFace.Checked = False
        Dim oStretch As StretchManifold = StretchManifold.GetInstance(swApp, PartDoc, swFace, AccessCode)
        If Not oStretch Is Nothing Then
            oStretch.objMDToolsBrowser = objMDToolsBrowser
            oStretch.Show()
        End If
        ' The dialog closes whether or not the stretch dialog could be opened.
        Me.Close()
        Return True
    End Function

    Private Sub frmSelectFace_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
            Dim exc As Exception = ex
        End Try
        ' Checking the box here runs chkFace_CheckedChanged, so face filtering is active as soon
        ' as the form loads.
        Try
            'Select cavity face
            chkFace.Checked = True
        Catch ex As Exception
            Dim exc As Exception = ex
        End Try
        CheckForIllegalCrossThreadCalls = False
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resourceManager = oResourceManager
    End Sub
    Private Sub frmSelectFace_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        Try
            Dim currentGraphic As Graphics = Me.CreateGraphics()
            ' The image is swapped only when the screen DPI divided by StandardDpi reaches
            ' HighScaleFactor. The Graphics object is disposed right after DpiX is read.
            Dim scaleFactor As Single = currentGraphic.DpiX / StandardDpi
            currentGraphic.Dispose()
            'Check if its hi resolution
            If scaleFactor >= HighScaleFactor Then
                ' change the check box image to bigger ones
                SetControlBackgroundImage(chkFace, My.Resources.chkCavity_high)
            End If
        Catch ex As Exception
            Dim exc As Exception = ex
        End Try
    End Sub
End Class
