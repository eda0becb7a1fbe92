' Fills the resource template's $1 with the position and $2 with the range text, keeping the cause
' as the inner exception.
Namespace Model.SpecialException
Public Class NetOfficeExcelException
    Inherits ApplicationException

    Public Sub New(postion As Integer, ranges As String, inner As Exception)
        MyBase.New(My.Resources.ApplicationResource.NetOfficeExcelException.Replace("$1", postion.ToString()).Replace("$2", ranges), inner)
    End Sub
End Class
End Namespace
