Partial Class FrmTerminal
    Inherits System.Windows.Forms.Form

End Class
