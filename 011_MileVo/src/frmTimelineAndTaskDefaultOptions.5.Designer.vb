Partial Class frmTimelineAndTaskDefaultOptions
    Inherits System.Windows.Forms.Form

End Class
