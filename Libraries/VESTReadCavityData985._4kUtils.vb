' VESTReadCavityData985._4kUtils: the maker's helpers for high-DPI (4K) screens, written for this
' project. It is the add-in's own code, not a stand-in for the host program.
Namespace VESTReadCavityData985

    ''' <summary>
    ''' The forms compare their screen DPI with StandardDpi; at HighScaleFactor or more they swap
    ''' their small button images for large ones through SetControlBackgroundImage.
    ''' </summary>
    Public NotInheritable Class _4kUtils

        Private Sub New()
        End Sub

        ''' <summary>The DPI of a 100% scaled screen.</summary>
        Public Shared ReadOnly Property StandardDpi As Single
            Get
                Return 96.0F
            End Get
        End Property

        ''' <summary>From this scale (150%) on, the large images are used.</summary>
        Public Shared ReadOnly Property HighScaleFactor As Single
            Get
                Return 1.5F
            End Get
        End Property

        ''' <summary>
        ''' Shows img as the control's background, zoomed to the control's size, in place of its
        ''' foreground image, so that a large image fits a button drawn for a small one.
        ''' </summary>
        Public Shared Sub SetControlBackgroundImage(ByVal ctrl As Control, ByVal img As Image)
            If ctrl Is Nothing Then Exit Sub
            Dim oButton As ButtonBase = TryCast(ctrl, ButtonBase)
            If oButton IsNot Nothing Then
                oButton.Image = Nothing
            End If
            Dim oPicture As PictureBox = TryCast(ctrl, PictureBox)
            If oPicture IsNot Nothing Then
                oPicture.Image = Nothing
            End If
            ctrl.BackgroundImage = img
            ctrl.BackgroundImageLayout = ImageLayout.Zoom
        End Sub

    End Class

End Namespace
