Option Strict On
Option Explicit On

Partial Public Class groupassign
End Class
