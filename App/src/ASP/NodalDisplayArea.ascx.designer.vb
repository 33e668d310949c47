Option Strict On
Option Explicit On

Namespace ASP
Partial Class NodalDisplayArea
End Class
End Namespace
