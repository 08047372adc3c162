' The calling program's part: starts the library's jobs.
'   licence <lang>: shows the licence dialog.
'   listen <host> <serverPort> <clientPort>: answers clients until Enter is pressed.
Imports DLL_Login

Module Program
    Sub Main(ByVal args() As String)
        Select Case If(args.Length > 0, args(0), "")
            Case "licence"
                Dim sLang As String = If(args.Length > 1, args(1), "tc")
                Using frm As New frmLicence(New clsLogin(sLang, 0), sLang, 0)
                    frm.ShowDialog()
                End Using
            Case "listen"
                Dim socket As New clsSocket(CInt(args(2)), CInt(args(3)))
                Console.WriteLine("connect: " & socket.connect(args(1)) & ", ConnState " & socket.ConnState)
                Console.ReadLine()
                socket.disconnect()
                Console.WriteLine("disconnect: ConnState " & socket.ConnState)
            Case Else
                Console.WriteLine("usage: Example.exe licence <lang> | listen <host> <serverPort> <clientPort>")
        End Select
    End Sub
End Module
