Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports RalvaTia

' ModifyBlock, started as the add-in starts it: GetInstance(app, doc, code), then Show.
Public Class ModifyBlockTests
    ''' <summary>
    ''' The tests below read this part as a block 100 long, 80 high and 50 wide (D1 and D2 of
    ''' Sketch1, and the depth of Boss-Extrude1), with Sketch2's cavity centre at 30. The path
    ''' climbs four folders up from the test's base directory.
    ''' </summary>
    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    ' Opens the tool on the part, drives the steps and waits until the tool has closed.
    Private Shared Sub Run(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        ModifyBlock.SetResourceManager(New VestLocalization.ResManager())
        Dim f As ModifyBlock = ModifyBlock.GetInstance(app, doc, "1000")
        ' This is called before Show, so the tool's text boxes can get characters from the keys
        ' that Press sends.
        EnsureInputMethod()
        ' Shown runs DoEvents while it builds the previews: the steps start once it is done.
        f.Show()
        Ui.Drive(steps)
        Try
            ' Show is modeless, so this thread keeps pumping the tool's messages. The loop ends
            ' when OK, Cancel or a key has disposed or hidden the form.
            Do While Not f.IsDisposed AndAlso f.Visible
                Application.DoEvents()
                Threading.Thread.Sleep(5)
            Loop
        Finally
            ' A step that failed leaves the tool open: close it, so the next test can open it.
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    ' One step on the open tool.
    Private Shared Function OnTool(ByVal act As Action(Of Form)) As Tuple(Of Func(Of Boolean), Action)
        ' The condition is true once a form named ModifyBlock is open. The action looks the form
        ' up again when it runs, so it never holds a form from an earlier check.
        Return Ui.Step(Function() Ui.OpenForm("ModifyBlock") IsNot Nothing, Sub() act(Ui.OpenForm("ModifyBlock")))
    End Function

    ' Sets Add or Remove, the amount and the cutting plane position of one axis (L, W or H).
    Private Shared Sub Change(ByVal f As Form, ByVal axis As String, ByVal amount As Decimal, ByVal remove As Boolean, ByVal position As String)
        ' Control names are built from the axis letter, so axis "L" sets optRemoveL or optAddL,
        ' NumericUpDownL and txtPosL. The radio button is set first, then the amount, then the
        ' position in millimetres, and each setting raises that control's own change event when
        ' the value changes.
        Ui.Ctl(Of RadioButton)(f, If(remove, "optRemove", "optAdd") & axis).Checked = True
        Ui.Ctl(Of NumericUpDown)(f, "NumericUpDown" & axis).Value = amount
        Ui.Ctl(Of TextBox)(f, "txtPos" & axis).Text = position
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        ' PerformClick runs the button's Click handlers on this thread, with no mouse involved.
        Ui.Ctl(Of Button)(f, name).PerformClick()
    End Sub

    ' A dimension's value in metres.
    Private Shared Function Value(ByVal doc As ModelDoc2, ByVal name As String) As Double
        ' The name has the form dimension@feature@document, for example D1@Sketch1@Block1.
        ' GetSystemValue3 returns an array, and only its first entry is read.
        Return CType(doc.Parameter(name).GetSystemValue3(1, Nothing), Double())(0)
    End Function

    Private Shared Function Param(ByVal doc As ModelDoc2, ByVal feature As String, ByVal name As String) As Parameter
        ' Attribute is written in full here because a bare Attribute would resolve to
        ' System.Attribute rather than to the attribute feature of the interop library.
        Return CType(CType(doc.FeatureByName(feature), Feature).GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute).GetParameter(name)
    End Function

    ' The cavity centre of a cavity's location sketch, in sketch coordinates (metres).
    Private Shared Function Centre(ByVal doc As ModelDoc2, ByVal sketch As String) As SketchPoint
        ' Only the first point of the sketch is read as the centre, so these checks rely on the
        ' centre staying first in the sketch.
        Return CType(CType(doc.FeatureByName(sketch), Sketch).GetSketchPoints(), Object())(0)
    End Function

    ' The previews shown in the stand-in's graphics window.
    Private Shared Function Previews(ByVal app As SldWorks) As List(Of String)
        ' The window lists what it draws as lines of text. Only lines that begin with "(preview)"
        ' are kept, so an empty list means no preview is left on screen.
        Dim list As ListBox = app.Frame().Controls.OfType(Of ListBox)().First()
        Return list.Items.Cast(Of Object).Select(Function(o) o.ToString().Trim()).Where(Function(t) t.StartsWith("(preview)")).ToList()
    End Function

    ' A message box of the tool (under Mono a Form of its own) and its text.
    Private Shared Function MessageBox() As Form
        ' It returns Nothing while no box is open, and the steps below use that as their wait
        ' condition.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
    End Function

    Private Shared Function MessageText(ByVal box As Form) As String
        ' The text is held in a private field, so it is read by reflection. Callers trim it before
        ' they compare it.
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    ' Mono's WinForms declares Xlib's XSetLocaleModifiers, which returns a string, as returning a
    ' Boolean, and reads only the low byte of the string's address: when that byte is 0 (about one
    ' start in fifteen) it takes the call as failed and opens no input method, and its keyboard then
    ' makes no character, so no KeyPress, from any key. Its own setup runs again until it has one.
    Private Shared Sub EnsureInputMethod()
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
        ' Passing Nothing to GetValue reads the static Keyboard field of Mono's XplatUIX11 class.
        Dim keyboard As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", flags).GetValue(Nothing)
        ' There are at most ten tries, and the loop stops at the first one that leaves xim
        ' non-zero. When Mono's own setup already worked, SetupXIM is never called.
        For i As Integer = 1 To 10
            If CType(keyboard.GetType().GetField("xim", flags).GetValue(keyboard), IntPtr) <> IntPtr.Zero Then Exit For
            keyboard.GetType().GetMethod("SetupXIM", flags).Invoke(keyboard, Nothing)
        Next
    End Sub

    ' The window system's calls that a user's key goes through (Xlib, and XTest, which makes the X
    ' server send a key as if typed).
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XSync(ByVal display As IntPtr, ByVal discard As Boolean) As Integer
    End Function

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XKeysymToKeycode(ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
    End Function

    <Runtime.InteropServices.DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeMotionEvent(ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As IntPtr) As Integer
    End Function

    <Runtime.InteropServices.DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeKeyEvent(ByVal display As IntPtr, ByVal keycode As Integer, ByVal down As Boolean, ByVal delay As IntPtr) As Integer
    End Function

    ' Keys typed on the focused control as a user types them: the pointer goes over the control
    ' (the X server sends the keys to the window under the pointer, as no window manager sets a
    ' focus), and the X server sends each key's down and up to the tool, whose own message loop
    ' makes the key messages and the character from them.
    Private Shared Sub Press(ByVal target As Control, ByVal ParamArray keys() As Keys)
        ' With a zero pointer, XOpenDisplay opens the display named by the DISPLAY environment
        ' variable. This gives a connection of its own, next to the one the form uses.
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' The point is the control's centre in screen pixels. A text box 100 by 20 gives (50, 10),
        ' moved into screen coordinates.
        Dim centre As Drawing.Point = target.PointToScreen(New Drawing.Point(target.Width \ 2, target.Height \ 2))
        ' Screen -1 means the pointer's current screen, and a zero delay sends the event at once.
        XTestFakeMotionEvent(display, -1, centre.X, centre.Y, IntPtr.Zero)
        For Each key As Keys In keys
            ' The keysym of a control key (Escape, Return) is &HFF00 and its code; of a digit, its character.
            Dim code As Integer = XKeysymToKeycode(display, New IntPtr(If(key < Windows.Forms.Keys.Space, &HFF00 Or key, key)))
            ' Each key goes down and then up before the next one, so pressing D4 then D0 types "4"
            ' and then "0".
            XTestFakeKeyEvent(display, code, True, IntPtr.Zero)
            XTestFakeKeyEvent(display, code, False, IntPtr.Zero)
        Next
        ' XSync waits until the server has handled every request on this connection, so the fake
        ' keys have been sent before the display is closed.
        XSync(display, False)
        XCloseDisplay(display)
        ' The tool reads the keys from the X server in its loop.
        Dim until As Date = Now.AddSeconds(0.2)
        Do While Now < until
            Application.DoEvents()
        Loop
    End Sub

    ' A click on a scroll bar's track to the right of its thumb (Mono's own handling of that click).
    Private Shared Sub PageRight(ByVal bar As ScrollBar)
        ' In the scroll test below, each call moves the position text by 10, from 0 to 10 and then
        ' to 20.
        GetType(ScrollBar).GetMethod("LargeIncrement", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, Nothing)
    End Sub

    <Fact>
    Public Sub DrawsTheBlockOnAnEmptyPart()
        Dim app As New SldWorks()
        ' Visible is set in each test that reads Previews.
        app.Visible = True
        Dim doc As ModelDoc2 = app.NewPart()
        Dim preview As List(Of String) = Nothing
        Run(app, doc, OnTool(Sub(f)
                                 Ui.Ctl(Of TextBox)(f, "txtL").Text = "120"
                                 Ui.Ctl(Of TextBox)(f, "txtW").Text = "60"
                                 Ui.Ctl(Of TextBox)(f, "txtH").Text = "70"
                                 ' The preview is read after the three sizes are set and before
                                 ' the material, the face and OK.
                                 preview = Previews(app)
                                 Ui.Ctl(Of ComboBox)(f, "ComboMaterialName").SelectedItem = "Steel C45"
                                 Ui.Ctl(Of ComboBox)(f, "ComboMountingFace").SelectedItem = "Top"
                                 Click(f, "btnOK")
                             End Sub))
        ' Worked example: the length of 120 runs along x from 0 to 0.12, the height of 70 runs
        ' down to y = -0.07, and the width of 60 runs back to z = -0.06.
        Assert.Equal({"(preview) Body box (0,-0.07,-0.06)-(0.12,0,0)"}, preview)
        Assert.Equal(0.12, Value(doc, "D1@Sketch1@Part1"), 9)
        Assert.Equal(0.07, Value(doc, "D2@Sketch1@Part1"), 9)
        ' The length and height are the two sketch dimensions, and the width becomes the extrusion
        ' depth.
        Assert.Equal(0.06, Value(doc, "D1@Boss-Extrude1@Part1"), 9)
        Assert.Equal("Steel C45", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MaterialOption").GetStringValue())
        Assert.Equal("Top", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MountingFace").GetStringValue())
        ' BlockWidth stores the name of the dimension that holds the width, not the width itself.
        Assert.Equal("D1@Boss-Extrude1@Part1", Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "BlockWidth").GetStringValue())
        ' After OK no preview is left in the window.
        Assert.Empty(Previews(app))
    End Sub


    <Fact>
    Public Sub RemovingOnTheLeftShortensTheBlockAndMovesTheCavities()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Run(app, doc, OnTool(Sub(f)
                                 ' Removing 10 at position 0 takes the material from the origin
                                 ' side.
                                 Change(f, "L", 10D, True, "0")
                                 Click(f, "btnOK")
                             End Sub))
        Assert.Equal(0.09, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.08, Value(doc, "D2@Sketch1@Block1"), 9)
        ' Worked example: 100 - 10 = 90 long. The cavity centre at 30 moves with the cut to 20,
        ' and its Y of 0.02 and the height of 0.08 stay as they were.
        Assert.Equal(0.02, Centre(doc, "Sketch2").X, 9)
        Assert.Equal(0.02, Centre(doc, "Sketch2").Y, 9)
    End Sub

    <Fact>
    Public Sub RemovingOnTheRightLeavesTheCavities()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Run(app, doc, OnTool(Sub(f)
                                 ' The cut at 90 lies to the right of the cavity at 30, so only
                                 ' the length shrinks.
                                 Change(f, "L", 10D, True, "90")
                                 Click(f, "btnOK")
                             End Sub))
        Assert.Equal(0.09, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.03, Centre(doc, "Sketch2").X, 9)
    End Sub

    <Fact>
    Public Sub AddingHeightDeepensTheCavitiesThatCrossThePlane()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Run(app, doc, OnTool(Sub(f)
                                 ' The depth option must already be checked when the tool opens.
                                 Assert.True(Ui.Ctl(Of CheckBox)(f, "chkDepth").Checked)
                                 Change(f, "H", 10D, False, "20")
                                 Click(f, "btnOK")
                             End Sub))
        ' The height grows from 80 to 90.
        Assert.Equal(0.09, Value(doc, "D2@Sketch1@Block1"), 9)
        ' RevCut1 is drilled 30 deep from the top: the plane at 20 crosses it.
        Assert.Equal(0.04, Value(doc, "Depth12@Sketch2@Block1"), 9)
        ' Depth0 is still expected at 4, which shows that only a depth crossed by the plane grows.
        Assert.Equal(0.004, Value(doc, "Depth0@Sketch2@Block1"), 9)
    End Sub

    <Fact>
    Public Sub AddingWidthDeepensTheSlotThatCrossesThePlane()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' The slot is 6 deep from the front face; its 90 degree floor ends there.
        Run(app, doc, OnTool(Sub(f)
                                 ' Adding 5 at 4 from the front face crosses the slot, which is 6
                                 ' deep.
                                 Change(f, "W", 5D, False, "4")
                                 Click(f, "btnOK")
                             End Sub))
        Assert.Equal(0.055, Value(doc, "D1@Boss-Extrude1@Block1"), 9)
        ' Worked example: the width goes from 50 to 55, and the slot depth goes from 6 + 5 to 11.
        Assert.Equal(0.011, Value(doc, "D1@Cut-Extrude1@Block1"), 9)
    End Sub

    <Fact>
    Public Sub AThroughCavityStaysThrough()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' RevCut2 as a bore of its own, 50 deep in the 80 high block: counted as through.
        Param(doc, "CavityAttribute-RevCut2", "FootPrintID").SetStringValue2("", 1, "")
        Param(doc, "CavityAttribute-RevCut2", "Circle0Depth").SetStringValue2("0.05", 1, "")
        Run(app, doc, OnTool(Sub(f)
                                 Change(f, "H", 10D, False, "60")
                                 Click(f, "btnOK")
                             End Sub))
        Assert.Equal(0.09, Value(doc, "D2@Sketch1@Block1"), 9)
        ' The depth is kept as a string: 0.05 plus the 10 that were added gives "0.06".
        Assert.Equal("0.06", Param(doc, "CavityAttribute-RevCut2", "Circle0Depth").GetStringValue())
    End Sub

    <Fact>
    Public Sub TheScrollBarAndTheTextBoxPlaceTheSlab()
        Dim app As New SldWorks()
        app.Visible = True
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim slabs As New List(Of String)
        Dim positions As New List(Of String)
        ' The slab is the preview that is not the whole block (0 to 105 long).
        Dim slab As Func(Of String) = Function() String.Join("; ", Previews(app).Where(Function(p) Not p.EndsWith("-(0.105,0,0)")))
        Run(app, doc, OnTool(Sub(f)
                                 Change(f, "L", 5D, False, "0")
                                 ' The first step adds 5 at position 0, pages right twice and
                                 ' records the position and slab after each page.
                                 Dim bar As ScrollBar = Ui.Ctl(Of ScrollBar)(f, "ScrollBarL")
                                 PageRight(bar)
                                 positions.Add(Ui.Ctl(Of TextBox)(f, "txtPosL").Text)
                                 slabs.Add(slab())
                                 PageRight(bar)
                                 positions.Add(Ui.Ctl(Of TextBox)(f, "txtPosL").Text)
                                 slabs.Add(slab())
                                 Dim box As TextBox = Ui.Ctl(Of TextBox)(f, "txtPosL")
                                 box.Focus()
                                 ' The box is emptied first, so the typed digits make "40" instead
                                 ' of being appended to "20".
                                 box.Text = ""
                                 Press(box, Keys.D4, Keys.D0)
                             End Sub),
                      Ui.Step(Function() slab().Contains("(0.04,"), Sub()
                                 Dim f As Form = Ui.OpenForm("ModifyBlock")
                                 positions.Add(Ui.Ctl(Of TextBox)(f, "txtPosL").Text)
                                 slabs.Add(slab())
                                 Click(f, "btnOK")
                             End Sub))
        Assert.Equal({"10", "20", "40"}, positions)
        ' Each slab is 5 long from its position, for example 40 to 45 mm gives (0.04 ... 0.045).
        Assert.Equal({"(preview) Body box (0.01,-0.08,-0.05)-(0.015,0,0)", "(preview) Body box (0.02,-0.08,-0.05)-(0.025,0,0)", "(preview) Body box (0.04,-0.08,-0.05)-(0.045,0,0)"}, slabs)
        Assert.Equal(0.105, Value(doc, "D1@Sketch1@Block1"), 9)
        ' The slab at 40 lies to the right of the cavity centre at 30, so the length becomes 105
        ' and the centre does not move.
        Assert.Equal(0.03, Centre(doc, "Sketch2").X, 9)
    End Sub

    <Fact>
    Public Sub AppliedMachiningAllowanceSetsTheBlockFromTheRawStock()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim label As String = Nothing
        Run(app, doc, OnTool(Sub(f)
                                 ' Raw stock 102 long with 2 allowance: 5 allowance leaves 97.
                                 Ui.Ctl(Of TextBox)(f, "txtMAL").Text = "5"
                                 ' Apply recomputes the length before OK, and the label is read
                                 ' between the two clicks.
                                 Click(f, "CommandApply")
                                 label = Ui.Ctl(Of Label)(f, "LabelDeltaLShow").Text
                                 Click(f, "btnOK")
                             End Sub))
        Assert.Equal("L = 97", label)
        Assert.Equal(0.097, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(5.0, Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MachiningAllowanceLength").GetDoubleValue())
        ' Only the length allowance changes; the width allowance stays at 1.5.
        Assert.Equal(1.5, Param(doc, "VESTSWMDTOOLSBLOCKATTRIBUTESET_1", "MachiningAllowanceWidth").GetDoubleValue())
    End Sub

    ' An allowance as long as the raw stock (102) would leave no block: Apply refuses it.
    <Fact>
    Public Sub AnAllowanceAsLongAsTheRawStockIsRefused()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim message As String = Nothing
        Run(app, doc, OnTool(Sub(f)
                                 Ui.Ctl(Of TextBox)(f, "txtMAL").Text = "102"
                                 ' After this click the next step waits for the refusal box, reads
                                 ' it and closes it, and only then is OK clicked.
                                 Click(f, "CommandApply")
                             End Sub),
                      Ui.Step(Function() MessageBox() IsNot Nothing, Sub()
                                                                         message = MessageText(MessageBox())
                                                                         MessageBox().Close()
                                                                     End Sub),
                      OnTool(Sub(f) Click(f, "btnOK")))
        Assert.Equal("Machining allowance length should be less than the block length.", message.Trim())
        ' After the refusal the length is still 100.
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
    End Sub

    <Fact>
    Public Sub AStockSizeFromTheLibraryResizesTheBlock()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Run(app, doc, OnTool(Sub(f)
                                 Dim sizes As ComboBox = Ui.Ctl(Of ComboBox)(f, "ComboMaterialSize")
                                 ' Single throws unless exactly one listed size starts with 50 and
                                 ' contains "x 60".
                                 sizes.SelectedItem = sizes.Items.Cast(Of String).Single(Function(x) x.StartsWith("50") AndAlso x.Contains("x 60"))
                                 Ui.Ctl(Of ComboBox)(f, "ComboDimension").SelectedItem = "Width x Height"
                                 ' This click applies the chosen size to the width and height
                                 ' before OK.
                                 Click(f, "CmdUpdateDimensions")
                                 Click(f, "btnOK")
                             End Sub))
        ' Raw stock 50 x 60 less the allowances 1.5 and 1.
        Assert.Equal(0.0485, Value(doc, "D1@Boss-Extrude1@Block1"), 9)
        Assert.Equal(0.059, Value(doc, "D2@Sketch1@Block1"), 9)
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
    End Sub

    <Fact>
    Public Sub FindXSectionNamesTheStockSizeOfTheNewBlock()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim message As String = Nothing
        Run(app, doc, OnTool(Sub(f)
                                 ' Worked example: the new block is 50 - 1.5 = 48.5 wide and 80 -
                                 ' 21 = 59 high, which is the 50 x 60 stock less the allowances of
                                 ' 1.5 and 1.
                                 Change(f, "W", 1.5D, True, "0")
                                 Change(f, "H", 21D, True, "0")
                                 Click(f, "FindXSectionNewBlock")
                             End Sub),
                      Ui.Step(Function() MessageBox() IsNot Nothing, Sub()
                                                                         message = MessageText(MessageBox())
                                                                         MessageBox().Close()
                                                                     End Sub),
                      OnTool(Sub(f) Click(f, "btnCancel")))
        Assert.Equal("50 x 60  used as Width x Height.", message.Trim())
        Assert.Equal(0.05, Value(doc, "D1@Boss-Extrude1@Block1"), 9)
    End Sub

    <Fact>
    Public Sub ARemovalLargerThanTheBlockIsRefused()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim message As String = Nothing
        Run(app, doc, OnTool(Sub(f)
                                 ' The removal of 150 is longer than the block, which is 100 long.
                                 Ui.Ctl(Of NumericUpDown)(f, "NumericUpDownL").Value = 150D
                                 Ui.Ctl(Of RadioButton)(f, "optRemoveL").Checked = True
                                 Click(f, "btnOK")
                             End Sub),
                      Ui.Step(Function() MessageBox() IsNot Nothing, Sub()
                                                                         message = MessageText(MessageBox())
                                                                         MessageBox().Close()
                                                                     End Sub),
                      OnTool(Sub(f) Click(f, "btnCancel")))
        Assert.Equal("Please enter a valid value.", message.Trim())
        ' A refused OK leaves the tool open and the part unchanged, so Cancel closes it.
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.03, Centre(doc, "Sketch2").X, 9)
    End Sub

    <Fact>
    Public Sub CollapsingKeepsOnlyTheAddRemovePanelAndIsKeptForNextTime()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim collapsed As New List(Of Boolean)
        ' btnExpand is clicked only when the current state equals wanted, so the panel always ends
        ' up as Not wanted. For example, wanted False on an expanded panel collapses it.
        Dim expand As Action(Of Form, Boolean) = Sub(f, wanted)
                                                     If Ui.Ctl(Of SplitContainer)(f, "SplitContainer1").Panel2Collapsed = wanted Then Click(f, "btnExpand")
                                                     collapsed.Add(Ui.Ctl(Of SplitContainer)(f, "SplitContainer1").Panel2Collapsed)
                                                     Click(f, "btnOK")
                                                 End Sub
        ' The first run leaves the panel collapsed (True).
        Run(app, doc, OnTool(Sub(f) expand(f, False)))
        Run(app, doc, OnTool(Sub(f)
                                 ' Opens as it was left; the widths are the design's 275 and 655.
                                 collapsed.Add(Ui.Ctl(Of SplitContainer)(f, "SplitContainer1").Panel2Collapsed)
                                 Assert.False(Ui.Ctl(Of Button)(f, "CmdAddMaterialSize").Visible)
                                 ' The second run opens collapsed (True). Expanding it widens the
                                 ' form by 655 - 275 = 380, and expand then leaves it open
                                 ' (False).
                                 Dim narrow As Integer = f.Width
                                 Click(f, "btnExpand")
                                 Assert.Equal(655 - 275, f.Width - narrow)
                                 expand(f, True)
                             End Sub))
        Run(app, doc, OnTool(Sub(f)
                                 ' The third run opens as the second one left it (False), which
                                 ' gives True, True, False, False.
                                 collapsed.Add(Ui.Ctl(Of SplitContainer)(f, "SplitContainer1").Panel2Collapsed)
                                 Click(f, "btnCancel")
                             End Sub))
        Assert.Equal({True, True, False, False}, collapsed)
    End Sub

    <Fact>
    Public Sub TheIncrementIsTheStepOfTheSpinBoxes()
        Dim app As New SldWorks()
        app.Visible = True
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim steps As New List(Of Decimal)
        Dim preview As List(Of String) = Nothing
        Run(app, doc, OnTool(Sub(f)
                                 Dim spin As NumericUpDown = Ui.Ctl(Of NumericUpDown)(f, "NumericUpDownL")
                                 ' The increment is set before the spin box is stepped.
                                 Ui.Ctl(Of TextBox)(f, "TextIncreamentValue").Text = "2.5"
                                 ' Each UpButton adds the increment, so from 0 the value becomes
                                 ' 2.5 and then 5.
                                 spin.UpButton()
                                 steps.Add(spin.Value)
                                 spin.UpButton()
                                 steps.Add(spin.Value)
                                 ' The preview is read while 5 is set to be added at position 0.
                                 preview = Previews(app)
                                 Click(f, "btnCancel")
                             End Sub))
        Assert.Equal({2.5D, 5D}, steps)
        ' Added at position 0, the 5 go on the origin side.
        Assert.Contains("(preview) Body box (-0.005,-0.08,-0.05)-(0.1,0,0)", preview)
    End Sub

    <Fact>
    Public Sub EscapeCancelsAndEnterIsOK()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' The key is sent to the focused txtPosL after a removal of 10 has been set. Run returns
        ' only after the tool closes, so each key must close it.
        Dim key As Action(Of Form, Keys) = Sub(f, k)
                                               Change(f, "L", 10D, True, "0")
                                               Dim box As TextBox = Ui.Ctl(Of TextBox)(f, "txtPosL")
                                               box.Focus()
                                               Press(box, k)
                                           End Sub
        Run(app, doc, OnTool(Sub(f) key(f, Keys.Escape)))
        ' Escape closed the tool without applying, so the length is still 100.
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
        Run(app, doc, OnTool(Sub(f) key(f, Keys.Return)))
        ' Return applied the removal: 100 - 10 = 90.
        Assert.Equal(0.09, Value(doc, "D1@Sketch1@Block1"), 9)
    End Sub

    <Fact>
    Public Sub CancelLeavesThePartAndFreesTheTool()
        Dim app As New SldWorks()
        app.Visible = True
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim shown As Integer
        Run(app, doc, OnTool(Sub(f)
                                 Change(f, "L", 10D, True, "0")
                                 ' Two previews are expected: the whole block and the slab of the
                                 ' removal.
                                 shown = Previews(app).Count
                                 Click(f, "btnCancel")
                             End Sub))
        Assert.Equal(0.1, Value(doc, "D1@Sketch1@Block1"), 9)
        Assert.Equal(0.03, Centre(doc, "Sketch2").X, 9)
        Assert.Equal(2, shown)
        ' Cancel removes both previews.
        Assert.Empty(Previews(app))
        ' Opening the tool a second time shows that GetInstance still gives a usable form after
        ' Cancel.
        Run(app, doc, OnTool(Sub(f) Click(f, "btnCancel")))
    End Sub
End Class
