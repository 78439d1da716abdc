Imports System.Drawing
#Region "Public Clases"
#End Region
#Region "About Class"
'********************************************************************************
'****       Allows you break a text in array of words using the 
'          spaces as text separators.
'          While drawing the text on screen the array is examined and if
'          the next element of the array can fit in one line the drawing
'          object then draw in that line in case there is not enough 
'        	  room to draw the phrase the clas currently generates a line
'           return and draw the rest of the phrase on the next line
'********************************************************************************
#End Region

Public Class TextArrayWrapper
#Region "Internal Varaibles"
	Private intText As String
	Private intTextA() As String
	Private intLenghtA() As SizeF
	Private intBounds As Rectangle
	Private intMaxWitdh As Single
	Private intDefaultWitdh As Single
#End Region
#Region "Public Properties"
	Property Text() As String
		Get
			Return intText
		End Get
		Set(ByVal Value As String)
			intText = Value
			If Value Is Nothing Or Value Is String.Empty Then
				Reset()
			End If
		End Set
	End Property

	Property WrappWidth() As Single
		Get
			Return intBounds.Width
		End Get
		Set(ByVal Value As Single)
			intBounds.Width = CInt(Value)
			intDefaultWitdh = Value
		End Set
	End Property
	Property Size() As Size
		Get
			Return intBounds.Size
		End Get
		Set(ByVal Value As Size)
			intBounds.Size = Value
			intDefaultWitdh = Value.Width
		End Set
	End Property
	Property Bounds() As Rectangle
		Get
			Return intBounds
		End Get
		Set(ByVal Value As Rectangle)
			intBounds = Value
			intDefaultWitdh = Value.Width
		End Set
	End Property
#Region "Porpiedades de posicion"
	Property Y() As Integer
		Get
			Return intBounds.Y
		End Get
		Set(ByVal Value As Integer)
			intBounds.Y = Value
		End Set
	End Property
	Property X() As Integer
		Get
			Return intBounds.X
		End Get
		Set(ByVal Value As Integer)
			intBounds.X = Value
		End Set
	End Property
	ReadOnly Property WrappedTextHeight() As Single
		Get
			Dim l, h As Single, i As Integer, b As Integer, e As Integer

			'If existe un retorno de carro en cuyo caso el textarraywrapper
			'solo revisara la primera linia para sacar un valor aproximado
			'En caso de que no se haya utilizado el metodo de 
			'WrappText
			' a la variable a la hora de llamar a la función esta
			' debera ser inicializada con el valor 0, caso contrario
			' comenzara a contar desde ese otro valor. 

			If intLenghtA Is Nothing Then
				If intBounds.Y < 10 Then
					Return 10
				Else
					Return intBounds.Y
				End If
			End If

			If InStr(intText, vbNewLine, CompareMethod.Text) > 0 Then
				h = intBounds.Y + intLenghtA(0).Height
				l = intLenghtA(0).Width
				For i = 1 To intTextA.GetUpperBound(0)
					b = InStrReturnChar(intTextA(i), e)
					If b > 0 Then
						l = 0
						h += intLenghtA(i).Height + 2
					ElseIf l + intLenghtA(i).Width > intBounds.Width - 20 Then
						l = 0
						h += intLenghtA(i).Height + 2
					End If
					l += intLenghtA(i).Width
				Next
			Else
				h = intBounds.Y + intLenghtA(0).Height
				l = intLenghtA(0).Width
				For i = 1 To intTextA.GetUpperBound(0)
					If (l + intLenghtA(i).Width) > intBounds.Width - 20 Then
						l = 0
						h += intLenghtA(i).Height + 2
					End If
					l += intLenghtA(i).Width
				Next
			End If
			Return h
		End Get
	End Property
#End Region
#Region "GettersOfTextArryAnWithArray"
	ReadOnly Property TextArray() As String()
		Get
			Return intTextA
		End Get
	End Property
	ReadOnly Property LenghtArray() As SizeF()
		Get
			Return intLenghtA
		End Get
	End Property
