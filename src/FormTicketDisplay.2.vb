Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

End Class
