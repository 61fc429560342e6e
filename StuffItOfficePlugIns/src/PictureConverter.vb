''' <summary>
''' Turns a bitmap into the OLE picture that the ribbon's image callback hands to Office. It
''' derives from AxHost only to reach its protected converter.
''' </summary>
Friend Class PictureConverter
    Inherits System.Windows.Forms.AxHost

    Private Sub New()
        MyBase.New(String.Empty)
    End Sub

    Public Shared Function ImageToPictureDisp(ByVal image As Image) As stdole.IPictureDisp
        Return CType(GetIPictureDispFromPicture(image), stdole.IPictureDisp)
    End Function

End Class
