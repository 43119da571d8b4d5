Namespace BarCodePrinter
    ''' <summary>
    ''' Software information: name, version and tier. Declared in this namespace so that it shadows
    ''' Microsoft.VisualBasic.Information.
    ''' </summary>
    Public Class Information
        Inherits Form

        ''' <summary>
        ''' Each construction reads Connect.version and Connect.pro at that moment, so a tier set by
        ''' a later sign-in shows only in a newly created window.
        ''' </summary>
        Public Sub New()
            Text = "Thông tin phần mềm"
            ClientSize = New Size(340, 140)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ' Name is set so that a lookup of "lbl_Thongtin" in Controls finds the label. Any pro
            ' value other than 0 shows the Pro text.
            Dim lbl_Thongtin As New Label With {.Location = New Point(15, 15), .Size = New Size(310, 75), .Name = "lbl_Thongtin",
                .Text = Application.ProductName & vbCrLf & "Phiên bản : " & Connect.version & vbCrLf &
                        "Gói : " & If(Connect.pro = 0, "Miễn phí", "Pro")}
            ' DialogResult OK closes the modal window on click, and AcceptButton makes Enter do
            ' the same.
            Dim btn_Dong As New Button With {.Location = New Point(245, 100), .Text = "Đóng", .DialogResult = DialogResult.OK}
            Controls.AddRange(New Control() {lbl_Thongtin, btn_Dong})
            AcceptButton = btn_Dong
        End Sub
    End Class
End Namespace
