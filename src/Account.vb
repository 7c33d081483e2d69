Module Account
    ' True while a login is still to be done.
    Public Flag As Boolean
    Public Inf() As Info

    ' One web-mail account, a line of accounts.csv.
    Public Structure Info
        Public SiteName, Url, UserName, PassWord, ObjUserName, ObjPassWord, ObjSend As String
        Public FormNumber, LoginType As Integer
    End Structure
End Module
