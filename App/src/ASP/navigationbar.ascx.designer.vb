Option Strict On
Option Explicit On


Namespace ASP
Partial Public Class navigationbar
End Class
End Namespace
