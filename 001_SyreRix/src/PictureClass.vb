Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Subclassed only to reach AxHost's protected picture conversion.
''' </summary>
Public Class PictureClass
    Inherits AxHost
    Public Sub New()
        MyBase.New("59EE46BA-677D-4d20-BF10-8D8067CB8B33")
    End Sub
    ''' <summary>
    ''' Converts an Image into the IPictureDisp type COM expects.
    ''' </summary>
    Public Shared Function GettIPictureDispFromPicture _
    (ByVal image As Image) As stdole.IPictureDisp
        Return CType(AxHost.GetIPictureDispFromPicture _
        (image), stdole.IPictureDisp)
    End Function
End Class
