''' <summary>
''' Sizes the panel to 320 by 312 before Initialize runs.
''' </summary>
Public Class DsgVisorXY

	Public Sub New()
		MyBase.New()

		'Este llamado es exigido por el Diseñador de Windows Forms.
		InitializeComponent()

		'Agregue cualquier inicialización después del llamado a InitializeComponent()
		Initialize()
	End Sub

	Public Sub New(ByVal RenderCtl As Control)
		MyBase.New()
	End Sub

	Protected Sub Initialize()


	End Sub

End Class
