Imports System.Windows.Forms

''' <summary>
''' Reads and deletes rows of the licence table; each call opens its own database connection through
''' clsDB, and the constructor keeps nothing.
''' </summary>
Public Class clsLogin

    Private clsEL As New DLL_Error_Log.clsErrorLog

    ''' <summary>
    ''' 語言與密碼保護由呼叫者傳入；目前的工作不需要它們
    ''' </summary>
    Public Sub New(ByVal psLang As String, ByVal piGuard As Integer)
    End Sub
    ''' <summary>
    ''' 將授權資料填入表格
    ''' </summary>
    Public Sub fetchLicence(ByVal grid As DataGridView)
        grid.DataSource = New DLL_Connection.clsDB("SELECT licence_id, licence_pc_name, licence_login_status FROM licence").DataTable.DefaultView
    End Sub
    ''' <summary>
    ''' 刪除授權
    ''' </summary>
    ''' <returns>是否成功</returns>
    Public Function deleteLicence(ByVal id As String) As Boolean
        Try
            ' clsDB runs the statement as soon as it is constructed, so creating it is the delete;
            ' the id is passed as parameter @p0, not placed in the SQL text. True follows whenever
            ' the statement runs without throwing, whatever number of rows it matched.
            Dim clsDB As New DLL_Connection.clsDB("DELETE FROM licence WHERE licence_id = @p0", id)
            Return True
        Catch ex As Exception
            ' Any failure, such as an unreachable database, is written to the error log with the
            ' id and becomes False instead of reaching the caller.
            clsEL.errLog(ex, id)
            Return False
        End Try
    End Function

End Class
