' Gives the partial application class in the My namespace an empty public constructor.
Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
        End Sub

    End Class

End Namespace
