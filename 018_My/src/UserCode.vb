' Handles grid events for the memo table: it fills the mark column's drop-down, blocks attachments
' until a memo item exists, and files attachments under a configured folder, opening the path form
' when none is set.
Option Compare Text
Imports Evvivia

Public Module UserCode

	Public Sub PrepareEdit(ByVal e As Evvivia.RowColEventArgs)
		Select Case e.Col.Name
			Case "标记"
				e.Col.ComboList = DataTables("备忘录").GetComboListString("标记","", "")
			Case "附件"
				If e.Row.IsNull("备忘事项") Then e.Cancel = True
		End Select
	End Sub


	Public Sub CellButtonClick(ByVal e As Evvivia.RowColEventArgs)
		If e.Col.Name = "附件" Then
			' Cancelling suppresses the cell's default button action, so only the attachment form
			' opens.
			e.Cancel = True
			Forms("备忘录附件").Open()
		End If
	End Sub


	Public Sub BeforeAttachFile(ByVal e As Evvivia.BeforeAttachFileEvents)
		Select Case e.DataCol.Name
			Case "附件"
				Dim mypath As String = ProjectConfig.GetConfigValue("mypath", "wu")
				' "wu" means mypath is not configured yet, "" that it was cleared: nothing is attached.
				If mypath="wu" OrElse mypath="" Then
					Forms("路径").Open()
					e.Cancel = True
				Else
					e.DataCol.DefaultFolder = mypath
					' Date and memo text are joined with no separator into one subfolder name.
					e.SubFolder = "备忘录\" & e.DataRow("日期").Date & e.DataRow("备忘事项")
				End If
		End Select
	End Sub

End Module
