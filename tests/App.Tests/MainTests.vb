Imports System.Globalization
Imports System.Text.RegularExpressions
Imports BarCodePrinter

''' <summary>The VB program's jobs, through Main and its real handlers.</summary>
Public Class MainTests
    ''' <summary>
    ''' Sets Main's designer fields by name through reflection. count goes to the NumericUpDown
    ''' txt_Solanin, which the print test reads as the number of copies.
    ''' </summary>
    Private Shared Sub Fill(main As Main, code As String, name As String, price As String, count As Integer)
        Field(Of TextBox)(main, "txt_Mavach").Text = code
        Field(Of TextBox)(main, "txt_Tenhanghoa").Text = name
        Field(Of TextBox)(main, "txt_Giaban").Text = price
        Field(Of NumericUpDown)(main, "txt_Solanin").Value = count
    End Sub

    <Fact>
    Public Sub Start_LoginRefusesAnEmptyFieldThenTheFreeTierShowsInformationAndLocksTheTemplate()
        Dim main As New Main()
        Dim seen = Dialogs(Sub() main.Show(),
                           Sub(form)
                               If TypeOf form Is Login Then
                                   Field(Of TextBox)(form, "txt_Taikhoan").Text = "shop"
                                   ' The first click has only the account filled and hits the
                                   ' empty-field check, which opens a message box and keeps Login
                                   ' open. The second click, after the password is set, signs in.
                                   Field(Of Button)(form, "btn_Dangnhap").PerformClick()
                                   Field(Of TextBox)(form, "txt_Matkhau").Text = "secret"
                                   Field(Of Button)(form, "btn_Dangnhap").PerformClick()
                               End If
                           End Sub)

        ' Dialogs records windows in the order they open: Login, then the message box from its
        ' first click, then Information once sign-in has finished.
        Assert.Equal({"Login", "Vui lòng nhập tài khoản và mật khẩu !", "Information"}, seen)
        ' SignInServer.SignIn returns 0 for every account, so the free tier is expected.
        Assert.Equal(0, Connect.pro)
        Dim template = Field(Of ComboBox)(main, "cbo_Mauin")
        Assert.False(template.Enabled)
        Assert.Equal("Mau00", template.Text)
        Assert.False(Field(Of ComboBox)(main, "cbo_Tiente").Enabled)
        Assert.False(Field(Of ComboBox)(main, "cbo_DVT").Enabled)
        Assert.False(Field(Of TextBox)(main, "txt_Khoiluong").Enabled)
        Assert.Contains("Zebra", Field(Of ComboBox)(main, "cbo_Mayin").Items.Cast(Of String))
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Start_APaidTierUnlocksTheTemplatesAndTheExtraFields()
        ' Connect.pro is module state shared by every test. It is set before Main is created, and
        ' signIn:=False closes Login unanswered, which leaves it at 1. Finally restores 0 so later
        ' tests see the free tier.
        Connect.pro = 1
        Try
            Dim main = OpenMain(signIn:=False)

            Assert.True(Field(Of ComboBox)(main, "cbo_Mauin").Enabled)
            Assert.True(Field(Of ComboBox)(main, "cbo_Tiente").Enabled)
            Assert.True(Field(Of ComboBox)(main, "cbo_DVT").Enabled)
            Assert.True(Field(Of TextBox)(main, "txt_Khoiluong").Enabled)
            Assert.False(Field(Of ToolStripMenuItem)(main, "mnu_NangcapPro").Enabled)
            main.Dispose()
        Finally
            Connect.pro = 0
        End Try
    End Sub

    <Fact>
    Public Sub PrintButton_LeavesAJobWithTheValuesAsManyTimesAsSoTem()
        Dim main = OpenMain()
        Fill(main, "8938505974192", "Sua tuoi Vinamilk", "25,000", 3)

        Dim seen As List(Of String) = Nothing
        ' PrintedText waits for a new job file and reads back its text. The Dialogs around the
        ' click records any window, so an empty list means printing asked nothing.
        Dim job = PrintedText(Sub() seen = Dialogs(Sub() Invoke(main, "btn_Inmavach_Click", Nothing, EventArgs.Empty)))

        Assert.Empty(seen)
        ' The job holds the label text once per copy: a quantity of 3 gives 3 matches of the name
        ' and the code. The price is only checked for presence.
        Assert.Equal(3, Regex.Matches(job, "Sua tuoi Vinamilk").Count)
        Assert.Equal(3, Regex.Matches(job, "8938505974192").Count)
        Assert.Contains("25,000", job)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub F9_Prints()
        Dim main = OpenMain()
        Fill(main, "4800016644290", "Banh quy", "12,500", 1)

        ' KeyPreview lets the form's OnKeyDown see F9 before the focused control does; here
        ' OnKeyDown is called directly.
        Assert.True(main.KeyPreview)
        Dim seen As List(Of String) = Nothing
        Dim job = PrintedText(Sub() seen = Dialogs(Sub() Invoke(main, "OnKeyDown", New KeyEventArgs(Keys.F9))))

        Assert.Empty(seen)

        Assert.Contains("Banh quy", job)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub PrintButton_WithAnEmptyNameAsksForEveryField()
        Dim main = OpenMain()
        ' An empty name alone, with the other fields filled, brings up the message and nothing
        ' else.
        Fill(main, "8938505974192", "", "25,000", 1)

        Dim seen = Dialogs(Sub() Invoke(main, "btn_Inmavach_Click", Nothing, EventArgs.Empty))

        Assert.Equal({"Vui lòng nhập đầy đủ thông tin để in mã vạch !"}, seen)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Preview_ShowsTheLabelInAModalWindow()
        Dim main = OpenMain()
        Fill(main, "8938505974192", "Sua tuoi Vinamilk", "25,000", 1)
        Dim page As Bitmap = Nothing

        ' The preview window is a plain Form, recorded as "Form". Its image is cloned inside the
        ' answer because the bitmap is disposed when the preview closes.
        Dim seen = Dialogs(Sub() Invoke(main, "btn_Xemtruockhiin_Click", Nothing, EventArgs.Empty),
                           Sub(form) page = CType(form.Controls.OfType(Of PictureBox).Single().Image.Clone(), Bitmap))

        Assert.Equal({"Form"}, seen)
        ' Checks the red channel of every pixel. A value below 100 means something dark was drawn
        ' on the white-cleared page.
        Assert.Contains(Enumerable.Range(0, page.Width).SelectMany(Function(x) Enumerable.Range(0, page.Height).Select(Function(y) page.GetPixel(x, y).R)), Function(r) r < 100)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub EditTemplate_OpensTheTemplateWindowWithTheLabelFields()
        Dim main = OpenMain()
        Dim fields As List(Of String) = Nothing

        ' The designer window lists one "Table.Column" entry for each column of each registered
        ' table.
        Dim seen = Dialogs(Sub() Invoke(main, "mnu_HoTro_SuaMauIn_Click", Nothing, EventArgs.Empty),
                           Sub(form) fields = form.Controls.OfType(Of ListBox).Single().Items.Cast(Of String).ToList())

        Assert.Equal({"Form"}, seen)
        Assert.Contains("HangHoa.TenHangHoa", fields)
        Assert.Equal(9, fields.Count)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub EnterInThePriceBox_GroupsTheDigits()
        Dim main = OpenMain()
        Dim price = Field(Of TextBox)(main, "txt_Giaban")
        ' With en-US, the group separator is a comma, so "1234567" becomes "1,234,567".
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        price.Text = "1234567"

        ' OnKeyDown is invoked on the TextBox itself, so the KeyDown handlers attached to the
        ' price box run.
        Invoke(price, "OnKeyDown", New KeyEventArgs(Keys.Enter))

        Assert.Equal("1,234,567", price.Text)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub SoftwareInformation_ShowsNameVersionAndTier()
        Dim main = OpenMain()
        Dim text = ""

        ' lbl_Thongtin is found by name through Controls because Information sets that Name.
        Dialogs(Sub() Invoke(main, "mnu_Thongtinphanmem_Click", Nothing, EventArgs.Empty),
                Sub(form) text = form.Controls("lbl_Thongtin").Text)

        Assert.Contains("Barcode Printer", text)
        Assert.Contains(Connect.version, text)
        Assert.Contains("Miễn phí", text)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub UpgradeToPro_RefusesTheKey()
        Dim main = OpenMain()

        ' The answer types a key and clicks. The refusal message box opens while License is still
        ' open, so it is recorded after License.
        Dim seen = Dialogs(Sub() Invoke(main, "mnu_NangcapPro_Click", Nothing, EventArgs.Empty),
                           Sub(form)
                               If TypeOf form Is License Then
                                   Field(Of TextBox)(form, "txt_Mabanquyen").Text = "PRO-1234-5678"
                                   Field(Of Button)(form, "btn_Kichhoat").PerformClick()
                               End If
                           End Sub)

        Assert.Equal({"License", "Mã bản quyền không hợp lệ !"}, seen)
        ' A refused key leaves pro at 0; License never sets pro, even on success.
        Assert.Equal(0, Connect.pro)
        main.Dispose()
    End Sub
End Class
