' Gives the partial My.MyApplication class a public constructor that does nothing.
Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
        End Sub

    End Class

End Namespace
