' Stand-in for the maker's library DLL_Error_Log: clsErrorLog appends each error to error.log beside the program.
Imports System.IO

Namespace DLL_Error_Log
    Public Class clsErrorLog
        Public Sub errLog(ByVal ex As Exception, ByVal psInfo As String)
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "error.log"),
                               DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & psInfo & " " & ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace
