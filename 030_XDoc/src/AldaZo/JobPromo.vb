Namespace AldaZo

	Partial Public Class JobPromo
		Inherits System.Windows.Forms.Form
		' Controls

	End Class

End Namespace
