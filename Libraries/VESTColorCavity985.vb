' VESTColorCavity985: the maker's cavity colouring library, written for this project (the original
' is not in the repo).
'
' A cavity feature gets the colour of its cavity type (the CavityType of its cavity attribute, read
' with VESTReadCavityData985.Extensions.classes.CavityData) as the feature's material colour
' (Feature.SetMaterialPropertyValues2: red, green, blue 0-1, ambient, diffuse, specular,
' shininess, transparency, emission).
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData985.Extensions.classes

Namespace VESTColorCavity985

    ''' <summary>Colours cavity features by their cavity type.</summary>
    Public Class Coloring

        ''' <summary>The colour of a cavity whose type has none of its own, or of a feature that is no cavity.</summary>
        Private Shared ReadOnly DefaultColor As Color = Color.FromArgb(120, 140, 255)

        ''' <summary>Cavity type → colour.</summary>
        Private Shared ReadOnly TypeColors As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase) From {
            {"CV", Color.FromArgb(0, 110, 255)},
            {"PORT", Color.FromArgb(0, 170, 60)},
            {"BH", Color.FromArgb(255, 140, 0)},
            {"DH", Color.FromArgb(150, 150, 255)},
            {"LP", Color.FromArgb(0, 190, 190)},
            {"SLOT", Color.FromArgb(200, 0, 200)},
            {"UNDERCUT", Color.FromArgb(170, 90, 20)},
            {"ORING", Color.FromArgb(240, 200, 0)}}

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private LengthUnit As swLengthUnit_e

        Public Sub New(ByVal swApp As SldWorks, ByVal model As ModelDoc2, ByVal lengthUnit As swLengthUnit_e)
            Me.swApp = swApp
            swModel = model
            Me.LengthUnit = lengthUnit
        End Sub

        ''' <summary>
        ''' Colours the cavity Feature in every configuration with the colour of its cavity type.
        ''' Every caller passes ColorValue "", Cavity Nothing, ConfigNames Nothing and
        ''' AllConfigurations True.
        ''' </summary>
        Public Sub ColorCavityWithCavityObject(ByVal Feature As Feature, ByVal ColorValue As String, ByVal Cavity As Object, ByVal ConfigNames As Object, ByVal AllConfigurations As Boolean)
            If Feature Is Nothing Then Exit Sub
            Dim oColor As Color = ColorOfType(CavityTypeOf(Feature))
            Dim dValues() As Double = {oColor.R / 255.0, oColor.G / 255.0, oColor.B / 255.0, 1.0, 1.0, 0.5, 0.4, 0.0, 0.0}
            Feature.SetMaterialPropertyValues2(dValues, swInConfigurationOpts_e.swAllConfiguration, Nothing)
        End Sub

        ''' <summary>The cavity type of the feature ("" when it is no cavity).</summary>
        Private Function CavityTypeOf(ByVal Feature As Feature) As String
            Try
                Dim oCavity As New CavityData(swApp, Feature, swModel, LengthUnit)
                If Not oCavity.PrepareCavityForRead() Then Return ""
                Return Trim(oCavity.CavityType)
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Private Shared Function ColorOfType(ByVal strType As String) As Color
            Dim oColor As Color
            If strType IsNot Nothing AndAlso TypeColors.TryGetValue(strType, oColor) Then Return oColor
            Return DefaultColor
        End Function

    End Class

End Namespace
