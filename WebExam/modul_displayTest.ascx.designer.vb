Option Strict On
Option Explicit On


Partial Public Class modul_displayTest

End Class
