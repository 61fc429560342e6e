''' <summary>
''' Exception type carrying only a message, passed unchanged to ApplicationException's constructor.
''' </summary>
Public Class StuffItException : Inherits ApplicationException

    Public Sub New(ByVal MessageValueString As String)
        MyBase.New(MessageValueString)
    End Sub

End Class
