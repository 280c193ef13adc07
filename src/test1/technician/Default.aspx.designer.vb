Namespace test1
Partial Public Class _Default2
End Class
End Namespace
