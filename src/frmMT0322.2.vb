Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

End Class
