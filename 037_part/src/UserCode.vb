' When a row's 科目 value changes, the code reads that value as a column name in the 学生成绩 table. It
' computes that column's maximum, minimum, average and score-band counts there and writes the
' results back into the changing row. For five named subjects it also stores two ratios.
Option Compare Text
Imports System
Imports Evvivia

Public Module UserCode

    Public Sub DataColChanged(ByVal e As DataColEventArgs)

        '特别注意:所有在DataTable事件中编写的代码是通用代码，它可在多个分表之间复用。
        '             DataTable事件中必须使用DataColChanged事件参数e的属性和方法来访问发生事件的
        '             表、行、列以及可能的分组行和存储行，操作其它表必须采用完全限定方式，而不
        '             能直接引用某个表的名字。
        '             例如：
        '                要访问当前行的Name列，必须写作： e.DataRow.Item("Name")
        '                而不能写作：Customers.Item(0).Item("Name")
        ' DataColChanged事件在单元格值被用户或程序改变之后发生
        Dim dr As DataRow = e.DataRow
        Dim dt As DataTable = DataTables("学生成绩")

        ' Rows whose 科目 is null are skipped, so their statistics keep their old values.
        If e.DataCol.Name = "科目" And dr.IsNull("科目") = False Then
            ' Each expression is built from the 科目 value itself, so 数学 gives Max(数学).
            dr.Item("最高分") = dt.Compute("Max(" & dr.Item("科目") & ")")
            dr.Item("最低分") = dt.Compute("Min(" & dr.Item("科目") & ")")
            dr.Item("平均分") = dt.Compute("Avg(" & dr.Item("科目") & ")")

            ' The bands are ten points wide and include the lower bound only, so a score of 90
            ' counts in 分布_90分以上, not 分布_80分以上.
            dr.Item("分布_60分以下") = dt.Compute("Count(姓名)", dr.Item("科目") & " < 60")
            dr.Item("分布_60分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 60 And " & dr.Item("科目") & " < 70")
            dr.Item("分布_70分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 70 And " & dr.Item("科目") & " < 80")
            dr.Item("分布_80分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 80 And " & dr.Item("科目") & " < 90")
            dr.Item("分布_90分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 90 And " & dr.Item("科目") & " < 100")
            dr.Item("分布_100分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 100 And " & dr.Item("科目") & " < 110")
            dr.Item("分布_110分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 110 And " & dr.Item("科目") & " < 120")
            dr.Item("分布_120分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 120 And " & dr.Item("科目") & " < 130")
            dr.Item("分布_130分以上") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 130")

            ' Under Option Compare Text these matches ignore case. Any other subject leaves 优秀率
            ' and 及格率 unchanged.
            Select Case dr.Item("科目")
                Case "语文", "数学", "英语"
                    ' Each ratio divides the count of scores at or above the threshold by the
                    ' count of all 姓名 values in the table.
                    dr.Item("优秀率") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 140") / dt.Compute("Count(姓名)")
                    dr.Item("及格率") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 90") / dt.Compute("Count(姓名)")
                Case "物理", "化学"
                    dr.Item("优秀率") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 95") / dt.Compute("Count(姓名)")
                    dr.Item("及格率") = dt.Compute("Count(姓名)", dr.Item("科目") & " >= 60") / dt.Compute("Count(姓名)")
            End Select

        End If

    End Sub

End Module
