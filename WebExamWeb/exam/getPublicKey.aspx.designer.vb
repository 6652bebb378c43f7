Option Strict On
Option Explicit On


Partial Public Class getPublicKey
End Class
