Imports System.Windows.Forms
Imports DLL_Login

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives frmLicence through its buttons against a real licence table; every test rewrites that
''' shared table, which is why test parallelization is switched off for the assembly.
''' </summary>
Public Class LicenceTests

    ' Each test starts from two licences: PC-A logged in, PC-B not.
    Private Function OpenDialog(ByVal lang As String) As frmLicence
        Dim db As New DLL_Connection.clsDB("DELETE FROM licence")
        ' licence_id is left to the database, so the tests find rows by PC name, never by id.
        db = New DLL_Connection.clsDB("INSERT INTO licence (licence_pc_name, licence_login_status) VALUES (@p0, TRUE), (@p1, FALSE)", "PC-A", "PC-B")
        Dim frm As New frmLicence(New clsLogin(lang, 0), lang, 0)
        ' Show rather than ShowDialog, so the test keeps running and can click the form's buttons
        ' while it is open.
        frm.Show()
        Return frm
    End Function

    Private Function Names() As String()
        ' Reads the table itself, so assertions check what reached the database, not what the grid
        ' shows.
        Return New DLL_Connection.clsDB("SELECT licence_pc_name FROM licence ORDER BY licence_pc_name").DataTable.AsEnumerable().Select(Function(r) r(0).ToString()).ToArray()
    End Function

    Private Sub Click(ByVal frm As Form, ByVal button As String)
        ' Find with True also searches nested controls; it throws if no control has that name.
        CType(frm.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    Private Function Rows(ByVal frm As frmLicence) As DataView
        Return CType(frm.Controls.Find("grdLicence", True)(0), DataGridView).DataSource
    End Function

    Private Sub DeleteRow(ByVal frm As frmLicence, ByVal pcName As String)
        Dim view As DataView = Rows(frm)
        ' Setting the BindingContext position on the grid's own view moves the current row, which
        ' is the row the delete button acts on; if no name matches, the position is left
        ' unchanged.
        For i As Integer = 0 To view.Count - 1
            If view(i)("licence_pc_name").ToString() = pcName Then frm.BindingContext(view).Position = i
        Next
        Click(frm, "btnDelete")
    End Sub

    ''' <summary>
    ''' The "xx" case expects the traditional Chinese title for a language code the dialog does not
    ''' list.
    ''' </summary>
    <Theory, InlineData("en", "Authorization"), InlineData("sc", "授权信息"), InlineData("xx", "授權資訊")>
    Public Sub ShowsLicenceRowsAndTitleOfItsLanguage(ByVal lang As String, ByVal title As String)
        Dim frm = OpenDialog(lang)
        Assert.Equal(title, frm.Text)
        ' Sorted before comparing, because the view keeps whatever order the query returned.
        Assert.Equal({"PC-A", "PC-B"}, Rows(frm).Cast(Of DataRowView).Select(Function(r) r("licence_pc_name").ToString()).OrderBy(Function(s) s).ToArray())
        frm.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesLicenceThatIsNotLoggedInAndCloses()
        Dim frm = OpenDialog("en")
        DeleteRow(frm, "PC-B")
        Assert.Equal({"PC-A"}, Names())
        ' A successful delete is expected to close and dispose the dialog as well as remove the
        ' row.
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub DeleteRefusesLicenceThatIsLoggedIn()
        Dim frm = OpenDialog("en")
        Dim caption As String = Nothing
        ' Refusing shows a modal message box that would block PerformClick; this Windows Forms
        ' timer ticks on the UI thread inside that box's message loop, records its caption and
        ' closes it.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' Copied to an array first, because closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If box IsNot frm Then caption = box.Text : box.Close()
                                    Next
                                End Sub
        closer.Start()
        DeleteRow(frm, "PC-A")
        closer.Dispose()
        Assert.Equal("Information", caption)
        Assert.Equal({"PC-A", "PC-B"}, Names())
        frm.Close()
    End Sub

    <Fact>
    Public Sub DeleteReturnsFalseWhenTheDatabaseFails()
        Dim setting As String = Environment.GetEnvironmentVariable("DLL_LOGIN_DB")
        ' A database that does not exist makes clsDB throw, which exercises the catch path;
        ' Finally restores the setting for the tests that follow.
        Environment.SetEnvironmentVariable("DLL_LOGIN_DB", "Server=localhost;Database=no_such_database;User ID=nobody")
        Try
            Assert.False(New clsLogin("en", 0).deleteLicence("1"))
        Finally
            Environment.SetEnvironmentVariable("DLL_LOGIN_DB", setting)
        End Try
    End Sub

    <Fact>
    Public Sub CloseClosesTheDialog()
        Dim frm = OpenDialog("en")
        Click(frm, "btnClose")
        Assert.True(frm.IsDisposed)
    End Sub

End Class
