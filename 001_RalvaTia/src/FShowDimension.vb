' Shows a list of alternative cross sections and lets the user apply one, with an orientation,
' back to whichever owner form has a public reference set: oManifoldResizeFormObj, oModifyBlock,
' or both. The constructor stores the material type and localizes the controls. Load places the
' dialog at the owner's lower right and fills the orientation list, switching to plate wording for
' any material other than Bar. The Use button and a double-click on the list run the same
' transfer, and closing hands focus back to the SolidWorks window. The ResManager is shared by
' every instance and is cleared on close.
Option Strict Off
Option Explicit On
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class FShowDimension
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The caller sets these owner references after construction; they must be set before the form
    ''' loads for Load to use them, and either may stay Nothing, in which case it is skipped.
    ''' </summary>
    Public oManifoldResizeFormObj As FManifoldResize
    Public oModifyBlock As ModifyBlockNew
    Private MatType As String
    ''' <summary>
    ''' Shared across instances; SetResourceManager can supply one before construction, otherwise
    ''' the constructor creates one.
    ''' </summary>
    Private Shared resManager As ResManager = Nothing

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal MaterialType As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Creates the manager only when none was supplied, so a manager set through
        ' SetResourceManager is reused.
        If resManager Is Nothing Then
            resManager = New ResManager
        End If
        resManager.UpdateFromResourceFile(Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)
        ' Load trims this, compares it with Bar ignoring case, and uses the result to choose
        ' between bar and plate wording.
        MatType = MaterialType
    End Sub
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub CommandUseXSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandUseXSection.Click
        Dim i As Short

        ' A blank selection shows a message and keeps the dialog open so the user can pick again.
        If Trim(ListXSections.Text) = "" Then
            MsgBox(resManager.GetString("SelectXSectionFromTheList"), MsgBoxStyle.Information, MManifoldResize.DIALOGBOXCAPTION1)
            ListXSections.Focus()
            Exit Sub
        Else
            If oManifoldResizeFormObj IsNot Nothing Then
                ' The size text is assigned only when the choice already exists among the combo's
                ' items.
                For i = 0 To oManifoldResizeFormObj.ComboMaterialSize.Items.Count - 1 Step 1
                    If oManifoldResizeFormObj.ComboMaterialSize.Items.Item(i) = Trim(ListXSections.Text) Then
                        oManifoldResizeFormObj.ComboMaterialSize.Text = Trim(ListXSections.Text)
                    End If
                Next i
            End If
            If oModifyBlock IsNot Nothing Then
                For i = 0 To oModifyBlock.ComboMaterialSize.Items.Count - 1 Step 1
                    If oModifyBlock.ComboMaterialSize.Items.Item(i) = Trim(ListXSections.Text) Then
                        oModifyBlock.ComboMaterialSize.Text = Trim(ListXSections.Text)
                        ' The orientation is copied only together with a matching size.
                        oModifyBlock.ComboDimension.Text = ComboDimension.Text
                        Exit For
                    End If
                Next i
                ' Runs even when no item matched, so the block is recalculated with whatever size
                ' and orientation it already holds.
                oModifyBlock.UpdateBlockDimensions_V2()
            End If
            Me.Close()
        End If
	End Sub
	
	''' <summary>
	''' A double-click on a list entry performs the same transfer as the Use button.
	''' </summary>
	Private Sub ListXSections_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListXSections.DoubleClick
        Dim i As Short
        If Trim(ListXSections.Text) = "" Then
            MsgBox(resManager.GetString("SelectXSectionFromTheList"), MsgBoxStyle.Information, MManifoldResize.DIALOGBOXCAPTION1)
            ListXSections.Focus()
            Exit Sub
        Else

            If oManifoldResizeFormObj IsNot Nothing Then
                For i = 0 To oManifoldResizeFormObj.ComboMaterialSize.Items.Count - 1 Step 1
                    If oManifoldResizeFormObj.ComboMaterialSize.Items.Item(i) = Trim(ListXSections.Text) Then
                        oManifoldResizeFormObj.ComboMaterialSize.Text = Trim(ListXSections.Text)
                    End If
                Next i
            End If
            If oModifyBlock IsNot Nothing Then
                For i = 0 To oModifyBlock.ComboMaterialSize.Items.Count - 1 Step 1
                    If oModifyBlock.ComboMaterialSize.Items.Item(i) = Trim(ListXSections.Text) Then
                        oModifyBlock.ComboMaterialSize.Text = Trim(ListXSections.Text)
                        oModifyBlock.ComboDimension.Text = ComboDimension.Text
                        Exit For
                    End If
                Next i
                oModifyBlock.UpdateBlockDimensions_V2()
            End If
            Me.Close()
        End If
	End Sub

    Private Sub FShowDimension_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Returns focus to the SolidWorks main window and ignores any error; because the reset
            ' below comes after this call, a failure here leaves resManager as it was.
            Dim hwnd As Integer = MManifoldResize.SWApplication.Frame().gethwnd()
            CommonFunctions.SetForegroundWindow(hwnd)
            ' Clearing the shared manager makes the next dialog create a fresh one unless
            ' SetResourceManager is called first.
            resManager = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FShowDimension_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Try
                ' Aligns the dialog inside the owner's lower-right corner; with owner Left 100 and
                ' Width 600 and a dialog Width of 300, Left becomes 100 + 600 - 10 - 300 = 390. A
                ' Nothing owner throws here, and the default position stays.
                Me.Left = oManifoldResizeFormObj.Left + oManifoldResizeFormObj.Width - 10 - Me.Width
                Me.Top = oManifoldResizeFormObj.Top + oManifoldResizeFormObj.Height - Me.Height - 45
            Catch ex As Exception
            End Try
            ' Adds six ordered pairs of the localized Width, Height and Length names, one for each
            ' way of choosing two of the three in order.
            ComboDimension.Items.Add(resManager.GetString("Width") + " x " + resManager.GetString("Height"))
            ComboDimension.Items.Add(resManager.GetString("Width") + " x " + resManager.GetString("Length"))
            ComboDimension.Items.Add(resManager.GetString("Height") + " x " + resManager.GetString("Width"))
            ComboDimension.Items.Add(resManager.GetString("Height") + " x " + resManager.GetString("Length"))
            ComboDimension.Items.Add(resManager.GetString("Length") + " x " + resManager.GetString("Width"))
            ComboDimension.Items.Add(resManager.GetString("Length") + " x " + resManager.GetString("Height"))
            Try
                ' Preselects the orientation already chosen on the ModifyBlock form; without that
                ' form, the error is swallowed and the text stays blank.
                ComboDimension.Text = oModifyBlock.ComboDimension.Text
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        ' Any material other than Bar, for example Plate or an empty string, gets plate captions
        ' in fixed English and a list of the three single dimensions, starting on Length.
        If MatType.Trim.ToUpperInvariant <> "Bar".ToUpperInvariant Then
            Me.Text = "Find Plates"
            Label1.Text = "No Standard Plate available for this Block, you can select one of the following Plates."
            Label18.Text = "Use Plate as"
            CommandUseXSection.Text = "Use Plate"
            ComboDimension.Items.Clear()
            ComboDimension.Items.Add(resManager.GetString("Length"))
            ComboDimension.Items.Add(resManager.GetString("Width"))
            ComboDimension.Items.Add(resManager.GetString("Height"))
            ComboDimension.Text = VB6.GetItemString(ComboDimension, 0)
        Else
            ' Keeps the orientation copied from oModifyBlock above; when none was copied, the
            ' dialog opens on the first entry.
            If Trim(ComboDimension.Text) = "" Then
                ComboDimension.Text = VB6.GetItemString(ComboDimension, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets a caller share its manager with the dialog; call this before constructing the form,
    ''' since the constructor only creates a manager when this one is Nothing.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

End Class
