' Each job runs from Form1 as the program makes it, on pages written here and loaded by the
' stand-in engine in stubs/.
Public Class LoginTests
    Private Dir As String = AppDomain.CurrentDomain.BaseDirectory & "/"
    Private Const F As String = "<input name=user><input name=pass>"

    ' login.html is First until a Logout page loads, then a form of Fields; each account
    ' ("site,...", the Url left out) is double-clicked in turn. Returns the addresses loaded.
    Private Function Run(ByVal Fields As String, ByVal First As String, ByVal ParamArray Accounts() As String) As String
        Dim Form As String = "<form action=wrong.html></form><form action=done.html>" & Fields & "<input type=submit name=submit></form>"
        Dim Login As String = New Uri(Dir & "login.html").AbsoluteUri, Seen As String = ""
        File.WriteAllText(Dir & "login.html", If(First, Form))
        File.WriteAllLines(Dir & "accounts.csv", Accounts.Select(Function(a) Replace(a, ",", "," & Login & ",", 1, 1)))
        Dim w As New fmailer.Form1
        w.Show()
        CType(w.Controls("CheckBox1"), CheckBox).Checked = First IsNot Nothing
        AddHandler CType(w.Controls("WebBrowser1"), WebBrowser).Navigated,
            Sub(s, e)
                Seen &= e.Url.ToString() & " "
                If Seen.Contains("Logout") Then File.WriteAllText(Dir & "login.html", Form)
            End Sub
        Dim l As ListBox = w.Controls("ListBox1")
        For i As Integer = 0 To Accounts.Length - 1
            l.SelectedIndex = i
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(l, {EventArgs.Empty})
            Dim t As Date = Now.AddSeconds(2)
            Do While Now < t : Application.DoEvents() : Loop
        Next
        w.Close()
        Return Seen
    End Function

    <Fact> Public Sub ListsTheAccountsOfTheFile()
        File.WriteAllLines(Dir & "accounts.csv", {"a,u,ann,p,x,y,0,s,1", "b,u,bob,p,x,y,0,s,2"})
        Dim w As New fmailer.Form1
        w.Show()
        Assert.Equal({"a ann", "b bob"}, CType(w.Controls("ListBox1"), ListBox).Items.Cast(Of Object).Select(Function(o) o.ToString()))
        w.Close()
    End Sub

    <Fact> Public Sub Type1SendsTheFormOfFormNumber()
        Assert.Contains("done.html?user=al&pass=pw&", Run(F, Nothing, "t1,al,pw,user,pass,1,submit,1"))
    End Sub

    <Fact> Public Sub Type2ClicksTheSubmitInput()
        Assert.Contains("done.html?user=al&pass=pw&", Run(F, Nothing, "t2,al,pw,user,pass,0,x,2"))
    End Sub

    <Fact> Public Sub Type3SplitsTheUserNameAtTheAt()
        Assert.Contains("done.html?x=a&y=b&pass=pw&", Run("<input name=x><input name=y><input name=pass>", Nothing, "t3,a@b,pw,x@y,pass,0,x,3"))
    End Sub

    <Fact> Public Sub Type4FillsTheSecondField()
        Assert.Contains("done.html?user=&user=al&pass=pw&", Run("<input name=user><input name=user><input name=pass>", Nothing, "t4,al,pw,user,pass,1,submit,4"))
    End Sub

    <Fact> Public Sub LoggedInAccountsAreLoggedOutFirst()
        Directory.CreateDirectory(Dir & "ym")
        File.WriteAllText(Dir & "ym/Logout.html", "完全にログアウトしました。")
        Assert.Matches("ym/Logout.html .*login.html .*done.html\?user=al&", Run(F, "ログアウト <a href=./ym/Logout.html>x</a>", "YAHOO,al,pw,user,pass,1,submit,1"))
        Assert.Matches("^\S+ https://register.www.infoseek.co.jp/Logout\S+ \S+login.html .*done.html\?user=al&", Run(F, F, "infoseek,al,pw,user,pass,1,submit,1"))
        Assert.Contains("http://mail.google.com/mail/?logout&hl=ja", Run(F, "<title>受信トレイ</title>", "Gmail,al,pw,user,pass,1,submit,1"))
    End Sub

    <Fact> Public Sub AMissingFieldSubmitsNothingAndTheNextAccountStillLogsIn()
        Assert.Matches("^\S+login.html \S+login.html \S+done.html\?user=al&pass=pw&\S+ $", Run(F, Nothing, "t1,al,pw,no,pass,1,submit,1", "t1,al,pw,user,pass,1,submit,1"))
    End Sub
End Class
