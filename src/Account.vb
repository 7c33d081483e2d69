Module Account
    ''' <summary>
    ''' True while a login is still to be done.
    ''' </summary>
    Public Flag As Boolean
    Public Inf() As Info

    ''' <summary>
    ''' One web-mail account, as a line of accounts.csv holds it.
    ''' </summary>
    Public Structure Info
        Public SiteName As String
        Public Url As String
        Public UserName As String
        Public PassWord As String
        Public ObjUserName As String
        Public ObjPassWord As String
        Public FormNumber As Integer
        Public ObjSend As String
        Public LoginType As Integer
    End Structure
End Module
