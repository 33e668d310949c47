Option Strict On
Option Explicit On

Namespace ASP
Partial Public Class test_webform1_aspx

End Class
End Namespace
