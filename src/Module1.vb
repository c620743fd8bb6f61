Module Module1
	
	Function SetCursorPosition(ByRef Window As Object, ByRef xPos As Integer, ByRef yPos As Integer) As Boolean

		'Current Window Handle
		Dim hWnd As Integer
		' PositiePixel is desired Cursor location in Pixels
		Dim PositiePixel As POINTAPI
		Dim RETValue As Integer
		On Error GoTo err_SetCursorPosition
		hWnd = Window.hWnd
		' The input is in twips. At 15 twips per pixel, 1500 becomes 100 pixels.
		PositiePixel.x = xPos / Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX
		PositiePixel.y = yPos / Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY
		'   Put coördinates from the Window in Pixels
		RETValue = ClientToScreen(hWnd, PositiePixel)
		' Set the cursor
		RETValue = SetCursorPos(PositiePixel.x, PositiePixel.y)
		SetCursorPosition = RETValue
		Exit Function
' Any failure, such as a Window without an hWnd member, returns False.
err_SetCursorPosition: 
		SetCursorPosition = False
	End Function
End Module
