' Event handlers for a customer table: phone edits must match one of several formats, a customer
' name already in the table cancels the change, an empty discount becomes 1, and each added row
' gets an ID made of KH, today's yyMMdd and a two-digit serial. Double-clicking a row header opens
' the 修改客户 form.
Option Compare Text
Imports Evvivia
Imports System.Text.RegularExpressions

Public Module UserCode

    Public Sub ValidateEdit(ByVal e As ValidateEditEventArgs)
        If e.Col.Name = "联系电话" Then
            Dim text As String = e.Text
            ' Each form, the 11-digit one too, must match the whole text.
            Dim rx As Regex = New Regex("^((\d{11})|((\d{7,8})|(\d{4}|\d{3})-(\d{7,8})|(\d{4}|\d{3})-(\d{7,8})-(\d{4}|\d{3}|\d{2}|\d{1})|(\d{7,8})-(\d{4}|\d{3}|\d{2}|\d{1})))$")


            If Not rx.IsMatch(text) Then
                MsgBox("号码有误")
                e.Cancel = True

            End If

        End If
    End Sub

    Public Sub DataColChanging(ByVal e As DataColEventArgs)
        Select Case e.DataCol.Name
            Case "客户名称"

                Dim row As DataRow
                ' Single quotes are doubled so that a name containing one still gives a valid
                ' filter, and appending an empty string turns a null value into text.
                row = e.DataTable.Find("客户名称 = '" & Replace(e.NewValue & "", "'", "''") & "'", "", 0)
                If row IsNot Nothing Then
                    MessageBox.Show("此客户已经存在!", "提示")
                    e.Cancel = True

                End If
        End Select
    End Sub

    Public Sub DataColChanged(ByVal e As DataColEventArgs)
        ' An empty discount is 1; one entered is kept.
        If e.DataRow.IsNull("折扣") Then e.DataRow("折扣") = 1
    End Sub
    Public Sub DataRowAdded(ByVal e As DataRowEventArgs)
        '自动生成客户ID
        Dim head As String = "KH" & Format(Date.Today, "yyMMdd")
        ' IDs that already carry today's prefix are kept.
        If e.DataRow("客户ID").StartsWith(head) = False Then
            Dim maxvalue As String
            maxvalue = CStr(e.DataTable.Compute("Max(客户ID)", "客户ID like '" & head & "*'"))
            Dim serial As Integer
            If maxvalue > "" Then
                ' Characters 8 and 9 come after KH and the six date digits, so a highest serial of
                ' 07 gives 8, stored as 08.
                serial = CInt(maxvalue.Substring(8, 2)) + 1
            Else
                serial = 1
            End If
            e.DataRow("客户ID") = head & Format(serial, "00")
        End If

        e.DataRow("折扣") = 1

    End Sub

    Public Sub DoubleClickRowHeader(ByVal e As Evvivia.RowColEventArgs)
        Forms("修改客户").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

End Module
