''' <summary>
''' Dialog that cuts a rectangular or rounded-rectangle pocket into a planar face of the open part,
''' with a live translucent box preview before the cut is made. Selection events from the part
''' document go through NewSelectionNotify to the face or edge handling, which stores SelectedFace,
''' SelectedEdge1 and SelectedEdge2 and rebuilds oCoordinateSystem; text and option changes then
''' call CreatePreview, and OK calls CreateCutoutFeature. The shared frame holds the common state:
''' its origin is the corner where the two reference edges meet, X runs along edge 1, Y along edge 2
''' and Z along the face normal. The two distances, the length and the width typed in the dialog are
''' coordinates in that frame, converted from the document length unit before use. A face must be
''' chosen before edges, because edges are accepted only when they border that face, and picking a
''' new face clears both edges; GetInstance and FormClosed keep at most one dialog open.
''' </summary>
Public Class frmCreateCutout

    Private SWApplication As SolidWorks.Interop.sldworks.SldWorks
    ''' <summary>
    ''' Declared WithEvents so that NewSelectionNotify from the part reaches
    ''' objPartDoc_NewSelectionNotify. It refers to the same document as oModelDoc. Assigning
    ''' Nothing to it, as btnOK_Click does, detaches that handler.
    ''' </summary>
    Private WithEvents objPartDoc As SolidWorks.Interop.sldworks.PartDoc
    Private oModelDoc As SolidWorks.Interop.sldworks.ModelDoc2
    ''' <summary>
    ''' Planar face the cutout is placed on. Only ProcessFaceSelection sets it, and setting it
    ''' always clears both reference edges.
    ''' </summary>
    Private SelectedFace As SolidWorks.Interop.sldworks.Face2
    ''' <summary>
    ''' Straight edge of SelectedFace that fixes the frame's X axis. It is set by
    ''' ProcessEdgeSelection or filled in by DecideEdgefromCoordinateSystem.
    ''' </summary>
    Private SelectedEdge1 As SolidWorks.Interop.sldworks.Edge
    ''' <summary>
    ''' Straight edge of SelectedFace that fixes the frame's Y axis; it must be perpendicular to
    ''' SelectedEdge1 for the frame to be rebuilt from the edges.
    ''' </summary>
    Private SelectedEdge2 As SolidWorks.Interop.sldworks.Edge
    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    ''' <summary>
    ''' Temporary box currently shown as the preview. DeletePreviewBody hides it and clears the
    ''' reference, so at most one preview is visible.
    ''' </summary>
    Private PreviewBody As SolidWorks.Interop.sldworks.Body2

    ''' <summary>
    ''' Read once in the constructor. Every value typed in the dialog is passed through
    ''' ChangeValueInInternalUnit with this unit before it is used in geometry.
    ''' </summary>
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private oUtil As VESTReadCavityData985.Extensions.classes.Utility
    ''' <summary>
    ''' Frame shared by the preview, the feature build and the edge search. It is rebuilt on every
    ''' face or edge pick and is read through GetTransformation to map local points into model
    ''' space.
    ''' </summary>
    Private oCoordinateSystem As VESTCavityGraphics985.CoordinateSystem

    ''' <summary>
    ''' Holds the single open dialog. FormClosed resets it to Nothing.
    ''' </summary>
    Private Shared myInstance As frmCreateCutout
    ''' <summary>
    ''' Returns a new dialog only when none is open; otherwise it returns Nothing, so callers must
    ''' check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2) As frmCreateCutout
        If myInstance Is Nothing Then
            myInstance = New frmCreateCutout(Value, oDocument)
            Return myInstance
        Else
            Return Nothing
        End If

    End Function


    ''' <summary>
    ''' Axes taken from the face alone, recorded by UpdateCoordinateSystem before any selected edges
    ''' replace oCoordinateSystem's X and Y.
    ''' </summary>
    Private CurrentFaceDefaultXAxis As SolidWorks.Interop.sldworks.MathVector
    Private CurrentFaceDefaultYAxis As SolidWorks.Interop.sldworks.MathVector

