Public Class frmTextBox

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化は InitializeComponent() 呼び出しの後で行います。

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' btnCancel needs no handler: its DialogResult and CancelButton close the dialog.
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
