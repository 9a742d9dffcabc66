''' <summary>
''' Declares Win32 GDI functions from gdi32, with the constants they take. They cover selecting
''' stock objects such as the DC brush, setting its color and the raster mix mode, copying pixel
''' blocks, creating hatch brushes and deleting GDI objects.
''' </summary>
Friend Module APIs

	Public Declare Function SetDCBrushColor Lib "gdi32" Alias "SetDCBrushColor" (ByVal hdc As IntPtr, ByVal crColor As Integer) As Integer

	Public Declare Function SetROP2 Lib "gdi32" Alias "SetROP2" (ByVal hdc As IntPtr, ByVal fnDrawMode As Integer) As Integer

	Public Declare Function SelectObject Lib "gdi32" Alias "SelectObject" (ByVal hdc As IntPtr, ByVal hgdiobj As IntPtr) As IntPtr

	Public Declare Function GetStockObject Lib "gdi32" Alias "GetStockObject" (ByVal fnObject As IntPtr) As IntPtr

	Public Declare Function GetROP2 Lib "gdi32" Alias "GetROP2" (ByVal hdc As Integer) As Integer

	Public Declare Function BitBlt Lib "gdi32" Alias "BitBlt" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
	''' <summary>
	''' Stock object index for GetStockObject. Once that brush is selected into a DC,
	''' SetDCBrushColor changes its fill color without creating a new brush.
	''' </summary>
	Public Const DC_BRUSH As Integer = 18
	''' <summary>
	''' Raster operation for BitBlt's dwRop that copies source pixels straight to the destination.
	''' </summary>
	Public Const SRCCOPY As Integer = 13369376 'from windows

	Public Declare Function CreateHatchBrush Lib "gdi32" Alias "CreateHatchBrush" (ByVal fnStyle As Integer, ByVal clrref As Integer) As IntPtr

	'Brush Types
	Public Const HS_HORIZONTAL As Integer = 0
	''' <summary>
	''' Hatch styles passed as CreateHatchBrush's fnStyle.
	''' </summary>
	Public Const HS_VERTICAL As Integer = 1
	Public Const HS_FDIAGONAL As Integer = 2
	Public Const HS_BDIAGONAL As Integer = 3
	Public Const HS_CROSS As Integer = 4
	Public Const HS_DIAGCROSS As Integer = 5

	''' <summary>
	''' A brush from CreateHatchBrush should be released here once it is no longer selected into a
	''' DC.
	''' </summary>
	Public Declare Function DeleteObject Lib "gdi32" Alias "DeleteObject" (ByVal hObject As IntPtr) As Boolean

End Module
