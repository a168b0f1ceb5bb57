' The host's part, as the add-in would do it: makes the stand-in SldWorks, opens a part (new, or
' a part file in the stand-in's XML format), starts the named tool, and when the tool closes
' prints what came back and the part.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes

Module Program
    ''' <summary>
    ''' Main returns 2 for a usage error or an unknown tool and 0 otherwise. The tool name must be
    ''' the first argument. Any later argument that is not a flag is taken as the part file, and the
    ''' last such argument wins. Example: "stretch block.xml --face b" gives tool "stretch",
    ''' partFile "block.xml" and face "b".
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: example TOOL [PART.xml] [--code ACCESSCODE] [--face A-F] [--rotate]")
            Console.WriteLine("tools: select-face, select-cavity (--rotate: the rotate-footprint command), select-cavities, manifold-resize, modify-block, modify-block-new, stretch (--face A-F), stretch-pick-face, chamfer, cutout")
            Return 2
        End If
        Dim tool As String = args(0)
        Dim partFile As String = ""
        Dim accessCode As String = ""
        Dim face As String = ""
        Dim rotate As Boolean = False
        Dim i As Integer = 1
        Do While i < args.Length
            Select Case args(i)
                ' A flag with a value reads the next argument, so i is advanced here and again at
                ' the loop's end, which steps past both the flag and its value.
                Case "--code" : i += 1 : accessCode = args(i)
                Case "--face" : i += 1 : face = args(i)
                Case "--rotate" : rotate = True
                Case Else : partFile = args(i)
            End Select
            i += 1
        Loop

        Dim app As New SldWorks()
        Dim doc As ModelDoc2
        ' An empty partFile means no file was named, so a new part is made instead.
        If partFile <> "" Then
            doc = app.OpenDoc(partFile, swDocumentTypes_e.swDocPART)
        Else
            doc = app.NewPart()
        End If
        app.Visible = True
        ' The unit is read once from the part and handed to every selection or cavity call below
        ' that takes one.
        Dim unit As swLengthUnit_e = New LayoutVariables(app, doc).getMDToolsUnitOfMeasurement(app, doc, False)

        Select Case tool
            Case "select-face"
                Dim pt As MathPoint = Nothing
                Dim picked As Face2 = New VESTSelect985.Utility(app, doc, unit).SelectObject(VESTSelect985.Utility.SelectionObject.Face, pt)
                If picked Is Nothing Then
                    Console.WriteLine("no face picked")
                Else
                    Dim n As Object = picked.Normal
                    Dim p As Object = pt.ArrayData
                    Console.WriteLine("face of {0}, normal ({1}, {2}, {3}), point ({4}, {5}, {6})", picked.GetFeature().Name, n(0), n(1), n(2), p(0), p(1), p(2))
                End If
            Case "select-cavity", "select-cavities"
                Dim selector As New VESTSelect985.Utility(app, doc, unit)
                Dim footprint As Boolean = False
                Dim angle As String = ""
                ' The command is 1 with --rotate and 0 without. It is passed together with the
                ' rotate flag itself.
                Dim command As Short = If(rotate, 1S, 0S)
                ' The several-cavity form is asked for only with "select-cavities". SelectObject
                ' fills footprint and angle by reference, and its result may be a single Feature,
                ' a Collection, or neither.
                Dim picked As Object = selector.SelectObject(VESTSelect985.Utility.SelectionObject.Cavity, Nothing, tool = "select-cavities", rotate, footprint, angle, command)
                Dim cavities As New List(Of Feature)
                ' A single Feature and a Collection are both brought into one list, so the loop
                ' below treats them alike. Anything else leaves the list empty.
                If TypeOf picked Is Feature Then cavities.Add(picked)
                If TypeOf picked Is Collection Then cavities.AddRange(CType(picked, Collection).Cast(Of Feature))
                If cavities.Count = 0 Then Console.WriteLine("no cavity picked")
                For Each cavity As Feature In cavities
                    Dim data As New CavityData(app, cavity, doc, unit)
                    ' Each CavityData is prepared before its type is read, which is the same order
                    ' the cavity tests use.
                    data.PrepareCavityForRead()
                    Console.WriteLine("cavity {0}, type {1}", cavity.Name, data.CavityType)
                Next
                If tool = "select-cavities" Then Console.WriteLine("footprint check box: " & footprint)
                If rotate Then Console.WriteLine("rotation angle: " & angle)
            Case "manifold-resize"
                ' Every tool branch sets the resource manager on the form's type before asking it
                ' for an instance.
                RalvaTia.FManifoldResize.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.FManifoldResize.GetInstance(app, doc, accessCode)
                ' Only an instance that exists and is not disposed is shown.
                If f IsNot Nothing AndAlso Not f.IsDisposed Then f.ShowForm()
            Case "modify-block"
                RalvaTia.ModifyBlock.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.ModifyBlock.GetInstance(app, doc, accessCode)
                If f IsNot Nothing Then f.Show()
            Case "modify-block-new"
                RalvaTia.ModifyBlockNew.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.ModifyBlockNew.GetInstance(app, doc, accessCode)
                If f IsNot Nothing Then f.Show()
            Case "stretch"
                Dim block As Feature = doc.FeatureByName("Boss-Extrude1")
                ' This takes the first face of Boss-Extrude1 whose side letter equals the --face
                ' value in upper case, so "b" matches "B". With no such feature or no matching
                ' face, picked stays Nothing and is still passed to GetInstance.
                Dim picked As Face2 = If(block Is Nothing, Nothing, CType(block.GetFaces(), Object()).Cast(Of Face2).FirstOrDefault(Function(x) RalvaTia.CommonFunctions.DecideFaceSide(x) = face.ToUpper()))
                RalvaTia.StretchManifold.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.StretchManifold.GetInstance(app, doc, picked, accessCode)
                If f IsNot Nothing Then f.Show()
            Case "stretch-pick-face"
                RalvaTia.frmSelectFace.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.frmSelectFace.GetInstance(app, doc, accessCode)
                If f IsNot Nothing Then f.Show()
            Case "chamfer"
                RalvaTia.frmCreateChamfer.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.frmCreateChamfer.GetInstance(app, doc)
                If f IsNot Nothing Then f.showForm()
            Case "cutout"
                RalvaTia.frmCreateCutout.SetResourceManager(New VestLocalization.ResManager())
                Dim f = RalvaTia.frmCreateCutout.GetInstance(app, doc)
                If f IsNot Nothing Then f.showForm()
            Case Else
                Console.WriteLine("unknown tool: " & tool)
                Return 2
        End Select

        ' The tools are modeless: wait until the last one closes, then show the part.
        Dim host As Form = Control.FromHandle(New IntPtr(app.Frame().GetHWnd()))
        ' Messages are pumped every 10 ms until no visible form other than the host is left. This
        ' is what keeps the modeless tools alive.
        Do While Application.OpenForms.Cast(Of Form).Any(Function(x) x IsNot host AndAlso x.Visible)
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' Only tools whose names do not start with "select-" are followed by a save and a
        ' printout.
        If Not tool.StartsWith("select-") Then
            ' A part that was opened from a file is saved back over that file. A new part goes to
            ' the temp folder as its title plus ".xml".
            Dim saved As String = If(partFile <> "", partFile, IO.Path.Combine(IO.Path.GetTempPath(), doc.GetTitle() & ".xml"))
            doc.SaveAs(saved)
            Console.WriteLine("part saved to " & saved)
            Console.WriteLine(IO.File.ReadAllText(saved))
        End If
        Return 0
    End Function
End Module
