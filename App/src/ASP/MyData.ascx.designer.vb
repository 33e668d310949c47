Option Strict On
Option Explicit On


Namespace ASP
Partial Public Class MyData

End Class
End Namespace
