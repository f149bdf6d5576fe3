Partial Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

End Class