#Region " Events "

    ''' <summary>
    ''' chkRect and chkRectRounded behave as an exclusive pair, because each handler sets the other
    ''' box to the opposite state. The chain stops because CheckedChanged fires only on a real
    ''' change. For example, checking chkRect clears chkRectRounded, whose handler sets chkRect to
    ''' True; chkRect is already True, so no further event is raised. The radius field is visible
    ''' only for the rounded option.
    ''' </summary>
    Private Sub chkRect_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRect.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkRect)
        If chkRect.Checked Then chkRectRounded.Checked = False Else chkRectRounded.Checked = True
        lblRadius.Visible = chkRectRounded.Checked
        txtRadius.Visible = chkRectRounded.Checked
    End Sub

    Private Sub chkRectRounded_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRectRounded.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkRectRounded)
        If chkRectRounded.Checked Then chkRect.Checked = False Else chkRect.Checked = True
        lblRadius.Visible = chkRectRounded.Checked
        txtRadius.Visible = chkRectRounded.Checked
    End Sub

    ''' <summary>
    ''' The depth field is editable only for a blind cut. For a through cut the depth comes from
    ''' CalculateThroughAllDepth in the preview and from the through-all end condition in the
    ''' feature.
    ''' </summary>
    Private Sub rdDist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdDist.CheckedChanged
        txtDistanceCut.Enabled = rdDist.Checked
    End Sub

    ''' <summary>
    ''' Localizes the controls, caches the application and document, reads the document length unit
    ''' and creates the frame bound to this part. resManager must be usable before
    ''' InitializeComponent's controls are relabelled.
    ''' </summary>
    Public Sub New(ByVal objSW As SolidWorks.Interop.sldworks.SldWorks, ByVal oPDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' resManager is Shared, so a manager passed to SetResourceManager before construction is
        ' reused. One is created here only if none exists, for example after an earlier dialog
        ' cleared it on close.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        SWApplication = objSW
        objPartDoc = oPDoc
        oModelDoc = oPDoc
        ' Cached once; the face and edge handlers read the most recently selected object from it.
        swSelMgr = oModelDoc.SelectionManager

        Dim oLayoutVariables As VESTReadCavityData985.Extensions.classes.LayoutVariables = New VESTReadCavityData985.Extensions.classes.LayoutVariables(SWApplication, objPartDoc)
        LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(SWApplication, objPartDoc, True)
        ' The layout object is needed only to read the unit and is released straight away.
        oLayoutVariables = Nothing

        oUtil = New VESTReadCavityData985.Extensions.classes.Utility
        Me.oCoordinateSystem = New VESTCavityGraphics985.CoordinateSystem(SWApplication, objPartDoc)

    End Sub

#End Region

    ''' <summary>
    ''' Shows the dialog modeless, owned by a window wrapper built from the SolidWorks frame handle,
    ''' so the dialog stays in front of the main window while the user picks geometry.
    ''' </summary>
    Public Sub showForm()
        Me.Show(New SolidWorksWindow(SWApplication.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Builds the preview box and returns it. When length or width is not positive nothing changes
    ''' and the current PreviewBody is returned. Otherwise the old box is hidden, the frame is
    ''' rebuilt from the face and overridden by the edges, a box of the given size is built in local
    ''' coordinates, transformed into the model and shown in yellow at 75 percent transparency. Any
    ''' exception is shown in a message box and the current PreviewBody is returned, which can be
    ''' Nothing.
    ''' </summary>
    Private Function CreatePreviewForCutout(ByVal swFace As SolidWorks.Interop.sldworks.Face2, ByVal swEdge1 As SolidWorks.Interop.sldworks.Edge, ByVal swEdge2 As SolidWorks.Interop.sldworks.Edge, ByVal dist1 As Double, ByVal dist2 As Double, ByVal dLength As Double, ByVal dWidth As Double, ByVal dDepth As Double) As SolidWorks.Interop.sldworks.Body2

        Try
            If dLength > 0 And dWidth > 0 Then
                ' The old box is hidden before a new one is made, so that only one preview body is
                ' displayed.
                DeletePreviewBody()
                ' Dialog values are in the document unit; the geometry calls below expect internal
                ' units.
                dLength = oUtil.ChangeValueInInternalUnit(dLength, LengthUnit)
                dWidth = oUtil.ChangeValueInInternalUnit(dWidth, LengthUnit)
                dDepth = oUtil.ChangeValueInInternalUnit(dDepth, LengthUnit)
                dist1 = oUtil.ChangeValueInInternalUnit(dist1, LengthUnit)
                dist2 = oUtil.ChangeValueInInternalUnit(dist2, LengthUnit)
                Dim swModeler As SolidWorks.Interop.sldworks.Modeler = SWApplication.GetModeler
                Dim swMUtil As SolidWorks.Interop.sldworks.MathUtility = SWApplication.GetMathUtility
                Dim pDataA() As Double = New Double(2) {}
                If Not swFace Is Nothing Then ' Update Coodinate system with the current face

                    ' False builds the frame from the face only; this method applies the edges
                    ' itself below so that it can refuse invalid pairs with a message.
                    UpdateCoordinateSystem(swFace, swMUtil, False)

                    'find face normale , it will be Z axis of box
                    Dim XDirection As SolidWorks.Interop.sldworks.MathVector, YDirection As SolidWorks.Interop.sldworks.MathVector
                    Dim swFaceNormal As SolidWorks.Interop.sldworks.MathVector = swMUtil.CreateVector(swFace.Normal)
                    Dim LineDirection As SolidWorks.Interop.sldworks.MathPoint
                    Dim swSEP As SolidWorks.Interop.sldworks.MathPoint
                    Dim swEEP As SolidWorks.Interop.sldworks.MathPoint
                    Dim swSEP1 As SolidWorks.Interop.sldworks.MathPoint
                    Dim swEEP1 As SolidWorks.Interop.sldworks.MathPoint
                    ' Edge endpoints come from GetCurveParams2: elements 0 to 2 are the start
                    ' point and 3 to 5 the end point. X runs from edge 1's start to its end, and Y
                    ' is built the same way from edge 2.
                    If Not swEdge1 Is Nothing And Not swEdge2 Is Nothing Then
                        pDataA = Nothing
                        Dim pCurve1 As SolidWorks.Interop.sldworks.Curve = swEdge1.GetCurve
                        Dim varParams As Object = swEdge1.GetCurveParams2
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams(0)
                        pDataA(1) = varParams(1)
                        pDataA(2) = varParams(2)
                        swSEP = swMUtil.CreatePoint(pDataA)
                        pDataA = Nothing
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams(3)
                        pDataA(1) = varParams(4)
                        pDataA(2) = varParams(5)
                        swEEP = swMUtil.CreatePoint(pDataA)

                        pDataA = Nothing
                        varParams = Nothing

                        XDirection = swEEP.Subtract(swSEP)
                        XDirection = XDirection.Normalise
                        Dim pCurve2 As SolidWorks.Interop.sldworks.Curve = swEdge2.GetCurve
                        Dim varParams1 As Object = swEdge2.GetCurveParams2
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams1(0)
                        pDataA(1) = varParams1(1)
                        pDataA(2) = varParams1(2)
                        swSEP1 = swMUtil.CreatePoint(pDataA)
                        pDataA = Nothing
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams1(3)
                        pDataA(1) = varParams1(4)
                        pDataA(2) = varParams1(5)
                        swEEP1 = swMUtil.CreatePoint(pDataA)

                        pDataA = Nothing
                        varParams1 = Nothing

                        YDirection = swEEP1.Subtract(swSEP1)
                        YDirection = YDirection.Normalise

                        ' The edges must be perpendicular to 5 decimals. For example, edges at
                        ' 89.9 degrees give a dot product of about 0.00175, which does not round
                        ' to 0, so the pair is rejected and no preview is made.
                        If Math.Round(XDirection.Dot(YDirection), 5) <> 0 Then
                            'Two edges are not perp to each other
                            MsgBox(resManager.GetString("SelectTwoValidReferences"), MsgBoxStyle.Information, "MDTools")
                            Return Nothing
                        End If

                        'find out intersection point
                        LineDirection = LineToLineIntersectionPoint(swSEP, swEEP, swSEP1, swEEP1, swMUtil)
                        If LineDirection Is Nothing Then
                            'Two edges are not perp to each other
                            MsgBox(resManager.GetString("SelectTwoValidReferences"), MsgBoxStyle.Information, "MDTools")
                            Return Nothing
                        End If

                        ' Each axis is turned to point away from the corner. For example, with the
                        ' corner at (0,0,0) and edge 1 running from (0.1,0,0) to (0,0,0), the
                        ' start is 0.1 away and the end is 0, so X flips from (-1,0,0) to (1,0,0).
                        If Me.DistanceBetweenPoints(LineDirection, swSEP) > Me.DistanceBetweenPoints(LineDirection, swEEP) Then
                            XDirection = XDirection.Scale(-1)
                        End If
                        If Me.DistanceBetweenPoints(LineDirection, swSEP1) > Me.DistanceBetweenPoints(LineDirection, swEEP1) Then
                            YDirection = YDirection.Scale(-1)
                        End If
                        Me.oCoordinateSystem.Origin = LineDirection
                        Me.oCoordinateSystem.XAxis = XDirection
                        Me.oCoordinateSystem.YAxis = YDirection
                    Else 'If first edges are not selected then use the co-ordinate system
                        LineDirection = Me.oCoordinateSystem.Origin
                        XDirection = Me.oCoordinateSystem.XAxis
                        YDirection = Me.oCoordinateSystem.YAxis
                    End If
                    ' Z is always the unit face normal, whichever way the X and Y axes were found.
                    Me.oCoordinateSystem.ZAxis = swFaceNormal.Normalise

                    'show triad
                    Me.oCoordinateSystem.showTriad()

                    Dim dDistanceBetweenPoints As Double
                    ' For a through cut the box depth is the distance from the rectangle's first
                    ' corner, measured against the face normal, to a face found by a ray cast.
                    If rdThrough.Checked Then
                        Dim StartPoint(2) As Double
                        StartPoint(0) = dist1
                        StartPoint(1) = dist2
                        StartPoint(2) = 0
                        Dim dir(2) As Double
                        dir = swFaceNormal.ArrayData
                        dDistanceBetweenPoints = CalculateThroughAllDepth(StartPoint, dir)
                        ' When the ray finds no matching face the result is -1, so a tiny depth of
                        ' 0.00001 keeps the box valid.
                        If dDistanceBetweenPoints <= 0 Then dDistanceBetweenPoints = 0.00001
                    End If

                    ' CreateBodyFromBox array: centre in 0 to 2, axis direction in 3 to 5, then
                    ' the two side lengths and the height. The centre lies on the face plane (z =
                    ' 0) in the middle of the rectangle. For example, dist1 = 0.01, dist2 = 0.02,
                    ' length 0.04 and width 0.02 give a centre of (0.03, 0.03, 0).
                    Dim boxCenter(8) As Double
                    boxCenter(0) = (dist1 + (dLength / 2))
                    boxCenter(1) = (dist2 + (dWidth / 2))
                    boxCenter(2) = 0
                    swFaceNormal = swFaceNormal.Scale(-1)
                    swFaceNormal = swFaceNormal.Normalise
                    boxCenter(3) = 0
                    boxCenter(4) = 0
                    ' The box axis is local -Z, opposite the face normal used as local +Z.
                    boxCenter(5) = -1
                    boxCenter(6) = dLength
                    boxCenter(7) = dWidth
                    If rdThrough.Checked Then
                        boxCenter(8) = dDistanceBetweenPoints
                    Else
                        ' A blind depth of 0 is replaced by 0.00001 so the modeler gets a non-zero
                        ' height.
                        boxCenter(8) = IIf(dDepth = 0, 0.00001, dDepth)
                    End If

                    PreviewBody = swModeler.CreateBodyFromBox(boxCenter)

                    ' The box is built in frame coordinates, so the frame transform moves it onto
                    ' the selected face in model space.
                    PreviewBody.ApplyTransform(oCoordinateSystem.GetTransformation)

                    ' Shown as a yellow temporary body that cannot be selected, so it does not
                    ' interfere with the user's picks.
                    PreviewBody.Display2(SWApplication.ActiveDoc, RGB(255, 255, 0), SolidWorks.Interop.swconst.swTempBodySelectOptions_e.swTempBodySelectOptionNone)


                    ' Element 7 of the material property array is transparency.
                    Dim objA As Object = PreviewBody.MaterialPropertyValues2
                    objA(7) = 0.75 'To make Transaparent
                    PreviewBody.MaterialPropertyValues2 = objA

                    UpdatedSolidworksGraphicRedraw(SWApplication.ActiveDoc)
                End If
            End If
        Catch ex As Exception
            ' After a failure the previous box may already be hidden, and PreviewBody is then
            ' Nothing.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        Return PreviewBody

    End Function


    ''' <summary>
    ''' Returns the distance from a point given in frame coordinates, along the reverse of
    ''' direction, to a face that a ray hits, or -1 when no suitable face is hit. The point is first
    ''' moved into model space with the frame transform. A ray of the given radius selects faces,
    ''' and the first qualifying face after the first hit is projected onto.
    ''' </summary>
    Private Function CalculateThroughAllDepth(origin As Double(), direction As Double(), Optional radius As Double = 0.0001) As Double
        Dim swMathUtil As SolidWorks.Interop.sldworks.MathUtility = SWApplication.GetMathUtility
        Dim vorigin As Double() = CType(CType(swMathUtil.CreatePoint(origin), SolidWorks.Interop.sldworks.MathPoint).MultiplyTransform(Me.oCoordinateSystem.GetTransformation), SolidWorks.Interop.sldworks.MathPoint).ArrayData
        Dim swFace As SolidWorks.Interop.sldworks.Face2
        Dim selObj As Object, selRayData() As Double = New Double(6) {}

        selRayData(0) = vorigin(0)
        selRayData(1) = vorigin(1)
        selRayData(2) = vorigin(2)
        ' The ray runs against the given direction, that is, opposite the face normal passed in by
        ' the preview.
        selRayData(3) = direction(0) * -1
        selRayData(4) = direction(1) * -1
        selRayData(5) = direction(2) * -1
        selRayData(6) = radius

        'Set the calculated direction
        Dim dir As Double() = New Double(2) {}
        dir(0) = selRayData(3)
        dir(1) = selRayData(4)
        dir(2) = selRayData(5)
        'Perform ray selection
        If oModelDoc.MultiSelectByRay(selRayData, 2, True) Then
            Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr = oModelDoc.SelectionManager
            ' The loop starts at the second selected item, so the first item in the selection is
            ' never measured.
            For i As Integer = 2 To swSelMgr.GetSelectedObjectCount
                If (swSelMgr.GetSelectedObjectType2(i) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES) Then
                    selObj = swSelMgr.GetSelectedObject5(i)
                    swFace = selObj
                    Dim swFaceName As String = CType(swFace.GetFeature, SolidWorks.Interop.sldworks.Feature).Name
                    ' Only faces whose owning feature name, trimmed and compared
                    ' case-insensitively, equals Boss-Extrude1 or contains Cut-Extrude or Chamfer
                    ' are measured. For example, cut-extrude3 qualifies, while Boss-Extrude2 does
                    ' not.
                    If (Trim(swFaceName).ToUpperInvariant = "Boss-Extrude1".ToUpperInvariant) Or Trim(swFaceName).ToUpperInvariant.Contains("Cut-Extrude".ToUpperInvariant) Or Trim(swFaceName).ToUpperInvariant.Contains("Chamfer".ToUpperInvariant) Then
                        If Not swFace Is Nothing Then
                            Dim point As SolidWorks.Interop.sldworks.MathPoint = swMathUtil.CreatePoint(vorigin)
                            Dim vect As SolidWorks.Interop.sldworks.MathVector = swMathUtil.CreateVector(dir)
                            Dim projection As SolidWorks.Interop.sldworks.MathPoint
                            ' The start point is projected onto the face along the ray direction,
                            ' and the straight-line distance to that projection is returned.
                            projection = swFace.GetProjectedPointOn(point, vect)
                            If Not projection Is Nothing Then
                                Dim pdata As Double() = projection.ArrayData
                                Dim dx As Double = pdata(0) - vorigin(0)
                                Dim dy As Double = pdata(1) - vorigin(1)
                                Dim dz As Double = pdata(2) - vorigin(2)
                                Return Math.Sqrt(dx * dx + dy * dy + dz * dz)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        swMathUtil = Nothing
        swFace = Nothing
        vorigin = Nothing
        selRayData = Nothing
        dir = Nothing
        ' -1 tells the caller that no qualifying face was found.
        Return -1
    End Function


#Region " Create Box Cutout "

    ''' <summary>
    ''' Builds the real cut and returns the feature, or Nothing. It locks the document, opens one
    ''' undo record and pauses the tree and graphics. Then it sketches a three-point rectangle on
    ''' the face in frame coordinates and, when reference edges exist, dimensions it to them. It
    ''' fillets the corners that are free, checks the sketch and cuts it blind or through all.
    ''' Finally it names the depth, sets the appearance and attaches an attribute.
    ''' </summary>
    Private Function CreateCutoutFeature(ByVal swFace As SolidWorks.Interop.sldworks.Face2, ByVal swEdge1 As SolidWorks.Interop.sldworks.Edge, ByVal swEdge2 As SolidWorks.Interop.sldworks.Edge, ByVal dist1 As Double, ByVal dist2 As Double, ByVal dLength As Double, ByVal dWidth As Double, ByVal dDepth As Double, ByVal rCorner As Double, ByVal IsThrough As Boolean) As SolidWorks.Interop.sldworks.Feature

        Dim swFeature As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim sgSegment2 As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim sgSegment3 As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim sgSegment4 As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim sgSegment5 As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim bNotSeg1 As Boolean = False
        Dim bNotSeg2 As Boolean = False
        Dim bNotSeg3 As Boolean = False
        Dim bNotSeg4 As Boolean = False
        Dim MinPointSegment2 As Double
        Dim MinPointSegment3 As Double
        Dim MinPointSegment4 As Double
        Dim MinPointSegment5 As Double

        ' Each exit has to undo these settings and finish the undo record. The three early returns
        ' and the block at the end repeat the same restore steps, so any new return needs them as
        ' well.
        oModelDoc.Lock()
        oModelDoc.Extension.StartRecordingUndoObject()
        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        ' Sketch entities go straight into the database without snapping to nearby geometry, and
        ' are not drawn as they are added.
        oModelDoc.SetAddToDB(True)
        oModelDoc.SetDisplayWhenAdded(False)
        oModelDoc.FeatureManager.EnableFeatureTree = False
        oModelDoc.FeatureManager.EnableFeatureTreeWindow = False
        oModelDoc.ActiveView.EnableGraphicsUpdate = False

        Try
            If dLength > 0 And dWidth > 0 Then
                DeletePreviewBody()
                dLength = oUtil.ChangeValueInInternalUnit(dLength, LengthUnit)
                dWidth = oUtil.ChangeValueInInternalUnit(dWidth, LengthUnit)
                dDepth = oUtil.ChangeValueInInternalUnit(dDepth, LengthUnit)
                rCorner = oUtil.ChangeValueInInternalUnit(rCorner, LengthUnit)
                dist1 = oUtil.ChangeValueInInternalUnit(dist1, LengthUnit)
                dist2 = oUtil.ChangeValueInInternalUnit(dist2, LengthUnit)
                Dim swModeler As SolidWorks.Interop.sldworks.Modeler = SWApplication.GetModeler
                Dim swMUtil As SolidWorks.Interop.sldworks.MathUtility = SWApplication.GetMathUtility
                Dim pDataA() As Double = New Double(2) {}
                If Not swFace Is Nothing Then

                    'Find the actual side because in some cacities it happens that top and bottom faces are interchanges.
                    Dim FaceName As String = RalvaTia.CommonFunctions.DecideActualFaceSide(swFace)

                    'Update the ccordinate system with the face selected
                    If FaceName <> "" Then 'Face
                        ' Unlike UpdateCoordinateSystem, no point is passed for the named frame
                        ' here.
                        oCoordinateSystem.GetCoordinateSystemFromFaceName(FaceName, Nothing)
                    Else
                        oCoordinateSystem.GetCoordinateSystemFromFace(swFace, Nothing, True)
                    End If

                    oCoordinateSystem.DoNotShow(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocSKETCH)

                    'find face normale , it will be Z axis of box
                    Dim XDirection As SolidWorks.Interop.sldworks.MathVector, YDirection As SolidWorks.Interop.sldworks.MathVector


                    Dim swFaceNormal As SolidWorks.Interop.sldworks.MathVector = swMUtil.CreateVector(swFace.Normal)
                    Dim LineDirection As SolidWorks.Interop.sldworks.MathPoint
                    Dim swSEP As SolidWorks.Interop.sldworks.MathPoint
                    Dim swEEP As SolidWorks.Interop.sldworks.MathPoint
                    Dim swSEP1 As SolidWorks.Interop.sldworks.MathPoint
                    Dim swEEP1 As SolidWorks.Interop.sldworks.MathPoint
                    ' Z is set from the unit face normal before the edges are read, and it is set
                    ' again after they replace X and Y.
                    oCoordinateSystem.ZAxis = swFaceNormal.Normalise

                    If Not swEdge1 Is Nothing And Not swEdge2 Is Nothing Then
                        pDataA = Nothing
                        Dim pCurve1 As SolidWorks.Interop.sldworks.Curve = swEdge1.GetCurve
                        Dim varParams As Object = swEdge1.GetCurveParams2
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams(0)
                        pDataA(1) = varParams(1)
                        pDataA(2) = varParams(2)
                        swSEP = swMUtil.CreatePoint(pDataA)
                        pDataA = Nothing
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams(3)
                        pDataA(1) = varParams(4)
                        pDataA(2) = varParams(5)
                        swEEP = swMUtil.CreatePoint(pDataA)

                        pDataA = Nothing
                        varParams = Nothing

                        ' X and Y are normalised only after both edge directions have been taken
                        ' as raw end-minus-start vectors.
                        XDirection = swEEP.Subtract(swSEP)


                        Dim pCurve2 As SolidWorks.Interop.sldworks.Curve = swEdge2.GetCurve
                        Dim varParams1 As Object = swEdge2.GetCurveParams2
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams1(0)
                        pDataA(1) = varParams1(1)
                        pDataA(2) = varParams1(2)
                        swSEP1 = swMUtil.CreatePoint(pDataA)
                        pDataA = Nothing
                        pDataA = New Double(2) {}
                        pDataA(0) = varParams1(3)
                        pDataA(1) = varParams1(4)
                        pDataA(2) = varParams1(5)
                        swEEP1 = swMUtil.CreatePoint(pDataA)

                        pDataA = Nothing
                        varParams1 = Nothing

                        YDirection = swEEP1.Subtract(swSEP1)
                        'after setting direction then normalize
                        XDirection = XDirection.Normalise
                        YDirection = YDirection.Normalise

                        ' This uses the same 5-decimal perpendicularity test as the preview, but
                        ' here the document state must be restored before returning.
                        If Math.Round(XDirection.Dot(YDirection), 5) <> 0 Then
                            'Two edges are not perp to each other
                            MsgBox(resManager.GetString("SelectTwoValidReferences"), MsgBoxStyle.Information, "MDTools")
                            oModelDoc.UnLock()
                            oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                            oModelDoc.SetAddToDB(False)
                            oModelDoc.SetDisplayWhenAdded(True)
                            oModelDoc.FeatureManager.EnableFeatureTree = True
                            oModelDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelDoc.EditRebuild3()
                            oModelDoc.ActiveView.EnableGraphicsUpdate = True
                            oModelDoc.Extension.FinishRecordingUndoObject(Me.Text)

                            Return Nothing
                        End If
                        'find out intersection point
                        LineDirection = LineToLineIntersectionPoint(swSEP, swEEP, swSEP1, swEEP1, swMUtil)
                        If LineDirection Is Nothing Then
                            'Two edges are not perp to each other
                            MsgBox(resManager.GetString("SelectTwoValidReferences"), MsgBoxStyle.Information, "MDTools")
                            oModelDoc.UnLock()
                            oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                            oModelDoc.SetAddToDB(False)
                            oModelDoc.SetDisplayWhenAdded(True)
                            oModelDoc.FeatureManager.EnableFeatureTree = True
                            oModelDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelDoc.EditRebuild3()
                            oModelDoc.ActiveView.EnableGraphicsUpdate = True
                            oModelDoc.Extension.FinishRecordingUndoObject(Me.Text)

                            Return Nothing
                        End If

                        If Me.DistanceBetweenPoints(LineDirection, swSEP) > Me.DistanceBetweenPoints(LineDirection, swEEP) Then
                            XDirection = XDirection.Scale(-1)
                        End If
                        If Me.DistanceBetweenPoints(LineDirection, swSEP1) > Me.DistanceBetweenPoints(LineDirection, swEEP1) Then
                            YDirection = YDirection.Scale(-1)
                        End If
                        Me.oCoordinateSystem.Origin = LineDirection
                        Me.oCoordinateSystem.XAxis = XDirection
                        Me.oCoordinateSystem.YAxis = YDirection
                        Me.oCoordinateSystem.ZAxis = swFaceNormal.Normalise
                    Else 'If first edges are not selected then use the co-ordinate system
                        LineDirection = Me.oCoordinateSystem.Origin
                        XDirection = Me.oCoordinateSystem.XAxis
                        YDirection = Me.oCoordinateSystem.YAxis


                        ''Decide edge1 and edge2 from existing co-ordinate system
                        DecideEdgefromCoordinateSystem()
                    End If
                    pDataA = Nothing

                    pDataA = New Double(2) {}

                    ' The rectangle is defined in frame coordinates by three corners: (d1, d2),
                    ' (d1+L, d2) and (d1+L, d2+W). For example, d1 = 0.005, d2 = 0.010, L = 0.040
                    ' and W = 0.020 give (0.005, 0.010), (0.045, 0.010) and (0.045, 0.030).
                    pDataA(0) = dist1
                    pDataA(1) = dist2
                    pDataA(2) = 0
                    'Creating the start point of the sketch rectangle and converting in to the Cad co-ordinate system
                    Dim swCharP As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(pDataA)


                    'create cutout rectangle
                    pDataA = Nothing
                    pDataA = New Double(2) {}

                    pDataA(0) = dist1 + dLength
                    pDataA(1) = dist2 + dWidth

                    pDataA(2) = 0

                    'Creating the end point of the sketch rectangle and converting in to the Cad co-ordinate system
                    Dim swCharP1 As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(pDataA)

                    pDataA = Nothing
                    pDataA = New Double(2) {}

                    pDataA(0) = dist1 + dLength
                    pDataA(1) = dist2
                    pDataA(2) = 0

                    'Creating End fourth (conner) point of the sketch rectangle and converting in to the Cad co-ordinate system
                    Dim oPoint4 As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(pDataA)

                    pDataA = Nothing
                    'Clearing selection
                    oModelDoc.ClearSelection2(True)
                    'Selecting the current face for sketch creation
                    CType(swFace, SolidWorks.Interop.sldworks.Entity).Select2(False, Nothing)

                    'inserting sketch
                    oModelDoc.InsertSketch2(False)
                    'variabe for the active new sketch
                    Dim swSketch As SolidWorks.Interop.sldworks.Sketch = oModelDoc.GetActiveSketch2

                    'transform points to model
                    swCharP = swCharP.MultiplyTransform(oCoordinateSystem.GetTransformation)
                    swCharP1 = swCharP1.MultiplyTransform(oCoordinateSystem.GetTransformation)
                    oPoint4 = oPoint4.MultiplyTransform(oCoordinateSystem.GetTransformation)

                    'transform points to active sketch space
                    swCharP = swCharP.MultiplyTransform(swSketch.ModelToSketchTransform)
                    swCharP1 = swCharP1.MultiplyTransform(swSketch.ModelToSketchTransform)
                    oPoint4 = oPoint4.MultiplyTransform(swSketch.ModelToSketchTransform)

                    'creating rectangle with 3 points
                    Dim swSegs = oModelDoc.SketchManager.Create3PointCornerRectangle(swCharP.ArrayData(0), swCharP.ArrayData(1), oPoint4.ArrayData(2), oPoint4.ArrayData(0), oPoint4.ArrayData(1), swCharP1.ArrayData(2), swCharP1.ArrayData(0), swCharP1.ArrayData(1), swCharP1.ArrayData(2))


                    Dim newLine1 As SolidWorks.Interop.sldworks.DisplayDimension, sgSeg As SolidWorks.Interop.sldworks.SketchSegment
                    ' Dimensions are tied to the reference edges only when both exist.
                    If Not Me.SelectedEdge1 Is Nothing And Not Me.SelectedEdge2 Is Nothing Then
                        bNotSeg1 = False
                        bNotSeg2 = False
                        bNotSeg3 = False
                        bNotSeg4 = False

                        ' The corners go back to model space so that their coordinates can serve
                        ' as positions for the dimensions below.
                        swCharP = swCharP.MultiplyTransform(swSketch.ModelToSketchTransform.Inverse)
                        swCharP1 = swCharP1.MultiplyTransform(swSketch.ModelToSketchTransform.Inverse)
                        Dim swLineVector As SolidWorks.Interop.sldworks.MathVector
                        Dim swMathPoint As SolidWorks.Interop.sldworks.MathPoint
                        ' Sorts the rectangle lines by direction and by distance from the corner.
                        ' For each line, the root point (LineParams 0 to 2) and direction (3 to 5)
                        ' are taken back to model space. Lines parallel to X fill sgSegment2
                        ' (nearest the corner) and sgSegment3 (farthest); lines parallel to Y fill
                        ' sgSegment4 (nearest) and sgSegment5 (farthest). Each bNotSeg flag is
                        ' True when its line passes through the corner, that is, when it lies on a
                        ' reference edge's line.
                        For i As Integer = LBound(swSegs) To UBound(swSegs)
                            Try
                                sgSeg = swSegs(i)
                                'Check for edges for SketchSegment
                                Dim swCurve As SolidWorks.Interop.sldworks.Curve = sgSeg.GetCurve
                                If swCurve.IsLine Then
                                    Dim varParams As Object = swCurve.LineParams
                                    pDataA = Nothing
                                    pDataA = New Double(2) {}

                                    pDataA(0) = varParams(0)
                                    pDataA(1) = varParams(1)
                                    pDataA(2) = varParams(2)
                                    swMathPoint = swMUtil.CreatePoint(pDataA)
                                    swMathPoint = swMathPoint.MultiplyTransform(swSketch.ModelToSketchTransform.Inverse)


                                    pDataA = Nothing
                                    pDataA = New Double(2) {}
                                    pDataA(0) = varParams(3)
                                    pDataA(1) = varParams(4)
                                    pDataA(2) = varParams(5)
                                    ' For the last LineVector
                                    swLineVector = swMUtil.CreateVector(pDataA)
                                    'to change the direction of first point of vector
                                    swLineVector = swLineVector.MultiplyTransform(swSketch.ModelToSketchTransform.Inverse)
                                    pDataA = Nothing
                                    ' The second point passed to the distance helper is the root
                                    ' point minus the direction, so the line tested runs along the
                                    ' segment.
                                    Dim swMathpoint1 As SolidWorks.Interop.sldworks.MathVector = swMathPoint.Subtract(swLineVector.ConvertToPoint())


                                    ' Lines whose direction has zero length after rounding are not
                                    ' sorted.
                                    If Math.Round(swLineVector.GetLength, 6) <> 0 Then
                                        'Check for the perpendicularity of a vector
                                        If Math.Round(XDirection.Cross(swLineVector).GetLength, 5) = 0 Then
                                            If sgSegment2 Is Nothing Then
                                                sgSegment2 = sgSeg
                                                MinPointSegment2 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                If Math.Round(MinPointSegment2, 5) <> 0 Then
                                                    bNotSeg1 = False
                                                Else
                                                    bNotSeg1 = True
                                                End If
                                            Else
                                                If MinPointSegment2 > Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil) Then
                                                    sgSegment2 = sgSeg
                                                    MinPointSegment2 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                    If Math.Round(MinPointSegment2, 5) <> 0 Then
                                                        bNotSeg1 = False
                                                    Else
                                                        bNotSeg1 = True
                                                    End If
                                                End If
                                            End If
                                            If sgSegment3 Is Nothing Then
                                                sgSegment3 = sgSeg
                                                MinPointSegment3 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                If Math.Round(MinPointSegment3, 5) <> 0 Then
                                                    bNotSeg2 = False
                                                Else
                                                    bNotSeg2 = True
                                                End If
                                            Else
                                                If MinPointSegment3 < Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil) Then
                                                    sgSegment3 = sgSeg
                                                    MinPointSegment3 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                    If Math.Round(MinPointSegment3, 5) <> 0 Then
                                                        bNotSeg2 = False
                                                    Else
                                                        bNotSeg2 = True
                                                    End If
                                                End If
                                            End If

                                        ElseIf Math.Round(YDirection.Cross(swLineVector).GetLength, 5) = 0 Then
                                            If sgSegment4 Is Nothing Then
                                                sgSegment4 = sgSeg
                                                MinPointSegment4 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                If Math.Round(MinPointSegment4, 5) <> 0 Then
                                                    bNotSeg3 = False
                                                Else
                                                    bNotSeg3 = True
                                                End If
                                            Else
                                                If MinPointSegment4 > Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil) Then
                                                    sgSegment4 = sgSeg
                                                    MinPointSegment4 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                    If Math.Round(MinPointSegment4, 5) <> 0 Then
                                                        bNotSeg3 = False
                                                    Else
                                                        bNotSeg3 = True
                                                    End If
                                                End If
                                            End If
                                            If sgSegment5 Is Nothing Then
                                                sgSegment5 = sgSeg
                                                MinPointSegment5 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                If Math.Round(MinPointSegment5, 5) <> 0 Then
                                                    bNotSeg4 = False
                                                Else
                                                    bNotSeg4 = True
                                                End If
                                            Else
                                                If MinPointSegment5 < Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil) Then
                                                    sgSegment5 = sgSeg
                                                    MinPointSegment5 = Me.DistanceBetweenVectorandPoint(swMathPoint, swMathpoint1, LineDirection, swMUtil)
                                                    If Math.Round(MinPointSegment5, 5) <> 0 Then
                                                        bNotSeg4 = False
                                                    Else
                                                        bNotSeg4 = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Errors in one segment are swallowed inside the loop, so the
                                ' remaining segments are still sorted.
                                swCurve = Nothing
                                swLineVector = Nothing
                                swMathPoint = Nothing
                            Catch ex As Exception

                            End Try
                        Next
                        ' D2 links edge 1 to the nearest X-parallel line and D1 links edge 2 to
                        ' the nearest Y-parallel line, which holds the two typed offsets. When
                        ' AddDimension2 returns Nothing, for example when a line already lies on
                        ' the edge, a collinear relation is added instead.
                        Try
                            oModelDoc.ClearSelection2(True)
                            Try
                                CType(SelectedEdge1, SolidWorks.Interop.sldworks.Entity).Select2(False, Nothing)
                                sgSegment2.Select2(True, Nothing)
                                newLine1 = oModelDoc.AddDimension2(swCharP.ArrayData(0) / 2, 0.00001, swCharP.ArrayData(2))
                                If newLine1 Is Nothing Then
                                    oModelDoc.ClearSelection2(True)
                                    CType(SelectedEdge1, SolidWorks.Interop.sldworks.Entity).Select2(False, Nothing)
                                    sgSegment2.Select2(True, Nothing)
                                    oModelDoc.SketchAddConstraints("sgCOLINEAR")
                                Else
                                    newLine1.GetDimension.Name = "D2"
                                End If
                            Catch ex As Exception

                            End Try
                            ' Lets pending messages run between dimension steps.
                            Application.DoEvents()
                            oModelDoc.ClearSelection2(True)
                            Try
                                CType(SelectedEdge2, SolidWorks.Interop.sldworks.Entity).Select2(False, Nothing)
                                sgSegment4.Select2(True, Nothing)
                                newLine1 = oModelDoc.AddDimension2(swCharP.ArrayData(0) / 2, 0.00001, swCharP.ArrayData(2))
                                If newLine1 Is Nothing Then
                                    oModelDoc.ClearSelection2(True)
                                    CType(SelectedEdge2, SolidWorks.Interop.sldworks.Entity).Select2(False, Nothing)
                                    sgSegment4.Select2(True, Nothing)
                                    oModelDoc.SketchAddConstraints("sgCOLINEAR")
                                Else
                                    newLine1.GetDimension.Name = "D1"
                                End If
                            Catch ex As Exception

                            End Try
                            ' L is measured between the two Y-parallel lines and W between the two
                            ' X-parallel lines. These steps have no inner Try, so a failure in
                            ' them skips the rest through the outer Catch.
                            Application.DoEvents()
                            oModelDoc.ClearSelection2(True)
                            sgSegment4.Select2(False, Nothing)
                            sgSegment5.Select2(True, Nothing)
                            newLine1 = oModelDoc.AddDimension2((swCharP.ArrayData(0) + swCharP1.ArrayData(0)) / 2, swCharP.ArrayData(1) + 0.00001, swCharP.ArrayData(2))
                            newLine1.GetDimension.Name = "L"
                            newLine1 = Nothing
                            oModelDoc.ClearSelection2(True)
                            sgSegment2.Select2(False, Nothing)
                            sgSegment3.Select2(True, Nothing)
                            newLine1 = oModelDoc.AddDimension2((swCharP.ArrayData(0) + swCharP1.ArrayData(0)) / 2, swCharP.ArrayData(1) + 0.00001, swCharP.ArrayData(2))
                            newLine1.GetDimension.Name = "W"
                            newLine1 = Nothing
                        Catch ex As Exception

                        End Try
                    End If
                    oModelDoc.ClearSelection2(True)
                    ' A corner is filleted only when neither of its two lines lies on a reference
                    ' edge's line. For example, with d2 = 0 the flag bNotSeg1 is True, so the two
                    ' corners on sgSegment2 stay sharp and only the corners 4–3 and 3–5 get the
                    ' radius.
                    If rCorner > 0 Then

                        oModelDoc.ClearSelection2(True)
                        If bNotSeg1 = False And bNotSeg3 = False Then

                            sgSegment2.Select2(False, Nothing)
                            sgSegment4.Select2(True, 1)
                            oModelDoc.SketchManager.CreateFillet(rCorner, 1)
                        End If
                        oModelDoc.ClearSelection2(True)
                        If bNotSeg3 = False And bNotSeg2 = False Then
                            sgSegment4.Select2(False, Nothing)
                            sgSegment3.Select2(True, 1)
                            oModelDoc.SketchManager.CreateFillet(rCorner, 1)
                        End If

                        oModelDoc.ClearSelection2(True)
                        If bNotSeg2 = False And bNotSeg4 = False Then
                            sgSegment3.Select2(False, Nothing)
                            sgSegment5.Select2(True, 1)
                            oModelDoc.SketchManager.CreateFillet(rCorner, 1)
                        End If
                        oModelDoc.ClearSelection2(True)
                        If bNotSeg4 = False And bNotSeg1 = False Then
                            sgSegment5.Select2(False, Nothing)
                            sgSegment2.Select2(True, 1)
                            oModelDoc.SketchManager.CreateFillet(rCorner, 1)
                        End If

                        oModelDoc.ClearSelection2(True)
                    End If
                    ' Closes the sketch so that it can be checked and used by the cut.
                    oModelDoc.InsertSketch2(True)
                    Dim ilSketch As Integer, inError As Integer
                    ' A non-zero result means the sketch cannot be used for the feature. The state
                    ' is restored and no cut is made.
                    If swSketch.CheckFeatureUse(11, ilSketch, inError) <> 0 Then
                        MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
                        oModelDoc.UnLock()
                        oModelDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                        oModelDoc.SetAddToDB(False)
                        oModelDoc.SetDisplayWhenAdded(True)
                        oModelDoc.FeatureManager.EnableFeatureTree = True
                        oModelDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelDoc.EditRebuild3()
                        oModelDoc.ActiveView.EnableGraphicsUpdate = True
                        oModelDoc.Extension.FinishRecordingUndoObject(Me.Text)
                        Return Nothing
                    End If

                    Dim swCutEndCondCondition As SolidWorks.Interop.swconst.swEndConditions_e
                    'Creating Cutout
                    If IsThrough = True Then
                        swCutEndCondCondition = SolidWorks.Interop.swconst.swEndConditions_e.swEndCondThroughAll
                    Else
                        swCutEndCondCondition = SolidWorks.Interop.swconst.swEndConditions_e.swEndCondBlind
                    End If
                    ' Allows the cut to be created even if it fails to rebuild; the setting is
                    ' switched back straight after FeatureCut.
                    Me.SWApplication.AllowFailedFeatureCreation(True)
                    oModelDoc.ClearSelection2(True)
                    ' The sketch is selected by name because FeatureCut works on the current
                    ' selection.
                    oModelDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    ' Single-ended cut using the chosen end condition. Both depth arguments
                    ' receive dDepth; with through-all the end condition decides the extent rather
                    ' than this depth.
                    swFeature = oModelDoc.FeatureManager.FeatureCut(True, False, False, swCutEndCondCondition, 0, dDepth, dDepth, False, False, False, False, 1.74532925199433E-02, 1.74532925199433E-02, False, False, False, False, False, True, True)
                    Me.SWApplication.AllowFailedFeatureCreation(False)
                    If Not swFeature Is Nothing Then

                        Try
                            ' Only a blind cut has a depth dimension worth renaming; it is named
                            ' ExtDepth so that it can be found later.
                            If Not IsThrough Then
                                Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension = swFeature.GetFirstDisplayDimension
                                'we are committing the feature that we want to make In the Smart Component no fixed Depth so Depth always with new Name  
                                swDispDim.GetDimension.Name = "ExtDepth"
                            End If
                        Catch ex As Exception

                        End Try

                        Dim objx As Double() = New Double(8) {}
                        objx(0) = 192
                        objx(1) = 192
                        objx(2) = 192
                        objx(3) = 1
                        objx(4) = 1
                        objx(5) = 1
                        objx(6) = 1
                        objx(7) = 1
                        objx(8) = 1
                        ' Applies the appearance values in objx to the new feature in all
                        ' configurations.
                        swFeature.SetMaterialPropertyValues2(objx, SolidWorks.Interop.swconst.swInConfigurationOpts_e.swAllConfiguration, "")
                        Try
                            Dim VesproAttName As String

                            VesproAttName = "VEST_Cutout"
                            ' Gives the feature a uniquely named attribute that carries a new
                            ' identifier; failures here do not undo the cut.
                            CreateAttribute(swFeature, VesproAttName)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Catch ex As Exception

            ' After an exception the restore steps below still run, so the document is unlocked
            ' and the undo record is closed.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        oModelDoc.UnLock()
        oModelDoc.SetAddToDB(False)
        oModelDoc.SetDisplayWhenAdded(True)
        oModelDoc.FeatureManager.EnableFeatureTree = True
        oModelDoc.FeatureManager.EnableFeatureTreeWindow = True
        oModelDoc.EditRebuild3()
        oModelDoc.ActiveView.EnableGraphicsUpdate = True
        oModelDoc.Extension.FinishRecordingUndoObject(Me.Text)

        ' Nothing when validation failed, the sketch was refused or FeatureCut produced no
        ' feature.
        Return swFeature
    End Function


    ''' <summary>
    ''' Infers the reference edges from the current frame. Only edges whose line passes through the
    ''' frame origin are considered; one parallel to X becomes SelectedEdge1 and one parallel to Y
    ''' becomes SelectedEdge2. A later match overwrites an earlier one. With no qualifying edge the
    ''' fields keep their previous values, and when the face returns no edges at all both are
    ''' cleared.
    ''' </summary>
    Private Sub DecideEdgefromCoordinateSystem()


        Dim edges As Object = SelectedFace.GetEdges
        If edges Is Nothing Then
            SelectedEdge1 = Nothing
            SelectedEdge2 = Nothing
            Exit Sub
        End If

        Dim pDataA(2) As Double
        Dim varParams As Object
        Dim swSEP As SolidWorks.Interop.sldworks.MathPoint
        Dim swEEP As SolidWorks.Interop.sldworks.MathPoint
        Dim XDirection As SolidWorks.Interop.sldworks.MathVector
        Dim swMUtil As SolidWorks.Interop.sldworks.MathUtility = SWApplication.GetMathUtility
        For Ctr As Integer = LBound(edges) To UBound(edges)
            Dim swEdge As SolidWorks.Interop.sldworks.Edge = edges(Ctr)
            pDataA = Nothing
            varParams = swEdge.GetCurveParams2
            pDataA = New Double(2) {}
            pDataA(0) = varParams(0)
            pDataA(1) = varParams(1)
            pDataA(2) = varParams(2)
            swSEP = swMUtil.CreatePoint(pDataA)
            pDataA = Nothing
            pDataA = New Double(2) {}
            pDataA(0) = varParams(3)
            pDataA(1) = varParams(4)
            pDataA(2) = varParams(5)
            swEEP = swMUtil.CreatePoint(pDataA)
            pDataA = Nothing
            varParams = Nothing

            XDirection = swEEP.Subtract(swSEP)
            ' GoTo jmp1 skips the edge and continues with the next one.
            If XDirection Is Nothing Then GoTo jmp1
            ' Edges whose start and end points coincide, such as a full circle, give a zero vector
            ' and are skipped.
            If Math.Round(XDirection.GetLength(), 6) = 0 Then GoTo jmp1
            If IsPointLiesOnLine(swSEP, swEEP, Me.oCoordinateSystem.Origin) = False Then GoTo jmp1
            If Math.Round(oCoordinateSystem.XAxis.Cross(XDirection).GetLength, 5) = 0 Then
                SelectedEdge1 = swEdge
            ElseIf Math.Round(oCoordinateSystem.YAxis.Cross(XDirection).GetLength, 5) = 0 Then
                SelectedEdge2 = swEdge
            End If
jmp1:
            swEdge = Nothing
        Next


    End Sub

    ''' <summary>
    ''' Perpendicular distance from oPoint to the line through OriginP and the tip of oVect, using
    ''' Heron's formula: area = sqrt(p(p-a)(p-b)(p-c)) and height = 2 × area / a. For example, the
    ''' line through (0,0,0) and (1,0,0) and the point (0,2,0) give a = 1, b = 2, c ≈ 2.236, p ≈
    ''' 2.618, an area of 1 and a distance of 2. Collinear input, including a = 0, returns 0 at the
    ''' first check.
    ''' </summary>
    Private Function DistanceBetweenVectorandPoint(ByVal OriginP As SolidWorks.Interop.sldworks.MathPoint, ByVal oVect As SolidWorks.Interop.sldworks.MathVector, ByVal oPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal swMathU As SolidWorks.Interop.sldworks.MathUtility) As Double
        If IsPointLiesOnLine(OriginP, oVect.ConvertToPoint, oPoint) = True Then Return 0
        Dim a As Double = Math.Abs(oVect.ConvertToPoint.Subtract(OriginP).GetLength)
        Dim b As Double = Math.Abs(oPoint.Subtract(OriginP).GetLength)
        Dim c As Double = Math.Abs(oPoint.Subtract(oVect.ConvertToPoint).GetLength)
        Dim p As Double = (a + b + c) / 2
        If p = 0 Then Return 0
        Dim PTMI As Double = Math.Abs(p * (p - a) * (p - b) * (p - c))
        If PTMI <= 0 Then Return 0
        Dim ST As Double = Math.Sqrt(PTMI)
        If ST = 0 Then Return 0
        Return (2 * ST) / a
    End Function
    'Find Intersection point of two segments
    Private Function LineToLineIntersectionPoint(ByVal Line1SP As SolidWorks.Interop.sldworks.MathPoint, ByVal Line1EP As SolidWorks.Interop.sldworks.MathPoint, ByVal Line2SP As SolidWorks.Interop.sldworks.MathPoint, ByVal Line2EP As SolidWorks.Interop.sldworks.MathPoint, ByVal swMathU As SolidWorks.Interop.sldworks.MathUtility) As SolidWorks.Interop.sldworks.MathPoint

        Dim d1 As SolidWorks.Interop.sldworks.MathVector
        Dim d2 As SolidWorks.Interop.sldworks.MathVector
        d1 = Line1EP.Subtract(Line1SP)
        d2 = Line2EP.Subtract(Line2SP)

        Try
            Dim alpha As Double = Line2SP.Subtract(Line1SP).Cross(d2).GetLength / d1.Cross(d2).GetLength
            Return Line1SP.AddVector(d1.Scale(alpha))

        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Treats the point as on the line when the vectors from it to both line points have a cross
    ''' product below 1e-8, which is twice the triangle's area. Any exception gives False.
    ''' </summary>
    Private Function IsPointLiesOnLine(ByVal LineP1 As SolidWorks.Interop.sldworks.MathPoint, ByVal LineP2 As SolidWorks.Interop.sldworks.MathPoint, ByVal PointtoCheck As SolidWorks.Interop.sldworks.MathPoint) As Boolean

        Dim bRet As Boolean = False
        Try
            Dim vect1 As SolidWorks.Interop.sldworks.MathVector = LineP1.Subtract(PointtoCheck)
            Dim vect2 As SolidWorks.Interop.sldworks.MathVector = LineP2.Subtract(PointtoCheck)
            If Math.Abs(vect1.Cross(vect2).GetLength) < 0.00000001 Then
                bRet = True ' Lies on line
            Else
                bRet = False ' Does not lie on line
            End If
        Catch ex As Exception

        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Plain Euclidean distance. When either point is Nothing the function ends without a Return,
    ''' so it yields 0, the Double default.
    ''' </summary>
    Private Function DistanceBetweenPoints(ByVal oPt1 As SolidWorks.Interop.sldworks.MathPoint, ByVal oPt2 As SolidWorks.Interop.sldworks.MathPoint) As Double
        If Not oPt1 Is Nothing And Not oPt2 Is Nothing Then
            Return ((((oPt1.ArrayData(0) - oPt2.ArrayData(0)) ^ 2) + ((oPt1.ArrayData(1) - oPt2.ArrayData(1)) ^ 2) + ((oPt1.ArrayData(2) - oPt2.ArrayData(2)) ^ 2)) ^ 0.5)
        End If
    End Function

    ''' <summary>
    ''' The singleton slot is cleared in its own Try first, so GetInstance can open a new dialog
    ''' even if the cleanup below fails. Cleanup hides the preview and the frame's graphics. It also
    ''' clears the Shared resManager, so the next dialog's constructor creates a new one unless
    ''' SetResourceManager is called again.
    ''' </summary>
    Private Sub frmCreateCutout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            myInstance = Nothing
        Catch ex As Exception

        End Try

        Try
            DeletePreviewBody()
            oCoordinateSystem.CleanUP()
            oCoordinateSystem = Nothing
            oUtil = Nothing
            SWApplication = Nothing
            objPartDoc = Nothing
            oModelDoc = Nothing
            SelectedFace = Nothing
            SelectedEdge1 = Nothing
            SelectedEdge2 = Nothing
            swSelMgr = Nothing
            PreviewBody = Nothing
            resManager = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' KeyDown records the key and whether Shift was up; KeyPress then acts on it.
    ''' </summary>
    Private Sub frmCreateCutout_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = (Not e.Shift)
    End Sub
    Private Sub frmCreateCutout_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter presses OK, Tab moves focus forward or, with Shift, backward, and Escape presses
        ' Cancel. Each is marked handled so that the key goes no further.
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            btnOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            btnCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Places the dialog and restores the last-used shape and extent. Setting Checked raises the
    ''' CheckedChanged handlers, which update the partner controls and the radius and depth fields.
    ''' </summary>
    Private Sub frmCreateCutout_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        SetDialogPosition(Me, SWApplication, False, False)

        If My.Settings.CutoutRectOptRounded Then
            chkRectRounded.Checked = True
        Else
            chkRect.Checked = True
        End If
        If My.Settings.CutoutExtentThrough Then
            rdThrough.Checked = True
        Else
            rdDist.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Runs the face pick, the frame rebuild, the triad display and the preview in one sequence.
    ''' </summary>
    Private Sub TestPreview()
        ProcessFaceSelection()
        Dim edge As Object = SelectedFace.GetEdges
        UpdateCoordinateSystem(SelectedFace, SWApplication.GetMathUtility, True)

        oCoordinateSystem.showTriad()
        CreatePreview()

    End Sub
    ''' <summary>
    ''' Validates in a fixed order and stops at the first problem, focusing the faulty field. The
    ''' order is: face, edges, both distances filled in, positive length and width, positive radius
    ''' when rounded, positive depth when blind, then the start-point check.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If SelectedFace Is Nothing Then
            MsgBox(resManager.GetString("SelectAFaceToCreateCutout"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' A single picked edge is not enough, so both are dropped and the feature falls back to
        ' the frame or to edges inferred from it.
        If SelectedEdge1 Is Nothing Or SelectedEdge2 Is Nothing Then
            SelectedEdge1 = Nothing
            SelectedEdge2 = Nothing
        Else
            If CheckSelectedEdges(True) = False Then Exit Sub
        End If


        If txtDist2.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("EnterAValidValueForDistance"), MsgBoxStyle.Information, "MDTools")
            txtDist2.Focus()
            Exit Sub
        ElseIf txtDist1.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("EnterAValidValueForDistance"), MsgBoxStyle.Information, "MDTools")
            txtDist1.Focus()
            Exit Sub
        ElseIf EvaluateToDouble(txtLength.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("EnterAValidValueFor") & " " & lblCutoutParam1.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtLength.Focus()
            Exit Sub
        ElseIf EvaluateToDouble(txtWidth.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("EnterAValidValueFor") & " " & lblCutoutParam2.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtWidth.Focus()
            Exit Sub
        ElseIf EvaluateToDouble(txtRadius.Text.Trim) <= 0 And chkRectRounded.Checked Then
            MsgBox(resManager.GetString("EnterAValidValueFor") & " " & lblRadius.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtRadius.Focus()
            Exit Sub
        ElseIf EvaluateToDouble(txtDistanceCut.Text.Trim) <= 0 And rdDist.Checked Then
            MsgBox(resManager.GetString("EnterAValidValueFor") & " " & rdDist.Text & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtDistanceCut.Focus()
            Exit Sub
        End If

        Dim tmpDist1 As Double = EvaluateToDouble(txtDist1.Text.Trim)
        Dim tmpDist2 As Double = EvaluateToDouble(txtDist2.Text.Trim)
        Dim tmpLen As Double = EvaluateToDouble(txtLength.Text.Trim)
        Dim tmpWid As Double = EvaluateToDouble(txtWidth.Text.Trim)
        Dim tmpDepth As Double = EvaluateToDouble(txtDistanceCut.Text.Trim)
        Dim tmpRad As Double
        ' The square-corner option forces a radius of 0, which skips the fillet step in
        ' CreateCutoutFeature.
        If chkRect.Checked Then
            tmpRad = 0
        Else
            tmpRad = EvaluateToDouble(txtRadius.Text.Trim)
        End If
        Dim swReferenceEdge1 As SolidWorks.Interop.sldworks.Edge = SelectedEdge1
        Dim swReferenceEdge2 As SolidWorks.Interop.sldworks.Edge = SelectedEdge2

        ' Refuses offsets that reach or pass the end of a reference edge.
        If CheckForStartPoint() = False Then
            MsgBox(resManager.GetString("FeatureIsOutsideTheManifold"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' Detaches the selection handler, so the selections made while the feature is built do not
        ' re-enter the face and edge handling.
        objPartDoc = Nothing

        CreateCutoutFeature(SelectedFace, swReferenceEdge1, swReferenceEdge2, tmpDist1, tmpDist2, tmpLen, tmpWid, tmpDepth, tmpRad, rdThrough.Checked)

        ' The options are saved whatever CreateCutoutFeature returns.
        My.Settings.CutoutRectOptRounded = chkRectRounded.Checked
        My.Settings.CutoutExtentThrough = rdThrough.Checked

        Try
            ' Asks a named add-in object to activate its browser through a late-bound call; any
            ' failure is ignored.
            SWApplication.GetAddInObject("VESTMDTools985.SwAddin").ActivateBrowser()
        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False when an offset is not shorter than its reference edge. Missing edges are first
    ''' inferred from the frame. Each edge's length comes from its curve between parameters 6 and 7
    ''' of GetCurveParams2. For example, a 0.05 edge with dist1 = 0.05 fails, because 0.05 &gt;=
    ''' 0.05. The result is True when the edges cannot be found.
    ''' </summary>
    Private Function CheckForStartPoint() As Boolean
        Dim retVal As Boolean = True
        If SelectedEdge1 Is Nothing Or SelectedEdge2 Is Nothing Then DecideEdgefromCoordinateSystem()
        If Not SelectedEdge1 Is Nothing And Not SelectedEdge2 Is Nothing Then
            Dim tmpDist1 As Double = EvaluateToDouble(txtDist1.Text.Trim)
            Dim tmpDist2 As Double = EvaluateToDouble(txtDist2.Text.Trim)
            tmpDist1 = oUtil.ChangeValueInInternalUnit(tmpDist1, LengthUnit)
            tmpDist2 = oUtil.ChangeValueInInternalUnit(tmpDist2, LengthUnit)
            Dim sgCurve1 As SolidWorks.Interop.sldworks.Curve = SelectedEdge1.GetCurve
            Dim VarParams As Object = SelectedEdge1.GetCurveParams2
            If Math.Abs(tmpDist1) >= Math.Abs(sgCurve1.GetLength(VarParams(6), VarParams(7))) Then
                retVal = False
            Else
                sgCurve1 = SelectedEdge2.GetCurve
                VarParams = SelectedEdge2.GetCurveParams2
                If Math.Abs(tmpDist2) >= Math.Abs(sgCurve1.GetLength(VarParams(6), VarParams(7))) Then
                    retVal = False
                End If
            End If

        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Temporary bodies are hidden through the document and other bodies with HideBody. Clearing
    ''' the reference makes repeated calls harmless.
    ''' </summary>
    Private Sub DeletePreviewBody()
        If Not PreviewBody Is Nothing Then
            If PreviewBody.IsTemporaryBody Then
                PreviewBody.Hide(oModelDoc)
            Else
                PreviewBody.HideBody(True)
            End If
            PreviewBody = Nothing
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Attaches an attribute carrying a new GUID to the feature. The name is the base name plus -1,
    ''' -2 and so on, taking the first one IsNameUsed does not report; for example, with -1 and -2
    ''' taken it becomes -3. Attname is ByRef, so the caller's variable receives the final name.
    ''' </summary>
    Private Sub CreateAttribute(ByRef swFeature As SolidWorks.Interop.sldworks.Feature, ByRef Attname As String)
        Dim schemaAry(6) As String
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef = SWApplication.DefineAttribute("MDToolsNonRectFeatureAttributes")
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute

        Dim i As Short = 1
        Dim strAttname As String = Attname & "-" & i
        i = i + 1

        Do While oModelDoc.FeatureManager.IsNameUsed(1, strAttname)
            strAttname = Attname & "-" & i
            i = i + 1
        Loop
        Attname = strAttname

        ' An instance created before the definition is registered is deleted. Then the FeatureID
        ' string parameter is added, the definition is registered and a fresh instance is created.
        swAtt = swAttDef.CreateInstance5(oModelDoc, swFeature, Attname, 1, SolidWorks.Interop.swconst.swInConfigurationOpts_e.swThisConfiguration)

        If Not swAtt Is Nothing Then
            swAtt.Delete(True)
        End If

        swAttDef.AddParameter("FeatureID", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)

        swAttDef.Register()

        swAtt = swAttDef.CreateInstance5(oModelDoc, swFeature, Attname, 1, SolidWorks.Interop.swconst.swInConfigurationOpts_e.swThisConfiguration)
        ' Each cut gets a new GUID in FeatureID, set for all configurations.
        CType(swAtt.GetParameter("FeatureID"), SolidWorks.Interop.sldworks.Parameter).SetStringValue2(System.Guid.NewGuid.ToString, SolidWorks.Interop.swconst.swInConfigurationOpts_e.swAllConfiguration, "")
    End Sub

#Region " Face Selection "
    ''' <summary>
    ''' Accepts the last selected object as a reference edge. A face must already be chosen, and the
    ''' edge must be straight and border that face. When both edges are then valid, the frame is
    ''' rebuilt from them and the triad is shown. The result is True once the edge is stored, even
    ''' if the other edge is still missing. A last selection that is not an edge returns False
    ''' without a message.
    ''' </summary>
    Private Function ProcessEdgeSelection(ByVal IsFirstReference As Boolean) As Boolean
        Dim ret = False
        Try

            If SelectedFace Is Nothing Then
                MsgBox(resManager.GetString("SelectAPlanarFace"), MsgBoxStyle.Information, "MDTools")
            Else
                If swSelMgr.GetSelectedObjectCount() > 0 Then

                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = SolidWorks.Interop.swconst.swSelectType_e.swSelEDGES Then
                        Dim ptrEdge As SolidWorks.Interop.sldworks.Edge = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        If CType(ptrEdge.GetCurve, SolidWorks.Interop.sldworks.Curve).IsLine Then

                            Dim AdjacentFaces As Object = ptrEdge.GetTwoAdjacentFaces2
                            Dim swFace1 As SolidWorks.Interop.sldworks.Face2 = AdjacentFaces(0)
                            Dim swFace2 As SolidWorks.Interop.sldworks.Face2 = AdjacentFaces(1)

                            ' One of the edge's two adjacent faces must be the chosen face, so
                            ' that only an edge of that face can become a reference.
                            If swFace1.IsSame(SelectedFace) Or swFace2.IsSame(SelectedFace) Then
                                If IsFirstReference = True Then
                                    SelectedEdge1 = ptrEdge
                                    If CheckSelectedEdges(False) Then
                                        UpdateCoordinateSystem(SelectedFace, SWApplication.GetMathUtility, True)
                                        oCoordinateSystem.showTriad()
                                    End If
                                Else
                                    SelectedEdge2 = ptrEdge
                                    If CheckSelectedEdges(False) Then
                                        UpdateCoordinateSystem(SelectedFace, SWApplication.GetMathUtility, True)
                                        oCoordinateSystem.showTriad()
                                    End If
                                End If
                                ret = True
                            Else
                                MsgBox(resManager.GetString("SelectAValidLinearEdge"), MsgBoxStyle.Information, "MDTools")
                            End If
                        Else
                            MsgBox(resManager.GetString("SelectALinearEdge"), MsgBoxStyle.Information, "MDTools")
                        End If
                    End If
                    ' The selection is cleared whenever something was selected, so the next pick
                    ' is judged on its own.
                    CObj(objPartDoc).ClearSelection2(True)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Takes the last selected object as the face of the cutout. It must be planar. The reference
    ''' edges are reset, the frame is built from the face and shown, and the edge and distance
    ''' controls are enabled.
    ''' </summary>
    Private Function ProcessFaceSelection() As Boolean
        Dim ret = False
        Try
            If swSelMgr.GetSelectedObjectCount() > 0 Then
                ' A last selection that is not a face is ignored without a message, but the
                ' selection is still cleared below.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES Then
                    Dim ptrFace As SolidWorks.Interop.sldworks.Face2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    If ptrFace.GetSurface.IsPlane Then
                        SelectedFace = ptrFace
                        SelectedEdge1 = Nothing
                        SelectedEdge2 = Nothing
                        UpdateCoordinateSystem(SelectedFace, SWApplication.GetMathUtility, True)
                        oCoordinateSystem.showTriad()
                        ' Edge and offset controls become usable only once a face exists, because
                        ' edges are checked against it.
                        chkDir1.Enabled = True : chkDir2.Enabled = True : lblDir1R.Enabled = True : lblDir2R.Enabled = True
                        txtDist1.Enabled = True : txtDist2.Enabled = True : lblDist1.Enabled = True : lblDist2.Enabled = True
                        ret = True
                    Else
                        MsgBox(resManager.GetString("SelectAPlanarFace"), MsgBoxStyle.Information, "MDTools")
                    End If
                End If
                CObj(objPartDoc).ClearSelection2(True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Rebuilds the frame from the face and, when asked and both edges are set, replaces the origin
    ''' and the X and Y axes with the edge corner and edge directions. A named face side gives a
    ''' named frame; otherwise the frame comes from the face geometry. On a non-perpendicular edge
    ''' pair it reports and exits, leaving the frame built from the face.
    ''' </summary>
    Private Sub UpdateCoordinateSystem(ByVal swFace As SolidWorks.Interop.sldworks.Face2, ByVal swMUtil As SolidWorks.Interop.sldworks.MathUtility, Optional ByVal ProcessSelectedEdges As Boolean = True)

        If Not swFace Is Nothing Then

            'Find the actual side because in some cacities it happens that top and bottom faces are interchanges.
            Dim FaceName As String = RalvaTia.CommonFunctions.DecideActualFaceSide(swFace)

            'Update the ccordinate system with the face selected
            If FaceName <> "" Then 'Face
                oCoordinateSystem.GetCoordinateSystemFromFaceName(FaceName, RalvaTia.MManifoldResize.GetNearestPointOnFace(swMUtil, swFace, 0, 0, 0))
            Else
                oCoordinateSystem.GetCoordinateSystemFromFace(swFace, Nothing, True)
            End If
            ' Z is taken straight from the face normal so that the frame matches the face
            ' orientation.
            oCoordinateSystem.ZAxis = (swMUtil.CreateVector(swFace.Normal)) 'Setting the normal possition of the face ZAxis in the co-ordinate system for proper readings.
            Me.CurrentFaceDefaultXAxis = oCoordinateSystem.XAxis
            Me.CurrentFaceDefaultYAxis = oCoordinateSystem.YAxis

            oCoordinateSystem.DoNotShow(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocSKETCH)

            'If default then find out correct reference, and share again
            If ProcessSelectedEdges = True Then
                If Not Me.SelectedEdge1 Is Nothing And Not Me.SelectedEdge2 Is Nothing Then
                    Dim tmpArr(2) As Double
                    tmpArr = Nothing
                    Dim varParams As Object = Me.SelectedEdge1.GetCurveParams2
                    tmpArr = New Double(2) {}
                    tmpArr(0) = varParams(0)
                    tmpArr(1) = varParams(1)
                    tmpArr(2) = varParams(2)
                    Dim swMP1 As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(tmpArr)

                    tmpArr = Nothing
                    tmpArr = New Double(2) {}
                    tmpArr(0) = varParams(3)
                    tmpArr(1) = varParams(4)
                    tmpArr(2) = varParams(5)

                    Dim swMP2 As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(tmpArr)
                    tmpArr = Nothing
                    varParams = Nothing

                    Dim swMV1 As SolidWorks.Interop.sldworks.MathVector = swMP2.Subtract(swMP1)

                    varParams = Nothing
                    varParams = Me.SelectedEdge2.GetCurveParams2
                    tmpArr = New Double(2) {}
                    tmpArr(0) = varParams(0)
                    tmpArr(1) = varParams(1)
                    tmpArr(2) = varParams(2)

                    Dim swMP3 As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(tmpArr)
                    tmpArr = Nothing
                    tmpArr = New Double(2) {}
                    tmpArr(0) = varParams(3)
                    tmpArr(1) = varParams(4)
                    tmpArr(2) = varParams(5)

                    Dim swMP4 As SolidWorks.Interop.sldworks.MathPoint = swMUtil.CreatePoint(tmpArr)
                    tmpArr = Nothing
                    varParams = Nothing
                    Dim swMV2 As SolidWorks.Interop.sldworks.MathVector = swMP4.Subtract(swMP3)

                    swMV1 = swMV1.Normalise
                    swMV2 = swMV2.Normalise

                    ' Same 5-decimal perpendicularity test, corner intersection and axis
                    ' orientation as in CreatePreviewForCutout.
                    If Math.Round(swMV1.Dot(swMV2), 5) <> 0 Then
                        'Two edges are not perp to each other
                        MsgBox(resManager.GetString("SelectTwoValidReferences"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If

                    'find out intersection point
                    Dim IPPoint As SolidWorks.Interop.sldworks.MathPoint = LineToLineIntersectionPoint(swMP1, swMP2, swMP3, swMP4, swMUtil)
                    If IPPoint Is Nothing Then
                        'Two edges are not perp to each other
                        MsgBox(resManager.GetString("SelectTwoValidReferences"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If

                    If DistanceBetweenPoints(IPPoint, swMP1) > DistanceBetweenPoints(IPPoint, swMP2) Then
                        swMV1 = swMV1.Scale(-1)
                    End If
                    If DistanceBetweenPoints(IPPoint, swMP3) > DistanceBetweenPoints(IPPoint, swMP4) Then
                        swMV2 = swMV2.Scale(-1)
                    End If
                    Me.oCoordinateSystem.Origin = IPPoint
                    Me.oCoordinateSystem.XAxis = swMV1
                    Me.oCoordinateSystem.YAxis = swMV2
                End If
            End If

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Which pick toggle is checked decides how a new selection is read. On success that toggle is
    ''' unchecked, which resets the selection filters through its handler, and the preview is
    ''' rebuilt. The handler returns the default 0.
    ''' </summary>
    Private Function objPartDoc_NewSelectionNotify() As Integer Handles objPartDoc.NewSelectionNotify
        If chkSelectFace.Checked = True Then
            If ProcessFaceSelection() = True Then chkSelectFace.Checked = False : CreatePreview()
        ElseIf chkDir1.Checked = True Then
            If ProcessEdgeSelection(True) = True Then chkDir1.Checked = False : CreatePreview()

        ElseIf chkDir2.Checked = True Then
            If ProcessEdgeSelection(False) = True Then chkDir2.Checked = False : CreatePreview()
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the preview when a face exists, length and width are positive, and the depth is
    ''' non-negative or the cut is through. The text is passed in the document unit and converted
    ''' inside. For a through cut the depth is passed as 0 because the preview computes it. The
    ''' DoEvents calls around the build let pending messages run first and afterwards.
    ''' </summary>
    Private Sub CreatePreview()
        If Not SelectedFace Is Nothing Then
            If EvaluateToDouble(txtLength.Text) > 0 And EvaluateToDouble(txtWidth.Text) > 0 And (EvaluateToDouble(txtDistanceCut.Text) >= 0 Or rdThrough.Checked) Then
                Application.DoEvents()
                Application.DoEvents()
                PreviewBody = CreatePreviewForCutout(SelectedFace, SelectedEdge1, SelectedEdge2, EvaluateToDouble(txtDist1.Text), EvaluateToDouble(txtDist2.Text), EvaluateToDouble(txtLength.Text), EvaluateToDouble(txtWidth.Text), IIf(rdThrough.Checked, 0, EvaluateToDouble(txtDistanceCut.Text)))
                Application.DoEvents()
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The toggles are mutually exclusive. The other two are cleared before the filters are set,
    ''' because clearing a checked toggle runs its handler and resets the filters; done the other
    ''' way round, that reset would remove the new face filter.
    ''' </summary>
    Private Sub chkSelectFace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectFace.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSelectFace)
        If chkSelectFace.Checked = True Then
            chkDir1.Checked = False
            chkDir2.Checked = False
            SetFaceSelectionFilters(SWApplication, False)
            oModelDoc.SetPickMode()
        Else
            ResetSelectionFilters(SWApplication)
        End If
    End Sub

    Private Sub chkDir1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDir1.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkDir1)
        If chkDir1.Checked = True Then
            chkSelectFace.Checked = False
            chkDir2.Checked = False
            SetEdgeSelectionFilters(SWApplication)
            oModelDoc.SetPickMode()
        Else
            ResetSelectionFilters(SWApplication)
        End If
    End Sub

    Private Sub chkDir2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDir2.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkDir2)
        If chkDir2.Checked = True Then
            chkSelectFace.Checked = False
            chkDir1.Checked = False
            SetEdgeSelectionFilters(SWApplication)
            oModelDoc.SetPickMode()
        Else
            ResetSelectionFilters(SWApplication)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets a typed value replace the old one.
    ''' </summary>
    Private Sub txtDist1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1.Enter
        sender.Select(0, Len(sender.Text))
    End Sub
    ''' <summary>
    ''' Each numeric field passes its key presses through the shared numeric filter.
    ''' </summary>
    Private Sub txtDist1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDist1.KeyPress
        ProcessTextBoxForNumericValue(sender, e, False)
    End Sub
    ''' <summary>
    ''' Every offset, size or depth edit rebuilds the preview straight away.
    ''' </summary>
    Private Sub txtDist1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist1.TextChanged
        CreatePreview()
    End Sub

    Private Sub txtDist2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2.Enter
        sender.Select(0, Len(sender.Text))
    End Sub
    Private Sub txtDist2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDist2.KeyPress
        ProcessTextBoxForNumericValue(sender, e, False)
    End Sub
    Private Sub txtDist2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist2.TextChanged
        CreatePreview()
    End Sub

    Private Sub txtLength_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLength.Enter
        sender.Select(0, Len(sender.Text))
    End Sub
    Private Sub txtLength_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLength.KeyPress
        ProcessTextBoxForNumericValue(sender, e, False)
    End Sub
    Private Sub txtLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLength.TextChanged
        CreatePreview()
    End Sub

    Private Sub txtWidth_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidth.Enter
        sender.Select(0, Len(sender.Text))
    End Sub
    Private Sub txtWidth_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWidth.KeyPress
        ProcessTextBoxForNumericValue(sender, e, False)
    End Sub
    Private Sub txtWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWidth.TextChanged
        CreatePreview()
    End Sub

    Private Sub txtRadius_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRadius.Enter
        sender.Select(0, Len(sender.Text))
    End Sub
    Private Sub txtRadius_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRadius.KeyPress
        ProcessTextBoxForNumericValue(sender, e, False)
    End Sub
    ''' <summary>
    ''' The preview box does not use the radius, so this handler does not rebuild it.
    ''' </summary>
    Private Sub txtRadius_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRadius.TextChanged
    End Sub

    Private Sub txtDistanceCut_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDistanceCut.Enter
        sender.Select(0, Len(sender.Text))
    End Sub
    Private Sub txtDistanceCut_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDistanceCut.KeyPress
        ProcessTextBoxForNumericValue(sender, e, False)
    End Sub
    Private Sub txtDistanceCut_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDistanceCut.TextChanged
        CreatePreview()
    End Sub

    ''' <summary>
    ''' The extent choice changes how the preview depth is found, so the box is rebuilt.
    ''' </summary>
    Private Sub rdThrough_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdThrough.CheckedChanged

        CreatePreview()
    End Sub
    ''' <summary>
    ''' Checks that both edges are set, are straight and border SelectedFace, reporting the first
    ''' failure only when ShowMsg is True. It does not test whether the edges are perpendicular;
    ''' UpdateCoordinateSystem and the two geometry builders do that.
    ''' </summary>
    Private Function CheckSelectedEdges(Optional ByVal ShowMsg As Boolean = True) As Boolean

        If SelectedEdge1 Is Nothing Or SelectedEdge2 Is Nothing Then
            If ShowMsg Then
                MsgBox(resManager.GetString("SelectReferenceEdges"), MsgBoxStyle.Information, "MDTools")
            End If
            Return False
        Else
            If CType(SelectedEdge1.GetCurve, SolidWorks.Interop.sldworks.Curve).IsLine Then
                Dim AdjacentFaces As Object = SelectedEdge1.GetTwoAdjacentFaces2
                Dim swFace1 As SolidWorks.Interop.sldworks.Face2 = AdjacentFaces(0)
                Dim swFace2 As SolidWorks.Interop.sldworks.Face2 = AdjacentFaces(1)

                If Not (swFace1.IsSame(SelectedFace) Or swFace2.IsSame(SelectedFace)) Then
                    If ShowMsg Then
                        MsgBox(resManager.GetString("SelectAValidLinearEdgeAsReference1"), MsgBoxStyle.Information, "MDTools")
                    End If
                    Return False

                End If
            Else
                If ShowMsg Then
                    MsgBox(resManager.GetString("SelectALinearEdgeAsReference1"), MsgBoxStyle.Information, "MDTools")
                End If
                Return False
            End If

            If CType(SelectedEdge2.GetCurve, SolidWorks.Interop.sldworks.Curve).IsLine Then


                Dim AdjacentFaces As Object = SelectedEdge2.GetTwoAdjacentFaces2
                Dim swFace1 As SolidWorks.Interop.sldworks.Face2 = AdjacentFaces(0)
                Dim swFace2 As SolidWorks.Interop.sldworks.Face2 = AdjacentFaces(1)

                If Not (swFace1.IsSame(SelectedFace) Or swFace2.IsSame(SelectedFace)) Then
                    If ShowMsg Then
                        MsgBox(resManager.GetString("SelectAValidLinearEdgeAsReference2"), MsgBoxStyle.Information, "MDTools")
                    End If
                    Return False

                End If
            Else
                If ShowMsg Then
                    MsgBox(resManager.GetString("SelectALinearEdgeAsReference2"), MsgBoxStyle.Information, "MDTools")
                End If
                Return False
            End If

            Return True
        End If
    End Function
    ''' <summary>
    ''' Starts in face-pick mode, which sets the face filters through chkSelectFace's handler.
    ''' </summary>
    Private Sub frmCreateCutout_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            chkSelectFace.Checked = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One manager is shared by every dialog of this class for localized labels and messages. It is
    ''' set by SetResourceManager or created in the constructor, and cleared on close.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' At high DPI the toggle buttons get their high-resolution images. Layout can fire many times,
    ''' and the images are set again on each pass; errors are ignored.
    ''' </summary>
    Private Sub frmCreateCutout_Layout(sender As Object, e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        Try
            Dim dpiX As Single
            Dim graphics As System.Drawing.Graphics = Me.CreateGraphics()
            dpiX = graphics.DpiX / VESTReadCavityData985._4kUtils.StandardDpi
            graphics.Dispose()
            If dpiX >= VESTReadCavityData985._4kUtils.HighScaleFactor Then
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkSelectFace, My.Resources.chkCavity_high)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkDir1, My.Resources.chkCavity_high)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkDir2, My.Resources.chkCavity_high)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkRect, My.Resources.chkRect)
                VESTReadCavityData985._4kUtils.SetControlBackgroundImage(chkRectRounded, My.Resources.chkRectRounded)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
