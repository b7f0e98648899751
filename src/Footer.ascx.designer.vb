Partial Public Class Footer

End Class
