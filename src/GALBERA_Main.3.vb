Partial Public Class GALBERA_Main
    Inherits System.Windows.Forms.Form

End Class
