Public Class Form1
    Private Num As Integer

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Lines() As String = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "accounts.csv"))
        ReDim Inf(Lines.Length - 1)
        For i As Integer = 0 To Lines.Length - 1
            Dim f() As String = Split(Lines(i), ",")
            With Inf(i)
                .SiteName = f(0) : .Url = f(1) : .UserName = f(2) : .PassWord = f(3) : .ObjUserName = f(4)
                .ObjPassWord = f(5) : .FormNumber = CInt(f(6)) : .ObjSend = f(7) : .LoginType = CInt(f(8))
                ListBox1.Items.Add(New WebPage(.SiteName & " " & .UserName, .Url))
            End With
        Next
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        LoginCheckFlag = CheckBox1.Checked
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        If ListBox1.SelectedIndex < 0 Then Return
        Num = ListBox1.SelectedIndex
        Flag = True
        InfoseekFlag = 1
        WebBrowser1.Navigate(CType(ListBox1.SelectedItem, WebPage).Url)
    End Sub

    ''' <summary>
    ''' Hands each page to the account's login function until one returns 0 (submitted).
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        If Not Flag Then Return
        Dim Result As Integer
        Select Case Inf(Num).LoginType
            Case 1 : Result = LoginType1(WebBrowser1, Num)
            Case 2 : Result = LoginType2(WebBrowser1, Num)
            Case 3 : Result = LoginType3(WebBrowser1, Num)
            Case 4 : Result = LoginType4(WebBrowser1, Num)
        End Select
        If Result = 0 Then Flag = False
    End Sub
End Class
