' Declares the controls and working state of a Windows Forms dialog with matching sets of
' plus/minus buttons, scroll bars, left/right check boxes and text boxes for three axes labelled
' W, L and H, alongside fields holding SolidWorks interop objects. Dispose releases the designer's
' component container before handing off to the base form's cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FManifoldResize
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' The container is released only on an explicit Dispose (Disposing True), and only if the
	''' designer created it.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs on both the disposing and finalizer paths, so the base form always frees its own
		' resources.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ComboMountingFace As System.Windows.Forms.ComboBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents CheckCavityLocation As System.Windows.Forms.CheckBox
	''' <summary>
	''' Each axis (W, L, H) has its own Plus/Minus button pair.
	''' </summary>
	Public WithEvents CommandWPlus As System.Windows.Forms.Button
	Public WithEvents CommandWMinus As System.Windows.Forms.Button
	Public WithEvents CommandLPlus As System.Windows.Forms.Button
	Public WithEvents CommandLMinus As System.Windows.Forms.Button
	Public WithEvents CommandHPlus As System.Windows.Forms.Button
	Public WithEvents CommandHMinus As System.Windows.Forms.Button
	Public WithEvents HScrollW As System.Windows.Forms.HScrollBar
	Public WithEvents HScrollL As System.Windows.Forms.HScrollBar
	Public WithEvents HScrollH As System.Windows.Forms.HScrollBar
	''' <summary>
	''' Each axis has its own Left/Right check box pair.
	''' </summary>
	Public WithEvents CheckWLeft As System.Windows.Forms.CheckBox
	Public WithEvents CheckWRight As System.Windows.Forms.CheckBox
	Public WithEvents CheckLRight As System.Windows.Forms.CheckBox
	Public WithEvents CheckLLeft As System.Windows.Forms.CheckBox
	Public WithEvents CheckHRight As System.Windows.Forms.CheckBox
	Public WithEvents CheckHLeft As System.Windows.Forms.CheckBox
	Public WithEvents CmdShowNearestXSection As System.Windows.Forms.Button
	Public WithEvents txtRStockW As System.Windows.Forms.TextBox
	Public WithEvents txtRStockL As System.Windows.Forms.TextBox
	Public WithEvents txtRStockH As System.Windows.Forms.TextBox
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Friend WithEvents lblHeight As System.Windows.Forms.Label
	Friend WithEvents lblLength As System.Windows.Forms.Label
	Friend WithEvents lblWidth As System.Windows.Forms.Label
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
#End Region

	''' <summary>
	''' Friend rather than Private, so other code in the assembly can assign the SolidWorks
	''' application before the form uses it.
	''' </summary>
	Friend swApp As SolidWorks.Interop.sldworks.SldWorks
	Private oModel As SolidWorks.Interop.sldworks.ModelDoc2
	Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
	Private ModelExt As SolidWorks.Interop.sldworks.ModelDocExtension
	Private swFeatMngr As SolidWorks.Interop.sldworks.FeatureManager
	Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
	Private swSelData As SolidWorks.Interop.sldworks.SelectData
	Private oUtil As VESTReadCavityData985.Extensions.classes.Utility
	Private XYPlane As SolidWorks.Interop.sldworks.Feature
	Private YZPlane As SolidWorks.Interop.sldworks.Feature
	Private ZXPlane As SolidWorks.Interop.sldworks.Feature
	Private oManip As SolidWorks.Interop.sldworks.Manipulator
	Private PreviewBody As SolidWorks.Interop.sldworks.Body2
	Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
	Private strBlockLengthDimnName As String
	Private strBlockHeightDimnName As String
	Private strBlockWidthDimnName As String
	''' <summary>
	''' The initialDelta and initialMA fields each come as a W/H/L triple.
	''' </summary>
	Private initialDeltaW As Double
	Private initialDeltaH As Double
	Private initialDeltaL As Double
	Private initialMAW As Double
	Private initialMAH As Double
	Private initialMAL As Double
	''' <summary>
	''' Short limits these to -32768..32767, while a scroll bar's Value is an Integer, so any value
	''' copied in must fit that range.
	''' </summary>
	Private ScrollValH As Short
	Private ScrollValL As Short
	Private ScrollValW As Short
	Private FromOKButton As Boolean
	Private IsDrawBlockCommand As Boolean
	Private databasePath As String
	''' <summary>
	''' Shared means one value for the whole class, not one per form instance.
	''' </summary>
	Private Shared myInstance As FManifoldResize
	Private FAccessCode As String
	Friend oMaterialLib As VESTDatabaseutility985.MaterialLibrary
	Private Shared resManager As VestLocalization.ResManager

	''' <summary>
	''' The Win32 call returns nonzero when the dialog handled the message, so callers test against
	''' zero rather than a Boolean.
	''' </summary>
	Public Declare Ansi Function IsDialogMessage Lib "user32" (ByVal hDlg As IntPtr, ByVal lpMsg As IntPtr) As Integer
End Class
