''' <summary>
''' An ImageViewer entry that pairs a thumbnail with an arbitrary object and draws the thumbnail
''' with a short caption below it, outlined when selected. The caption and description come from
''' stored text when set, otherwise from the object through IDescribible or INameable. Height adds
''' the caption's measured height to the border rectangle's height.
''' </summary>
<CLSCompliant(True)> Public Class ImageItem
	Inherits ItemBase

	Private obj As Object
	Private img As Image
	Private intDescription As String

	Protected intThumbSize As Size
	Protected intAllowDeletions As Boolean


	Public Sub New(ByVal ParentCtl As ImageViewer, ByVal objPtr As Object, ByVal newImage As Image, ByVal BorderRect As Rectangle)
		MyBase.New(ParentCtl)
		obj = objPtr
		img = newImage
		intRectangle = BorderRect
		intAllowDeletions = False
		' Size is a value type, so later changes to the parent's DefaultThumbSize do not reach
		' this item.
		intThumbSize = ParentCtl.DefaultThumbSize

		' Selection colours follow the parent's ForeColor as it was at construction.
		intBrushSelected.Color = intParentControl.ForeColor
		intPen.Color = intParentControl.ForeColor
	End Sub

	Public Property Image() As Image
		Get
			Return img
		End Get
		Set(ByVal Value As Image)
			img = Value
		End Set
	End Property

	Public Property AllowDeletions() As Boolean
		Get
			Return intAllowDeletions
		End Get
		Set(ByVal Value As Boolean)
			intAllowDeletions = Value
		End Set
	End Property

	Public Property BordersRectangle() As Rectangle
		Get
			Return intRectangle
		End Get
		Set(ByVal Value As Rectangle)
			intRectangle = Value
		End Set
	End Property

	Public Property objPtr() As Object
		Get
			Return obj
		End Get
		Set(ByVal Value As Object)
			obj = Value
		End Set
	End Property

	Public Property Description() As String
		Get
			' Falls back first to the object's Description, then to its Name, and finally to "".
			If intDescription Is String.Empty Or intDescription Is Nothing Then
				If TypeOf obj Is CYSANEX.Core.IDescribible Then
					Return CType(obj, CYSANEX.Core.IDescribible).Description
				ElseIf TypeOf obj Is CYSANEX.Core.INameable Then
					Return CType(obj, CYSANEX.Core.INameable).Name
				Else
					Return ""
				End If
			Else
				Return intDescription
			End If
		End Get
		Set(ByVal Value As String)
			If Value Is Nothing Then
				intDescription = ""
			Else
				intDescription = Value
			End If
		End Set
	End Property

	Public Property BriefDescription() As String
		Get
			' Unlike Description, this prefers the object's brief text over the stored string.
			' Both properties share intDescription, so setting either one changes the other.
			If TypeOf obj Is CYSANEX.Core.IDescribible Then
				Return CType(obj, CYSANEX.Core.IDescribible).BriefDescription
			Else
				Return intDescription
			End If
		End Get
		Set(ByVal Value As String)
			If Value Is Nothing Then
				intDescription = ""
			Else
				intDescription = Value
			End If
		End Set
	End Property


	Public Overrides ReadOnly Property Height() As Integer
		Get
			' Any non-Nothing text, even "", adds caption space. Example: a 64 px rectangle with a
			' 13.8 px caption gives 64 + 2 + 13.8, which is converted to 80.
			If Not intDescription Is Nothing Then
				Return intRectangle.Height + 2 + MessureString(intDescription).Height
			ElseIf TypeOf obj Is CYSANEX.Core.INameable Then
				Return intRectangle.Height + 2 + MessureString(CType(obj, CYSANEX.Core.INameable).Name).Height
			Else
				Return intRectangle.Height
			End If
		End Get
	End Property

	''' <summary>
	''' If measuring throws, a message is sent and the result stays at an empty SizeF, so Height
	''' adds only the 2 px gap.
	''' </summary>
	Protected Function MessureString(ByVal str As String) As SizeF
		Try
			Dim g As Graphics = intParentControl.CreateGraphics()
			MessureString = g.MeasureString(str, intFont)
			g.Dispose()
		Catch ex As Exception
			CYSANEX.Core.MessageManager.Send(Me, New CYSANEX.Core.MessageEventArgs("Excepción en " & ToString() & " MessureString", CYSANEX.Core.MessageEventArgs.EMessageType.Exception))
		End Try
	End Function

	Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
		Dim str As String = ""

		' The image is always scaled to the thumbnail size, whatever its own dimensions.
		p.Graphics.DrawImage(img, X, Y, intThumbSize.Width, intThumbSize.Height)
		If Not intDescription Is Nothing Then
			' Captions longer than 8 characters are cut to 6 plus "...": "Landscape01" becomes
			' "Landsc...".
			If Len(intDescription) > 8 Then
				str = Mid(intDescription, 1, 6) & "..."
			Else
				str = intDescription
			End If
		ElseIf TypeOf obj Is CYSANEX.Core.INameable Then

			If Len(CType(obj, CYSANEX.Core.INameable).Name) > 8 Then
				str = Mid(CType(obj, CYSANEX.Core.INameable).Name, 1, 6) & "..."
			Else
				str = CType(obj, CYSANEX.Core.INameable).Name
			End If
		End If

		' The 2 px gap below the thumbnail matches the one counted in Height.
		p.Graphics.DrawString(str, intFont, intBrushText, X, Y + intThumbSize.Height + 2)

		If intSelectObj.IsSelected Then
			' The outline sits 1 px outside the thumbnail on every side.
			p.Graphics.DrawRectangle(intPen, New Rectangle(X - 1, Y - 1, intThumbSize.Width + 2, intThumbSize.Height + 2))
		End If

	End Sub


End Class
