Namespace BarCodePrinter
    ''' <summary>
    ''' Sign-in, shown modally by Main_Load. Closing it without signing in leaves Connect.pro as it was.
    ''' </summary>
    Public Class Login
        Inherits Form

        Private ReadOnly txt_Taikhoan As New TextBox With {.Location = New Point(110, 20), .Width = 200}
        ''' <summary>
        ''' UseSystemPasswordChar masks the typed password in the box.
        ''' </summary>
        Private ReadOnly txt_Matkhau As New TextBox With {.Location = New Point(110, 55), .Width = 200, .UseSystemPasswordChar = True}
        Private ReadOnly btn_Dangnhap As New Button With {.Location = New Point(110, 95), .Width = 200, .Height = 30, .Text = "Đăng nhập"}

        Public Sub New()
            Text = "Đăng nhập"
            ClientSize = New Size(340, 145)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(New Label With {.Location = New Point(15, 23), .AutoSize = True, .Text = "Tài khoản"})
            Controls.Add(New Label With {.Location = New Point(15, 58), .AutoSize = True, .Text = "Mật khẩu"})
            Controls.AddRange(New Control() {txt_Taikhoan, txt_Matkhau, btn_Dangnhap})
            ' With AcceptButton set, Enter in either box runs the same click handler, empty-field
            ' check included.
            AcceptButton = btn_Dangnhap
            AddHandler btn_Dangnhap.Click, AddressOf btn_Dangnhap_Click
        End Sub

        Private Sub btn_Dangnhap_Click(sender As Object, e As EventArgs)
            ' Either field empty shows the message and returns before the server is called.
            ' DialogResult stays unset, so Login stays open for another try.
            If txt_Taikhoan.Text = "" Or txt_Matkhau.Text = "" Then
                MessageBox.Show("Vui lòng nhập tài khoản và mật khẩu !", "Thông báo")
                Return
            End If
            ' The returned tier overwrites Connect.pro even when it is 0, so an earlier tier does
            ' not outlast a fresh sign-in. Only after this does DialogResult OK close the window.
            Connect.pro = SignIn.SignInServer.SignIn(txt_Taikhoan.Text, txt_Matkhau.Text)
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
