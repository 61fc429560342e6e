''' <summary>
''' Exception type that carries only a message, passed unchanged to ApplicationException's
''' constructor.
''' </summary>
Public Class StuffItException
    Inherits System.ApplicationException
    Public Sub New(ByVal MessageValueString As String)
        MyBase.New(MessageValueString)
    End Sub
End Class
