Option Strict On
Option Explicit On

Namespace Web
Partial Public Class copyright
End Class
End Namespace
