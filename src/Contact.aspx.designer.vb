Option Strict On
Option Explicit On


Partial Public Class Contact
End Class
