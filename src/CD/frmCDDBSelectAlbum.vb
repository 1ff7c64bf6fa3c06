' A modal picker for several matching entries. Callers fill the list with ListAdd, then call
' GetSelection, which blocks in ShowDialog until a button closes the form and then returns
' m_Selection. The result is the 1-based row for a chosen entry, 0 for the submit button, and
' stays 1 if the window is closed any other way.
Option Strict Off
Option Explicit On
Namespace CD
Friend Class frmCDDBSelectAlbum
	Inherits System.Windows.Forms.Form
	
	' General class object for multiple match selection form
	
	'UPGRADE_NOTE: DefInt A-Z statement was removed. Variables were explicitly declared as type Integer.
	Dim m_Selection As Integer
	
	Public Sub ListAdd(ByRef sValue As String)
		
		On Error Resume Next
		
		lstList.Items.Add((sValue))
		
	End Sub
	
	Public Function GetSelection(ByRef SubmitEnabled As Boolean, ByVal hWnd As Integer) As Integer
		
		On Error Resume Next
		
		' This default makes a close without either button return the first row.
		m_Selection = 1
		lstList.SetSelected(0, True)
		If Not SubmitEnabled Then
			' Stretching cmdSelect across the client width, with equal margins, and raising it
			' covers cmdSubmit, so only Select can be clicked.
			cmdSelect.Width = Me.ClientRectangle.Width - (cmdSelect.Left * 2)
			cmdSelect.BringToFront()
		End If
		' hWnd becomes the dialog's owner window.
		Me.ShowDialog(New Wrappers.CWindowWrapper(New System.IntPtr(hWnd)))
		
		GetSelection = m_Selection
		
	End Function
	
	Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
		
		On Error Resume Next
		
		' Third row (index 2) gives 3; with no row selected (-1) the result is 0, the same as
		' submit.
		m_Selection = lstList.SelectedIndex + 1
		Me.Close()
		
	End Sub
	
	Private Sub cmdSubmit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubmit.Click
		
		On Error Resume Next
		
		m_Selection = 0
		Me.Close()
		
	End Sub
	
	Private Sub Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
		
		Me.Text = GUI.mGUI.LS(33026, Nothing, Nothing, Nothing, Nothing, Nothing) '"Select one:"
		Me.BackColor = GUI.mGUI.GetColor(GUI.mGUI.ColorIDs.BACK)
		
		cmdSelect.Text = GUI.mGUI.LS(33032, Nothing, Nothing, Nothing, Nothing, Nothing)
		cmdSelect.BackColor = GUI.mGUI.GetColor(GUI.mGUI.ColorIDs.BACK)
		cmdSubmit.Text = GUI.mGUI.LS(33033, Nothing, Nothing, Nothing, Nothing, Nothing)
		cmdSubmit.BackColor = GUI.mGUI.GetColor(GUI.mGUI.ColorIDs.BACK)
		
		lstList.BackColor = GUI.mGUI.GetColor(GUI.mGUI.ColorIDs.EDIT_ENABLED)
		lstList.ForeColor = GUI.mGUI.GetColor(GUI.mGUI.ColorIDs.EDIT_TEXT)
		lstList.Font = System.Drawing.SystemFonts.DefaultFont
		
	End Sub
	
	Private Sub lstList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstList.DoubleClick
		' A double-click takes the same path as the Select button.
		cmdSelect_Click(sender, e)
	End Sub
	
	Private Sub lstList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstList.MouseDown
		On Error Resume Next
		
		If e.Button = System.Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
			FakeMouseDownEvent(Me.Handle)
		End If
		
	End Sub
End Class
End Namespace
