Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm

End Class
