Imports System.Windows.Forms

''' <summary>
''' Dialog that lists licence records in a grid and deletes the selected one through the caller's
''' clsLogin. Texts are shown in tc, sc or en, with tc as the fallback.
''' </summary>
Public Class frmLicence

    Private clsLogin As clsLogin
    Private clsRC As New DLL_Others.clsResizeControl(msLang)
    Private msLang As String = "tc"             '語言
    Private miGuard As Integer = 0               '有密碼保護
    Public Sub New(ByVal pclsLogin As clsLogin, ByVal psLang As String, ByVal piGuard As Integer)
        Me.clsLogin = New clsLogin(msLang, piGuard)
        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        msLang = psLang                     '語言
        ' Any unrecognised language code falls back to the traditional Chinese title.
        Select Case psLang
            Case "tc"
                Me.Text = "授權資訊"
            Case "sc"
                Me.Text = "授权信息"
            Case "en"
                Me.Text = "Authorization"
            Case Else
                Me.Text = "授權資訊"
        End Select
        ' The caller's instance replaces the one built above, so fetchLicence and deleteLicence
        ' run on the object passed in.
        Me.clsLogin = pclsLogin
    End Sub

    Private Sub frmLicence_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Runs on every layout pass, so the grid keeps keyboard focus while the form lays out.
        Me.grdLicence.Focus()
    End Sub

    Private Sub frmLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.clsLogin.fetchLicence(Me.grdLicence)
        ' Replaces the field's initial instance with one tied to this form once the controls
        ' exist.
        clsRC = New DLL_Others.clsResizeControl(Me, msLang, -1)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Me.grdLicence.DataSource IsNot Nothing Then
            ' The selected row is the one at the binding position of the grid's data source, read
            ' through late binding.
            With Me.grdLicence.DataSource.Item(Me.BindingContext(grdLicence.DataSource).Position)
                If Convert.ToBoolean(.item("licence_login_status")) Then
                    Select Case msLang
                        Case "tc"
                            MsgBox("電腦名稱<" + .item("licence_pc_name").ToString + ">連線中, 不能刪除", MsgBoxStyle.Information, "提示")
                        Case "sc"
                            MsgBox("电脑名称<" + .item("licence_pc_name").ToString + ">连线中，不能删除", MsgBoxStyle.Information, "提示")
                        Case "en"
                            MsgBox("PC <" + .item("licence_pc_name").ToString + "> is connecting and cannot be deleted", MsgBoxStyle.Information, "Information")
                        Case Else
                            MsgBox("電腦名稱<" + .item("licence_pc_name").ToString + ">連線中, 不能刪除", MsgBoxStyle.Information, "提示")
                    End Select
                    ' A row whose login status is true is refused. Setting DialogResult to None
                    ' keeps the dialog open after the click.
                    Me.DialogResult = Windows.Forms.DialogResult.None
                Else
                    ' Deletes by licence_id. On success the form closes; on failure an error is
                    ' shown and the form stays open.
                    If Me.clsLogin.deleteLicence(.item("licence_id").ToString) Then
                        Me.Close()
                    Else
                        Select Case Me.msLang
                            Case "tc"
                                MsgBox("刪除權限失敗", MsgBoxStyle.Critical, "錯誤")
                            Case "sc"
                                MsgBox("删除权限失败", MsgBoxStyle.Critical, "错误")
                            Case "en"
                                MsgBox("Deletion Failed", MsgBoxStyle.Critical, "Error")
                            Case Else
                                MsgBox("刪除權限失敗", MsgBoxStyle.Critical, "錯誤")
                        End Select
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
