' An ApplicationException carrying a given message; the callers shown pass resource strings.
Namespace Model.SpecialException
Public Class MessageShowException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
End Namespace
