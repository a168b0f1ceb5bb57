Imports System.Windows.Forms

''' <summary>
''' Wraps a raw window handle so it can be passed as the owner window of a Windows Forms dialog.
''' </summary>
Public Class SolidWorksWindow
    Implements IWin32Window
    ' SolidWorks application handle
    Private m_hWnd As Long

    ' override Handle - inherited from Interface IWin32Window
    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            ' Return the handle of the SolidWorks application
            Return CType(m_hWnd, IntPtr)
        End Get
    End Property

    ' constructor
    Public Sub New(ByVal hWnd As Long)
        m_hWnd = hWnd
    End Sub
End Class
