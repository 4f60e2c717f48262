' Stand-in for the host's table printing: a Table's print options (PrintInfo) and its print
' members. Printing is a device the stand-in has not: a print writes what it was asked to the Output window.
Partial Public Class Table
    Public ReadOnly Property PrintInfo As New PrintInfo

    Public Sub Print(value1 As Boolean, value2 As Boolean)
        Output.Show(Name & ".Print(" & value1 & ", " & value2 & ")")
    End Sub

    Public Sub DirectPrint(value1 As Boolean, value2 As Boolean)
        Output.Show(Name & ".DirectPrint(" & value1 & ", " & value2 & ")")
    End Sub

    Public Sub PrintSetting()
        Output.Show(Name & ".PrintSetting()")
    End Sub
End Class

''' <summary>A table's print options: the print tab's check boxes.</summary>
Public Class PrintInfo
    Public Property OnlySelectedRows As Boolean
    Public Property FitIntoPage As Boolean
    Public Property ExtendMemoRow As Boolean
    Public Property AdjustFontSize As Boolean
    Public Property PrintFixedCols As Boolean
    Public Property WrapMemo As Boolean
    Public Property PrintTitle As Boolean
    Public Property PrintHeader As Boolean
    Public Property PrintFooter As Boolean
    Public Property DirectFitIntoPage As Boolean
    Public Property DirectFitIntoOnePage As Boolean
    Public Property DirectExtendLastCol As Boolean
    Public Property DirectPrintHeader As Boolean
    Public Property DirectPrintFooter As Boolean
    Public Property DirectHighLight As Boolean
End Class
