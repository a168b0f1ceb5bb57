' Declares the Windows Forms controls of a form as public fields of a class that inherits Form,
' with imports that let the listed modules and classes, the SolidWorks interop namespaces and
' System.Math be used without qualification. Because each field is declared WithEvents, a handler
' bound with a Handles clause follows whatever control is assigned to the field and moves when
' that control is replaced.
Imports VESTColorCavity985.ModGlobal
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTDatabaseutility985.clsDatabaseUtility
Imports VESTCavityGraphics985.clsCavityGraphics
Imports VESTReadCavityData985.clsReadCavityData
Imports VESTCreateSlot985.clsCreateSlot
Imports VESTLockCheck985.clsLockCheck
Imports System.Math
Imports VESTLocalization

Partial Public Class FManifoldResize
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each field is Nothing until a control is assigned to it, so reading these text boxes earlier
    ''' throws NullReferenceException.
    ''' </summary>
    Public WithEvents txtDeltaW As System.Windows.Forms.TextBox
    Public WithEvents txtDeltaH As System.Windows.Forms.TextBox
    Public WithEvents txtDeltaL As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A Click handler written as Handles CmdOk.Click fires only while this field refers to the
    ''' button, and stops firing if the field is set to Nothing.
    ''' </summary>
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents CheckCavityDepth As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A group box is a container, so disabling or hiding it does the same to every control placed
    ''' inside it.
    ''' </summary>
    Public WithEvents FrameUpdateCavity As System.Windows.Forms.GroupBox
    Public WithEvents TextIncreamentValue As System.Windows.Forms.TextBox
    Public WithEvents FrameIncrement As System.Windows.Forms.GroupBox
    Public WithEvents CommandApply As System.Windows.Forms.Button
    Public WithEvents txtMAH As System.Windows.Forms.TextBox
    Public WithEvents txtMAW As System.Windows.Forms.TextBox
    Public WithEvents txtMAL As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents LabelUnitName As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdUpdateDimensions As System.Windows.Forms.Button
    Public WithEvents CmdAddMaterialSize As System.Windows.Forms.Button
    ''' <summary>
    ''' A combo box reports SelectedIndex as -1 when no entry is chosen, so code reading these must
    ''' handle that case.
    ''' </summary>
    Public WithEvents ComboMaterialName As System.Windows.Forms.ComboBox
    Public WithEvents ComboDimension As System.Windows.Forms.ComboBox
    Public WithEvents ComboMaterialSize As System.Windows.Forms.ComboBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Labels take no input, and their Text must be set from the UI thread.
    ''' </summary>
    Public WithEvents LabelStatus1 As System.Windows.Forms.Label
    Public WithEvents ImgBlock As System.Windows.Forms.PictureBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LabelDeltaWShow As System.Windows.Forms.Label
    Public WithEvents LabelDeltaLShow As System.Windows.Forms.Label
    Public WithEvents LabelDeltaHShow As System.Windows.Forms.Label
    Public WithEvents LabelRowStock As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents LabelDeltaH As System.Windows.Forms.Label
    Public WithEvents LabelDeltaW As System.Windows.Forms.Label
    Public WithEvents LabelDeltaL As System.Windows.Forms.Label
End Class
