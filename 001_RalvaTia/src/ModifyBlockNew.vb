' Declares the designer-side part of a Windows Forms dialog that works against the SolidWorks API.
' The shown code releases the designer's component container when the form is disposed, and
' declares the dialog's controls and state fields. Length, width and height each have an initial
' and a current value, and the same holds for a second set of three values. The fields also hold
' SolidWorks document, selection and feature handles, and three extra bodies with matching show
' flags.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Windows.Forms
Imports System.Math
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization
Imports VESTCreateSlot985
Imports VESTReadCavityData985.Cavity
Imports VESTLockCheck985
Imports VESTCavityGraphics985
Imports VESTDatabaseutility985

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ModifyBlockNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form still disposes its window handle and controls even
        ' if disposing the container throws.
        Try
            ' Components are released only on an explicit Dispose, not during finalization, and
            ' only when the designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind directly to these controls' events.
    ''' </summary>
    Friend WithEvents PctBoxBlock As System.Windows.Forms.PictureBox
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtL As System.Windows.Forms.TextBox
    Friend WithEvents btnMachinngAllowance As System.Windows.Forms.Button
    Friend WithEvents txtW As System.Windows.Forms.TextBox
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents lblThicness As System.Windows.Forms.Label

    ''' <summary>
    ''' This field is Shared, so a single resource manager serves every instance of the form.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Dim isDrawBlock As Boolean

    Dim swApp As SldWorks
    Dim oModel As ModelDoc2
    Dim oManip As Manipulator
    Dim PreviewBody As Body2
    Dim BlockW As Double
    Dim BlockH As Double
    Dim BlockL As Double

    Dim initialMAW As Double
    Dim initialMAH As Double
    Dim initialMAL As Double
    Dim currentMAW As Double
    Dim currentMAH As Double
    Dim currentMAL As Double

    Dim initialW As Double
    Dim initialH As Double
    Dim initialL As Double
    Dim currentW As Double
    Dim currentH As Double
    Dim currentL As Double
    Dim originP As MathPoint
    Dim FAccessCode As String
    Friend oMaterialLib As MaterialLibrary
    Dim swMathUtil As MathUtility
    Dim ModelExt As ModelDocExtension
    Dim swFeatMngr As FeatureManager
    Dim swSelMgr As SelectionMgr
    Dim swSelData As SelectData
    Dim oUtil As Utility
    Dim databasePath As String

    Dim LengthUnit As swLengthUnit_e

    ''' <summary>
    ''' There is one body per axis, and each pairs by suffix with the ShowLBody, ShowWBody and
    ''' ShowHBody flags below.
    ''' </summary>
    Dim deltaLBody As Body2
    Dim deltaWBody As Body2
    Dim deltaHBody As Body2
    Dim scrollIncrement As Double
    Dim DimensionIncrement As Double
    Public KeyPressKeyCode As Keys
    Dim XYPlane As Feature
    Dim YZPlane As Feature
    Dim ZXPlane As Feature
    Dim strBlockLengthDimnName As String
    Dim strBlockHeightDimnName As String
    Dim strBlockWidthDimnName As String
    ''' <summary>
    ''' This is a Shared reference of the form's own type, so at most one instance is held across
    ''' the class.
    ''' </summary>
    Private Shared myInstance As ModifyBlockNew

    '--------------------------------------------- GLOBALS FOR SHOWING/HIDING BODIES -------
    Dim ShowLBody As Boolean
    Dim ShowWBody As Boolean
    Dim ShowHBody As Boolean

    '----------------------------------------VAriable to reescale This form-------
    Dim CurrentDiffBtwnClientSizeAndFormWidth As Integer
    Dim CurrentDiffBtwnClientSizeAndFormHeight As Integer

    Dim cmbMountingFaceText As String
    ''' <summary>
    ''' These are Microsoft.VisualBasic.Collection objects, whose items are indexed from 1, not 0.
    ''' </summary>
    Dim ThroughCavityCollection As Collection
    Dim OppThroughCavityCollection As Collection
    Dim bCreateNewPartSketch As Boolean
    Dim MaterialType As String
    Dim CrossSectionValue As String
    Dim CrossSectionPattern As String
    Dim AllowanceFromLibrary As String

    Dim NumericUpDownCurrentL As Double
    Dim NumericUpDownCurrentW As Double
    Dim NumericUpDownCurrentH As Double

    '#### ADDED FOR STD CAVITY PARAMETRIC MANIFOLDS IN LARGE ASSEMBLY
    Dim oSuppressedCavityColl As Dictionary(Of String, SolidWorks.Interop.sldworks.Feature)
    Dim oSuppressedInclinedFPParentColl As Dictionary(Of String, SolidWorks.Interop.sldworks.Feature)
    ''' <summary>
    ''' Because it is typed As Object, calls through this field bind late and are checked only at
    ''' run time.
    ''' </summary>
    Public objMDToolsBrowser As Object

End Class
