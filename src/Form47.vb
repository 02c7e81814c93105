Public Class Form47

End Class
