' Defines VB6 scale modes, colors, system colors and fill styles as public Integer fields in a
' module, so converted code can keep using the old names. The small enums that follow carry just
' one member each, with the same number as the matching field where one exists. The fields are
' variables, not Const, so code can change them and they cannot appear where a constant expression
' is required.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module VB6Constants
	''' <summary>
	''' Scale mode codes 0 to 10; vbTwips = 1 matches ScaleModeConstants.vbTwips.
	''' </summary>
	Public vbUser As Integer = 0
	Public vbTwips As Integer = 1
	Public vbPoints As Integer = 2
	Public vbPixels As Integer = 3
	Public vbCharacters As Integer = 4
	Public vbInches As Integer = 5
	Public vbMillimeters As Integer = 6
	Public vbCentimeters As Integer = 7
	Public vbHimetric As Integer = 8
	Public vbContainerPosition As Integer = 9
	Public vbContainerSize As Integer = 10
	''' <summary>
	''' Colors are packed as &amp;HBBGGRR with red in the low byte, so vbYellow = &amp;HFFFF is full
	''' red plus full green and vbBlue sits in the high byte.
	''' </summary>
	Public vbBlack As Integer = &H0
	Public vbRed As Integer = &HFF
	Public vbGreen As Integer = &HFF00
	Public vbYellow As Integer = &HFFFF
	Public vbBlue As Integer = &HFF0000
	Public vbMagenta As Integer = &HFF00FF
	Public vbCyan As Integer = &HFFFF00
	Public vbWhite As Integer = &HFFFFFF
	''' <summary>
	''' System colors set the top bit and keep an index in the low byte, so as Integer they are
	''' negative: &amp;H80000000 is -2147483648.
	''' </summary>
	Public vbScrollBars As Integer = &H80000000
	Public vbDesktop As Integer = &H80000001
	Public vbActiveTitleBar As Integer = &H80000002
	Public vbInactiveTitleBar As Integer = &H80000003
	Public vbMenuBar As Integer = &H80000004
	Public vbWindowBackground As Integer = &H80000005
	Public vbWindowFrame As Integer = &H80000006
	Public vbMenuText As Integer = &H80000007
	Public vbWindowText As Integer = &H80000008
	Public vbTitleBarText As Integer = &H80000009
	Public vbActiveBorder As Integer = &H8000000A
	Public vbInactiveBorder As Integer = &H8000000B
	Public vbApplicationWorkspace As Integer = &H8000000C
	Public vbHighlight As Integer = &H8000000D
	Public vbHighlightText As Integer = &H8000000E
	Public vbButtonFace As Integer = &H8000000F
	Public vbButtonShadow As Integer = &H80000010
	Public vbGrayText As Integer = &H80000011
	Public vbButtonText As Integer = &H80000012
	Public vbInactiveCaptionText As Integer = &H80000013
	Public vb3DHighlight As Integer = &H80000014
	Public vb3DDKShadow As Integer = &H80000015
	Public vb3DLight As Integer = &H80000016
	''' <summary>
	''' vb3DFace and vb3Dshadow repeat the values of vbButtonFace and vbButtonShadow, so a
	''' comparison by value cannot tell them apart.
	''' </summary>
	Public vb3DFace As Integer = &H8000000F
	Public vb3Dshadow As Integer = &H80000010
	Public vbInfoText As Integer = &H80000017
	Public vbInfoBackground As Integer = &H80000018
	''' <summary>
	''' Fill style codes 0 to 7; VbFSTransparent = 1 matches FillStyleConstants.vbFSTransparent.
	''' </summary>
	Public VbFSSolid As Integer = 0
	Public VbFSTransparent As Integer = 1
	Public VbHorizontalLine As Integer = 2
	Public VbVerticalLine As Integer = 3
	Public VbUpwardDiagonal As Integer = 4
	Public VbDownwardDiagonal As Integer = 5
	Public VbCross As Integer = 6
	Public VbDiagonalCross As Integer = 7

End Module

''' <summary>
''' VB6 drawing setting codes, as the forms' designer code assigns them to a HydroPictureBox.
''' </summary>
Public Enum DrawModeConstants
	vbCopyPen = 13
End Enum

Public Enum DrawStyleConstants
	vbSolid = 0
End Enum

Public Enum FillStyleConstants
	vbFSTransparent = 1
End Enum

Public Enum ScaleModeConstants
	vbTwips = 1
End Enum
