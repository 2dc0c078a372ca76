Partial Public Class FrmDraw
    Inherits Form

End Class
