Option Strict On
Option Explicit On

Namespace ASP
Partial Public Class DocumentArea
End Class
End Namespace
