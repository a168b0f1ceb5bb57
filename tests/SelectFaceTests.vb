Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

' Part 002's face pick, started as the add-in starts it: Utility.SelectObject(Face, point).
Public Class SelectFaceTests
    Private Shared Function OpenBlock(ByVal app As SldWorks) As ModelDoc2
        Return app.OpenDoc(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "parts", "block.xml"), swDocumentTypes_e.swDocPART)
    End Function

    ' Presses the face button, picks each entity in the stand-in's window in turn, then OK.
    Private Shared Function PickThenOK(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal ParamArray picks() As Object) As Object()
        Dim steps As New List(Of Tuple(Of Func(Of Boolean), Action))
        ' The first step ticks chkFace once frmSelectFace is open.
        steps.Add(Ui.Step(Function() Ui.OpenForm("frmSelectFace") IsNot Nothing, Sub() Ui.Ctl(Of CheckBox)(Ui.OpenForm("frmSelectFace"), "chkFace").CheckState = CheckState.Checked))
        For Each p As Object In picks
            ' The entity is copied inside the loop body, so each lambda holds its own pick.
            Dim entity As Object = p
            ' A pick is made only when nothing is selected, that is, once the dialog has taken the
            ' pick before it.
            steps.Add(Ui.Step(Function() doc.SelectionManager.GetSelectedObjectCount() = 0, Sub() app.Frame().Pick(entity)))
        Next
        ' OK once the dialog has taken the last pick; with nothing picked, Cancel.
        Dim dialog As Func(Of Form) = Function() Ui.OpenForm("frmSelectFace")
        steps.Add(Ui.Step(Function() doc.SelectionManager.GetSelectedObjectCount() = 0,
                          Sub() Ui.Ctl(Of Button)(dialog(), If(picks.Length = 0, "cmdCancel", "cmdOK")).PerformClick()))
        Ui.Drive(steps.ToArray())
        Dim pt As MathPoint = Nothing
        ' pt starts as Nothing and is read back after SelectObject, and it is returned beside the
        ' face.
        Dim face As Object = New VESTSelect985.Utility(app, doc, swLengthUnit_e.swMM).SelectObject(VESTSelect985.Utility.SelectionObject.Face, pt)
        Return {face, pt}
    End Function

    <Fact>
    Public Sub PickedPlanarFaceComesBackWithItsPoint()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        ' Index 1 takes the second face of Boss-Extrude1.
        Dim target As Face2 = CType(doc.FeatureByName("Boss-Extrude1"), Feature).GetFaces()(1)
        Dim result() As Object = PickThenOK(app, doc, target)
        Assert.Same(target, result(0))
        Dim p() As Double = CType(result(1), MathPoint).ArrayData
        Dim box() As Double = target.GetBox()
        ' GetBox gives the minimum corner and then the maximum one, so box(k) and box(k + 3) bound
        ' each axis, with a margin of 1e-6 metre.
        For k As Integer = 0 To 2
            Assert.InRange(p(k), box(k) - 0.000001, box(k + 3) + 0.000001)
        Next
    End Sub

    <Fact>
    Public Sub CurvedPickAfterPlanarOneKeepsThePlanarFace()
        Dim app As New SldWorks()
        Dim doc As ModelDoc2 = OpenBlock(app)
        Dim planar As Face2 = CType(doc.FeatureByName("Boss-Extrude1"), Feature).GetFaces()(0)
        ' The curved face is the first face of RevCut1 whose surface is not a plane.
        Dim curved As Face2 = CType(CType(doc.FeatureByName("RevCut1"), Feature).GetFaces(), Object()).OfType(Of Face2).First(Function(f) Not f.GetSurface().IsPlane)
        ' The curved pick comes after the planar one, and the planar face must still be the one
        ' returned.
        Assert.Same(planar, PickThenOK(app, doc, planar, curved)(0))
    End Sub

    <Fact>
    Public Sub NoPickGivesNothing()
        Dim app As New SldWorks()
        Dim result() As Object = PickThenOK(app, OpenBlock(app))
        ' With no pick, Cancel is clicked, and both the face and the point stay Nothing.
        Assert.Null(result(0))
        Assert.Null(result(1))
    End Sub
End Class
