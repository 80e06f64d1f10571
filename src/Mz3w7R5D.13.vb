Partial Public Class Mz3w7R5D

End Class
