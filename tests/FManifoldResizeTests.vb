Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports RalvaTia

' FManifoldResize (create or resize the block), started as the add-in starts it:
' GetInstance(app, doc, code).ShowForm(), then driven from inside its own message loop.
Public Class FManifoldResizeTests
    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        ' The same four-level climb to the example block; here app.Visible is not set.
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    Private Shared Function Open(ByVal app As SldWorks, ByVal doc As ModelDoc2) As FManifoldResize
        ' GetInstance gets the code "1000";
        ' OtherAccessCodeIsRefusedAndTheToolOpensLaterWithItsCode shows that another code yields
        ' no usable form.
        FManifoldResize.SetResourceManager(New VestLocalization.ResManager())
        Dim f As FManifoldResize = FManifoldResize.GetInstance(app, doc, "1000")
        f.ShowForm()
        Return f
    End Function

    ' Runs the steps inside the dialog's loop and waits until the dialog has closed (at most 30 s).
    Private Shared Sub Drive(ByVal f As Form, ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        ' The steps are handed over first, and the wait then polls Visible every 10 ms. When time
        ' runs out it returns without failing, leaving the asserts to find what did not happen.
        Ui.Drive(steps)
        Dim until As Date = Now.AddSeconds(30)
        Do While f.Visible AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function MessageBox() As Form
        ' Matched by exact type name and visibility, returning Nothing when no box shows, so steps
        ' can wait both for a box to appear and for it to go.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible)
    End Function

    ' A step that waits for the tool's message box, keeps its text in said(0) and closes it.
    Private Shared Function CloseMessage(ByVal said() As String) As Tuple(Of Func(Of Boolean), Action)
        Return Ui.Step(Function() MessageBox() IsNot Nothing,
                       Sub()
                           Dim box As Form = MessageBox()
                           ' said is a one-element array, so the text written here is visible to
                           ' the caller after Drive returns. There is no caption fallback: if the
                           ' field is missing, GetField returns Nothing and this line throws.
                           said(0) = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                           box.Close()
                       End Sub)
    End Function

    Private Shared Function Value(ByVal doc As ModelDoc2, ByVal name As String) As Double
        ' The parameter's value in system units (metres); the tests compare it to 9 decimal
        ' places.
        Return CType(doc.Parameter(name).GetSystemValue3(1, Nothing), Double())(0)
    End Function

    Private Shared Function BlockAttribute(ByVal doc As ModelDoc2) As SolidWorks.Interop.sldworks.Attribute
        ' The block attribute holds dimension names as strings, read back through Value, and the
        ' allowances as plain numbers in millimetres.
        Return CType(doc.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1"), Feature).GetSpecificFeature2()
    End Function

    Private Shared Function CavityPoint(ByVal doc As ModelDoc2, ByVal sketch As String) As SketchPoint
        ' Only the first sketch point is read; its X is in metres.
        Return CType(CType(doc.FeatureByName(sketch), Sketch).GetSketchPoints(), Object())(0)
    End Function

    ' The library's 50 x 60 bar as Width x Height, then Update Block Dimensions.
    Private Shared Sub TakeStock(ByVal f As FManifoldResize)
        ' The sizes are read only after the material is set. Val takes the leading number of each
        ' part split at x, so "50 x 60" gives 50 and 60. First throws when no item matches.
        f.ComboMaterialName.SelectedItem = "Aluminium 6061-T6"
        f.ComboMaterialSize.SelectedItem = f.ComboMaterialSize.Items.Cast(Of String).First(Function(s) Val(s.Split("x"c)(0)) = 50 AndAlso Val(s.Split("x"c)(1)) = 60)
        f.ComboDimension.SelectedItem = "Width x Height"
        f.CmdUpdateDimensions.PerformClick()
    End Sub

    <Fact>
    Public Sub NewBlockIsDrawnFromStockIncrementAndAllowances()
        Dim app As New SldWorks()
        ' An empty new part, so the block is built rather than resized.
        Dim doc As ModelDoc2 = app.NewPart()
        Dim f As FManifoldResize = Open(app, doc)
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             TakeStock(f)
                             ' The asserted sizes fit stock plus delta minus allowance: length 0 +
                             ' 100 - 2 = 98 mm, width 50 - 1.5 = 48.5 mm, height 60 + 5 - 1 = 64
                             ' mm, read back as 0.098, 0.0485 and 0.064.
                             f.txtDeltaL.Text = "100"
                             f.CommandLPlus.PerformClick()
                             ' The 5 in the increment box is what the H plus press adds, as the 64
                             ' mm height shows.
                             f.TextIncreamentValue.Text = "5"
                             f.CommandHPlus.PerformClick()
                             f.txtMAL.Text = "2"
                             f.txtMAW.Text = "1.5"
                             f.txtMAH.Text = "1"
                             f.CommandApply.PerformClick()
                             f.ComboMountingFace.SelectedItem = "Front"
                             f.CmdOk.PerformClick()
                         End Sub))
        Dim att As SolidWorks.Interop.sldworks.Attribute = BlockAttribute(doc)
        ' The attribute gives the dimension's name, and Value reads that dimension.
        Assert.Equal(0.098, Value(doc, att.GetParameter("BlockLength").GetStringValue()), 9)
        Assert.Equal(0.0485, Value(doc, att.GetParameter("BlockWidth").GetStringValue()), 9)
        Assert.Equal(0.064, Value(doc, att.GetParameter("BlockHeight").GetStringValue()), 9)
        ' Allowances are stored as typed, in millimetres, not converted to metres.
        Assert.Equal(2, att.GetParameter("MachiningAllowanceLength").GetDoubleValue())
        Assert.Equal(1.5, att.GetParameter("MachiningAllowanceWidth").GetDoubleValue())
        Assert.Equal(1, att.GetParameter("MachiningAllowanceHeight").GetDoubleValue())
        Assert.Equal("Aluminium 6061-T6", att.GetParameter("MaterialOption").GetStringValue())
        Assert.Equal("Front", att.GetParameter("MountingFace").GetStringValue())
    End Sub

    <Fact>
    Public Sub ResizeGrowsLeftMovingAndDeepeningTheCavities()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim f As FManifoldResize = Open(app, doc)
        Dim shown As String = ""
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             ' Read before any change, to check that the dialog loads the existing
                             ' block: 100 by 50 by 80 mm, allowance 2, its material and the Top
                             ' mounting face.
                             shown = String.Join("|", f.LabelDeltaLShow.Text, f.LabelDeltaWShow.Text, f.LabelDeltaHShow.Text, f.txtMAL.Text, f.ComboMaterialName.Text, f.ComboMountingFace.Text)
                             ' Length +10 and height +5, both grown on the left.
                             f.txtDeltaL.Text = "10"
                             f.CheckLLeft.CheckState = CheckState.Checked
                             f.CommandLPlus.PerformClick()
                             f.txtDeltaH.Text = "5"
                             f.CheckHLeft.CheckState = CheckState.Checked
                             f.CommandHPlus.PerformClick()
                             f.CmdOk.PerformClick()
                         End Sub))
        Assert.Equal("L = 100|W = 50|H = 80|2|Aluminium 6061-T6|Top", shown)
        ' Sketch1's D1 and D2 are the length and height (100 + 10 and 80 + 5 mm); the extrusion
        ' depth holds the unchanged 50 mm width.
        Assert.Equal(0.11, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.085, Value(doc, "D2@Sketch1@Block1"), 9)
        Assert.Equal(0.05, Value(doc, "D1@Boss-Extrude1@Block1"), 9)
        ' RevCut1 sits on face A (top): it moves with the length grown at D and is 5 deeper.
        Assert.Equal(0.04, CavityPoint(doc, "Sketch2").X, 9)
        ' Both the point's X and this depth start at 0.03, as
        ' GrowingRightLeavesTheCavitiesWhereTheyAre keeps them; here they become 0.04 and 0.035.
        Assert.Equal(0.035, Value(doc, "Depth12@Sketch2@Block1"), 9)
        ' The loaded block's allowance stays 2.
        Assert.Equal(2, BlockAttribute(doc).GetParameter("MachiningAllowanceLength").GetDoubleValue())
    End Sub

    <Fact>
    Public Sub FindXSectionNamesTheStockSizeInTheLibrary()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.NewPart()
        Dim f As FManifoldResize = Open(app, doc)
        Dim said(0) As String
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             TakeStock(f)
                             ' Asks for the nearest cross section of the 50 x 60 bar; the next
                             ' step catches the message, and the dialog is cancelled once the box
                             ' is gone.
                             f.CmdShowNearestXSection.PerformClick()
                         End Sub),
              CloseMessage(said),
              Ui.Step(Function() MessageBox() Is Nothing, Sub() f.CmdCancel.PerformClick()))
        Assert.Equal("50 x 60 used as Width x Height", said(0).Trim())
    End Sub

    <Fact>
    Public Sub CancelLeavesThePartAndRestoresTheInputDimensionPreference()
        Dim app As New SldWorks()
        ' The preference is switched on before opening, so both its switch-off while the dialog is
        ' open and its return after Cancel can be seen.
        app.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, True)
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim f As FManifoldResize = Open(app, doc)
        Dim whileOpen As Boolean = True
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             ' Read inside the dialog's loop, while the dialog is open.
                             whileOpen = app.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                             f.txtDeltaL.Text = "10"
                             f.CheckLLeft.CheckState = CheckState.Checked
                             f.CommandLPlus.PerformClick()
                             f.CmdCancel.PerformClick()
                         End Sub))
        Assert.False(whileOpen)
        Assert.True(app.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate))
        ' The left-grown length change was cancelled, so the length stays 0.1 and the cavity keeps
        ' its X of 0.03.
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.03, CavityPoint(doc, "Sketch2").X, 9)
    End Sub

    <Fact>
    Public Sub OtherAccessCodeIsRefusedAndTheToolOpensLaterWithItsCode()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = app.NewPart()
        Dim said(0) As String
        ' The closing step is handed over before GetInstance, because the refusal message has
        ' already been shown and closed by the time GetInstance returns, as the NotNull check
        ' right after it shows.
        Ui.Drive(CloseMessage(said))
        FManifoldResize.SetResourceManager(New VestLocalization.ResManager())
        Dim f As FManifoldResize = FManifoldResize.GetInstance(app, doc, "999")
        Assert.NotNull(said(0))
        ' Either no form comes back or a disposed one, and no form of that name stays open.
        Assert.True(f Is Nothing OrElse f.IsDisposed)
        Assert.Null(Ui.OpenForm("FManifoldResize"))
        ' No block attribute has been written.
        Assert.Null(doc.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET_1"))
        ' The same document opens normally with the code Open passes.
        Dim g As FManifoldResize = Open(app, doc)
        Assert.True(g.Visible)
        Drive(g, Ui.Step(Function() g.Visible, Sub() g.CmdCancel.PerformClick()))
    End Sub

    ' Rules the jobs rest on.

    <Fact>
    Public Sub DeltaLeavingLessThanTheAllowanceIsRefused()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim f As FManifoldResize = Open(app, doc)
        Dim said(0) As String
        Dim after As String = ""
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             ' Stock 102 with allowance 2: taking 100 would leave no block.
                             f.txtDeltaL.Text = "-100"
                             ' OK with this delta is refused with a message; the next step reads
                             ' the length label once the box has gone.
                             f.CmdOk.PerformClick()
                         End Sub),
              CloseMessage(said),
              Ui.Step(Function() MessageBox() Is Nothing,
                      Sub()
                          after = f.LabelDeltaLShow.Text
                          f.CmdCancel.PerformClick()
                      End Sub))
        ' The delta is never applied: the label stays at 100 and D1 at 0.1.
        Assert.Equal("Machining allowance length should be less than the block length.", said(0))
        Assert.Equal("L = 100", after)
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
    End Sub

    <Fact>
    Public Sub AMissingLibraryIsReportedAndShutsTheMaterialFrame()
        ' Points the library path at a folder in the temp folder named with a fresh GUID, which is
        ' never created; Finally clears the variable so later tests get the default path again.
        Environment.SetEnvironmentVariable("VEST_MDTOOLS_LIBRARYPATH", Path.Combine(Path.GetTempPath(), "no-library-" & Guid.NewGuid().ToString("N")))
        Try
            Dim app As New SldWorks()
            Dim doc As ModelDoc2 = OpenBlock(app)
            Dim said(0) As String
            Dim shut As Boolean = False
            ' The library message is expected while the form opens, so its closing step is handed
            ' over before Open.
            Ui.Drive(CloseMessage(said))
            Dim f As FManifoldResize = Open(app, doc)
            ' The check waits until the message box has gone before reading the material combo.
            Drive(f, Ui.Step(Function() f.Visible AndAlso MessageBox() Is Nothing,
                             Sub()
                                 shut = Not f.ComboMaterialName.Enabled
                                 ' The cross-section button is pressed with no library, followed
                                 ' straight by Cancel; the form must be disposed afterwards.
                                 f.CmdShowNearestXSection.PerformClick()
                                 f.CmdCancel.PerformClick()
                             End Sub))
            Assert.Equal("Could not find the library database. Please specify the correct path.", said(0))
            Assert.True(shut)
            Assert.True(f.IsDisposed)
        Finally
            Environment.SetEnvironmentVariable("VEST_MDTOOLS_LIBRARYPATH", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub GrowingRightLeavesTheCavitiesWhereTheyAre()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim f As FManifoldResize = Open(app, doc)
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             ' Without CheckLLeft and CheckHLeft, the block grows on the right:
                             ' length and height change as in the left-grow test, but the cavity's
                             ' X and depth stay at 0.03.
                             f.txtDeltaL.Text = "10"
                             f.CommandLPlus.PerformClick()
                             f.txtDeltaH.Text = "5"
                             f.CommandHPlus.PerformClick()
                             f.CmdOk.PerformClick()
                         End Sub))
        Assert.Equal(0.11, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.085, Value(doc, "D2@Sketch1@Block1"), 9)
        Assert.Equal(0.03, CavityPoint(doc, "Sketch2").X, 9)
        Assert.Equal(0.03, Value(doc, "Depth12@Sketch2@Block1"), 9)
    End Sub

    <Fact>
    Public Sub OkWithoutLengthIsRefusedAndPutsTheCaretInDeltaL()
        Dim app As New SldWorks()
        ' A new part with stock chosen but no length delta, so the length is 0 when OK is pressed.
        Dim doc As ModelDoc2 = app.NewPart()
        Dim f As FManifoldResize = Open(app, doc)
        Dim said(0) As String
        Dim caret As Control = Nothing
        Drive(f, Ui.Step(Function() f.Visible,
                         Sub()
                             TakeStock(f)
                             f.CmdOk.PerformClick()
                         End Sub),
              CloseMessage(said),
              Ui.Step(Function() MessageBox() Is Nothing,
                      Sub()
                          ' ActiveControl, read after the message has gone, is where the caret was
                          ' put.
                          caret = f.ActiveControl
                          f.CmdCancel.PerformClick()
                      End Sub))
        Assert.Equal("Block length should be greater than 0.", said(0))
        Assert.Same(f.txtDeltaL, caret)
        ' No extrusion was made in the new part.
        Assert.Null(doc.FeatureByName("Boss-Extrude1"))
    End Sub
End Class
