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
        Try
            Return CType(AxHost.GetIPictureDispFromPicture _
            (image), stdole.IPictureDisp)
        Catch ex As NotImplementedException
            ' Mono has no COM pictures: the button is then made without an image.
            Return Nothing
        End Try
    End Function
End Class
