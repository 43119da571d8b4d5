Namespace BarCodePrinter
    ''' <summary>
    ''' The signed-in account's tier (0 is the free tier) and the program's version. Only a successful
    ''' sign-in in Login sets pro.
    ''' </summary>
    Public Module Connect
        Public pro As Int32 = 0
        Public version As String = Application.ProductVersion
    End Module
End Namespace
