' VESTCavityGraphics985: the maker's cavity graphics library, written for this project (the original
' is not in the repo).
'
' CoordinateSystem: a frame on a planar face of the block (origin, X, Y, Z as MathPoint/MathVector
' of the host's MathUtility), its transformation (frame coordinates → model coordinates) and a triad
' manipulator that shows it. CreateGraphics: the insert preview of the face pick, a temporary box
' body at the picked point.
'
' Face names are the add-in's side letters (CommonFunctions.DecideActualFaceSide): E +X, D -X,
' A +Y, C -Y, B +Z, F -Z (exactly, else the dominant direction above 0.707).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTCavityStructure985

Namespace VESTCavityGraphics985

    ''' <summary>Plain vector helpers on Double(2) arrays.</summary>
    Friend NotInheritable Class Vec

        Public Const Tolerance As Double = 0.00000001

        Private Sub New()
        End Sub

        Public Shared Function Of3(ByVal oValue As Object) As Double()
            Dim a(2) As Double
            If oValue Is Nothing Then Return a
            Dim i As Integer = 0
            For Each oItem As Object In CType(oValue, IEnumerable)
                If i > 2 Then Exit For
                a(i) = CDbl(oItem)
                i += 1
            Next
            Return a
        End Function

        Public Shared Function Part(ByVal oValue As Object, ByVal nStart As Integer) As Double()
            Dim oAll As New List(Of Double)
            For Each oItem As Object In CType(oValue, IEnumerable)
                oAll.Add(CDbl(oItem))
            Next
            Return New Double() {oAll(nStart), oAll(nStart + 1), oAll(nStart + 2)}
        End Function

        Public Shared Function [Sub](ByVal a As Double(), ByVal b As Double()) As Double()
            Return New Double() {a(0) - b(0), a(1) - b(1), a(2) - b(2)}
        End Function

        Public Shared Function Add(ByVal a As Double(), ByVal b As Double()) As Double()
            Return New Double() {a(0) + b(0), a(1) + b(1), a(2) + b(2)}
        End Function

        Public Shared Function Mul(ByVal a As Double(), ByVal s As Double) As Double()
            Return New Double() {a(0) * s, a(1) * s, a(2) * s}
        End Function

        Public Shared Function Dot(ByVal a As Double(), ByVal b As Double()) As Double
            Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
        End Function

        Public Shared Function Cross(ByVal a As Double(), ByVal b As Double()) As Double()
            Return New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function

        Public Shared Function Length(ByVal a As Double()) As Double
            Return Math.Sqrt(Dot(a, a))
        End Function

        Public Shared Function Unit(ByVal a As Double()) As Double()
            Dim l As Double = Length(a)
            If l < 1.0E-300 Then Return New Double() {0, 0, 0}
            Return Mul(a, 1.0 / l)
        End Function

        ''' <summary>A unit vector perpendicular to n.</summary>
        Public Shared Function Perpendicular(ByVal n As Double()) As Double()
            ' Crossing with the model axis least aligned with n never gives a zero vector.
            Dim oAxis As Double() = New Double() {1, 0, 0}
            If Math.Abs(n(1)) < Math.Abs(n(0)) AndAlso Math.Abs(n(1)) <= Math.Abs(n(2)) Then
                oAxis = New Double() {0, 1, 0}
            ElseIf Math.Abs(n(2)) < Math.Abs(n(0)) AndAlso Math.Abs(n(2)) < Math.Abs(n(1)) Then
                oAxis = New Double() {0, 0, 1}
            End If
            Return Unit(Cross(n, oAxis))
        End Function

    End Class

    ''' <summary>
    ''' A frame on a planar block face. Z is the face's outward normal; the origin is the face
    ''' corner nearest a given point (by default the model origin); X and Y run along the two
    ''' straight face edges that meet there, away from the corner, ordered so that X × Y = Z.
    ''' The tools then move the origin to the corner of their reference edges and set X and Y along
    ''' those edges.
    ''' </summary>
    Public Class CoordinateSystem

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private swMathUtil As MathUtility

        Private oOrigin As MathPoint
        Private oXAxis As MathVector
        Private oYAxis As MathVector
        Private oZAxis As MathVector

        Private oManipulator As Manipulator
        Private oTriadHandler As TriadHandler
        ''' <summary>The document type (a swDocumentTypes_e value) in which the triad stays hidden; -1 none.</summary>
        Private nHiddenIn As Integer = -1

        ''' <summary>The frame starts as the model's own: origin (0,0,0), axes X, Y, Z.</summary>
        Public Sub New(ByVal swApp As SldWorks, ByVal model As ModelDoc2)
            Me.swApp = swApp
            swModel = model
            swMathUtil = swApp.GetMathUtility
            oOrigin = swMathUtil.CreatePoint(New Double() {0, 0, 0})
            oXAxis = swMathUtil.CreateVector(New Double() {1, 0, 0})
            oYAxis = swMathUtil.CreateVector(New Double() {0, 1, 0})
            oZAxis = swMathUtil.CreateVector(New Double() {0, 0, 1})
        End Sub

        Public Property Origin() As MathPoint
            Get
                Return oOrigin
            End Get
            Set(ByVal value As MathPoint)
                oOrigin = value
            End Set
        End Property

        Public Property XAxis() As MathVector
            Get
                Return oXAxis
            End Get
            Set(ByVal value As MathVector)
                oXAxis = value
            End Set
        End Property

        Public Property YAxis() As MathVector
            Get
                Return oYAxis
            End Get
            Set(ByVal value As MathVector)
                oYAxis = value
            End Set
        End Property

        Public Property ZAxis() As MathVector
            Get
                Return oZAxis
            End Get
            Set(ByVal value As MathVector)
                oZAxis = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the frame on a planar face at its corner nearest NearPoint (a MathPoint or three
        ''' numbers, Nothing for the model origin), with the corner's edges as axes. A face with no
        ''' straight-edged corner gets a point of its plane as origin and axes perpendicular to its
        ''' normal. Every caller passes AtCorner True.
        ''' </summary>
        Public Sub GetCoordinateSystemFromFace(ByVal Face As Face2, ByVal NearPoint As Object, ByVal AtCorner As Boolean)
            If Face Is Nothing Then Exit Sub
            Dim n As Double() = Vec.Unit(Vec.Of3(Face.Normal))
            If Vec.Length(n) = 0 Then Exit Sub
            Dim oCorner As Double() = Nothing, x As Double() = Nothing, y As Double() = Nothing
            FindCorner(Face, n, If(PointOf(NearPoint), New Double() {0, 0, 0}), oCorner, x, y)
            If oCorner Is Nothing Then
                oCorner = PlanePoint(Face)
                x = Vec.Perpendicular(n)
                y = Vec.Cross(n, x)
            End If
            SetFrame(oCorner, x, y, n)
        End Sub

        ''' <summary>
        ''' Sets the frame on the block face of a side letter (A-F). With NearPoint the face of
        ''' that side whose plane passes nearest the point is taken, else the outermost one (the
        ''' block's own face rather than the floor of a cut); the frame is then set as by
        ''' GetCoordinateSystemFromFace.
        ''' </summary>
        Public Sub GetCoordinateSystemFromFaceName(ByVal FaceName As String, ByVal NearPoint As Object)
            Dim oNear As Double() = PointOf(NearPoint)
            Dim oBest As Face2 = Nothing
            Dim dBest As Double = Double.MaxValue
            For Each oFace As Face2 In PlanarFaces()
                Dim n As Double() = Vec.Unit(Vec.Of3(oFace.Normal))
                If Not String.Equals(SideOfNormal(n), Trim(FaceName), StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim p As Double() = PlanePoint(oFace)
                Dim dScore As Double
                If oNear IsNot Nothing Then
                    dScore = Math.Abs(Vec.Dot(Vec.Sub(oNear, p), n))
                Else
                    dScore = -Vec.Dot(p, n)
                End If
                If dScore < dBest - Vec.Tolerance Then
                    dBest = dScore
                    oBest = oFace
                End If
            Next
            If oBest Is Nothing Then Exit Sub
            GetCoordinateSystemFromFace(oBest, NearPoint, True)
        End Sub

        ''' <summary>
        ''' The transformation from frame coordinates to model coordinates: the (unit) axes as
        ''' its rotation rows, the origin as its translation, scale 1.
        ''' </summary>
        Public ReadOnly Property GetTransformation() As MathTransform
            Get
                Dim x As Double() = Vec.Unit(Vec.Of3(oXAxis.ArrayData))
                Dim y As Double() = Vec.Unit(Vec.Of3(oYAxis.ArrayData))
                Dim z As Double() = Vec.Unit(Vec.Of3(oZAxis.ArrayData))
                Dim o As Double() = Vec.Of3(oOrigin.ArrayData)
                Dim a(15) As Double
                a(0) = x(0) : a(1) = x(1) : a(2) = x(2)
                a(3) = y(0) : a(4) = y(1) : a(5) = y(2)
                a(6) = z(0) : a(7) = z(1) : a(8) = z(2)
                a(9) = o(0) : a(10) = o(1) : a(11) = o(2)
                a(12) = 1.0
                Return swMathUtil.CreateTransform(a)
            End Get
        End Property

        ''' <summary>
        ''' Shows the frame as a triad manipulator (created once, then moved to the current
        ''' frame), unless the document is in the mode DoNotShow named.
        ''' </summary>
        Public Sub showTriad()
            If IsHiddenNow() Then
                RemoveTriad()
                Exit Sub
            End If
            Try
                If oManipulator Is Nothing Then
                    oTriadHandler = New TriadHandler
                    oManipulator = swModel.ModelViewManager.CreateManipulator(swManipulatorType_e.swTriadManipulator, oTriadHandler)
                    If oManipulator Is Nothing Then Exit Sub
                End If
                Dim oTriad As TriadManipulator = oManipulator.GetSpecificManipulator()
                oTriad.Origin = oOrigin
                oTriad.XAxis = oXAxis
                oTriad.YAxis = oYAxis
                oTriad.ZAxis = oZAxis
                oTriad.UpdatePosition()
                oManipulator.Show(swModel)
            Catch ex As Exception
                ' A host without manipulators shows no triad; the frame itself is unaffected.
                Debug.WriteLine("CoordinateSystem.showTriad: " & ex.Message)
                oManipulator = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Keeps the triad hidden while the document is of the given type (swDocSKETCH: while a
        ''' sketch is edited, as when the tool draws its sketch); it is hidden at once.
        ''' </summary>
        Public Sub DoNotShow(ByVal DocType As Integer)
            nHiddenIn = DocType
            RemoveTriad()
        End Sub

        ''' <summary>Removes the triad and releases the host objects.</summary>
        Public Sub CleanUP()
            RemoveTriad()
            oTriadHandler = Nothing
            swModel = Nothing
            swApp = Nothing
        End Sub

        Private Sub RemoveTriad()
            If oManipulator Is Nothing Then Exit Sub
            Try
                oManipulator.Remove()
            Catch ex As Exception
            End Try
            oManipulator = Nothing
        End Sub

        Private Function IsHiddenNow() As Boolean
            If nHiddenIn < 0 OrElse swModel Is Nothing Then Return False
            If nHiddenIn = swDocumentTypes_e.swDocSKETCH Then Return swModel.GetActiveSketch2 IsNot Nothing
            Return swModel.GetType = nHiddenIn
        End Function

        Private Sub SetFrame(ByVal o As Double(), ByVal x As Double(), ByVal y As Double(), ByVal z As Double())
            oOrigin = swMathUtil.CreatePoint(o)
            oXAxis = swMathUtil.CreateVector(x)
            oYAxis = swMathUtil.CreateVector(y)
            oZAxis = swMathUtil.CreateVector(z)
        End Sub

        ''' <summary>A point from a MathPoint or three numbers; Nothing when none is given.</summary>
        Private Shared Function PointOf(ByVal oValue As Object) As Double()
            If oValue Is Nothing Then Return Nothing
            If TypeOf oValue Is MathPoint Then Return Vec.Of3(CType(oValue, MathPoint).ArrayData)
            Return Vec.Of3(oValue)
        End Function

        ''' <summary>A point on the face's plane (PlaneParams 3-5; the box middle if none).</summary>
        Private Shared Function PlanePoint(ByVal Face As Face2) As Double()
            Try
                Return Vec.Part(Face.GetSurface.PlaneParams, 3)
            Catch ex As Exception
                Dim oBox As Object = Face.GetBox
                Return Vec.Mul(Vec.Add(Vec.Part(oBox, 0), Vec.Part(oBox, 3)), 0.5)
            End Try
        End Function

        ''' <summary>
        ''' The face corner (an end point shared by two straight, non-parallel face edges) nearest
        ''' oNear, with the unit directions of those edges away from it as x and y, ordered so that
        ''' x × y points along n. A y not at right angles to x is replaced by n × x. Leaves the
        ''' corner Nothing when the face has no such corner.
        ''' </summary>
        Private Sub FindCorner(ByVal Face As Face2, ByVal n As Double(), ByVal oNear As Double(), ByRef oCorner As Double(), ByRef x As Double(), ByRef y As Double())
            Dim oLines As New List(Of Double()())
            Dim vEdges As Object = Face.GetEdges
            If vEdges Is Nothing Then Exit Sub
            For Each oEdge As Edge In CType(vEdges, IEnumerable)
                Try
                    If Not oEdge.GetCurve.IsLine Then Continue For
                    Dim vParams As Object = oEdge.GetCurveParams2
                    Dim s As Double() = Vec.Part(vParams, 0), e As Double() = Vec.Part(vParams, 3)
                    If Vec.Length(Vec.Sub(e, s)) > Vec.Tolerance Then oLines.Add(New Double()() {s, e})
                Catch ex As Exception
                End Try
            Next

            Dim dBest As Double = Double.MaxValue
            For Each oLine As Double()() In oLines
                For Each p As Double() In oLine
                    Dim d As Double = Vec.Length(Vec.Sub(p, oNear))
                    If d >= dBest - Vec.Tolerance Then Continue For
                    ' The directions of the lines that end at p, pointing away from p.
                    Dim oDirs As New List(Of Double())
                    For Each oOther As Double()() In oLines
                        If Vec.Length(Vec.Sub(oOther(0), p)) < 0.000001 Then
                            oDirs.Add(Vec.Unit(Vec.Sub(oOther(1), oOther(0))))
                        ElseIf Vec.Length(Vec.Sub(oOther(1), p)) < 0.000001 Then
                            oDirs.Add(Vec.Unit(Vec.Sub(oOther(0), oOther(1))))
                        End If
                    Next
                    Dim d1 As Double() = Nothing, d2 As Double() = Nothing
                    For i As Integer = 0 To oDirs.Count - 1
                        For j As Integer = i + 1 To oDirs.Count - 1
                            If Vec.Length(Vec.Cross(oDirs(i), oDirs(j))) > 0.000001 Then
                                d1 = oDirs(i)
                                d2 = oDirs(j)
                                Exit For
                            End If
                        Next
                        If d1 IsNot Nothing Then Exit For
                    Next
                    If d1 Is Nothing Then Continue For
                    If Vec.Dot(Vec.Cross(d1, d2), n) < 0 Then
                        Dim t As Double() = d1
                        d1 = d2
                        d2 = t
                    End If
                    If Math.Abs(Vec.Dot(d1, d2)) > 0.00001 Then d2 = Vec.Unit(Vec.Cross(n, d1))
                    dBest = d
                    oCorner = p
                    x = d1
                    y = d2
                Next
            Next
        End Sub

        ''' <summary>The planar faces of the part, gathered from its features.</summary>
        Private Function PlanarFaces() As List(Of Face2)
            Dim oResult As New List(Of Face2)
            If swModel Is Nothing Then Return oResult
            Dim oFeature As Feature = swModel.FirstFeature
            Do While oFeature IsNot Nothing
                Dim vFaces As Object = Nothing
                Try
                    vFaces = oFeature.GetFaces
                Catch ex As Exception
                End Try
                If vFaces IsNot Nothing Then
                    For Each oFace As Face2 In CType(vFaces, IEnumerable)
                        Try
                            If oFace.GetSurface.IsPlane AndAlso Not oResult.Exists(Function(f) f.IsSame(oFace)) Then oResult.Add(oFace)
                        Catch ex As Exception
                        End Try
                    Next
                End If
                oFeature = oFeature.GetNextFeature
            Loop
            Return oResult
        End Function

        ''' <summary>The side letter of a unit normal, as the add-in names block faces.</summary>
        Private Shared Function SideOfNormal(ByVal n As Double()) As String
            Const Exact As Double = 0.000001
            If Math.Abs(n(0) - 1) < Exact Then Return "E"
            If Math.Abs(n(0) + 1) < Exact Then Return "D"
            If Math.Abs(n(1) - 1) < Exact Then Return "A"
            If Math.Abs(n(1) + 1) < Exact Then Return "C"
            If Math.Abs(n(2) - 1) < Exact Then Return "B"
            If Math.Abs(n(2) + 1) < Exact Then Return "F"
            If n(1) > 0.707 Then Return "A"
            If n(2) > 0.707 Then Return "B"
            If n(0) > 0.707 Then Return "E"
            If n(0) < -0.707 Then Return "D"
            If n(2) < -0.707 Then Return "F"
            If n(1) < -0.707 Then Return "C"
            Return ""
        End Function

        ''' <summary>
        ''' The triad only shows the frame: it is not dragged, so every notification is accepted
        ''' and changes nothing.
        ''' </summary>
        Private Class TriadHandler
            Implements SwManipulatorHandler2

            Public Function OnHandleLmbSelected(ByVal pManipulator As Object) As Boolean Implements SwManipulatorHandler2.OnHandleLmbSelected
                Return False
            End Function

            Public Function OnDelete(ByVal pManipulator As Object) As Boolean Implements SwManipulatorHandler2.OnDelete
                Return True
            End Function

            Public Sub OnDirectionFlipped(ByVal pManipulator As Object) Implements SwManipulatorHandler2.OnDirectionFlipped
            End Sub

            Public Function OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean Implements SwManipulatorHandler2.OnDoubleValueChanged
                Return False
            End Function

            Public Sub OnEndDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnEndDrag
            End Sub

            Public Sub OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnEndNoDrag
            End Sub

            Public Sub OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnHandleRmbSelected
            End Sub

            Public Sub OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SwManipulatorHandler2.OnHandleSelected
            End Sub

            Public Sub OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer) Implements SwManipulatorHandler2.OnItemSetFocus
            End Sub

            Public Function OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean Implements SwManipulatorHandler2.OnStringValueChanged
                Return False
            End Function

            Public Sub OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object) Implements SwManipulatorHandler2.OnUpdateDrag
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' The insert preview of a face pick: a temporary box body standing on the picked face at
    ''' the picked point, reaching into the block along the face's inward normal. Its size is a
    ''' fixed marker in the document's unit (10 mm, or 3/8 inch in an inch document).
    ''' </summary>
    Public Class CreateGraphics

        Private Const MarkerMM As Double = 0.01
        Private Const MarkerInch As Double = 0.375 * 0.0254
        Private Const PreviewColor As Integer = &HFFFF    ' yellow as RGB(255, 255, 0)

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private dMarker As Double
        Private oBodies As New List(Of Body2)

        Public Sub New(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal lengthUnit As swLengthUnit_e)
            Me.swApp = swApp
            swModel = model
            dMarker = If(lengthUnit = swLengthUnit_e.swINCHES, MarkerInch, MarkerMM)
        End Sub

        ''' <summary>
        ''' Builds the preview at Point on Face (model coordinates). CavityData, Cavity and
        ''' FootPrint describe what the add-in is about to insert; the parts hand them through
        ''' without content, so the preview is the marker box. Without Append the previous
        ''' preview is removed first; with ShowNow it is displayed at once (else by showGraphics).
        ''' </summary>
        Public Sub CreateGraphicsFromData(ByVal CavityData As Object, ByVal Cavity As CCavityStructure, ByVal FootPrint As CCavityStructs, ByVal Point As MathPoint, ByVal Face As Face2, ByVal Append As Boolean, ByVal ShowNow As Boolean)
            If Not Append Then CleanUP()
            If Point Is Nothing OrElse Face Is Nothing OrElse swApp Is Nothing Then Exit Sub
            Dim n As Double() = Vec.Unit(Vec.Of3(Face.Normal))
            If Vec.Length(n) = 0 Then Exit Sub
            Dim p As Double() = Vec.Of3(Point.ArrayData)
            ' CreateBodyFromBox: the middle of the box's base face, the axis from that face, then
            ' width, length and height along the axis.
            Dim oBox(8) As Double
            oBox(0) = p(0) : oBox(1) = p(1) : oBox(2) = p(2)
            oBox(3) = -n(0) : oBox(4) = -n(1) : oBox(5) = -n(2)
            oBox(6) = dMarker : oBox(7) = dMarker : oBox(8) = dMarker
            Dim oModeler As Modeler = swApp.GetModeler
            Dim oBody As Body2 = oModeler.CreateBodyFromBox(oBox)
            If oBody Is Nothing Then Exit Sub
            oBodies.Add(oBody)
            If ShowNow Then Display(oBody)
        End Sub

        ''' <summary>Displays the preview bodies (see-through yellow).</summary>
        Public Sub showGraphics()
            For Each oBody As Body2 In oBodies
                Display(oBody)
            Next
        End Sub

        ''' <summary>Hides and drops the preview bodies.</summary>
        Public Sub CleanUP()
            For Each oBody As Body2 In oBodies
                Try
                    oBody.Hide(swModel)
                Catch ex As Exception
                End Try
            Next
            oBodies.Clear()
        End Sub

        Private Sub Display(ByVal oBody As Body2)
            oBody.Display2(swModel, PreviewColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
            Try
                Dim vValues As Object = oBody.MaterialPropertyValues2
                If vValues IsNot Nothing Then
                    vValues(7) = 0.5    ' transparency
                    oBody.MaterialPropertyValues2 = vValues
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
