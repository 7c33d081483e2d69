''' <summary>
''' The program's browser control.
''' </summary>
Public Class ExWebBrowser
    Inherits WebBrowser
End Class
