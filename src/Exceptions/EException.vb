Namespace Global.Updater.Exceptions
    Public Class EException
        Inherits Exception

        Public Sub New(innerException As Exception)
            ' Takes innerException's message as its own; passing Nothing here throws
            ' NullReferenceException.
            MyBase.New(innerException.Message, innerException)
        End Sub
    End Class
End Namespace
