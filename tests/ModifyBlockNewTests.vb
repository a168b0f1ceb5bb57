Imports System.IO
Imports System.Xml.Linq
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports RalvaTia

' ModifyBlockNew started as the add-in starts it: GetInstance(app, doc, code), then Show; the
' steps act as the user in its dialogs, then the part is read back.
Public Class ModifyBlockNewTests
    Private Shared ReadOnly BlockFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml")

    ' Shows the tool and runs its message loop, with the steps driving it, until it closes.
    Private Shared Sub RunTool(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        ModifyBlockNew.SetResourceManager(New VestLocalization.ResManager())
        Dim f As ModifyBlockNew = ModifyBlockNew.GetInstance(app, doc, "1000")
        f.Show()
        Ui.Drive(steps)
        Do While Not f.IsDisposed AndAlso f.Visible
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    Private Shared Function Tool() As Form
        Return Ui.OpenForm("ModifyBlockNew")
    End Function

    Private Shared Function Shown() As Boolean
        Return Tool() IsNot Nothing
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal name As String) As T
        Return Ui.Ctl(Of T)(Tool(), name)
    End Function

    ' Typing into a box, then leaving it (its Validating runs).
    Private Shared Sub Type(ByVal name As String, ByVal text As String)
        Ctl(Of Control)(name).Focus()
        Ctl(Of Control)(name).Text = text
        Ctl(Of Button)("btnCancel").Focus()
    End Sub

    ' A click: the button takes the focus, then acts.
    Private Shared Sub Click(ByVal name As String)
        Ctl(Of Button)(name).Focus()
        Ctl(Of Button)(name).PerformClick()
    End Sub

    ' A key the user presses in the tool, as its form sees it first (KeyPreview).
    Private Shared Sub Press(ByVal key As Keys, ByVal ch As Char)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(Control).GetMethod("OnKeyDown", flags).Invoke(Tool(), {New KeyEventArgs(key)})
        GetType(Control).GetMethod("OnKeyPress", flags).Invoke(Tool(), {New KeyPressEventArgs(ch)})
    End Sub

    Private Shared Function MessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
    End Function

    Private Shared Function MessageShown() As Boolean
        Return MessageBox() IsNot Nothing
    End Function

    ' Closes the message box (under Mono a form) and gives its text.
    Private Shared Function CloseMessage() As String
        Dim box As Form = MessageBox()
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        box.Close()
        Return text
    End Function

    Private Shared Function DimValue(ByVal doc As ModelDoc2, ByVal name As String) As Double
        Return CType(doc.Parameter(name & "@" & doc.GetTitle()).GetSystemValue3(1, Nothing), Double())(0)
    End Function

    Private Shared Function Param(ByVal doc As ModelDoc2, ByVal feature As String, ByVal name As String) As String
        Dim p As Parameter = CType(CType(doc.FeatureByName(feature), Feature).GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter(name)
        Return If(p.GetStringValue() <> "", p.GetStringValue(), CStr(p.GetDoubleValue()))
    End Function

    Private Shared Function PointX(ByVal doc As ModelDoc2, ByVal sketch As String) As Double
        Return Point(doc, sketch)(0)
    End Function

    ' The first point of a sketch, in sketch coordinates rounded to the micron.
    Private Shared Function Point(ByVal doc As ModelDoc2, ByVal sketch As String) As Double()
        Dim p As SketchPoint = CType(CType(CType(doc.FeatureByName(sketch), Feature).GetSpecificFeature2(), Sketch).GetSketchPoints(), Object())(0)
        Return {Math.Round(p.X, 6), Math.Round(p.Y, 6)}
    End Function

    ' The part as the example prints it.
    Private Shared Function Saved(ByVal doc As ModelDoc2) As XDocument
        Dim name As String = Path.GetTempFileName()
        doc.SaveAs(name)
        Saved = XDocument.Load(name)
        File.Delete(name)
    End Function

    ' On an empty part, the typed size, the material and the mounting face make the block.
    <Fact>
    Public Sub DrawsTheTypedBlockWithItsMaterialAndMountingFace()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.NewPart()
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of ComboBox)("ComboMaterialName").SelectedItem = "Steel C45"
                                                      Ctl(Of ComboBox)("ComboMountingFace").SelectedItem = "Top"
                                                      Type("txtL", "120")
                                                      Type("txtW", "60")
                                                      Type("txtH", "70")
                                                      Click("btnOK")
                                                  End Sub))
        Assert.Equal(0.12, DimValue(doc, "D1@Sketch1"), 6)
        Assert.Equal(0.07, DimValue(doc, "D2@Sketch1"), 6)
        Assert.Equal(0.06, DimValue(doc, "D1@Boss-Extrude1"), 6)
        Assert.Equal("Steel C45", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MaterialOption"))
        Assert.Equal("Top", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MountingFace"))
    End Sub

    ' The material and mounting face of the last new block are those the next new block starts with.
    <Fact>
    Public Sub NextNewBlockStartsWithTheLastOnesMaterialAndMountingFace()
        Dim app As New SldWorks()
        Dim chosen() As String = Nothing
        RunTool(app, app.NewPart(), Ui.Step(AddressOf Shown, Sub()
                                                                Dim material As ComboBox = Ctl(Of ComboBox)("ComboMaterialName")
                                                                Dim mounting As ComboBox = Ctl(Of ComboBox)("ComboMountingFace")
                                                                material.SelectedIndex = (material.SelectedIndex + 1) Mod material.Items.Count
                                                                mounting.SelectedIndex = (mounting.SelectedIndex + 1) Mod mounting.Items.Count
                                                                chosen = {material.Text, mounting.Text}
                                                                Type("txtL", "50")
                                                                Type("txtW", "50")
                                                                Type("txtH", "50")
                                                                Click("btnOK")
                                                            End Sub))
        Dim opened() As String = Nothing
        RunTool(app, app.NewPart(), Ui.Step(AddressOf Shown, Sub()
                                                                opened = {Ctl(Of ComboBox)("ComboMaterialName").Text, Ctl(Of ComboBox)("ComboMountingFace").Text}
                                                                Click("btnCancel")
                                                            End Sub))
        Assert.Equal(chosen, opened)
    End Sub
    ' Length added at a position moves the cavities beyond it (a footprint with its parent
    ' cavity, the engraving with its cavity), height added on top deepens and recolours the
    ' cavities of the top face, and the part is marked as changed.
    <Fact>
    Public Sub AddedMaterialMovesTheCavitiesBeyondThePosition()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of CheckBox)("chkDepth").CheckState = CheckState.Checked
                                                      Ctl(Of NumericUpDown)("NumericUpDownL").Value = 10
                                                      Type("txtPosL", "20")
                                                      Ctl(Of NumericUpDown)("NumericUpDownH").Value = 5
                                                      Click("btnOK")
                                                  End Sub))
        Assert.Equal(0.11, DimValue(doc, "D1@Sketch1"), 6)
        Assert.Equal(0.085, DimValue(doc, "D2@Sketch1"), 6)
        Assert.Equal(0.04, PointX(doc, "Sketch2"), 6)
        Assert.Equal(0.07, PointX(doc, "Sketch3"), 6)
        Assert.Equal(0.04, PointX(doc, "Sketch5"), 6)
        Assert.Equal("0.035", Param(doc, "CavityAttribute-RevCut1", "Circle12Depth"))
        Assert.Equal("ModifyBlock", Param(doc, "VESTDRAWINGCHANGEIDENTIFIER", "LastChange"))
        Dim revCut1 As XElement = Saved(doc).Root.Elements("feature").First(Function(x) x.@name = "RevCut1")
        Assert.StartsWith("0 0.666", revCut1.@material)
    End Sub

    ' The part with two bore holes drilled from the top and the bottom that meet in the block.
    Private Shared Function ThroughPair(ByVal app As SldWorks) As ModelDoc2
        Dim part As XDocument = XDocument.Load(BlockFile)
        For Each c In {New With {.N = 3, .Face = "A", .Y = 0.0}, New With {.N = 4, .Face = "C", .Y = -0.08}}
            part.Root.Element("body").AddBeforeSelf(
                <feature name=<%= "Sketch" & (c.N + 3) %> type="ProfileFeature" transform=<%= "1 0 0 0 0 -1 0 1 0 0 " & c.Y & " 0 1 0 0 0" %>>
                    <point name="Point1" x="0.08" y="0.02"/>
                </feature>,
                <feature name=<%= "RevCut" & c.N %> type="RevCut">
                    <sub name=<%= "Sketch" & (c.N + 3) %>/>
                    <sub name=<%= "CavityAttribute-RevCut" & c.N %>/>
                </feature>,
                <feature name=<%= "CavityAttribute-RevCut" & c.N %> type="Attribute" definition="MDToolsS / WCCavityAttributes5_1" owner=<%= "feature:RevCut" & c.N %>>
                    <parameter name="CavityID" type="1" value=<%= "{" & New String(CChar(CStr(c.N)), 8) & "}" %>/>
                    <parameter name="CavityType" type="1" value="BH"/>
                    <parameter name="FaceLocation" type="1" value=<%= c.Face %>/>
                    <parameter name="Circle0Dia" type="1" value="0.006"/>
                    <parameter name="Circle0Depth" type="1" value="0.041"/>
                    <parameter name="Circle0Angle" type="1" value="59"/>
                </feature>)
        Next
        Dim name As String = Path.GetTempFileName()
        part.Save(name)
        ThroughPair = app.OpenDoc(name, swDocumentTypes_e.swDocPART)
        File.Delete(name)
    End Function

    ' Holes that go through the old block (41 + 41 mm and their tips across 80 + 1 mm) still meet
    ' when 10 mm is added: each is deepened by half of it.
    <Fact>
    Public Sub ThroughCavityOfTheOldBlockStaysThroughWhenTheBlockGrows()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = ThroughPair(app)
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of CheckBox)("chkDepth").CheckState = CheckState.Unchecked
                                                      Ctl(Of NumericUpDown)("NumericUpDownH").Value = 10
                                                      Click("btnOK")
                                                  End Sub))
        Assert.Equal(0.09, DimValue(doc, "D2@Sketch1"), 6)
        Assert.Equal("0.046", Param(doc, "CavityAttribute-RevCut3", "Circle0Depth"))
        Assert.Equal("0.046", Param(doc, "CavityAttribute-RevCut4", "Circle0Depth"))
    End Sub

    ' Removing 10 mm of length leaves 90 mm: a cutting plane at 95 mm is refused and the part kept.
    <Fact>
    Public Sub RemovalPositionOutsideTheBlockIsRefused()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        Dim message As String = ""
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of RadioButton)("optRemoveL").Checked = True
                                                      Ctl(Of NumericUpDown)("NumericUpDownL").Value = 10
                                                      Type("txtPosL", "95")
                                                      Click("btnOK")
                                                  End Sub),
                          Ui.Step(AddressOf MessageShown, Sub()
                                                              message = CloseMessage()
                                                              Click("btnCancel")
                                                          End Sub))
        Assert.Equal("Please enter a valid value.", message)
        Assert.Equal(0.1, DimValue(doc, "D1@Sketch1"), 6)
    End Sub
    ' The increment steps the change, the expand button collapses the dialog, Enter is OK.
    <Fact>
    Public Sub IncrementStepsTheChangeAndEnterAppliesIt()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        Dim widths As New List(Of Integer)
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Type("TextIncreamentValue", "2.5")
                                                      Ctl(Of NumericUpDown)("NumericUpDownL").UpButton()
                                                      Ctl(Of NumericUpDown)("NumericUpDownL").UpButton()
                                                      widths.Add(Tool().Width)
                                                      Click("btnExpand")
                                                      widths.Add(Tool().Width)
                                                      Click("btnExpand")
                                                      widths.Add(Tool().Width)
                                                      Press(Keys.Enter, Chr(13))
                                                  End Sub))
        Assert.True(widths(1) < widths(0) AndAlso widths(2) = widths(0))
        Assert.Equal(0.105, DimValue(doc, "D1@Sketch1"), 6)
    End Sub

    ' Escape is Cancel: the changes set in the dialog leave the part as it was.
    <Fact>
    Public Sub EscapeLeavesThePartAsItWas()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        Dim before As String = Saved(doc).ToString()
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of NumericUpDown)("NumericUpDownL").Value = 10
                                                      Ctl(Of NumericUpDown)("NumericUpDownH").Value = 5
                                                      Press(Keys.Escape, Chr(27))
                                                  End Sub))
        Assert.Null(Tool())
        Assert.Equal(before, Saved(doc).ToString())
    End Sub

    ' An increment of 0 is refused when the box is left, and the box keeps the focus.
    <Fact>
    Public Sub ZeroIncrementIsRefused()
        Dim app As New SldWorks()
        Dim message As String = ""
        Dim kept As Boolean
        RunTool(app, app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART),
                Ui.Step(AddressOf Shown, Sub()
                                            Ctl(Of Control)("TextIncreamentValue").Focus()
                                            Ctl(Of Control)("TextIncreamentValue").Text = "0"
                                            Ctl(Of Control)("NumericUpDownL").Focus()
                                        End Sub),
                Ui.Step(AddressOf MessageShown, Sub() message = CloseMessage()),
                Ui.Step(Function() Not MessageShown(), Sub()
                                                           kept = Ctl(Of Control)("TextIncreamentValue").ContainsFocus
                                                           Click("btnCancel")
                                                       End Sub))
        Assert.Equal("Dimension increment should be greater than 0.", message)
        Assert.True(kept)
    End Sub
    ' A stock size used as Height x Length gives the new block's height and length less the
    ' library's allowances, kept in the block attribute with the stock size.
    <Fact>
    Public Sub StockSizeAndOrientationGiveTheNewBlock()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.NewPart()
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of ComboBox)("ComboMaterialName").SelectedItem = "Aluminium 6061-T6"
                                                      Ctl(Of ComboBox)("ComboMaterialSize").SelectedItem = "50.000 x 60.000"
                                                      Ctl(Of ComboBox)("ComboDimension").SelectedItem = "Height x Length"
                                                      Type("txtW", "33")
                                                      Click("btnOK")
                                                  End Sub))
        Assert.Equal(0.058, DimValue(doc, "D1@Sketch1"), 6)
        Assert.Equal(0.048, DimValue(doc, "D2@Sketch1"), 6)
        Assert.Equal(0.033, DimValue(doc, "D1@Boss-Extrude1"), 6)
        Assert.Equal("2", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MachiningAllowanceLength"))
        Assert.Equal("2", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MachiningAllowanceHeight"))
        Assert.Equal("50.000 x 60.000", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MATERIALCROSS_SECTION"))
        Assert.Equal("Height x Length", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MATERIALCROSS_SECTIONVALUES"))
    End Sub

    ' Find Bar lists the nearest stock sizes in FShowDimension; the size and orientation chosen
    ' there come back into the tool, and OK makes the block that size.
    <Fact>
    Public Sub StockChosenInFindBarComesBack()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        Dim listed As New List(Of String)
        Dim back() As String = Nothing
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of NumericUpDown)("NumericUpDownW").Value = 10
                                                      Click("FindXSectionNewBlock")
                                                  End Sub),
                Ui.Step(Function() Ui.OpenForm("FShowDimension") IsNot Nothing, Sub()
                                                                                   Dim find As Form = Ui.OpenForm("FShowDimension")
                                                                                   Dim sizes As ListBox = Ui.Ctl(Of ListBox)(find, "ListXSections")
                                                                                   listed.AddRange(sizes.Items.Cast(Of String))
                                                                                   sizes.SelectedItem = "60.000 x 80.000"
                                                                                   Ui.Ctl(Of ComboBox)(find, "ComboDimension").SelectedItem = "Width x Height"
                                                                                   Ui.Ctl(Of Button)(find, "CommandUseXSection").PerformClick()
                                                                               End Sub),
                Ui.Step(Function() Ui.OpenForm("FShowDimension") Is Nothing, Sub()
                                                                                back = {Ctl(Of ComboBox)("ComboMaterialSize").Text, Ctl(Of ComboBox)("ComboDimension").Text}
                                                                                Click("btnOK")
                                                                            End Sub))
        Assert.Contains("60.000 x 80.000", listed)
        Assert.Equal({"60.000 x 80.000", "Width x Height"}, back)
        Assert.Equal(0.06, DimValue(doc, "D1@Boss-Extrude1"), 6)
        Assert.Equal(0.08, DimValue(doc, "D2@Sketch1"), 6)
    End Sub

    ' A new raw size that is a stock size (51.5 + 8.5 wide, 81 - 1 high: 60 x 80) is reported as
    ' such instead of a search for the nearest ones.
    <Fact>
    Public Sub NewSizeThatIsAStockSizeIsReported()
        Dim app As New SldWorks()
        Dim message As String = ""
        RunTool(app, app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART),
                Ui.Step(AddressOf Shown, Sub()
                                            Ctl(Of NumericUpDown)("NumericUpDownW").Value = 8.5D
                                            Ctl(Of RadioButton)("optRemoveH").Checked = True
                                            Ctl(Of NumericUpDown)("NumericUpDownH").Value = 1
                                            Click("FindXSectionNewBlock")
                                        End Sub),
                Ui.Step(Function() MessageShown() OrElse Ui.OpenForm("FShowDimension") IsNot Nothing, Sub()
                                                                                                       If MessageShown() Then message = CloseMessage() Else Ui.OpenForm("FShowDimension").Close()
                                                                                                   End Sub),
                Ui.Step(Function() Not MessageShown() AndAlso Ui.OpenForm("FShowDimension") Is Nothing, Sub() Click("btnCancel")))
        Assert.StartsWith("60 x 80  used as Width x Height", message)
    End Sub

    ' Allowances typed in the Machining Allowance dialog keep the raw stock, so the block
    ' follows: 102 mm of stock less 5 mm leaves a 97 mm block.
    <Fact>
    Public Sub AllowanceTakenFromTheDialogSetsTheNetSize()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        ' The dialog runs its own loop, in which the next step types into it: OK waits until the
        ' tool has taken the allowances, after the dialog's loop has returned.
        Dim taken As Boolean = False
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Click("btnMachinngAllowance")
                                                      taken = True
                                                  End Sub),
                Ui.Step(Function() Ui.OpenForm("FMachiningAllowance") IsNot Nothing, Sub()
                                                                                        Dim allowance As Form = Ui.OpenForm("FMachiningAllowance")
                                                                                        Ui.Ctl(Of TextBox)(allowance, "txtMALength").Text = "5"
                                                                                        Ui.Ctl(Of TextBox)(allowance, "txtMAWidth").Text = "1.5"
                                                                                        Ui.Ctl(Of TextBox)(allowance, "txtMAHeight").Text = "1"
                                                                                        Ui.Ctl(Of Button)(allowance, "btnOK").PerformClick()
                                                                                    End Sub),
                Ui.Step(Function() taken, Sub() Click("btnOK")))
        Assert.Equal(0.097, DimValue(doc, "D1@Sketch1"), 6)
        Assert.Equal(0.05, DimValue(doc, "D1@Boss-Extrude1"), 6)
        Assert.Equal("5", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MachiningAllowanceLength"))
    End Sub
    ' An engraving tied to no cavity moves by where it lies itself: with 10 mm of length added at
    ' 25 mm and 5 mm of width at 15 mm, the engraving at (30, 10) moves along the length only,
    ' while the cavity at (30, 20) beside it moves along both.
    <Fact>
    Public Sub UnattachedEngravingMovesByItsOwnPlace()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.OpenDoc(BlockFile, swDocumentTypes_e.swDocPART)
        CType(CType(doc.FeatureByName("VESTATTRIBUTEEMBOSS1"), Feature).GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter("VESTPARAM_2").SetStringValue2("", 1, "")
        RunTool(app, doc, Ui.Step(AddressOf Shown, Sub()
                                                      Ctl(Of NumericUpDown)("NumericUpDownL").Value = 10
                                                      Type("txtPosL", "25")
                                                      Ctl(Of NumericUpDown)("NumericUpDownW").Value = 5
                                                      Type("txtPosW", "15")
                                                      Click("btnOK")
                                                  End Sub))
        Assert.Equal({0.04, 0.025}, Point(doc, "Sketch2"))
        Assert.Equal({0.04, 0.01}, Point(doc, "Sketch5"))
    End Sub
End Class
