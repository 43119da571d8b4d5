Namespace BarCodePrinter
    ''' <summary>
    ''' Upgrade to Pro: hands the licence key to the licence server. The tier itself comes only from the
    ''' next sign-in.
    ''' </summary>
    Public Class License
        Inherits Form

        ''' <summary>
        ''' The key box and the button are fields, not locals, so the click handler can read the key
        ''' and reflection can reach them by name.
        ''' </summary>
        Private ReadOnly txt_Mabanquyen As New TextBox With {.Location = New Point(15, 40), .Width = 310}
        Private ReadOnly btn_Kichhoat As New Button With {.Location = New Point(225, 75), .Width = 100, .Text = "Kích hoạt"}

        Public Sub New()
            Text = "Nâng cấp Pro"
            ClientSize = New Size(340, 115)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(New Label With {.Location = New Point(15, 15), .AutoSize = True, .Text = "Mã bản quyền"})
            Controls.AddRange(New Control() {txt_Mabanquyen, btn_Kichhoat})
            AddHandler btn_Kichhoat.Click, AddressOf btn_Kichhoat_Click
        End Sub

        ''' <summary>
        ''' Upgrade's answer alone decides the outcome. Success only sets DialogResult, which closes
        ''' the modal window; Connect.pro stays as it was until the next Login. Failure keeps the
        ''' window open so another key can be tried.
        ''' </summary>
        Private Sub btn_Kichhoat_Click(sender As Object, e As EventArgs)
            If SignIn.SignInServer.Upgrade(txt_Mabanquyen.Text) Then
                MessageBox.Show("Nâng cấp thành công, vui lòng đăng nhập lại !", "Thông báo")
                DialogResult = DialogResult.OK
            Else
                MessageBox.Show("Mã bản quyền không hợp lệ !", "Thông báo")
            End If
        End Sub
    End Class
End Namespace
