Namespace POSMySQL.POSControl
    Public Class FormatClass
        Public ReadOnly Property FullDateTimeFormat() As String
            Get
                ' E.g. 15 March 2025 10:00:00; the month name follows whichever culture does the
                ' formatting.
                Return "dd MMMM yyyy HH:mm:ss"
            End Get
        End Property
    End Class
End Namespace
