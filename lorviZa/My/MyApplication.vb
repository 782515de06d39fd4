' Gives the partial MyApplication class in the My namespace an empty parameterless constructor.
Namespace My
    Partial Friend Class MyApplication

        Public Sub New()
        End Sub
    End Class
End Namespace
