Partial Public Class PresentationProDefaultOptionsWPF
	Inherits System.Windows.Controls.UserControl

End Class
