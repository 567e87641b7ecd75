Namespace Controls.TreeSelector
''' <summary>
''' Hosts a two-row grid, with the sub-header row above the content row.
''' </summary>
Public Class TreeSelector
	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub
End Class

End Namespace
