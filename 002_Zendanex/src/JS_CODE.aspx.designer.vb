Option Strict On
Option Explicit On

Partial Public Class js_code
End Class
