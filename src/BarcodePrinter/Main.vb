' Collects one product's label details from the form and prints them as a barcode label through a
' FastReport template, or previews the label, or opens it in the template designer. Each of the
' three report actions first calls mauTemplatein, which sets the shared field mauTempin to a
' template file name. Each then builds a one-row table named HangHoa from the form controls,
' registers it with a Report, and loads the template from the Report folder under the startup
' path. Main_Load must run first: it shows the login dialog and fills the printer list that these
' actions read.
Imports System.IO
Imports FastReport
Imports FastReport.Data
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Conversion

Namespace BarCodePrinter
Public Class Main
    Private dtItem As DataTable
    Private dtFind As DataTable
    ''' <summary>
    ''' Holds the report opened in the designer; it is assigned and disposed only inside
    ''' mnu_HoTro_SuaMauIn_Click.
    ''' </summary>
    Private areport As Report
    Private dset As DataSet
    Private mauTempInGoc As String
    ''' <summary>
    ''' Template file name read by every report action; it keeps this default until mauTemplatein
    ''' finds a value in the XML mapping.
    ''' </summary>
    Dim mauTempin As String = "Mau00.rpt"
    Dim pro As Int32 = 0

    Private Sub mnu_Thongtinphanmem_Click(sender As Object, e As EventArgs)
        Dim dform As New Information
        dform.ShowDialog()
    End Sub

    Private Sub mnu_Banquyenphanmem_Click(sender As Object, e As EventArgs)
        Dim dform As New License
        dform.ShowDialog()
    End Sub
    ''' <summary>
    ''' The Login dialog is modal, so Connect.pro is read only after it closes. When pro is 0, the
    ''' template choice stays locked on the first entry. Otherwise the template, currency, unit and
    ''' weight inputs are enabled and the upgrade menu is disabled.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs)
        Dim dform As New Login
        dform.ShowDialog()
        If Connect.pro = 0 Then
            Dim info As New Information
            info.ShowDialog()
            cbo_Mauin.Enabled = False

            cbo_Mauin.SelectedIndex = 0
            Dim arr As ArrayList
            arr = LayDSMayIn()
            cbo_Mayin.DataSource = arr
            lbl_Version.Text = "Phiên bản : " + Connect.version
        Else
            cbo_Mauin.Enabled = True
            cbo_Mauin.SelectedIndex = 0
            Dim arr As ArrayList

            arr = LayDSMayIn()
            cbo_Mayin.DataSource = arr

            mnu_NangcapPro.Enabled = False

            lbl_Version.Text = "Phiên bản : " + Connect.version

            cbo_Tiente.Enabled = True
            cbo_DVT.Enabled = True
            txt_Khoiluong.Enabled = True

        End If


    End Sub
    ''' <summary>
    ''' F9 is a print shortcut; passing Nothing works because the print handler never reads its
    ''' arguments.
    ''' </summary>
    Private Sub Main_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.F9 Then
            btn_Inmavach_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Maps the selected template name to a column of the first row in the XML file. For example,
    ''' "Mau03" selects Rows(0)(3). If the file is missing or the text matches none of "Mau00" to
    ''' "Mau09", mauTempin keeps its previous value. Callers ignore the return value and read the
    ''' field.
    ''' </summary>
    Private Function mauTemplatein() As String
        Dim dtmauin As New DataTable
        If File.Exists(Application.StartupPath + "\xmlMauTempInMaVach.xml") = True Then
            dtmauin.ReadXml(Application.StartupPath + "\xmlMauTempInMaVach.xml")
            If cbo_Mauin.Text = "Mau00" Then
                mauTempin = dtmauin.Rows(0)(0).ToString
            End If
            If cbo_Mauin.Text = "Mau01" Then
                mauTempin = dtmauin.Rows(0)(1).ToString
            End If
            If cbo_Mauin.Text = "Mau02" Then
                mauTempin = dtmauin.Rows(0)(2).ToString
            End If
            If cbo_Mauin.Text = "Mau03" Then
                mauTempin = dtmauin.Rows(0)(3).ToString
            End If
            If cbo_Mauin.Text = "Mau04" Then
                mauTempin = dtmauin.Rows(0)(4).ToString
            End If
            If cbo_Mauin.Text = "Mau05" Then
                mauTempin = dtmauin.Rows(0)(5).ToString
            End If
            If cbo_Mauin.Text = "Mau06" Then
                mauTempin = dtmauin.Rows(0)(6).ToString
            End If
            If cbo_Mauin.Text = "Mau07" Then
                mauTempin = dtmauin.Rows(0)(7).ToString
            End If
            If cbo_Mauin.Text = "Mau08" Then
                mauTempin = dtmauin.Rows(0)(8).ToString
            End If
            If cbo_Mauin.Text = "Mau09" Then
                mauTempin = dtmauin.Rows(0)(9).ToString
            End If
        End If
        Return mauTempin
    End Function
    ''' <summary>
    ''' Shared because it reads only the installed printer names from PrinterSettings, so it touches
    ''' no form state.
    ''' </summary>
    Public Shared Function LayDSMayIn() As ArrayList
        Dim kq As New ArrayList
        For Each strP As String In PrinterSettings.InstalledPrinters
            kq.Add(strP)
        Next
        Return kq
    End Function

    Private Sub btn_Inmavach_Click(sender As Object, e As EventArgs)
        Try
            ' Only name, barcode and price are required; the other fields may be empty.
            If (txt_Tenhanghoa.Text = "" Or txt_Mavach.Text = "" Or txt_Giaban.Text = "") Then
                MessageBox.Show("Vui lòng nhập đầy đủ thông tin để in mã vạch !", "Thông báo")
            Else
                mauTemplatein()
                Dim dset As New DataSet
                Dim dt As New DataTable
                dt.TableName = "HangHoa"
                dt.Columns.Add("BarCode")
                ' The row is added once the first column exists. Columns added later give this
                ' existing row a DBNull cell, which the next line overwrites, so every value lands
                ' in row 0.
                dt.Rows.Add(txt_Mavach.Text)
                dt.Columns.Add("TenHangHoa")
                dt.Rows(0)("TenHangHoa") = txt_Tenhanghoa.Text
                dt.Columns.Add("GiaBan")
                dt.Rows(0)("GiaBan") = txt_Giaban.Text
                dt.Columns.Add("NgaySanXuat")
                dt.Rows(0)("NgaySanXuat") = dtp_Ngaysanxuat.Text
                dt.Columns.Add("NgayHetHan")
                dt.Rows(0)("NgayHetHan") = dtp_Ngayhethan.Text
                dt.Columns.Add("GhiChu")
                dt.Rows(0)("GhiChu") = txt_Note.Text
                dt.Columns.Add("LoaiTien")
                dt.Rows(0)("LoaiTien") = cbo_Tiente.Text
                dt.Columns.Add("DVT")
                dt.Rows(0)("DVT") = cbo_DVT.Text
                dt.Columns.Add("KhoiLuong")
                dt.Rows(0)("KhoiLuong") = txt_Khoiluong.Text


                dset.Tables.Add(dt)

                'lap
                Using report As New Report
                    ' The data is registered and its sources enabled before the template loads, so
                    ' the template's HangHoa source can bind to this table.
                    report.RegisterData(dset)
                    For i As Integer = 0 To dset.Tables.Count - 1
                        report.GetDataSource(dset.Tables(i).TableName).Enabled = True
                    Next
                    report.Load(Application.StartupPath + "\Report\" + mauTempin)

                    report.PrintSettings.Printer = cbo_Mayin.Text
                    ' The text is converted to an integer implicitly. Non-numeric text throws, and
                    ' the Catch below reports it.
                    report.PrintSettings.Copies = txt_Solanin.Text
                    ' Sends the job straight to the printer chosen in cbo_Mayin, with no print
                    ' dialog.
                    report.PrintSettings.ShowDialog = False

                    report.Print()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Lỗi In ấn :" + ex.Message, "Thong Bao", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub


    Private Sub mnu_NangcapPro_Click(sender As Object, e As EventArgs)
        Dim dform As New License
        dform.ShowDialog()
    End Sub

    ''' <summary>
    ''' Restarting the application runs Main_Load again, so the login dialog is shown again.
    ''' </summary>
    Private Sub mnu_Dangxuat_Click(sender As Object, e As EventArgs)
        Application.Restart()
    End Sub

    ''' <summary>
    ''' On Enter, a parseable price is rewritten with group separators. For example, 1234567 becomes
    ''' "1,234,567" under a culture that uses commas. With no decimal digits in the format, 1234.6
    ''' becomes "1,235", and 0 becomes an empty string, which the print check then treats as
    ''' missing.
    ''' </summary>
    Private Sub txt_Giaban_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Dim giaBan As Double
            If Double.TryParse(txt_Giaban.Text, giaBan) Then
                txt_Giaban.Text = String.Format("{0:###,###,###}", giaBan)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the current template in the FastReport designer with live sample data from the form.
    ''' Unlike printing, it does not check for empty fields.
    ''' </summary>
    Private Sub mnu_HoTro_SuaMauIn_Click(sender As Object, e As EventArgs)
        Try
            mauTemplatein()
            Dim sendDs As New DataSet
            Dim sendThang As New DataTable
            sendThang.TableName = "HangHoa"
            sendThang.Columns.Add("BarCode")
            sendThang.Rows.Add(txt_Mavach.Text)
            sendThang.Columns.Add("TenHangHoa")
            sendThang.Rows(0)("TenHangHoa") = txt_Tenhanghoa.Text
            sendThang.Columns.Add("GiaBan")
            sendThang.Rows(0)("GiaBan") = txt_Giaban.Text
            sendThang.Columns.Add("NgaySanXuat")
            sendThang.Rows(0)("NgaySanXuat") = dtp_Ngaysanxuat.Text
            sendThang.Columns.Add("NgayHetHan")
            sendThang.Rows(0)("NgayHetHan") = dtp_Ngayhethan.Text
            sendThang.Columns.Add("GhiChu")
            sendThang.Rows(0)("GhiChu") = txt_Note.Text
            sendThang.Columns.Add("LoaiTien")
            sendThang.Rows(0)("LoaiTien") = cbo_Tiente.Text
            sendThang.Columns.Add("DVT")
            sendThang.Rows(0)("DVT") = cbo_DVT.Text
            sendThang.Columns.Add("KhoiLuong")
            sendThang.Rows(0)("KhoiLuong") = txt_Khoiluong.Text

            sendDs.Tables.Add(sendThang)
            areport = New Report
            areport.RegisterData(sendDs)
            Dim i As Integer
            For i = 0 To sendDs.Tables.Count - 1
                areport.GetDataSource(sendDs.Tables(i).TableName).Enabled = True
            Next
            Dim path As String = Application.StartupPath + "\Report\" + mauTempin
            areport.Load(path)
            areport.Design()
            ' The report is disposed once Design returns; the field keeps a reference to the
            ' disposed object.
            areport.Dispose()
        Catch ex As Exception
            MessageBox.Show("Lỗi sửa mẫu in :" + ex.Message, "Thong Bao", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the same one-row table as printing and shows the report on screen. It applies the
    ''' printer and copy settings but does not require the name, barcode and price fields.
    ''' </summary>
    Private Sub btn_Xemtruockhiin_Click(sender As Object, e As EventArgs)

        Try
            mauTemplatein()
            Dim sendDs As New DataSet
            Dim sendThang As New DataTable
            sendThang.TableName = "HangHoa"
            sendThang.Columns.Add("BarCode")
            sendThang.Rows.Add(txt_Mavach.Text)
            sendThang.Columns.Add("TenHangHoa")
            sendThang.Rows(0)("TenHangHoa") = txt_Tenhanghoa.Text
            sendThang.Columns.Add("GiaBan")
            sendThang.Rows(0)("GiaBan") = txt_Giaban.Text
            sendThang.Columns.Add("NgaySanXuat")
            sendThang.Rows(0)("NgaySanXuat") = dtp_Ngaysanxuat.Text
            sendThang.Columns.Add("NgayHetHan")
            sendThang.Rows(0)("NgayHetHan") = dtp_Ngayhethan.Text
            sendThang.Columns.Add("GhiChu")
            sendThang.Rows(0)("GhiChu") = txt_Note.Text
            sendThang.Columns.Add("LoaiTien")
            sendThang.Rows(0)("LoaiTien") = cbo_Tiente.Text
            sendThang.Columns.Add("DVT")
            sendThang.Rows(0)("DVT") = cbo_DVT.Text
            sendThang.Columns.Add("KhoiLuong")
            sendThang.Rows(0)("KhoiLuong") = txt_Khoiluong.Text

            sendDs.Tables.Add(sendThang)
            Using report As New Report
                report.RegisterData(sendDs)
                Dim i As Integer
                For i = 0 To sendDs.Tables.Count - 1
                    report.GetDataSource(sendDs.Tables(i).TableName).Enabled = True
                Next
                report.Load(Application.StartupPath + "\Report\" + mauTempin)

                report.PrintSettings.Printer = cbo_Mayin.Text
                ' A non-numeric copy count throws here as well, and the Catch shows it under the
                ' same edit-template error text as the designer action.
                report.PrintSettings.Copies = txt_Solanin.Text
                report.PrintSettings.ShowDialog = False
                report.Show()
            End Using

        Catch ex As Exception
            MessageBox.Show("Lỗi sửa mẫu in :" + ex.Message, "Thong Bao", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Process.Start hands the web address to the system's default handler.
    ''' </summary>
    Private Sub mnu_BangGiaDichVu_Click(sender As Object, e As EventArgs)
        Process.Start("http://banggia.example/banggiaphanmeminmavach/")
    End Sub
End Class
End Namespace
