Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTDatabaseutility985

' The material library as the block tools read it (the shipped file), and its editing dialog
' FMaterialSize opened from FManifoldResize's Add Material Size on a copy of the library
' (VEST_MDTOOLS_LIBRARYPATH names the copy, so the shipped file is not changed).
Public Class MaterialLibraryTests
    ''' <summary>
    ''' The library folder beside the test binaries. The read-only checks use it directly, and
    ''' RunAddMaterialSize copies its library file from here so that the dialog's edits reach only
    ''' the copy.
    ''' </summary>
    Private Shared ReadOnly Shipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Library")

    ''' <summary>
    ''' Returns only the value strings of a material's cross-section list, such as "40;40". The
    ''' display texts are filled too but dropped, since the size comparisons below work on values.
    ''' </summary>
    Private Shared Function Sizes(ByVal library As MaterialLibrary, ByVal material As String) As String()
        Dim values() As String = Nothing, texts() As String = Nothing
        ' Both arrays start as Nothing and come back filled by this call.
        library.PopulateXSectionList(material, values, texts)
        Return values
    End Function

    <Fact>
    Public Sub TheShippedLibraryGivesMaterialsTypesSizesAndAllowances()
        ' "MM" picks the millimetre sizes. The same material names with "INCH" give the inch
        ' sizes, as the last check shows.
        Dim library As New MaterialLibrary(Shipped, "MM")
        Dim names() As String = Nothing
        library.GetMaterialList(names)
        ' The expected array is in the library's own order, so reordering the shipped file breaks
        ' this check.
        Assert.Equal({"Aluminium 6061-T6", "Steel C45", "Ductile Iron GGG-50", "Aluminium 5083 Plate", "Steel S355 Plate"}, names)
        Dim type As String = "", fromLibrary As String = ""
        library.GetMaterialTypeByName("Ductile Iron GGG-50", type, fromLibrary)
        ' Both outputs are strings: a bar material gives "Bar" and "False", a plate gives "Plate"
        ' and "True".
        Assert.Equal({"Bar", "False"}, {type, fromLibrary})
        library.GetMaterialTypeByName("Steel S355 Plate", type, fromLibrary)
        Assert.Equal({"Plate", "True"}, {type, fromLibrary})
        Dim values() As String = Nothing, texts() As String = Nothing
        library.PopulateXSectionList("Steel C45", values, texts)
        ' A value joins the two sides with ";" and its text joins them with " x ", so index 3 is
        ' "60;100" shown as "60 x 100".
        Assert.Equal({"40;40", "50;50", "60;60", "60;100", "80;80", "100;100", "125;125"}, values)
        Assert.Equal("60 x 100", texts(3))
        library.PopulateXSectionList("Steel S355 Plate", values, texts)
        ' A plate's text is its single thickness, and index 8 needs at least nine plate sizes.
        Assert.Equal("120", texts(8))
        ' A bar's size is found in either order; a plate has one allowance.
        Dim a1 As String = "", a2 As String = ""
        library.PopulateAllowaceOfXSection("Aluminium 6061-T6", "100", "80", a1, a2)
        Assert.Equal({"2.5", "2.5"}, {a1, a2})
        library.PopulateAllowaceOfXSection("Steel S355 Plate", "120", "", a1, a2)
        ' With no second side passed, a plate's second allowance still comes back as "0" rather
        ' than staying empty.
        Assert.Equal({"4", "0"}, {a1, a2})
        ' The inch library sees the inch sizes of the same materials.
        Assert.Equal("2;2", Sizes(New MaterialLibrary(Shipped, "INCH"), "Steel C45")(0))
    End Sub

    <Fact>
    Public Sub FindXSectionGivesTheNearestBarSectionsOnAnyTwoSides()
        Dim values() As String = Nothing
        ' 55 x 62 is 7 from both 50 x 60 and 60 x 60: the larger comes first.
        Call New MaterialLibrary(Shipped, "MM").FindXSection("Aluminium 6061-T6", 200, 55, 62, values)
        ' The expected order matches the summed side gaps from 55 x 62: 7 and 7 for the tie, then
        ' 50;50 (5 + 12 = 17), 60;80 (5 + 18 = 23) and 40;40 (15 + 22 = 37).
        Assert.Equal({"60;60", "50;60", "50;50", "60;80", "40;40"}, values)
    End Sub

    <Fact>
    Public Sub FindXSectionGivesThePlatesNearestToAnySide()
        Dim values() As String = Nothing
        Call New MaterialLibrary(Shipped, "MM").FindXSection("Aluminium 5083 Plate", 200, 27, 90, values)
        ' Plates carry 0 as their second side. From 27 or 90 the gaps are 2 (25), 3 (30), 7 (20),
        ' then 10 for both 100 and 80, with the larger one first as for bars.
        Assert.Equal({"25;0", "30;0", "20;0", "100;0", "80;0"}, values)
    End Sub

    ' ---- FMaterialSize from FManifoldResize ----

    ' Runs FManifoldResize on the example part with the library copied to a temp folder, drives
    ' Add Material Size with the steps, then cancels the tool. Gives the library folder.
    Private Shared Function RunAddMaterialSize(ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action)) As String
        ' The "N" GUID gives a new folder on each run, so two runs never share one copy.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "materiallibrary-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(Shipped, MaterialLibrary.LibraryFileName), Path.Combine(folder, MaterialLibrary.LibraryFileName))
        ' The variable is set for the whole process before the tool is created, so the tool and
        ' its dialog open the copy. Finally clears it even when a step or an assertion throws.
        Environment.SetEnvironmentVariable("VEST_MDTOOLS_LIBRARYPATH", folder)
        Try
            Dim app As New SldWorks()
            ' The path climbs four folders from the test binaries to the example part.
            Dim doc As ModelDoc2 = app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
            RalvaTia.FManifoldResize.SetResourceManager(New VestLocalization.ResManager())
            Dim tool As RalvaTia.FManifoldResize = RalvaTia.FManifoldResize.GetInstance(app, doc, "1000")
            Dim all As New List(Of Tuple(Of Func(Of Boolean), Action))
            ' The first step waits for the tool to be visible and then clicks Add Material Size.
            ' The caller's steps follow, and a last step sets done once FMaterialSize has closed.
            all.Add(Ui.Step(Function() tool.Visible, Sub() Ui.Ctl(Of Button)(tool, "CmdAddMaterialSize").PerformClick()))
            all.AddRange(steps)
            Dim done As Boolean = False
            all.Add(Ui.Step(Function() Ui.OpenForm("FMaterialSize") Is Nothing, Sub() done = True))
            ' The steps are handed to Ui.Drive before ShowForm, so they are in place when the tool
            ' appears.
            Ui.Drive(all.ToArray())
            tool.ShowForm()
            ' The tool's Cancel once the button's handler that opened the dialog has returned.
            Do Until done Or tool.IsDisposed
                ' Pumping messages keeps the driven steps running, and the 5 ms sleep keeps the
                ' loop from spinning.
                Application.DoEvents()
                Threading.Thread.Sleep(5)
            Loop
            ' Cancel is clicked only if the tool has not already closed. Either way it must end up
            ' disposed.
            If Not tool.IsDisposed Then Ui.Ctl(Of Button)(tool, "CmdCancel").PerformClick()
            Assert.True(tool.IsDisposed)
        Finally
            Environment.SetEnvironmentVariable("VEST_MDTOOLS_LIBRARYPATH", Nothing)
        End Try
        ' The folder is returned so the caller can read the edited copy and then delete it.
        Return folder
    End Function

    Private Shared Function Dialog() As Form
        Return Ui.OpenForm("FMaterialSize")
    End Function

    Private Shared Function Type(ByVal box As String, ByVal text As String) As Tuple(Of Func(Of Boolean), Action)
        ' Each helper looks the dialog up again when its step runs, because it does not exist yet
        ' when the steps are built.
        Return Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ui.Ctl(Of TextBox)(Dialog(), box).Text = text)
    End Function

    Private Shared Function Press(ByVal button As String) As Tuple(Of Func(Of Boolean), Action)
        Return Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ui.Ctl(Of Button)(Dialog(), button).PerformClick())
    End Function

    Private Shared Function Choose(ByVal material As String) As Tuple(Of Func(Of Boolean), Action)
        Return Ui.Step(Function() Dialog() IsNot Nothing, Sub() Ui.Ctl(Of ComboBox)(Dialog(), "ComboMaterialName").SelectedItem = material)
    End Function

    ' Closes the message box that is shown and keeps its text.
    Private Shared Function CloseMessage(ByVal messages As List(Of String)) As Tuple(Of Func(Of Boolean), Action)
        Dim box As Func(Of Form) = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
        Return Ui.Step(Function() box() IsNot Nothing,
                       Sub()
                           ' The text is read from the box's non-public field msgbox_text, and
                           ' this happens before Close.
                           messages.Add(CStr(box().GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box())))
                           box().Close()
                       End Sub)
    End Function

    <Fact>
    Public Sub AddMaterialSizeAddsASizeToTheListsAndTheFile()
        ' Sizes listed by FManifoldResize after the dialog has closed, while dialogSizes holds the
        ' dialog's own list as "side1xside2".
        Dim callerSizes As New List(Of String)
        Dim dialogSizes As New List(Of String)
        Dim folder As String = RunAddMaterialSize(
            Choose("Steel C45"), Type("txtSide1", "55"), Type("txtSide2", "65"), Type("txtAllowance1", "2"), Type("txtAllowance2", "2.5"),
            Press("btnAddSize"),
            Ui.Step(Function() Dialog() IsNot Nothing, Sub() dialogSizes.AddRange(Ui.Ctl(Of ListView)(Dialog(), "ListSizes").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "x" & i.SubItems(1).Text))),
            Press("btnOK"),
            Ui.Step(Function() Dialog() Is Nothing,
                    Sub()
                        Dim tool As Form = Ui.OpenForm("FManifoldResize")
                        ' Selecting the material again makes the tool's size list show what the
                        ' dialog added.
                        Ui.Ctl(Of ComboBox)(tool, "ComboMaterialName").SelectedItem = "Steel C45"
                        callerSizes.AddRange(Ui.Ctl(Of ComboBox)(tool, "ComboMaterialSize").Items.Cast(Of Object).Select(Function(o) CStr(o)))
                    End Sub))
        Assert.Contains("55x65", dialogSizes)
        ' The tool formats its sizes with FormatNumber to three decimals, so the expected text
        ' follows the current culture.
        Assert.Contains(FormatNumber(55, 3) & " x " & FormatNumber(65, 3), callerSizes)
        Dim library As New MaterialLibrary(folder, "MM")
        ' Read back from the copy, the new size is stored as "55;65" with the allowances typed for
        ' it.
        Assert.Contains("55;65", Sizes(library, "Steel C45"))
        Dim a1 As String = "", a2 As String = ""
        library.PopulateAllowaceOfXSection("Steel C45", "55", "65", a1, a2)
        Assert.Equal({"2", "2.5"}, {a1, a2})
        ' The shipped file does not get the size, because only the copy named by the variable was
        ' written.
        Assert.DoesNotContain("55;65", Sizes(New MaterialLibrary(Shipped, "MM"), "Steel C45"))
        ' The folder is removed only when every assertion above has passed.
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub AnEmptyOrNonNumericSizeIsRefused()
        Dim messages As New List(Of String)
        Dim folder As String = RunAddMaterialSize(
            Choose("Steel C45"), Type("txtSide1", ""), Type("txtSide2", "65"), Press("btnAddSize"), CloseMessage(messages),
            Type("txtSide1", "5O"), Press("btnAddSize"), CloseMessage(messages),
            Press("btnOK"))
        Assert.Equal({"Please enter a valid value.", "Please enter a numeric value."}, messages)
        ' Both refusals and the following OK leave the copy's sizes equal to the shipped ones, so
        ' nothing was written.
        Assert.Equal(Sizes(New MaterialLibrary(Shipped, "MM"), "Steel C45"), Sizes(New MaterialLibrary(folder, "MM"), "Steel C45"))
        Directory.Delete(folder, True)
    End Sub
End Class
