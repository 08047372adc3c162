' Stand-in for the maker's library DLL_Others: clsResizeControl is a plain stand-in that leaves the form as it is.
Imports System.Windows.Forms

Namespace DLL_Others
    Public Class clsResizeControl
        Public Sub New(ByVal psLang As String)
        End Sub

        Public Sub New(ByVal pForm As Form, ByVal psLang As String, ByVal piFlag As Integer)
        End Sub
    End Class
End Namespace
