Option Strict On
Option Explicit On

Namespace ASP
Partial Public Class datagriddataentry_datasummary_aspx

End Class
End Namespace
