Public Class Form49

End Class
