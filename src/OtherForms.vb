' Windows of the wider program that the drills only close; nothing in src/ opens them, so each is a plain empty form.

Public Class Form4
    Inherits Form
End Class

Public Class Form5
    Inherits Form
End Class

Public Class Form6
    Inherits Form
End Class

Public Class Form23
    Inherits Form
End Class

Public Class Form24
    Inherits Form
End Class

Public Class Form25
    Inherits Form
End Class

Public Class Form26
    Inherits Form
End Class

Public Class Form27
    Inherits Form
End Class

Public Class Form28
    Inherits Form
End Class

Public Class Form29
    Inherits Form
End Class

Public Class Form30
    Inherits Form
End Class

Public Class Form36
    Inherits Form
End Class

Public Class Form37
    Inherits Form
End Class

Public Class Form54
    Inherits Form
End Class

Public Class Form55
    Inherits Form
End Class
