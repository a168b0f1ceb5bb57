Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.swconst
Imports VESTDatabaseutility985
Imports VESTReadCavityData985.Extensions.classes
Imports VestLocalization

''' <summary>
''' The "edit material library" dialog that FManifoldResize (Add Material Size) and ModifyBlock
''' (CmdAddMaterialSize) open with ShowDialog. It lists the library's materials and the stock sizes
''' of the selected one in the calling form's unit, adds or removes a stock size (with its
''' machining allowances) or a material, and Save writes the library. Nothing is written until
''' Save. When it closes, the calling form's material lists are filled again from the library.
''' </summary>
Public Class FMaterialSize
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every instance; FManifoldResize opens the dialog without setting it, so the
    ''' constructor creates one when none was given.
    ''' </summary>
    Private Shared resManager As ResManager = Nothing

    Private oResizeForm As FManifoldResize
    Private oBlockForm As ModifyBlock
    Private LengthUnit As swLengthUnit_e
    Private oLibrary As MaterialLibrary

    Public Sub New(ByVal ResizeForm As FManifoldResize, ByVal BlockForm As ModifyBlock, ByVal LengthUnit As swLengthUnit_e)
        MyBase.New()
        InitializeComponent()
        If resManager Is Nothing Then resManager = New ResManager
        ' The caption is set before localisation so that an entry for this form in the strings
        ' file can replace it.
        Me.Text = MManifoldResize.DIALOGBOXCAPTION2
        resManager.UpdateFromResourceFile(Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)
        oResizeForm = ResizeForm
        oBlockForm = BlockForm
        Me.LengthUnit = LengthUnit
        ' A new material is a bar unless Plate is chosen.
        ComboNewMaterialType.SelectedIndex = 0
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Opens the library the calling form shows (the library path when the caller has none) in
    ''' the caller's unit, fills the materials and selects the caller's material.
    ''' </summary>
    Private Sub FMaterialSize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strUnit As String = IIf(LengthUnit = swLengthUnit_e.swINCHES, MaterialLibrary.UnitInch, MaterialLibrary.UnitMM)
        LabelUnitName.Text = IIf(LengthUnit = swLengthUnit_e.swINCHES, resManager.GetString("Inches"), resManager.GetString("MM1"))
        Dim oCallerLibrary As MaterialLibrary = Nothing
        Dim strCurrentMaterial As String = ""
        If oResizeForm IsNot Nothing Then
            oCallerLibrary = oResizeForm.oMaterialLib
            strCurrentMaterial = Trim(oResizeForm.ComboMaterialName.Text)
        ElseIf oBlockForm IsNot Nothing Then
            oCallerLibrary = oBlockForm.oMaterialLib
            strCurrentMaterial = Trim(oBlockForm.ComboMaterialName.Text)
        End If

        Try
            If oCallerLibrary IsNot Nothing Then
                oLibrary = New MaterialLibrary(oCallerLibrary.FilePath, strUnit)
            Else
                oLibrary = New MaterialLibrary(New LayoutVariables(Nothing, Nothing).LibraryPath, strUnit)
            End If
        Catch ex As Exception
            oLibrary = Nothing
            MsgBox(resManager.GetString("CouldNotFindLibraryDatabasePleaseSpecifyCorrectPath"), MsgBoxStyle.Critical, Me.Text)
            grpMaterial.Enabled = False
            grpNewMaterial.Enabled = False
            grpSizes.Enabled = False
            btnOK.Enabled = False
            Exit Sub
        End Try

        FillMaterials(strCurrentMaterial)
    End Sub

    ''' <summary>Fills the material list and selects the named material (else the first).</summary>
    Private Sub FillMaterials(ByVal strSelect As String)
        ComboMaterialName.Items.Clear()
        Dim strNames() As String = Nothing
        oLibrary.GetMaterialList(strNames)
        If strNames IsNot Nothing Then
            For Each strName As String In strNames
                ComboMaterialName.Items.Add(Trim(strName))
            Next
        End If
        Dim nIndex As Integer = ComboMaterialName.Items.IndexOf(Trim(strSelect))
        If nIndex < 0 AndAlso ComboMaterialName.Items.Count > 0 Then nIndex = 0
        ComboMaterialName.SelectedIndex = nIndex
        If nIndex < 0 Then ShowMaterial()
    End Sub

    Private Sub ComboMaterialName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMaterialName.SelectedIndexChanged
        ShowMaterial()
    End Sub

    ''' <summary>
    ''' Shows the selected material's type and stock sizes. A plate has one size (its thickness)
    ''' and one allowance, so the second pair of boxes is disabled for it.
    ''' </summary>
    Private Sub ShowMaterial()
        ListSizes.Items.Clear()
        Dim strMaterial As String = Trim(ComboMaterialName.Text)
        If oLibrary Is Nothing OrElse strMaterial = "" Then
            LabelMaterialType.Text = ""
            grpSizes.Enabled = False
            btnRemoveMaterial.Enabled = False
            Exit Sub
        End If
        grpSizes.Enabled = True
        btnRemoveMaterial.Enabled = True

        Dim strType As String = "", strFromLibrary As String = ""
        oLibrary.GetMaterialTypeByName(strMaterial, strType, strFromLibrary)
        LabelMaterialType.Text = strType
        Dim bBar As Boolean = (strType = MaterialLibrary.MaterialTypeBar)
        txtSide2.Enabled = bBar
        txtAllowance2.Enabled = bBar
        If Not bBar Then
            txtSide2.Text = ""
            txtAllowance2.Text = ""
        End If

        Dim strSizes() As String = Nothing, strTexts() As String = Nothing
        oLibrary.PopulateXSectionList(strMaterial, strSizes, strTexts)
        If strSizes Is Nothing Then Exit Sub
        For i As Integer = 0 To UBound(strSizes)
            Dim strSides() As String = strSizes(i).Split(";"c)
            Dim strAllowance1 As String = "", strAllowance2 As String = ""
            If bBar Then
                oLibrary.PopulateAllowaceOfXSection(strMaterial, strSides(0), strSides(1), strAllowance1, strAllowance2)
            Else
                oLibrary.PopulateAllowaceOfXSection(strMaterial, strSides(0), "", strAllowance1, strAllowance2)
            End If
            Dim oItem As New ListViewItem(strSides(0))
            oItem.SubItems.Add(IIf(bBar, strSides(1), ""))
            oItem.SubItems.Add(strAllowance1)
            oItem.SubItems.Add(IIf(bBar, strAllowance2, ""))
            oItem.Tag = strSizes(i)
            ListSizes.Items.Add(oItem)
        Next
    End Sub

    Private Sub btnAddMaterial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddMaterial.Click
        Dim strName As String = Trim(txtNewMaterial.Text)
        If strName = "" Then
            MsgBox(resManager.GetString("PleaseEnterTheMaterialName"), MsgBoxStyle.Information, Me.Text)
            txtNewMaterial.Focus()
            Exit Sub
        End If
        If Not oLibrary.AddMaterial(strName, ComboNewMaterialType.Text, True) Then
            MsgBox(resManager.GetString("Material") & " (" & strName & ") " & resManager.GetString("IsAlreadyInTheLibrary"), MsgBoxStyle.Information, Me.Text)
            txtNewMaterial.Focus()
            Exit Sub
        End If
        txtNewMaterial.Text = ""
        FillMaterials(strName)
        txtSide1.Focus()
    End Sub

    Private Sub btnRemoveMaterial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveMaterial.Click
        Dim strMaterial As String = Trim(ComboMaterialName.Text)
        If strMaterial = "" Then
            MsgBox(resManager.GetString("PleaseSelectTheManifoldMaterial"), MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If
        oLibrary.RemoveMaterial(strMaterial)
        FillMaterials("")
    End Sub

    ''' <summary>
    ''' Adds the typed stock size: the sizes must be numbers greater than zero, the allowances
    ''' (empty means 0) numbers not below zero. A size already in the list is refused.
    ''' </summary>
    Private Sub btnAddSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddSize.Click
        Dim strMaterial As String = Trim(ComboMaterialName.Text)
        If strMaterial = "" Then
            MsgBox(resManager.GetString("PleaseSelectTheManifoldMaterial"), MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If
        Dim bBar As Boolean = (LabelMaterialType.Text = MaterialLibrary.MaterialTypeBar)
        Dim dSide1, dSide2, dAllowance1, dAllowance2 As Double
        If Not ReadSize(txtSide1, dSide1) Then Exit Sub
        If bBar AndAlso Not ReadSize(txtSide2, dSide2) Then Exit Sub
        If Not ReadAllowance(txtAllowance1, dAllowance1) Then Exit Sub
        If bBar AndAlso Not ReadAllowance(txtAllowance2, dAllowance2) Then Exit Sub

        If Not oLibrary.AddXSection(strMaterial, dSide1, dSide2, dAllowance1, dAllowance2) Then
            MsgBox(resManager.GetString("XSectionIsAlreadyInTheLibrary"), MsgBoxStyle.Information, Me.Text)
            txtSide1.Focus()
            Exit Sub
        End If
        ShowMaterial()
        ' The new size is selected so that it can be seen in the sorted list.
        For Each oItem As ListViewItem In ListSizes.Items
            Dim strSides() As String = CStr(oItem.Tag).Split(";"c)
            Dim dA As Double, dB As Double
            MaterialLibrary.TryParseSize(strSides(0), dA)
            MaterialLibrary.TryParseSize(strSides(1), dB)
            If Math.Abs(dA - dSide1) < 0.0005 AndAlso (Not bBar OrElse Math.Abs(dB - dSide2) < 0.0005) Then
                oItem.Selected = True
                oItem.EnsureVisible()
                Exit For
            End If
        Next
        txtSide1.Text = ""
        txtSide2.Text = ""
        txtAllowance1.Text = ""
        txtAllowance2.Text = ""
    End Sub

    Private Sub btnRemoveSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveSize.Click
        If ListSizes.SelectedItems.Count = 0 Then
            MsgBox(resManager.GetString("SelectXSectionFromTheList"), MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If
        Dim strSides() As String = CStr(ListSizes.SelectedItems(0).Tag).Split(";"c)
        Dim dSide1, dSide2 As Double
        MaterialLibrary.TryParseSize(strSides(0), dSide1)
        MaterialLibrary.TryParseSize(strSides(1), dSide2)
        oLibrary.RemoveXSection(Trim(ComboMaterialName.Text), dSide1, dSide2)
        ShowMaterial()
    End Sub

    ''' <summary>A stock size from its box; an empty, non-numeric or non-positive one is refused.</summary>
    Private Function ReadSize(ByVal oBox As TextBox, ByRef dValue As Double) As Boolean
        Dim strMessage As String = ""
        If Trim(oBox.Text) = "" Then
            strMessage = "PleaseEnterAValidValue"
        ElseIf Not MaterialLibrary.TryParseSize(oBox.Text, dValue) Then
            strMessage = "PleaseEnterANumericValue"
        ElseIf dValue <= 0 Then
            strMessage = "PleaseEnterPositiveValue"
        End If
        If strMessage = "" Then Return True
        MsgBox(resManager.GetString(strMessage), MsgBoxStyle.Information, Me.Text)
        oBox.Focus()
        oBox.SelectAll()
        Return False
    End Function

    ''' <summary>An allowance from its box (empty is 0); a non-numeric or negative one is refused.</summary>
    Private Function ReadAllowance(ByVal oBox As TextBox, ByRef dValue As Double) As Boolean
        Dim strMessage As String = ""
        dValue = 0
        If Trim(oBox.Text) = "" Then Return True
        If Not MaterialLibrary.TryParseSize(oBox.Text, dValue) Then
            strMessage = "MachiningAllowanceShouldBeNumeric"
        ElseIf dValue < 0 Then
            strMessage = "MachiningAllowanceShouldBePositiveValue"
        End If
        If strMessage = "" Then Return True
        MsgBox(resManager.GetString(strMessage), MsgBoxStyle.Information, Me.Text)
        oBox.Focus()
        oBox.SelectAll()
        Return False
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            oLibrary.Save()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Releases the library; the calling form's library reads the file again and fills its material
    ''' and size lists, keeping the material and size that were selected where they still exist.
    ''' </summary>
    Private Sub FMaterialSize_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If oLibrary IsNot Nothing Then
            oLibrary.CloseConn()
            oLibrary = Nothing
        End If
        Try
            If oResizeForm IsNot Nothing AndAlso oResizeForm.oMaterialLib IsNot Nothing Then
                Dim strMaterial As String = Trim(oResizeForm.ComboMaterialName.Text)
                Dim strSize As String = Trim(oResizeForm.ComboMaterialSize.Text)
                Dim frm As FManifoldResize = oResizeForm
                frm.oMaterialLib.CloseConn()
                MManifoldResize.PopulateMaterialNameList(frm)
                RestoreSelection(oResizeForm.ComboMaterialName, oResizeForm.ComboMaterialSize, strMaterial, strSize)
            End If
            If oBlockForm IsNot Nothing AndAlso oBlockForm.oMaterialLib IsNot Nothing Then
                Dim strMaterial As String = Trim(oBlockForm.ComboMaterialName.Text)
                Dim strSize As String = Trim(oBlockForm.ComboMaterialSize.Text)
                oBlockForm.oMaterialLib.CloseConn()
                oBlockForm.PopulateMaterialNameList()
                RestoreSelection(oBlockForm.ComboMaterialName, oBlockForm.ComboMaterialSize, strMaterial, strSize)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Selects the material again, which makes the calling form fill its size list for it, then
    ''' the size, when they are still in the lists.
    ''' </summary>
    Private Shared Sub RestoreSelection(ByVal oMaterials As ComboBox, ByVal oSizes As ComboBox, ByVal strMaterial As String, ByVal strSize As String)
        Dim nIndex As Integer = oMaterials.Items.IndexOf(strMaterial)
        If nIndex < 0 Then
            oSizes.Items.Clear()
            Exit Sub
        End If
        oMaterials.SelectedIndex = nIndex
        nIndex = oSizes.Items.IndexOf(strSize)
        If nIndex >= 0 Then oSizes.SelectedIndex = nIndex
    End Sub

End Class
