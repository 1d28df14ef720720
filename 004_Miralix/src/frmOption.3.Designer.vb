Partial Class frmOption
	Inherits System.Windows.Forms.Form

End Class
