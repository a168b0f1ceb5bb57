' VESTCavityStructure985: the maker's cavity description types, written for this project (the
' original library is not in the repo).
'
' The two parts only pass these objects through (the add-in hands them to
' VESTSelect985.Utility.SelectObject, which gives them to the face-pick preview); no code in the
' repo reads or writes a member of them, so they carry none.
Namespace VESTCavityStructure985

    ''' <summary>The description of one cavity to insert, passed through to the insert preview.</summary>
    Public Class CCavityStructure
    End Class

    ''' <summary>The description of a footprint (a group of cavities), passed through likewise.</summary>
    Public Class CCavityStructs
    End Class

End Namespace
