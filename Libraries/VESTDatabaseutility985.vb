' VESTDatabaseutility985: the maker's material library, written for this project (the original
' kept the library in an Access database, VESTMDToolsMaterialLibrary.mdb, which is not in the repo).
'
' The library is a plain XML file, VESTMDToolsMaterialLibrary.xml, in the library folder
' (LayoutVariables.LibraryPath), read and written with System.Data's DataSet:
'   <MaterialLibrary>
'     <Material>
'       <Name>Aluminium 6061-T6</Name>
'       <Type>Bar</Type>                                 Bar or Plate
'       <AllowanceFromLibrary>true</AllowanceFromLibrary> whether its allowances come from here
'     </Material>
'     <XSection>                                           one stock size of a material
'       <Material>Aluminium 6061-T6</Material>
'       <Unit>MM</Unit>                                    MM or INCH: the unit of the numbers
'       <Side1>50</Side1>                                  bar: first side; plate: thickness
'       <Side2>60</Side2>                                  bar: second side; plate: 0
'       <Allowance1>2</Allowance1>                         machining allowance on Side1
'       <Allowance2>2</Allowance2>                         machining allowance on Side2
'     </XSection>
'   </MaterialLibrary>
' The materials are shared by both units; each stock size belongs to one unit, and a library opened
' in "MM" or "INCH" sees only the sizes of its unit. A stock size is passed to the callers as
' "Side1;Side2" (numbers with a "." decimal point), and shown as "Side1 x Side2" (a bar) or
' "Side1" (a plate).
Imports System.Globalization
Imports System.IO

Namespace VESTDatabaseutility985

    ''' <summary>
    ''' The material library of one unit: its materials (bar or plate) and their stock sizes with
    ''' machining allowances.
    ''' </summary>
    Public Class MaterialLibrary

        Public Const LibraryFileName As String = "VESTMDToolsMaterialLibrary.xml"
        Public Const MaterialTypeBar As String = "Bar"
        Public Const MaterialTypePlate As String = "Plate"
        Public Const UnitMM As String = "MM"
        Public Const UnitInch As String = "INCH"

        Private Const MaterialTable As String = "Material"
        Private Const XSectionTable As String = "XSection"
        ''' <summary>Two sizes closer than this are the same stock size (texts carry 3 decimals).</summary>
        Private Const SizeTolerance As Double = 0.0005
        ''' <summary>How many stock sizes FindXSection offers.</summary>
        Private Const NearestCount As Integer = 5

        Private ReadOnly strFile As String
        Private ReadOnly strUnit As String
        Private oData As DataSet

        ''' <summary>
        ''' Opens the library in the folder LibraryPath (or the file, when LibraryPath names an
        ''' .xml file) for the unit "MM" or "INCH". Throws when the unit is unknown or the file is
        ''' missing or unreadable; the callers report a wrong library path.
        ''' </summary>
        Public Sub New(ByVal LibraryPath As String, ByVal DatabaseUnit As String)
            strUnit = NormaliseUnit(DatabaseUnit)
            If strUnit = "" Then Throw New ArgumentException("Unknown library unit: " & DatabaseUnit, "DatabaseUnit")
            If String.IsNullOrEmpty(LibraryPath) OrElse LibraryPath.Trim = "" Then
                Throw New ArgumentException("No library path given.", "LibraryPath")
            End If
            Dim strPath As String = LibraryPath.Trim
            If strPath.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                strFile = strPath
            Else
                strFile = Path.Combine(strPath, LibraryFileName)
            End If
            If Not File.Exists(strFile) Then Throw New FileNotFoundException("Material library not found.", strFile)
            Load()
        End Sub

        ''' <summary>The library file.</summary>
        Public ReadOnly Property FilePath() As String
            Get
                Return strFile
            End Get
        End Property

#Region "Reads"

        ''' <summary>The material names in library order; Nothing when there is none.</summary>
        Public Sub GetMaterialList(ByRef Names() As String)
            Dim oNames As New List(Of String)
            For Each oRow As DataRow In Materials.Rows
                oNames.Add(CStr(oRow("Name")))
            Next
            If oNames.Count = 0 Then
                Names = Nothing
            Else
                Names = oNames.ToArray
            End If
        End Sub

        ''' <summary>
        ''' The material's type ("Bar" or "Plate") and whether its machining allowances come from
        ''' the library ("True" or "False"). An unknown material gives "" and "False".
        ''' </summary>
        Public Sub GetMaterialTypeByName(ByVal MaterialName As String, ByRef MaterialType As String, ByRef AllowanceFromLibrary As String)
            Dim oRow As DataRow = FindMaterial(MaterialName)
            If oRow Is Nothing Then
                MaterialType = ""
                AllowanceFromLibrary = "False"
            Else
                MaterialType = CStr(oRow("Type"))
                AllowanceFromLibrary = CStr(CBool(oRow("AllowanceFromLibrary")))
            End If
        End Sub

        ''' <summary>
        ''' The stock sizes of a material in this unit, smallest first: PtArray holds "Side1;Side2"
        ''' and NArray the text shown for it ("50 x 60" for a bar, "25" for a plate). Both are
        ''' Nothing when the material has no stock size.
        ''' </summary>
        Public Sub PopulateXSectionList(ByVal MaterialName As String, ByRef PtArray() As String, ByRef NArray() As String)
            Dim oRows As List(Of DataRow) = XSectionRows(MaterialName)
            If oRows.Count = 0 Then
                PtArray = Nothing
                NArray = Nothing
                Exit Sub
            End If
            Dim bBar As Boolean = IsBar(MaterialName)
            ReDim PtArray(oRows.Count - 1)
            ReDim NArray(oRows.Count - 1)
            For i As Integer = 0 To oRows.Count - 1
                PtArray(i) = SectionValue(oRows(i))
                NArray(i) = SectionText(oRows(i), bBar)
            Next
        End Sub

        ''' <summary>
        ''' The machining allowances of one stock size: Allowance1 for the side given as
        ''' CrossSection1, Allowance2 for CrossSection2 (a plate passes "" and gets "0"). The size
        ''' is matched numerically in either order. An unknown size gives "0" and "0".
        ''' </summary>
        Public Sub PopulateAllowaceOfXSection(ByVal MaterialName As String, ByVal CrossSection1 As String, ByVal CrossSection2 As String, ByRef Allowance1 As String, ByRef Allowance2 As String)
            Allowance1 = "0"
            Allowance2 = "0"
            Dim dSide1, dSide2 As Double
            If Not TryParseSize(CrossSection1, dSide1) Then Exit Sub
            Dim bOneSide As Boolean = (CrossSection2 Is Nothing OrElse CrossSection2.Trim = "")
            If Not bOneSide AndAlso Not TryParseSize(CrossSection2, dSide2) Then Exit Sub

            For Each oRow As DataRow In XSectionRows(MaterialName)
                Dim a As Double = CDbl(oRow("Side1")), b As Double = CDbl(oRow("Side2"))
                If bOneSide Then
                    If SameSize(a, dSide1) Then
                        Allowance1 = FormatSize(CDbl(oRow("Allowance1")))
                        Exit Sub
                    End If
                ElseIf SameSize(a, dSide1) AndAlso SameSize(b, dSide2) Then
                    Allowance1 = FormatSize(CDbl(oRow("Allowance1")))
                    Allowance2 = FormatSize(CDbl(oRow("Allowance2")))
                    Exit Sub
                ElseIf SameSize(a, dSide2) AndAlso SameSize(b, dSide1) Then
                    Allowance1 = FormatSize(CDbl(oRow("Allowance2")))
                    Allowance2 = FormatSize(CDbl(oRow("Allowance1")))
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' The stock sizes of a material nearest to a block of L x W x H (this unit), nearest
        ''' first, at most five, as "Side1;Side2" (as PopulateXSectionList). A bar section may be
        ''' used on any two of the block's sides in either order, and its distance is the least
        ''' sum of the two side differences; a plate's distance is the least difference between
        ''' its thickness and one of L, W, H. Equal distances keep the larger (machinable) size
        ''' first. DimVal is Nothing when the material has no stock size.
        ''' </summary>
        Public Sub FindXSection(ByVal Material As String, ByVal L As Double, ByVal W As Double, ByVal H As Double, ByRef DimVal() As String)
            Dim oRows As List(Of DataRow) = XSectionRows(Material)
            If oRows.Count = 0 Then
                DimVal = Nothing
                Exit Sub
            End If
            Dim bBar As Boolean = IsBar(Material)
            Dim oScored As New List(Of KeyValuePair(Of Double, DataRow))
            For Each oRow As DataRow In oRows
                oScored.Add(New KeyValuePair(Of Double, DataRow)(SectionDistance(oRow, bBar, L, W, H), oRow))
            Next
            ' A stable order: distance, then the larger size, then library order.
            Dim oOrdered = oScored.Select(Function(p, i) New With {.Score = Math.Round(p.Key, 6), .Size = SectionSize(p.Value, bBar), .Index = i, .Row = p.Value}) _
                                  .OrderBy(Function(x) x.Score).ThenByDescending(Function(x) x.Size).ThenBy(Function(x) x.Index) _
                                  .Take(NearestCount).ToList
            ReDim DimVal(oOrdered.Count - 1)
            For i As Integer = 0 To oOrdered.Count - 1
                DimVal(i) = SectionValue(oOrdered(i).Row)
            Next
        End Sub

        ''' <summary>Releases the library. A later call reads the file again.</summary>
        Public Sub CloseConn()
            If oData IsNot Nothing Then oData.Dispose()
            oData = Nothing
        End Sub

#End Region

#Region "Edits (FMaterialSize)"

        ''' <summary>
        ''' Adds a material of type "Bar" or "Plate". False when a material of that name exists, the
        ''' name is empty or the type is unknown.
        ''' </summary>
        Public Function AddMaterial(ByVal MaterialName As String, ByVal MaterialType As String, ByVal AllowanceFromLibrary As Boolean) As Boolean
            If MaterialName Is Nothing OrElse MaterialName.Trim = "" Then Return False
            Dim strType As String = NormaliseType(MaterialType)
            If strType = "" Then Return False
            If FindMaterial(MaterialName) IsNot Nothing Then Return False
            Dim oRow As DataRow = Materials.NewRow
            oRow("Name") = MaterialName.Trim
            oRow("Type") = strType
            oRow("AllowanceFromLibrary") = AllowanceFromLibrary
            Materials.Rows.Add(oRow)
            Return True
        End Function

        ''' <summary>Removes a material with its stock sizes in every unit. False when unknown.</summary>
        Public Function RemoveMaterial(ByVal MaterialName As String) As Boolean
            Dim oRow As DataRow = FindMaterial(MaterialName)
            If oRow Is Nothing Then Return False
            Dim strName As String = CStr(oRow("Name"))
            For Each oSection As DataRow In XSections.Rows.Cast(Of DataRow).ToList
                If String.Equals(CStr(oSection("Material")), strName, StringComparison.OrdinalIgnoreCase) Then oSection.Delete()
            Next
            oRow.Delete()
            Data.AcceptChanges()
            Return True
        End Function

        ''' <summary>
        ''' Adds a stock size in this unit (a plate passes Side2 = 0 and Allowance2 = 0). False when
        ''' the material is unknown, a size is not positive, an allowance is negative or the same
        ''' size is already there (in either order for a bar).
        ''' </summary>
        Public Function AddXSection(ByVal MaterialName As String, ByVal Side1 As Double, ByVal Side2 As Double, ByVal Allowance1 As Double, ByVal Allowance2 As Double) As Boolean
            Dim oMaterial As DataRow = FindMaterial(MaterialName)
            If oMaterial Is Nothing Then Return False
            Dim bBar As Boolean = (CStr(oMaterial("Type")) = MaterialTypeBar)
            If Not bBar Then
                Side2 = 0
                Allowance2 = 0
            End If
            If Side1 <= 0 OrElse (bBar AndAlso Side2 <= 0) Then Return False
            If Allowance1 < 0 OrElse Allowance2 < 0 Then Return False
            If FindXSectionRow(MaterialName, Side1, Side2, bBar) IsNot Nothing Then Return False
            Dim oRow As DataRow = XSections.NewRow
            oRow("Material") = CStr(oMaterial("Name"))
            oRow("Unit") = strUnit
            oRow("Side1") = Side1
            oRow("Side2") = Side2
            oRow("Allowance1") = Allowance1
            oRow("Allowance2") = Allowance2
            XSections.Rows.Add(oRow)
            Return True
        End Function

        ''' <summary>Removes a stock size of this unit (either order for a bar). False when unknown.</summary>
        Public Function RemoveXSection(ByVal MaterialName As String, ByVal Side1 As Double, ByVal Side2 As Double) As Boolean
            Dim oRow As DataRow = FindXSectionRow(MaterialName, Side1, Side2, IsBar(MaterialName))
            If oRow Is Nothing Then Return False
            oRow.Delete()
            Data.AcceptChanges()
            Return True
        End Function

        ''' <summary>Writes the library to its file.</summary>
        Public Sub Save()
            Data.AcceptChanges()
            Data.WriteXml(strFile, XmlWriteMode.IgnoreSchema)
        End Sub

#End Region

#Region "Helpers"

        ''' <summary>The unit name of "MM"/"INCH" (also "millimeters", "inches"); "" when unknown.</summary>
        Private Shared Function NormaliseUnit(ByVal DatabaseUnit As String) As String
            If DatabaseUnit Is Nothing Then Return ""
            Dim s As String = DatabaseUnit.Trim.ToUpperInvariant
            If s = "MM" OrElse s.StartsWith("MILLIMET") Then Return UnitMM
            If s = "IN" OrElse s.StartsWith("INCH") Then Return UnitInch
            Return ""
        End Function

        ''' <summary>"Bar" or "Plate" for any spelling of them; "" when unknown.</summary>
        Private Shared Function NormaliseType(ByVal MaterialType As String) As String
            If MaterialType Is Nothing Then Return ""
            Select Case MaterialType.Trim.ToUpperInvariant
                Case "BAR" : Return MaterialTypeBar
                Case "PLATE" : Return MaterialTypePlate
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Reads a size as the tools write it: with the current culture (FormatNumber) or with a
        ''' "." decimal point.
        ''' </summary>
        Public Shared Function TryParseSize(ByVal strValue As String, ByRef dValue As Double) As Boolean
            If strValue Is Nothing Then Return False
            Dim s As String = strValue.Trim
            If s = "" Then Return False
            Return Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, dValue) _
                OrElse Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, dValue)
        End Function

        ''' <summary>A size as the library passes it on: shortest form, "." decimal point.</summary>
        Private Shared Function FormatSize(ByVal dValue As Double) As String
            Return Math.Round(dValue, 6).ToString("0.######", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function SameSize(ByVal a As Double, ByVal b As Double) As Boolean
            Return Math.Abs(a - b) < SizeTolerance
        End Function

        Private Shared Function CreateSchema() As DataSet
            Dim oSet As New DataSet("MaterialLibrary")
            Dim oMaterials As DataTable = oSet.Tables.Add(MaterialTable)
            oMaterials.Columns.Add("Name", GetType(String))
            oMaterials.Columns.Add("Type", GetType(String)).DefaultValue = MaterialTypeBar
            oMaterials.Columns.Add("AllowanceFromLibrary", GetType(Boolean)).DefaultValue = True
            Dim oSections As DataTable = oSet.Tables.Add(XSectionTable)
            oSections.Columns.Add("Material", GetType(String))
            oSections.Columns.Add("Unit", GetType(String)).DefaultValue = UnitMM
            oSections.Columns.Add("Side1", GetType(Double))
            oSections.Columns.Add("Side2", GetType(Double)).DefaultValue = 0.0
            oSections.Columns.Add("Allowance1", GetType(Double)).DefaultValue = 0.0
            oSections.Columns.Add("Allowance2", GetType(Double)).DefaultValue = 0.0
            Return oSet
        End Function

        Private Sub Load()
            oData = CreateSchema()
            oData.ReadXml(strFile, XmlReadMode.IgnoreSchema)
        End Sub

        ''' <summary>The library's data, read from the file when none is held.</summary>
        Private ReadOnly Property Data() As DataSet
            Get
                If oData Is Nothing Then Load()
                Return oData
            End Get
        End Property

        Private ReadOnly Property Materials() As DataTable
            Get
                Return Data.Tables(MaterialTable)
            End Get
        End Property

        Private ReadOnly Property XSections() As DataTable
            Get
                Return Data.Tables(XSectionTable)
            End Get
        End Property

        Private Function FindMaterial(ByVal MaterialName As String) As DataRow
            If MaterialName Is Nothing Then Return Nothing
            Dim strName As String = MaterialName.Trim
            For Each oRow As DataRow In Materials.Rows
                If String.Equals(CStr(oRow("Name")).Trim, strName, StringComparison.OrdinalIgnoreCase) Then Return oRow
            Next
            Return Nothing
        End Function

        Private Function IsBar(ByVal MaterialName As String) As Boolean
            Dim oRow As DataRow = FindMaterial(MaterialName)
            Return oRow Is Nothing OrElse CStr(oRow("Type")) = MaterialTypeBar
        End Function

        ''' <summary>The material's stock sizes in this unit, smallest first.</summary>
        Private Function XSectionRows(ByVal MaterialName As String) As List(Of DataRow)
            Dim oMaterial As DataRow = FindMaterial(MaterialName)
            If oMaterial Is Nothing Then Return New List(Of DataRow)
            Dim strName As String = CStr(oMaterial("Name"))
            Return XSections.Rows.Cast(Of DataRow) _
                .Where(Function(r) String.Equals(CStr(r("Material")).Trim, strName, StringComparison.OrdinalIgnoreCase) AndAlso CStr(r("Unit")) = strUnit) _
                .OrderBy(Function(r) CDbl(r("Side1"))).ThenBy(Function(r) CDbl(r("Side2"))).ToList
        End Function

        Private Function FindXSectionRow(ByVal MaterialName As String, ByVal Side1 As Double, ByVal Side2 As Double, ByVal bBar As Boolean) As DataRow
            For Each oRow As DataRow In XSectionRows(MaterialName)
                Dim a As Double = CDbl(oRow("Side1")), b As Double = CDbl(oRow("Side2"))
                If Not bBar Then
                    If SameSize(a, Side1) Then Return oRow
                ElseIf (SameSize(a, Side1) AndAlso SameSize(b, Side2)) OrElse (SameSize(a, Side2) AndAlso SameSize(b, Side1)) Then
                    Return oRow
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function SectionValue(ByVal oRow As DataRow) As String
            Return FormatSize(CDbl(oRow("Side1"))) & ";" & FormatSize(CDbl(oRow("Side2")))
        End Function

        Private Shared Function SectionText(ByVal oRow As DataRow, ByVal bBar As Boolean) As String
            If bBar Then Return FormatSize(CDbl(oRow("Side1"))) & " x " & FormatSize(CDbl(oRow("Side2")))
            Return FormatSize(CDbl(oRow("Side1")))
        End Function

        ''' <summary>The size used to order equal distances: a bar's area, a plate's thickness.</summary>
        Private Shared Function SectionSize(ByVal oRow As DataRow, ByVal bBar As Boolean) As Double
            If bBar Then Return CDbl(oRow("Side1")) * CDbl(oRow("Side2"))
            Return CDbl(oRow("Side1"))
        End Function

        Private Shared Function SectionDistance(ByVal oRow As DataRow, ByVal bBar As Boolean, ByVal L As Double, ByVal W As Double, ByVal H As Double) As Double
            Dim a As Double = CDbl(oRow("Side1")), b As Double = CDbl(oRow("Side2"))
            If Not bBar Then
                Return Math.Min(Math.Abs(a - L), Math.Min(Math.Abs(a - W), Math.Abs(a - H)))
            End If
            Dim dBest As Double = Double.MaxValue
            Dim oPairs As Double()() = {New Double() {W, H}, New Double() {W, L}, New Double() {H, L}}
            For Each oPair As Double() In oPairs
                dBest = Math.Min(dBest, Math.Abs(a - oPair(0)) + Math.Abs(b - oPair(1)))
                dBest = Math.Min(dBest, Math.Abs(a - oPair(1)) + Math.Abs(b - oPair(0)))
            Next
            Return dBest
        End Function

#End Region

    End Class

End Namespace
