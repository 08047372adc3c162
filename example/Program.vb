' The calling program's part: starts the library's jobs.
'   licence <lang>: shows the licence dialog.
Imports DLL_Login

Module Program
    Sub Main(ByVal args() As String)
        Select Case If(args.Length > 0, args(0), "")
            Case "licence"
                Dim sLang As String = If(args.Length > 1, args(1), "tc")
                Using frm As New frmLicence(New clsLogin(sLang, 0), sLang, 0)
                    frm.ShowDialog()
                End Using
            Case Else
                Console.WriteLine("usage: Example.exe licence <lang>")
        End Select
    End Sub
End Module
