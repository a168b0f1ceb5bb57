' The host's part, as the add-in would do it: makes the stand-in SldWorks, opens a part (new, or
' a part file in the stand-in's XML format), starts the named tool, and when the tool closes
' prints what came back and the part.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: example TOOL [PART.xml] [--code ACCESSCODE] [--face A-F]")
            Console.WriteLine("tools: select-face")
            Return 2
        End If
        Dim tool As String = args(0)
        Dim partFile As String = ""
        Dim accessCode As String = ""
        Dim face As String = ""
        Dim i As Integer = 1
        Do While i < args.Length
            Select Case args(i)
                Case "--code" : i += 1 : accessCode = args(i)
                Case "--face" : i += 1 : face = args(i)
                Case Else : partFile = args(i)
            End Select
            i += 1
        Loop

        Dim app As New SldWorks()
        Dim doc As ModelDoc2
        If partFile <> "" Then
            doc = app.OpenDoc(partFile, swDocumentTypes_e.swDocPART)
        Else
            doc = app.NewPart()
        End If
        app.Visible = True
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
            Case Else
                Console.WriteLine("unknown tool: " & tool)
                Return 2
        End Select
        Return 0
    End Function
End Module
