Option Strict On
Option Explicit On


Partial Public Class Send_Config
End Class
