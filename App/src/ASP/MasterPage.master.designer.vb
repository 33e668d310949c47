Option Strict On
Option Explicit On


Namespace ASP
Partial Class Heart
End Class
End Namespace
