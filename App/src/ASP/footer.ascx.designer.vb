Option Strict On
Option Explicit On

Namespace ASP
Partial Public Class footer

End Class
End Namespace
