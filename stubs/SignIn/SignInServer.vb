' Stand-in for the VB program's sign-in and licence server, which can't be had here. It answers the free
' tier for every account and refuses every upgrade key.
Namespace SignIn
    Public Module SignInServer
        ''' <summary>The tier of the account: 0 is the free tier.</summary>
        Public Function SignIn(userName As String, password As String) As Integer
            Return 0
        End Function

        ''' <summary>Whether the key upgrades the account to Pro.</summary>
        Public Function Upgrade(licenceKey As String) As Boolean
            Return False
        End Function
    End Module
End Namespace
