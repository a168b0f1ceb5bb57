' Stand-in for the maker's licence check VESTLockCheck985.CLockCheck (the licence server and its
' lock). No licence can be had here, so every check is refused with a message titled as asked.
Imports SolidWorks.Interop.sldworks

Namespace VESTLockCheck985
    Public Class CLockCheck
        Public Enum AccessType
            VDM
        End Enum

        Public Function CheckAccess(ByVal Access As AccessType, ByVal Title As String, ByVal swApp As SldWorks) As Boolean
            System.Windows.Forms.MessageBox.Show("No licence for this tool was found.", Title)
            Return False
        End Function
    End Class
End Namespace
