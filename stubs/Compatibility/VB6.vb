' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (the VB6 compatibility library,
' which Mono does not ship): only GetItemString, which the code calls.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Module Support
        ' The text of the list item at Index, as a ListBox or ComboBox shows it; "" past the end.
        Public Function GetItemString(ByVal LB As Control, ByVal Index As Integer) As String
            Dim items As IList = If(TypeOf LB Is ComboBox, CType(CType(LB, ComboBox).Items, IList), CType(LB, ListBox).Items)
            If Index < 0 OrElse Index >= items.Count Then Return ""
            Return CType(LB, ListControl).GetItemText(items(Index))
        End Function
    End Module
End Namespace
