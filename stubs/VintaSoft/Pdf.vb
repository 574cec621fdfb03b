' Stand-in for VintaSoft Imaging .NET's PDF classes (the library is not served): the members
' A_BO.ERdocs2pdf, A_BO.AR2zugferd and A_BO.ER2zugferd call. Creating a document and appending
' the pages of others (the merge in ERdocs2pdf) is done on PDFsharp. The PDF/A conversion is a
' plain stand-in: no served package converts an existing PDF to PDF/A, so the converter copies
' the source to the target unchanged (and leaves it as it is when both are the same file).
Imports PdfSharp.Pdf.IO

Namespace Vintasoft.Imaging.Pdf

    ''' <summary>Format of a new document; only the version ("1.6" is 16 for PDFsharp) is used.</summary>
    Public Class PdfFormat
        Friend ReadOnly Version As String

        Public Sub New(ByVal version As String, ByVal compressed As Boolean, ByVal binary As Boolean)
            Me.Version = version
        End Sub
    End Class

    Public Enum PdfDocumentConformance
        PdfA_3b
    End Enum

    Public Class PdfPage
        Friend ReadOnly Seite As PdfSharp.Pdf.PdfPage

        Friend Sub New(ByVal seite As PdfSharp.Pdf.PdfPage)
            Me.Seite = seite
        End Sub
    End Class

    Public Class PdfPageCollection
        Private ReadOnly Dokument As PdfSharp.Pdf.PdfDocument

        Friend Sub New(ByVal dokument As PdfSharp.Pdf.PdfDocument)
            Me.Dokument = dokument
        End Sub

        Public Function ToArray() As PdfPage()
            Return Enumerable.Range(0, Dokument.PageCount).Select(Function(i) New PdfPage(Dokument.Pages(i))).ToArray()
        End Function

        ''' <summary>Appends copies of the pages (they may come from another document).</summary>
        Public Sub AddRange(ByVal pages As PdfPage())
            For Each p In pages
                Dokument.AddPage(p.Seite)
            Next
        End Sub
    End Class

    Public Class PdfDocument
        Implements IDisposable

        Private ReadOnly Dokument As PdfSharp.Pdf.PdfDocument
        Private ReadOnly Datei As String

        ''' <summary>A new, empty document that SaveChanges writes to the file.</summary>
        Public Sub New(ByVal filename As String, ByVal mode As IO.FileMode, ByVal format As PdfFormat)
            Dokument = New PdfSharp.Pdf.PdfDocument()
            Dokument.Version = CInt(Val(format.Version) * 10)
            Datei = filename
        End Sub

        ''' <summary>An existing document, opened so that its pages can be taken into another one.</summary>
        Public Sub New(ByVal filename As String, ByVal isReadOnly As Boolean)
            Dokument = PdfSharp.Pdf.IO.PdfReader.Open(filename, PdfDocumentOpenMode.Import)
            Datei = filename
        End Sub

        Public ReadOnly Property Pages As PdfPageCollection
            Get
                Return New PdfPageCollection(Dokument)
            End Get
        End Property

        Public Sub SaveChanges()
            Dokument.Save(Datei)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dokument.Dispose()
        End Sub
    End Class

End Namespace

Namespace Vintasoft.Imaging.Pdf.Processing

    Public Class PdfDocumentConverter
        Public ReadOnly Property Conformance As PdfDocumentConformance

        Private Sub New(ByVal conformance As PdfDocumentConformance)
            Me.Conformance = conformance
        End Sub

        Public Shared Function Create(ByVal conformance As PdfDocumentConformance) As PdfDocumentConverter
            Return New PdfDocumentConverter(conformance)
        End Function

        ''' <summary>Plain stand-in: the file is copied as it is, without PDF/A conversion.</summary>
        Public Sub Convert(ByVal sourceFilename As String, ByVal targetFilename As String, ByVal state As Vintasoft.Imaging.Processing.ProcessingState)
            If IO.Path.GetFullPath(sourceFilename) <> IO.Path.GetFullPath(targetFilename) Then
                IO.File.Copy(sourceFilename, targetFilename, True)
            End If
        End Sub
    End Class

End Namespace

Namespace Vintasoft.Imaging.Processing

    Public Class ProcessingState
    End Class

End Namespace
