Namespace ASP
    ''' <summary>
    ''' Application class with no handlers of its own, so HttpApplication behaviour applies
    ''' unchanged.
    ''' </summary>
    Public Class GlobalParam
        Inherits HttpApplication
    End Class
End Namespace
