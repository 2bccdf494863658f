''' <summary>
''' Opens a form picked by a screen code, optionally sets an owner for it, and shows it modally or
''' modelessly.
''' </summary>
Public Class FormHandler
    ' スクリーン＝フォームのこと
    ' スクリーンコードとスクリーンバージョンにより別のスクリーンが呼び出せるようにしたかったがあきらめた

    ' フォームの呼び出し方
    Public Const SHOW_MODE_MODAL As Integer = 1
    Public Const SHOW_MODE_MODELESS As Integer = 2

    ' フォームのバージョン
    Public Const FORM_VERSION As Integer = 1

    Private Shared ShowForm() As System.Windows.Forms.Form

    Public Sub ShowScreen(ByVal screen_code As Integer, ByVal show_mode As Integer, Optional ByVal owner As Form = Nothing)
        Dim caller_form As System.Windows.Forms.Form

        ' Only code 1 maps to a form. Any other code leaves caller_form Nothing, shows the message
        ' and returns.
        Select Case screen_code
            Case 1
                caller_form = New AllocationAppication.Version()
        End Select
        If caller_form Is Nothing Then
            MsgBox("フォームが指定されていません")
            Exit Sub
        End If

        'オーナー設定
        If owner IsNot Nothing Then
            caller_form.Owner = owner
        End If

        ' An unknown show_mode creates the form but never shows or disposes it.
        Select Case show_mode
            Case SHOW_MODE_MODAL
                caller_form.ShowDialog()
                ' A modal form is disposed after ShowDialog returns; a modeless form disposes
                ' itself when it is closed.
                caller_form.Dispose()
            Case SHOW_MODE_MODELESS
                caller_form.Show()
        End Select

    End Sub
End Class
