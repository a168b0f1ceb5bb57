' VESTCreateSlot985: the maker's slot library, written for this project (the original is not in the
' repo).
'
' A slot is a cavity whose feature is a cut ("Cut") with its depth in the cut's own dimension "D1"
' (the layout of VESTReadCavityData985.Extensions.classes). SlotData reads and sets that depth in
' the tools' length unit; a set also brings the copy in the cavity's attribute up to date.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes

Namespace VESTCreateSlot985

    ''' <summary>Settings of the slot library.</summary>
    Public Module mdlUCS

        ''' <summary>
        ''' Decimals a slot depth is rounded to. Four keeps a tenth of a micron in mm and a
        ''' ten-thousandth in inch, finer than either unit's dimension display.
        ''' </summary>
        Public nDecimalDepth As Integer = 4

    End Module

    ''' <summary>The depth of a slot cavity's cut.</summary>
    Public Class SlotData

        Private Const DepthDimension As String = "D1"

        Private swApp As SldWorks
        Private swFeature As Feature
        Private swModel As ModelDoc2
        Private LengthUnit As swLengthUnit_e

        Public Sub New(ByVal swApp As SldWorks, ByVal Feature As Feature, ByVal Model As ModelDoc2, ByVal LengthUnit As swLengthUnit_e)
            Me.swApp = swApp
            swFeature = Feature
            swModel = Model
            Me.LengthUnit = LengthUnit
        End Sub

        ''' <summary>
        ''' The slot's depth from the block face in LengthUnit, read from the cut's depth dimension
        ''' (0 when the feature has none). Setting it changes the dimension and the cavity
        ''' attribute's copy; the caller rebuilds.
        ''' </summary>
        Public Property Circle0Depth() As Double
            Get
                Dim oDim As Dimension = DepthDimensionOf()
                If oDim Is Nothing Then Return 0
                Dim vValue As Object = oDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                Dim dMetres As Double
                If TypeOf vValue Is IEnumerable Then
                    For Each oItem As Object In CType(vValue, IEnumerable)
                        dMetres = CDbl(oItem)
                        Exit For
                    Next
                Else
                    dMetres = CDbl(vValue)
                End If
                Return dMetres / MetresPerUnit()
            End Get
            Set(ByVal value As Double)
                ' The cavity writes both its attribute and the cut's dimension.
                Dim oCavity As New CavityData(swApp, swFeature, swModel, LengthUnit)
                If oCavity.PrepareCavityForRead() AndAlso DepthDimensionOf() IsNot Nothing Then
                    oCavity.Circle0Depth = CStr(value)
                    oCavity.Update(False)
                    Exit Property
                End If
                Dim oDim As Dimension = DepthDimensionOf()
                If oDim Is Nothing Then Exit Property
                oDim.SetSystemValue3(value * MetresPerUnit(), swSetValueInConfiguration_e.swSetValue_InThisConfiguration, Nothing)
            End Set
        End Property

        Private Function DepthDimensionOf() As Dimension
            If swFeature Is Nothing Then Return Nothing
            Try
                Return TryCast(swFeature.Parameter(DepthDimension), Dimension)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Metres in one LengthUnit (mm unless inch or metre).</summary>
        Private Function MetresPerUnit() As Double
            Select Case LengthUnit
                Case swLengthUnit_e.swINCHES : Return 0.0254
                Case swLengthUnit_e.swMETER : Return 1.0
                Case Else : Return 0.001
            End Select
        End Function

    End Class

End Namespace
