' Stand-in for Word itself (the host program, reached through COM as "Word.Application"), which is
' not rebuilt: CreateObject("Word.Application") makes this class by its ProgId. It carries only what
' the late-bound callers use (A_BO.Doc2Pdf, A_BO.Doc2PdfSave, ELO.ERtoELOapprove, GCON's
' Serienbrief): Documents.Open remembers the file; ExportAsFixedFormat writes a real one-page PDF on
' PDFsharp that names the document, or holds its text when it is a plain text file; PrintOut has no
' printer and returns; Save keeps the file as it is, since nothing here changes it.
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout

Namespace Microsoft.Office.Interop.Word

    <System.Runtime.InteropServices.ProgId("Word.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Integer
        Public Property ActivePrinter As String = ""
        Public ReadOnly Property Documents As New Documents

        Public Sub Quit()
        End Sub
    End Class

    Public Class Documents
        Public Function Open(ByVal Datei As Object) As Document
            Return New Document(CStr(Datei))
        End Function
    End Class

    Public Class Document
        Friend ReadOnly Datei As String
        Public ReadOnly Property ActiveWindow As New Window
        Public ReadOnly Property MailMerge As New MailMerge

        Friend Sub New(ByVal datei As String)
            Me.Datei = datei
        End Sub

        ''' <summary>No printer here: the print job is accepted and nothing is printed.</summary>
        Public Sub PrintOut(Optional ByVal Hintergrund As Object = Nothing, Optional ByVal Anhaengen As Object = Nothing, Optional ByVal Bereich As Object = Nothing)
        End Sub

        ''' <summary>Writes a one-page PDF standing for the document (PDF/A when the 14th argument is True).</summary>
        Public Sub ExportAsFixedFormat(ByVal Ausgabe As String, ByVal Format As WdExportFormat, Optional ByVal Oeffnen As Object = Nothing,
                                       Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing,
                                       Optional ByVal a7 As Object = Nothing, Optional ByVal a8 As Object = Nothing, Optional ByVal a9 As Object = Nothing,
                                       Optional ByVal a10 As Object = Nothing, Optional ByVal a11 As Object = Nothing, Optional ByVal a12 As Object = Nothing,
                                       Optional ByVal a13 As Object = Nothing, Optional ByVal PdfA As Object = Nothing)
            Dim nText As String = IO.Path.GetFileName(Datei)
            Dim nBytes As Byte() = IO.File.ReadAllBytes(Datei)
            If Not nBytes.Any(Function(b) b < 9 OrElse (b > 13 AndAlso b < 32)) Then
                nText = New Text.UTF8Encoding(False).GetString(nBytes)
            End If
            ' No platform fonts under Mono: PDFsharp's own fail-safe fonts stand in when none is found.
            If PdfSharp.Fonts.GlobalFontSettings.FallbackFontResolver Is Nothing Then
                PdfSharp.Fonts.GlobalFontSettings.FallbackFontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver()
            End If
            Using nPdf As New PdfSharp.Pdf.PdfDocument()
                nPdf.Info.Title = IO.Path.GetFileName(Datei)
                Dim nSeite = nPdf.AddPage()
                Using g = XGraphics.FromPdfPage(nSeite)
                    Dim nFormat As New XTextFormatter(g)
                    nFormat.DrawString(nText, New XFont("Arial", 11), XBrushes.Black,
                                       New XRect(50, 50, nSeite.Width.Point - 100, nSeite.Height.Point - 100))
                End Using
                If PdfA IsNot Nothing AndAlso CBool(PdfA) Then nPdf.SetPdfA()
                nPdf.Save(Ausgabe)
            End Using
        End Sub

        ''' <summary>Nothing here changes the document, so the file on disk stays as it is.</summary>
        Public Sub Save()
        End Sub

        Public Sub Close(Optional ByVal Speichern As Object = Nothing)
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property View As New View
    End Class

    Public Class View
        Public Property Type As WdViewType
    End Class

    Public Class MailMerge
        ''' <summary>The data file the merge fields of the document are read from.</summary>
        Friend Datenquelle As String

        Public Sub OpenDataSource(ByVal Name As Object)
            Datenquelle = CStr(Name)
        End Sub
    End Class

End Namespace
