Imports System.Security.Permissions

''' <summary>
''' Grid whose Enter key on the last row switches between columns 1 and 2 instead of running the
''' default Enter handling.
''' </summary>
Public Class myDataGridView
	Inherits DataGridView

	Sub New()
		Me.DoubleBuffered = True
		SetStyle(ControlStyles.DoubleBuffer, True)

	End Sub


	<UIPermission(SecurityAction.LinkDemand, Window:=UIPermissionWindow.AllWindows)>
	Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

		' Masking with KeyCode drops the Shift, Ctrl and Alt bits, so Shift+Enter also matches
		' here.
		Dim keyCode As Keys = (keyData And Keys.KeyCode)

		If Me.RowCount > 0 AndAlso CurrentCell IsNot Nothing Then

			' For example, with 5 rows, Enter in row index 4, column 1 moves right to column 2,
			' while Enter on any earlier row keeps the default behaviour.
			If keyCode = Keys.Enter And CurrentCell.ColumnIndex = 1 And CurrentCell.RowIndex = Me.Rows.Count - 1 Then
				Return ProcessRightKey(keyData)
			ElseIf keyCode = Keys.Enter And CurrentCell.ColumnIndex = 2 And CurrentCell.RowIndex = Me.Rows.Count - 1 Then
				Return ProcessLeftKey(keyData)
			End If

		End If
		Return MyBase.ProcessDialogKey(keyData)

	End Function


	<SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
	Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean

		' This applies the same rule to keys handled by ProcessDataGridViewKey, so Enter behaves
		' the same here as in ProcessDialogKey.
		If Me.RowCount > 0 AndAlso CurrentCell IsNot Nothing Then

			If e.KeyCode = Keys.Enter And CurrentCell.ColumnIndex = 1 And CurrentCell.RowIndex = Me.Rows.Count - 1 Then
				Return ProcessRightKey(e.KeyData)
			ElseIf e.KeyCode = Keys.Enter And CurrentCell.ColumnIndex = 2 And CurrentCell.RowIndex = Me.Rows.Count - 1 Then
				Return ProcessLeftKey(e.KeyData)
			End If

		End If
		Return MyBase.ProcessDataGridViewKey(e)

	End Function

End Class
