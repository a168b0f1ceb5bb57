' Declares the Windows Forms dialog class ModifyBlock: its designer controls, its disposal and the
' state that its other members share. The Dispose override releases the designer component
' container before the base form cleans up. The remaining fields hold SolidWorks objects
' (application, model, math utility, feature and selection managers, bodies, planes), pairs of
' initial and current Double dimensions, display flags and collections.
Imports System.Security.Cryptography
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VestLocalization
Imports VESTDatabaseutility985
Imports VESTColorCavity985
Imports RalvaTia.myClass985
Imports VESTCavityGraphics985
Imports VESTReadCavityData985
Imports VESTReadCavityData985.ReadCavity
Imports VESTReadCavityData985.Extensions.classes
Imports VESTLockCheck985.LockCheck

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ModifyBlock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs when disposing the component container
        ' throws, so the form's own cleanup is never skipped.
        Try
            ' disposing is False when the call comes from the finalizer, and then other managed
            ' objects must not be touched, so the container is disposed only on an explicit
            ' Dispose call and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs last, after the designer components are gone, so the base Form releases its own
            ' resources even on the finalizer path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers in this class bind to these controls through Handles clauses,
    ''' and the binding follows the field whenever a new control is assigned to it.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents optEnd As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents FindXSectionNewBlock As System.Windows.Forms.Button
    Friend WithEvents Frame5 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdUpdateDimensions As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    Friend WithEvents CommandApply As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboMountingFace As System.Windows.Forms.ComboBox
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelUnitName As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblRawStock As System.Windows.Forms.Label
    Friend WithEvents newBlockW As System.Windows.Forms.Label
    Friend WithEvents newBlockL As System.Windows.Forms.Label
    Friend WithEvents newBlockH As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents ScrollBarW As System.Windows.Forms.HScrollBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents ScrollBarL As System.Windows.Forms.HScrollBar
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents ScrollBarH As System.Windows.Forms.HScrollBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownW As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownH As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownL As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Shared, so every ModifyBlock instance uses this one ResManager reference.
    ''' </summary>
    Private Shared resManager As ResManager
    Private isDrawBlock As Boolean
    Private swApp As SldWorks
    Private oModel As ModelDoc2
    Private oManip As Manipulator

    Private PreviewBody As Body2

    ''' <summary>
    ''' These Doubles, like every numeric field below, start at 0.0 until some code assigns them, so
    ''' a read before assignment gives zero rather than an error.
    ''' </summary>
    Private BlockW As Double
    Private BlockH As Double
    Private BlockL As Double

    Private initialMAW As Double 'Material width
    Private initialMAH As Double 'Material height
    Private initialMAL As Double 'Material length
    Private currentMAW As Double
    Private currentMAH As Double
    Private currentMAL As Double

    Private initialW As Double  'Block width
    Private initialH As Double  'Block height
    Private initialL As Double  'Block length
    Private currentW As Double  'Block width
    Private currentH As Double  'Block height
    Private currentL As Double  'Block length

    ''' <summary>
    ''' Dim at class level has Private access, the same as the fields around it.
    ''' </summary>
    Dim originP As MathPoint

    Private FAccessCode As String
    Friend oMaterialLib As MaterialLibrary

    Private swMathUtil As MathUtility
    Private ModelExt As ModelDocExtension
    Private swFeatMngr As FeatureManager
    Private swSelMgr As SelectionMgr
    Private swSelData As SelectData
    Private oUtil As VESTReadCavityData985.Extensions.classes.Utility
    Private databasePath As String
    ''' <summary>
    ''' Until assigned, this holds the swLengthUnit_e member whose underlying value is zero.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e

    ''' <summary>
    ''' These Body2 references start as Nothing, so any code using them must be able to handle the
    ''' unassigned case.
    ''' </summary>
    Private deltaLBody As Body2
    Private deltaWBody As Body2
    Private deltaHBody As Body2

    Private scrollIncrement As Double

    Private DimensionIncrement As Double

    Private XYPlane As Feature
    Private YZPlane As Feature
    Private ZXPlane As Feature

    Private strBlockLengthDimnName As String
    Private strBlockHeightDimnName As String
    Private strBlockWidthDimnName As String
    ''' <summary>
    ''' Public and of type Keys, so code outside the class can read or set it, and its default is
    ''' Keys.None.
    ''' </summary>
    Public KeyPressKeyCode As Keys

    ''' <summary>
    ''' Shared across all instances, so at most one ModifyBlock reference is held here at a time for
    ''' the whole application domain.
    ''' </summary>
    Private Shared myInstance As ModifyBlock

    ''' <summary>
    ''' These Boolean flags default to False.
    ''' </summary>
    Private ShowLBody As Boolean
    Private ShowWBody As Boolean
    Private ShowHBody As Boolean

    ''' <summary>
    ''' Integer fields that start at 0 until assigned.
    ''' </summary>
    Private CurrentDiffBtwnClientSizeAndFormWidth As Integer
    Private CurrentDiffBtwnClientSizeAndFormHeight As Integer
    Private cmbMountingFaceText As String
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection indexes from 1 rather than 0, and these references stay
    ''' Nothing until a collection is created for them.
    ''' </summary>
    Private ThroughCavityCollection As Collection
    Private OppThroughCavityCollection As Collection
    Private bCreateNewPartSketch As Boolean
    ''' <summary>
    ''' Typed As Object, so member calls on it are resolved by late binding at run time, or need a
    ''' cast to a concrete type first.
    ''' </summary>
    Public objMDToolsBrowser As Object
End Class