#End Region
#End Region
#Region "Public Methods"

	Public Sub WrappText(ByVal G As Graphics, ByVal Font As Font)
		If intText <> String.Empty Then
			intMaxWitdh = 0
			intTextA = Text.Split(CType(" ", Char))
			ReDim intLenghtA(intTextA.GetUpperBound(0))
			Dim i As Integer
			For i = 0 To intTextA.GetUpperBound(0)
				intLenghtA(i) = G.MeasureString(intTextA(i), Font)
				If intMaxWitdh < intLenghtA(i).Width Then
					intMaxWitdh = intLenghtA(i).Width
				End If
			Next
			If intMaxWitdh > intBounds.Width Then
				intBounds.Width = CInt(intMaxWitdh)
			Else
				intBounds.Width = CInt(intDefaultWitdh)
			End If
		End If
	End Sub
	Protected Function WrappPhrase() As String()
		Dim ARR As String(), i As Integer, l As String, k As Integer
		l = intText
		Dim t As Integer
		ARR = New String() {"Nothing"}
		i = InStrReturnChar(l, t)
		If i Then
			Do
				ReDim Preserve ARR(k)
				ARR(k) = Left(l, i - 1)
				l = Right(l, Len(l) - i - t)
				i = InStrReturnChar(l, t)
				k += 1
			Loop While i > 0
			ReDim Preserve ARR(k)
			ARR(k) = l
		Else
			ARR(0) = l
		End If
		Return ARR
	End Function
	Public Shared Function WrappText(ByVal Text As String, ByVal G As Graphics, ByVal Font As Font) As TextArrayWrapper
		If Text <> String.Empty Then
			Dim r As New TextArrayWrapper, i As Integer
			r.intTextA = Text.Split(CType(" ", Char))
			ReDim r.intLenghtA(r.intTextA.GetUpperBound(0))
			For i = 0 To r.intTextA.GetUpperBound(0)
				r.intLenghtA(i) = G.MeasureString(r.intTextA(i), Font)
			Next
			'Return textarraywrapper
			Return r
			'Else of existing text
		Else
			'Return a new and empty textarraywrapper
			Return New TextArrayWrapper
		End If
	End Function

	Public Sub Draw(ByVal Text As String, ByVal G As Graphics, ByVal Font As Font, ByVal BrushFont As Brush)
		Dim t As TextArrayWrapper
		t = WrappText(Text, G, Font)
		t.Text = Text
		t.Bounds = intBounds
		t.Draw(G, Font, BrushFont)
	End Sub
	Public Shared Function InStrReturnChar(ByVal t As String, ByRef CharLenght As Integer) As Integer
		Dim l As Integer, s As String
		l = InStr(t, vbCr, CompareMethod.Text)
		If l > 0 Then
			s = Mid(t, l, 2)
			If s = vbCr Then
				CharLenght = 0
				Return l
			End If
		End If
		If (t Like "*" + vbCrLf + "*") Then
			l = InStr(t, vbCrLf, CompareMethod.Text)
			If l > 0 Then
				CharLenght = 1
				Return l
			End If
		End If
		l = InStr(t, vbCrLf, CompareMethod.Text)
		If l > 0 Then CharLenght = 1

		Return l
	End Function
	Public Sub Draw(ByVal G As Graphics, ByVal Font As Font, ByVal BrushFont As Brush)


		If intTextA Is Nothing Then
			Return
		End If

		If intText = "" Then
			Return
		End If
		Dim ARR As String(), phrase As TextArrayWrapper, ml As Single, i As Integer, j As Integer, lngh As Integer, all As String, mt As Single

		ARR = WrappPhrase()
		ml = G.MeasureString(" ", Font).Height
		mt = intBounds.Y   'Mt varible Lenght temporal
		For i = 0 To ARR.GetUpperBound(0)
			If ARR(i) = "" Then mt += ml + 2 : Continue For
			phrase = WrappText(ARR(i), G, Font)
			intTextA = phrase.TextArray
			intLenghtA = phrase.LenghtArray
			all = intTextA(0)
			lngh = CInt(intLenghtA(0).Width)
			For j = 1 To intTextA.GetUpperBound(0)
				If lngh + intLenghtA(j).Width > intBounds.Width - 20 Then
					G.DrawString(all, Font, BrushFont, intBounds.X, mt)
					all = intTextA(j)
					lngh = 0
					mt += ml + 2
				Else
					all = all & " " & intTextA(j)
				End If
				lngh = CInt(lngh + intLenghtA(j).Width)
			Next
			G.DrawString(all, Font, BrushFont, intBounds.X, mt)
			mt += ml + 2
		Next

	End Sub
	Public Sub Reset()
		intLenghtA = Nothing
		intTextA = Nothing
	End Sub
#End Region

End Class
