Imports DevExpress.XtraEditors

Partial Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

End Class
