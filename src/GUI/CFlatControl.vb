' Paints a flat border and drop-down button over a Win32 edit box or combo box, replacing the
' standard 3D look with colours from mGUI. Attach stores the control's handle and, for a combo,
' its parent and edit child, and hooks each of them with a Subclasser. Each hook handler reacts to
' paint, focus or close-up messages by calling OnPaint. OnPaint picks a draw style from the focus
' and drop-down state and hands it to DrawEdit or DrawCombo. Those draw lines and fills straight
' onto a device context with GDI, using Draw3DRect and DrawComboDropDownGlyph.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace GUI
Friend Class CFlatControl
	
	'---------------------------------------------------------------------------------------
	' Module    : CFlatControl
	' Purpose   : Draws standar Windows Xp/2000 controls as Flat
	'---------------------------------------------------------------------------------------
	' API
	
	
	
	
	
	
	
    Private Declare Function GetClientRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer
	Private Declare Function ScreenToClient Lib "user32" (ByVal hWnd As Integer, ByRef lpPoint As POINTAPI) As Integer
	Private Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
	Private Declare Function ReleaseDC Lib "user32" (ByVal hWnd As Integer, ByVal hDc As Integer) As Integer
	Private Declare Function GetParent Lib "user32" (ByVal hWnd As Integer) As Integer
	Private Declare Function InflateRect Lib "user32" (ByRef lpRect As RECT, ByVal x As Integer, ByVal y As Integer) As Integer
	Private Declare Function OffsetRect Lib "user32" (ByRef lpRect As RECT, ByVal x As Integer, ByVal y As Integer) As Integer
	Private Declare Function IsWindowEnabled Lib "user32" (ByVal hWnd As Integer) As Integer
	Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
	Private Declare Function InvalidateRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As RECT, ByVal bErase As Integer) As Integer
	Private Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer
	Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer
	Private Declare Function PtInRect Lib "user32" (ByRef lpRect As RECT, ByVal x As Integer, ByVal y As Integer) As Integer
    Private Declare Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Integer) As Integer
    Private Declare Function CreatePen Lib "gdi32" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
	Private Declare Function SelectObject Lib "gdi32" (ByVal hDc As Integer, ByVal hObject As Integer) As Integer
	Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
	Private Declare Function MoveToEx Lib "gdi32" (ByVal hDc As Integer, ByVal x As Integer, ByVal y As Integer, ByRef lpPoint As POINTAPI) As Integer
	Private Declare Function LineTo Lib "gdi32" (ByVal hDc As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
    Private Declare Function OleTranslateColor Lib "OLEPRO32.DLL" (ByVal OLE_COLOR As Integer, ByVal HPALETTE As Integer, ByRef pccolorref As Integer) As Integer
	Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
	Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
	Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByRef lpsz2 As String) As Integer
	Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	Private Declare Function GetWindow Lib "user32" (ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
	Private Declare Function GetFocus Lib "user32" () As Integer
    Private Declare Function SetWindowTheme Lib "uxtheme.dll" (ByVal hWnd As Integer, ByRef pszSubAppName As Integer, ByRef pszSubIdList As Integer) As Integer
	Private Declare Function RedrawWindow Lib "user32" (ByVal hWnd As Integer, ByVal lprcUpdate As Integer, ByVal hrgnUpdate As Integer, ByVal fuRedraw As Integer) As Integer
	Private Declare Function FillRect Lib "user32" (ByVal hDc As Integer, ByRef lpRect As RECT, ByVal hBrush As Integer) As Integer
	'- Constants
	'-- Messages
	Private Const WM_COMMAND As Integer = &H111s
	Private Const WM_PAINT As Integer = &HFs
	Private Const WM_TIMER As Integer = &H113s
	Private Const WM_MOUSEMOVE As Integer = &H200s
	Private Const WM_LBUTTONDOWN As Integer = &H201s
	Private Const WM_LBUTTONUP As Integer = &H202s
	Private Const WM_SETFOCUS As Integer = 7
	Private Const WM_KILLFOCUS As Integer = 8
	Private Const SM_CXHTHUMB As Short = 10
	Private Const PS_SOLID As Short = 0
	Private Const GWL_EXSTYLE As Short = -20
	Private Const GWL_STYLE As Short = (-16)
	Private Const WS_EX_CLIENTEDGE As Integer = &H200
	Private Const WS_EX_RIGHT As Integer = &H1000
	Private Const WS_EX_LEFTSCROLLBAR As Integer = &H4000
    Private Const CBS_DROPDOWN As Integer = &H2
    Private Const CBS_DROPDOWNLIST As Integer = &H3
    Private Const CBN_DROPDOWN As Short = 7
    Private Const CBN_CLOSEUP As Short = 8
    Private Const CB_GETDROPPEDSTATE As Integer = &H157s
    Private Const GW_CHILD As Short = 5
    Private Const RDW_ALLCHILDREN As Integer = 128 ' Includes all descendant windows
    Private Const RDW_ERASE As Integer = 4 ' Causes the affected windows (as specified by the flags RDW_ALLCHILDREN and RDW_ERASENOW) to receive a WM_ERASEBKGND message
    Private Const RDW_ERASENOW As Integer = 512 ' Causes the affected windows (as specified by the flags RDW_ALLCHILDREN and RDW_NOERASE) to receive any pending WM_ERASEBKGND messages before RedrawWindow returns but after any WM_NCPAINT message
    Private Const RDW_INTERNALPAINT As Integer = 2 ' Causes any pending internal paint messages to be retrieved. (Not recommended)
    Private Const RDW_INVALIDATE As Integer = 1 ' Invalidates lprcUpdate or hrgnUpdate (only one may be non-NULL); if both are NULL, the entire windows is invalidated
    Private Const RDW_UPDATENOW As Integer = 256 ' Same as: UpdateWindow(hWnd); except hWnd need not be the handle of a window created by the calling thread
    Private Const RDW_VALIDATE As Integer = 8 ' Validates lprcUpdate or hrgnUpdate (only one may be non-NULL); if both are NULL, the entire windows is validated
	'- Enums
	Private Enum EDrawStyle
		FC_DRAWNORMAL = 1
		FC_DRAWRAISED = 2
		FC_DRAWPRESSED = 4
	End Enum
	'- Structures
	Private Structure POINTAPI
		Dim x As Integer
		Dim y As Integer
	End Structure
	Private Structure RECT
		Dim Left As Integer
		Dim Top As Integer
		Dim Right As Integer
		Dim Bottom As Integer
	End Structure
	'- Private variables
    Private WithEvents scWnd As New Subclasser
    ''' <summary>
    ''' Hooks the combo's parent, which gets the CBN_* notifications through WM_COMMAND; it is
    ''' assigned only when Attach is given a combo.
    ''' </summary>
    Private WithEvents scWndParent As New Subclasser
    ''' <summary>
    ''' Hooks the first child window of a drop-down combo, so focus moving into the typed-text area
    ''' also repaints the border.
    ''' </summary>
    Private WithEvents scWndEdit As New Subclasser
	Private m_hWnd As Integer
	Private m_hWndEdit As Integer
	Private m_hWndParent As Integer
	''' <summary>
	''' Exactly one of m_bCombo and m_bText is set by Attach, and m_bCombo chooses DrawCombo over
	''' DrawEdit.
	''' </summary>
	Private m_bCombo As Boolean
	Private m_bText As Boolean
	Private m_bSubClassed As Boolean
	Private m_bMouseOver As Boolean
	''' <summary>
	''' CB_GETDROPPEDSTATE is sent only when the control is a combo with a non-zero handle; a
	''' non-zero reply means the list is open.
	''' </summary>
	Private ReadOnly Property DroppedDown() As Boolean
		Get
			'If bDdl returns TRUE then ComboBox is DDL
			'IF bCombo returns FALSE then ComboBox is a normal ddlist
			DroppedDown = (m_bCombo And m_hWnd <> 0 AndAlso SendMessageLong(m_hWnd, CB_GETDROPPEDSTATE, 0, 0) <> 0)
		End Get
	End Property
	''' <summary>
	''' Maps focus plus dropped to FC_DRAWPRESSED, focus alone to FC_DRAWRAISED, and no focus to
	''' FC_DRAWNORMAL; both draw routines paint every style other than normal in the same way.
	''' </summary>
	Private Sub OnPaint(ByVal bFocus As Boolean, ByVal bDropped As Boolean)
		Try
			Dim dwStyle As EDrawStyle
			If bFocus Then
				If bDropped Then
					dwStyle = EDrawStyle.FC_DRAWPRESSED
				Else
					dwStyle = EDrawStyle.FC_DRAWRAISED
				End If
			Else
				dwStyle = EDrawStyle.FC_DRAWNORMAL
			End If
			If m_bCombo Then
				DrawCombo(dwStyle)
			Else
				DrawEdit(dwStyle)
			End If
		Catch ex As Exception
			ExMsg(ex, "CFlatControl.OnPaint", False)
		End Try
	End Sub
	''' <summary>
	''' Draws on the parent's DC, not the control's, because the frame lies 3 pixels outside the
	''' control's own window rectangle.
	''' </summary>
	Private Sub DrawEdit(ByVal dwStyle As EDrawStyle)
        Dim hDc As Integer
        Dim hWndParent As Integer
        Dim rcItem As RECT
        Dim pt As POINTAPI
		Dim oldRc As RECT
		Dim i As Integer
		Try
			hWndParent = GetParent(m_hWnd)
			GetWindowRect(m_hWnd, rcItem)
			pt.x = rcItem.Left
			pt.y = rcItem.Top
			' GetWindowRect gives screen coordinates, so both corners are converted into the
			' parent's client coordinates before drawing on the parent's DC.
			ScreenToClient(hWndParent, pt)
			rcItem.Left = pt.x
			rcItem.Top = pt.y
			pt.x = rcItem.Right
			pt.y = rcItem.Bottom
			ScreenToClient(hWndParent, pt)
			rcItem.Right = pt.x
			' Example: a control at parent client (10,20)-(110,41) becomes (10,20)-(110,42), then
			' (7,17)-(113,45) after inflating by 3 on each side.
			rcItem.Bottom = pt.y + 1: InflateRect(rcItem, 3, 3)
			hDc = GetDC(hWndParent)
			' The outer ring uses the highlight colour for raised or pressed styles and the lines
			' colour when idle.
			If dwStyle <> EDrawStyle.FC_DRAWNORMAL Then
				Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.HIGHLIGHT_BACK), mGUI.GetColorInt(mGUI.ColorIDs.HIGHLIGHT_BACK))
			Else
				If m_bText Then
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.LINES), mGUI.GetColorInt(mGUI.ColorIDs.LINES))
				Else
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED))
				End If
			End If
			' The outer ring is kept so it can be redrawn in the disabled colour once the inner
			' rings are done.
			oldRc.Left = rcItem.Left
			oldRc.Top = rcItem.Top
			oldRc.Right = rcItem.Right
			oldRc.Bottom = rcItem.Bottom
			' Fills the two one-pixel rings between the outer border and the control with the
			' background colour.
			For i = 1 To 2
				InflateRect(rcItem, -1, -1)
				If IsWindowEnabled(m_hWnd) = 0 Then
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
				Else
					If m_bText Then
						Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
					Else
						Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED))
					End If
				End If
			Next 
			' A last ring one pixel shorter at the bottom covers the row added by the +1 above.
			rcItem.Bottom = rcItem.Bottom - 1
			If IsWindowEnabled(m_hWnd) = 0 Then
				Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
			Else
				If m_bText Then
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
				Else
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED))
				End If
			End If
			' A disabled control repaints its outer ring in the disabled colour over the idle or
			' highlight border drawn first.
			If IsWindowEnabled(m_hWnd) = 0 Then
				Draw3DRect(hDc, oldRc, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED))
				ReleaseDC(hWndParent, hDc)
				Exit Sub
			End If
			ReleaseDC(hWndParent, hDc)
		Catch ex As Exception
			ExMsg(ex, "CFlatControl.DrawEdit", False)
		End Try
	End Sub
	''' <summary>
	''' Unlike DrawEdit, draws inside the combo's own client area, first the frame, then the button
	''' fill, then the separator and finally the arrow.
	''' </summary>
	Private Sub DrawCombo(ByVal dwStyle As EDrawStyle)
		Dim rcButton, rcItem As RECT
		Dim iRTL As Boolean
		Dim brush, hDc As Integer
		Try
			GetClientRect(m_hWnd, rcItem)
			hDc = GetDC(m_hWnd)
			' Disabled: an outer ring in the disabled colour with a background ring just inside
			' it; enabled: an outer ring in the lines or highlight colour with the same inner
			' ring.
			If IsWindowEnabled(m_hWnd) = 0 Then
				Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED))
				InflateRect(rcItem, -1, -1)
				Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
			Else
				If dwStyle = EDrawStyle.FC_DRAWNORMAL Then
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.LINES), mGUI.GetColorInt(mGUI.ColorIDs.LINES))
				Else
					Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.HIGHLIGHT_BACK), mGUI.GetColorInt(mGUI.ColorIDs.HIGHLIGHT_BACK))
				End If
				InflateRect(rcItem, -1, -1)
				Draw3DRect(hDc, rcItem, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
			End If
			rcButton.Left = rcItem.Left
			rcButton.Top = rcItem.Top
			rcButton.Right = rcItem.Right
			rcButton.Bottom = rcItem.Bottom
			' Example for a left-to-right combo 120 pixels wide with a thumb width of 17: rcItem
			' is (1,1)-(119,h-1), so the button spans x 102 to 119; a disabled combo shrinks by
			' one more pixel first.
			If IsWindowEnabled(m_hWnd) = 0 Then
				InflateRect(rcButton, -1, -1)
				If IsRightToLeft(m_hWnd) Then
					' For right-to-left layout the button sits at the left edge, from
					' rcButton.Left to the thumb width.
					rcButton.Right = GetSystemMetrics(SM_CXHTHUMB)
				Else
					rcButton.Left = rcButton.Right - GetSystemMetrics(SM_CXHTHUMB)
				End If
                brush = CreateSolidBrush(TranslateColor(mGUI.GetColorInt(mGUI.ColorIDs.BACK2)))
				FillRect(hDc, rcButton, brush)
				DeleteObject(brush)
				DrawComboDropDownGlyph(hDc, rcButton, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_TEXT))
			Else
				iRTL = IsRightToLeft(m_hWnd)
				If iRTL Then
					rcButton.Right = GetSystemMetrics(SM_CXHTHUMB)
				Else
					rcButton.Left = rcButton.Right - GetSystemMetrics(SM_CXHTHUMB)
				End If
				' Idle buttons get the bar background, while focused or dropped buttons get the
				' colour otherwise used for disabled edits.
				If dwStyle = EDrawStyle.FC_DRAWNORMAL Then
                    brush = CreateSolidBrush(TranslateColor(mGUI.GetColorInt(mGUI.ColorIDs.BAR_BACK)))
				Else
					brush = CreateSolidBrush(TranslateColor(mGUI.GetColorInt(mGUI.ColorIDs.EDIT_DISABLED)))
				End If
				FillRect(hDc, rcButton, brush)
				DeleteObject(brush)
				Dim rcLine As RECT
				rcLine.Left = rcButton.Left
				rcLine.Top = rcButton.Top
				rcLine.Right = rcButton.Right
				rcLine.Bottom = rcButton.Bottom
				' rcLine is narrowed to zero width at the button's inner edge, so Draw3DRect draws
				' only a vertical separator line there.
				If iRTL Then
					rcLine.Right = rcButton.Right
					rcLine.Left = rcLine.Right
				Else
					rcLine.Left = rcButton.Left
					rcLine.Right = rcLine.Left
				End If
				If dwStyle = EDrawStyle.FC_DRAWNORMAL Then
					Draw3DRect(hDc, rcLine, mGUI.GetColorInt(mGUI.ColorIDs.LINES), mGUI.GetColorInt(mGUI.ColorIDs.LINES))
				Else
					Draw3DRect(hDc, rcLine, mGUI.GetColorInt(mGUI.ColorIDs.HIGHLIGHT_BACK), mGUI.GetColorInt(mGUI.ColorIDs.HIGHLIGHT_BACK))
				End If
				' A second background-coloured line one pixel further into the text area separates
				' the divider from the text.
				If iRTL Then
					rcLine.Right = rcLine.Right + 1
					rcLine.Left = rcLine.Right
				Else
					rcLine.Left = rcLine.Left - 1
					rcLine.Right = rcLine.Left
				End If
                Draw3DRect(hDc, rcLine, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED), mGUI.GetColorInt(mGUI.ColorIDs.EDIT_ENABLED))
				' The arrow is drawn last so the fills above do not paint over it.
				DrawComboDropDownGlyph(hDc, rcButton, mGUI.GetColorInt(mGUI.ColorIDs.EDIT_TEXT))
			End If
			ReleaseDC(m_hWnd, hDc)
		Catch ex As Exception
			ExMsg(ex, "CFlatControl.DrawCombo", False)
		End Try
	End Sub
	''' <summary>
	''' Draws the left and top edges in the first colour, starting at the bottom-left and going up
	''' then right; the right and bottom edges in the second colour continue from the current pen
	''' position.
	''' </summary>
	Private Sub Draw3DRect(ByVal hDc As Integer, ByRef rcItem As RECT, ByVal oTopLeftColor As Integer, ByVal oBottomRightColor As Integer)
		Dim pn, old_pn As Integer
		Dim pt As POINTAPI
		Try
			pn = CreatePen(PS_SOLID, 1, TranslateColor(oTopLeftColor))
            old_pn = SelectObject(hDc, pn)
            ' LineTo leaves out its end pixel, so the Right-1 and Bottom-1 corners keep the
            ' outline inside the rectangle.
            MoveToEx(hDc, rcItem.Left, rcItem.Bottom - 1, pt)
            LineTo(hDc, rcItem.Left, rcItem.Top)
			LineTo(hDc, rcItem.Right - 1, rcItem.Top)
			SelectObject(hDc, old_pn)
			DeleteObject(pn)
			' When Left equals Right the rectangle is a vertical line, so only the first colour's
			' stroke is drawn; DrawCombo relies on this for its separators.
			If rcItem.Left <> rcItem.Right Then
				pn = CreatePen(PS_SOLID, 1, TranslateColor(oBottomRightColor))
				old_pn = SelectObject(hDc, pn)
				LineTo(hDc, rcItem.Right - 1, rcItem.Bottom - 1)
                LineTo(hDc, rcItem.Left, rcItem.Bottom - 1)
                SelectObject(hDc, old_pn)
				DeleteObject(pn)
			End If
		Catch ex As Exception
			ExMsg(ex, "CFlatControl.Draw3DRect", False)
		End Try
	End Sub
	''' <summary>
	''' Treats the control as right-to-left if either WS_EX_RIGHT or WS_EX_LEFTSCROLLBAR is set in
	''' the extended style; if GetWindowLong throws, Ex stays 0 and the result is False.
	''' </summary>
	Private Function IsRightToLeft(ByVal hWnd As Integer) As Boolean
		'It seems that a Rightly Aligned ComboBox returns WS_EX_LEFT even if it should not!!!
		'So I also test for WS_EX_LEFTSCROLLBAR (I'm not sure it's enough)
		Dim Ex As Integer
		On Error Resume Next
		Ex = GetWindowLong(hWnd, GWL_EXSTYLE)
		IsRightToLeft = ((Ex And WS_EX_RIGHT) = WS_EX_RIGHT) Or ((Ex And WS_EX_LEFTSCROLLBAR) = WS_EX_LEFTSCROLLBAR)
	End Function
	''' <summary>
	''' Draws a small downward arrow centred in rcButton with one pen, in three strokes.
	''' </summary>
	Private Sub DrawComboDropDownGlyph(ByVal hDc As Integer, ByRef rcButton As RECT, ByVal oColor As Integer)
        '-- Draws the arrow...
        '-- Seems that the arrow in the up or down position depending
        '... on the combo's droped down state
        '-- Call this after all the buttons have been drawn because
        '... Raised style seems to overwrite the arrow,... mostly on
        '... theme xp styled comboboxes...
        Dim pn, old_pn As Integer
        Dim u, v As Integer
		Dim pt As POINTAPI
		Try
			' Example: button (102,2)-(119,20) gives u=110 and v=11, so the row at y=10 covers x
			' 108 to 112, the row at y=11 covers x 109 to 111, and the stem at x=110 covers y 10
			' to 12.
			u = (rcButton.Left + (rcButton.Right - rcButton.Left) \ 2)
			v = (rcButton.Top + (rcButton.Bottom - rcButton.Top) \ 2)
			pn = CreatePen(PS_SOLID, 1, TranslateColor(oColor))
			old_pn = SelectObject(hDc, pn)
			MoveToEx(hDc, u - 2, v - 1, pt)
			LineTo(hDc, u + 3, v - 1)
			MoveToEx(hDc, u - 1, v, pt)
			LineTo(hDc, u + 2, v)
			MoveToEx(hDc, u, v - 1, pt)
			LineTo(hDc, u, v + 2)
			SelectObject(hDc, old_pn)
			DeleteObject(pn)
		Catch ex As Exception
			ExMsg(ex, "CFlatControl.DrawComboDropDownGlyph", False)
		End Try
	End Sub
	''' <summary>
	''' OleTranslateColor writes the COLORREF straight into the function's return value; a non-zero
	''' HRESULT means failure, and the result becomes -1.
	''' </summary>
	Private Function TranslateColor(ByVal clr As Integer, Optional ByVal hPal As Integer = 0) As Integer
		On Error Resume Next
		If OleTranslateColor(clr, hPal, TranslateColor) Then TranslateColor = -1
	End Function
	''' <summary>
	''' On Error Resume Next lets painting go ahead when uxtheme.dll or SetWindowTheme cannot be
	''' loaded.
	''' </summary>
	Private Sub RemoveTheme(ByVal hWnd As Integer)
		On Error Resume Next
		SetWindowTheme(hWnd, 0, 0)
	End Sub
	''' <summary>
	''' Must be called before any painting, since every draw routine and handler works on the
	''' handles stored here; a zero hWnd stores the flags and returns without hooking anything.
	''' </summary>
	Public Sub Attach(ByVal hWnd As Integer, ByVal bCombo As Boolean)
		On Error Resume Next
		Dim Style As Integer
		m_bCombo = False
        m_bText = False
        If bCombo = True Then
            m_hWndParent = GetParent(hWnd)
            m_bCombo = True
        Else
            m_bText = True
        End If
		m_hWnd = hWnd
        If m_hWnd = 0 Then Return
        Style = GetWindowLong(hWnd, GWL_STYLE)
        ' CBS_DROPDOWN's bit is also set in CBS_DROPDOWNLIST (3), so both styles take the first
        ' child window; the later If guards skip it when that child is 0.
        If (Style And CBS_DROPDOWN) = CBS_DROPDOWN Then
            m_hWndEdit = GetWindow(m_hWnd, GW_CHILD)
        End If
		scWnd.AssignHandle(New IntPtr(m_hWnd))
		If m_hWndEdit Then scWndEdit.AssignHandle(New IntPtr(m_hWndEdit))
		If m_bCombo Then
			If m_hWndParent Then scWndParent.AssignHandle(New IntPtr(m_hWndParent))
			' For combos the theme is removed, and any edit child is invalidated so it repaints
			' without theme drawing.
			RemoveTheme(m_hWnd)
			If m_hWndEdit Then RedrawWindow(m_hWndEdit, 0, 0, RDW_INVALIDATE Or RDW_INTERNALPAINT Or RDW_ERASE)
		End If
		m_bSubClassed = True
	End Sub
	Public Sub Refresh()
		On Error Resume Next
		' Focus counts when either the control or its edit child has it; the dropped state is
		' always passed as False here.
		OnPaint(m_hWnd = GetFocus Or (m_hWndEdit <> 0 And m_hWndEdit = GetFocus), False)
	End Sub
	
	''' <summary>
	''' Undoes the hooks made by Attach and zeroes the handles, so a later Attach starts from empty
	''' state.
	''' </summary>
	Private Sub pRelease()
        If m_bSubClassed Then
            If m_hWnd <> 0 Then scWnd.ReleaseHandle()
            If m_hWndParent <> 0 Then scWndParent.ReleaseHandle()
            If m_hWndEdit <> 0 Then scWndEdit.ReleaseHandle()
            m_hWnd = 0
            m_hWndEdit = 0
            m_hWndParent = 0
        End If
    End Sub

    Private Sub scWnd_PostEventHappened(ByRef m As System.Windows.Forms.Message) Handles scWnd.PostEventHappened
        Try
            Dim bDdl, bFocus As Boolean
            Select Case m.Msg
                Case WM_PAINT
                    ' An open list counts as focus, so the highlight stays while the drop-down
                    ' holds the input.
                    bDdl = DroppedDown
                    bFocus = (m_hWnd = GetFocus Or (m_hWndEdit <> 0 And m_hWndEdit = GetFocus))
                    OnPaint(bFocus Or bDdl, bDdl)
                Case WM_SETFOCUS
                    OnPaint(True, False)
                Case WM_KILLFOCUS
                    OnPaint(False, False)
            End Select
        Catch ex As Exception
            ExMsg(ex, "CFlatControl.scWnd.PostEventHappened", False)
        End Try
    End Sub

	Private Sub scWndEdit_PostEventHappened(ByRef m As System.Windows.Forms.Message) Handles scWndEdit.PostEventHappened
		Try
			Select Case m.Msg
				Case WM_SETFOCUS
					OnPaint(True, False)
				Case WM_KILLFOCUS
					OnPaint(False, False)
			End Select
		Catch ex As Exception
			ExMsg(ex, "CFlatControl.scWndEdit.PostEventHappened", False)
		End Try
	End Sub
	Private Sub scWndParent_PostEventHappened(ByRef m As System.Windows.Forms.Message) Handles scWndParent.PostEventHappened
		Dim ex As Exception
		Try
			Select Case m.Msg
				Case WM_COMMAND
					' In WM_COMMAND, lParam is the sending control and the high word of wParam is
					' the notification code, e.g. wParam &H80001 \ 65536 = 8, which is
					' CBN_CLOSEUP.
					If m_hWnd = m.LParam.ToInt32 Then
						If (m.WParam.ToInt32 \ 65536) = CBN_CLOSEUP Then
							' After the list closes, the combo is repainted as not dropped, with
							' highlight only if it or its edit child still has focus.
							OnPaint(m_hWnd = GetFocus Or (m_hWndEdit <> 0 And m_hWndEdit = GetFocus), False)
						End If
					End If
			End Select
		Catch ex
			ExMsg(ex, "CFlatControl.scWndParent.PostEventHappened", False)
		End Try
	End Sub
	
End Class
End Namespace
