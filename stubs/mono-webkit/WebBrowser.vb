' Stand-in browser engine, not a real one: Mono's WebBrowser control loads it as mono-webkit when
' MONO_BROWSER_ENGINE=webkit. It loads file: pages and pages on this machine, parses their HTML
' and submits forms; it shows a page as its address and text, and runs no script.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions
Imports Mono.WebBrowser

<Engine()> Public Class WebBrowser
    Inherits ContextBoundObject
End Class

Public Class EngineAttribute
    Inherits ProxyAttribute
    Public Overrides Function CreateInstance(ByVal t As Type) As MarshalByRefObject
        Return New Dom(Nothing, Nothing).GetTransparentProxy()
    End Function
End Class

Public Class Node
    Public Tag, Text As String
    Public Attrs As New Dictionary(Of String, String)
    Public Kids As New List(Of Node)
    Public Parent As Node
End Class

' Answers every interface the control asks for (IWebBrowser, INavigation, IDocument, IElement,
' IElementCollection) by method name. B is the browser; El the element, or for a document the
' element that asked; List a collection.
Public Class Dom
    Inherits RealProxy
    Implements IRemotingTypeInfo
    Private B As Dom, El As Node, List As List(Of Node)
    Private Handlers As New Dictionary(Of String, [Delegate])
    Private Ctl As Control, Shown As Label, Url As Uri, Root As Node
    Private Shared Tokens As New Regex("<(/?)([\w!]+)((?:[^>""']|""[^""]*""|'[^']*')*)>|[^<]+")
    Private Shared Attr As New Regex("([\w:-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
    Private Shared Void As String = " br hr img input link meta "

    Public Sub New(ByVal B As Dom, ByVal El As Node, Optional ByVal List As List(Of Node) = Nothing)
        MyBase.New(GetType(MarshalByRefObject))
        Me.B = If(B, Me) : Me.El = El : Me.List = List
    End Sub

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Function CanCastTo(ByVal t As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return True
    End Function

    Public Overrides Function Invoke(ByVal Msg As IMessage) As IMessage
        If TypeOf Msg Is Activation.IConstructionCallMessage Then Return Services.EnterpriseServicesHelper.CreateConstructionReturnMessage(Msg, GetTransparentProxy())
        Dim c As IMethodCallMessage = Msg, a() As Object = c.Args, r As Object = Nothing
        Try
            Select Case c.MethodName
                Case "Load"
                    Ctl = Control.FromHandle(a(0))
                    Shown = New Label With {.Dock = DockStyle.Fill, .UseMnemonic = False}
                    Ctl.Controls.Add(Shown)
                    r = True
                Case "get_Navigation" : r = GetTransparentProxy()
                Case "Go" : B.Go(a(0), Nothing)
                Case "get_Document", "get_Owner" : r = View(El)
                Case "get_DocumentElement" : r = View(B.Root)
                Case "get_Body" : r = View(Find(B.Root, "body").Concat({B.Root}).First())
                Case "get_Title" : r = Find(B.Root, "title").Select(AddressOf Inner).FirstOrDefault()
                Case "get_Forms" : r = Many(Find(B.Root, "form"))
                Case "GetElementsByTagName" : r = Many(Find(B.Root, LCase(a(0))))
                Case "get_All" : r = Many(Find(El, Nothing))
                Case "GetEnumerator" : r = List.Select(AddressOf View).GetEnumerator()
                Case "get_Count" : r = List.Count
                Case "get_Item" : r = View(List(a(0)))
                Case "HasAttribute" : r = El.Attrs.ContainsKey(LCase(a(0)))
                Case "GetAttribute" : El.Attrs.TryGetValue(LCase(a(0)), r)
                Case "get_InnerText" : r = Inner(El)
                Case "get_OuterHTML" : r = Html(El)
                Case "set_OuterHTML"
                    Dim k As List(Of Node) = El.Parent.Kids, i As Integer = k.IndexOf(El)
                    k.RemoveAt(i)
                    Dim p As List(Of Node) = Parse(a(0)).Kids
                    p.ForEach(Sub(n) n.Parent = El.Parent)
                    k.InsertRange(i, p)
                Case "InvokeScript" : Script(Regex.Match(a(0), "'(\w+)\(").Groups(1).Value)
                Case Else
                    If c.MethodName.StartsWith("add_") Then Handlers(c.MethodName.Substring(4)) = a(0)
            End Select
        Catch ex As System.Exception
            Return New ReturnMessage(ex, c)
        End Try
        Return New ReturnMessage(r, Nothing, 0, c.LogicalCallContext, c)
    End Function

    Private Function View(ByVal n As Node) As Object
        Return New Dom(B, n).GetTransparentProxy()
    End Function

    Private Function Many(ByVal l As List(Of Node)) As Object
        Return New Dom(B, Nothing, l).GetTransparentProxy()
    End Function

    ' submit() on a form, or click() on a submit input, sends the form's named inputs.
    Private Sub Script(ByVal Name As String)
        Dim f As Node = El
        If Name = "click" And LCase(Value(El, "type")) = "submit" Then
            Do While f IsNot Nothing AndAlso f.Tag <> "form" : f = f.Parent : Loop
        ElseIf Name <> "submit" Or El.Tag <> "form" Then
            Return
        End If
        Dim q As String = String.Join("&", Find(f, "input").Where(Function(n) n.Attrs.ContainsKey("name")).Select(Function(n) Uri.EscapeDataString(Value(n, "name")) & "=" & Uri.EscapeDataString(Value(n, "value"))))
        If LCase(Value(f, "method")) = "post" Then
            B.Go(Value(f, "action"), q)
        Else
            B.Go(Value(f, "action").Split("?"c)(0) & "?" & q, Nothing)
        End If
    End Sub

    Private Shared Function Value(ByVal n As Node, ByVal Name As String) As String
        Dim v As String = Nothing
        n.Attrs.TryGetValue(Name, v)
        Return If(v, "")
    End Function

    ' Loads the page on the control's thread after Go has returned.
    Private Sub Go(ByVal Address As String, ByVal Body As String)
        Dim u As New Uri(If(Url, New Uri("file:///")), Address), s As String = u.AbsoluteUri, Page As String
        Ctl.BeginInvoke(New MethodInvoker(
            Sub()
                Raise("LoadStarted", New LoadStartedEventArgs(s, ""))
                Try
                    If Not u.IsLoopback Then Throw New Net.WebException("No network: " & s)
                    Dim w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
                    w.Headers("Content-Type") = "application/x-www-form-urlencoded"
                    Page = If(u.IsFile, IO.File.ReadAllText(u.LocalPath), If(Body Is Nothing, w.DownloadString(u), w.UploadString(u, Body)))
                Catch ex As System.Exception
                    Page = "<title>Error</title>" & Esc(ex.Message)
                End Try
                Url = u : Root = Parse(Page)
                Shown.Text = s & vbLf & Inner(Root)
                Raise("LoadCommited", New LoadCommitedEventArgs(s))
                Raise("LoadFinished", New LoadFinishedEventArgs(s))
            End Sub))
    End Sub

    Private Sub Raise(ByVal Name As String, ByVal e As EventArgs)
        Dim d As [Delegate] = Nothing
        If Handlers.TryGetValue(Name, d) Then d.DynamicInvoke(GetTransparentProxy(), e)
    End Sub

    Private Shared Function Parse(ByVal Html As String) As Node
        Dim Top As New Node With {.Tag = "#document"}, Open As Node = Top
        For Each m As Match In Tokens.Matches(Html)
            Dim Tag As String = LCase(m.Groups(2).Value), n As Node = Open
            If Not m.Groups(2).Success Then
                Open.Kids.Add(New Node With {.Text = Net.WebUtility.HtmlDecode(m.Value)})
            ElseIf m.Groups(1).Value = "/" Then
                Do While n IsNot Top AndAlso n.Tag <> Tag : n = n.Parent : Loop
                If n IsNot Top Then Open = n.Parent
            ElseIf Not Tag.StartsWith("!") Then
                n = New Node With {.Tag = Tag, .Parent = Open}
                For Each p As Match In Attr.Matches(m.Groups(3).Value)
                    n.Attrs(LCase(p.Groups(1).Value)) = Net.WebUtility.HtmlDecode(p.Groups(2).Value & p.Groups(3).Value & p.Groups(4).Value)
                Next
                Open.Kids.Add(n)
                If Not Void.Contains(" " & Tag & " ") And Not m.Groups(3).Value.EndsWith("/") Then Open = n
            End If
        Next
        Return Top
    End Function

    ' The elements under n in document order, of the tag given or of any.
    Private Shared Function Find(ByVal n As Node, ByVal Tag As String) As List(Of Node)
        Dim l As New List(Of Node)
        For Each k As Node In n.Kids.Where(Function(x) x.Tag IsNot Nothing)
            If Tag Is Nothing Or k.Tag = Tag Then l.Add(k)
            l.AddRange(Find(k, Tag))
        Next
        Return l
    End Function

    Private Shared Function Inner(ByVal n As Node) As String
        Return If(n.Text, String.Concat(n.Kids.Select(AddressOf Inner)))
    End Function

    Private Shared Function Esc(ByVal s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace("""", "&quot;")
    End Function

    Private Shared Function Html(ByVal n As Node) As String
        If n.Tag Is Nothing Then Return Esc(n.Text)
        Return "<" & n.Tag & String.Concat(n.Attrs.Select(Function(p) " " & p.Key & "=""" & Esc(p.Value) & """")) & ">" &
            String.Concat(n.Kids.Select(AddressOf Html)) & If(Void.Contains(" " & n.Tag & " "), "", "</" & n.Tag & ">")
    End Function
End Class
