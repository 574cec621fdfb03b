' Stand-in for iText 7's kernel (iText.Kernel.Pdf, the library is not served): the members
' A_BO.AR2zugferd and A_BO.ER2zugferd call to look for and to embed a file in a PDF. The work is
' done on PDFsharp: a PdfDocument opened on a reader only is read; one opened on a reader and a
' writer is written to the writer's file when it is disposed.
Imports PdfSharp.Pdf.Advanced
Imports PdfSharp.Pdf.IO

Namespace iText.Kernel.Pdf

    Public Class PdfReader
        Implements IDisposable

        Friend ReadOnly Datei As String

        ''' <summary>
        ''' Only the file name is kept and nothing is opened here, so a missing or unreadable file
        ''' fails only when a PdfDocument is built on this reader. iText's PdfReader, unlike this
        ''' stub, opens the file in its constructor.
        ''' </summary>
        Public Sub New(ByVal filename As String)
            Datei = filename
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PdfWriter
        Implements IDisposable

        Friend ReadOnly Datei As String

        ''' <summary>
        ''' Only the name is kept. iText's PdfWriter opens the output file here and streams into it,
        ''' while this stub writes the whole file at once when the PdfDocument built on it is
        ''' disposed.
        ''' </summary>
        Public Sub New(ByVal filename As String)
            Datei = filename
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PdfDocument
        Implements IDisposable

        Friend ReadOnly Dokument As PdfSharp.Pdf.PdfDocument
        Private ReadOnly Ziel As PdfWriter

        Public Sub New(ByVal reader As PdfReader)
            Dokument = PdfSharp.Pdf.IO.PdfReader.Open(reader.Datei, PdfDocumentOpenMode.ReadOnly)
        End Sub

        Public Sub New(ByVal reader As PdfReader, ByVal writer As PdfWriter)
            Dokument = PdfSharp.Pdf.IO.PdfReader.Open(reader.Datei, PdfDocumentOpenMode.Modify)
            Ziel = writer
        End Sub

        Public Function GetCatalog() As PdfCatalog
            Return New PdfCatalog(New PdfDictionary(Dokument.Internals.Catalog))
        End Function

        ''' <summary>
        ''' Enters the file specification under the key into the catalog's /Names /EmbeddedFiles
        ''' name tree (kept sorted) and into the catalog's /AF array.
        ''' </summary>
        Public Sub AddFileAttachment(ByVal key As String, ByVal fs As Filespec.PdfFileSpec)
            ' Besides entering the EmbeddedFiles name tree, this stub also appends the
            ' specification to the catalog's /AF array. iText's AddFileAttachment only fills the
            ' name tree, and in iText it is AddAssociatedFile that also adds to /AF.
            Dim catalog = Dokument.Internals.Catalog
            Dim names = catalog.Elements.GetDictionary("/Names")
            If names Is Nothing Then
                names = New PdfSharp.Pdf.PdfDictionary(Dokument)
                catalog.Elements("/Names") = names
            End If
            Dim embedded = names.Elements.GetDictionary("/EmbeddedFiles")
            If embedded Is Nothing Then
                embedded = New PdfSharp.Pdf.PdfDictionary(Dokument)
                names.Elements("/EmbeddedFiles") = embedded
            End If
            Dim tree = embedded.Elements.GetArray("/Names")
            If tree Is Nothing Then
                tree = New PdfSharp.Pdf.PdfArray(Dokument)
                embedded.Elements("/Names") = tree
            End If
            Dim pos As Integer = 0
            Do While pos + 1 < tree.Elements.Count AndAlso
                     String.CompareOrdinal(TryCast(PdfObject.Aufloesen(tree.Elements(pos)), PdfSharp.Pdf.PdfString)?.Value, key) < 0
                pos += 2
            Loop
            tree.Elements.Insert(pos, New PdfSharp.Pdf.PdfString(key))
            tree.Elements.Insert(pos + 1, fs.Eintrag.Reference)

            Dim af = catalog.Elements.GetArray("/AF")
            If af Is Nothing Then
                af = New PdfSharp.Pdf.PdfArray(Dokument)
                catalog.Elements("/AF") = af
            End If
            af.Elements.Add(fs.Eintrag.Reference)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Ziel IsNot Nothing Then Dokument.Save(Ziel.Datei)
            Dokument.Dispose()
        End Sub
    End Class

    Public Class PdfCatalog
        Private ReadOnly Eintrag As PdfDictionary

        Friend Sub New(ByVal dict As PdfDictionary)
            Eintrag = dict
        End Sub

        Public Function GetPdfObject() As PdfDictionary
            Return Eintrag
        End Function
    End Class

    Public Class PdfObject
        Friend Element As PdfSharp.Pdf.PdfItem

        ''' <summary>An indirect object stands for the object it refers to.</summary>
        Friend Shared Function Aufloesen(ByVal item As PdfSharp.Pdf.PdfItem) As PdfSharp.Pdf.PdfItem
            Dim ref = TryCast(item, PdfReference)
            If ref IsNot Nothing Then Return ref.Value
            Return item
        End Function

        Friend Shared Function Einpacken(ByVal item As PdfSharp.Pdf.PdfItem) As PdfObject
            item = Aufloesen(item)
            If item Is Nothing Then Return Nothing
            If TypeOf item Is PdfSharp.Pdf.PdfDictionary Then Return New PdfDictionary(DirectCast(item, PdfSharp.Pdf.PdfDictionary))
            If TypeOf item Is PdfSharp.Pdf.PdfArray Then Return New PdfArray(DirectCast(item, PdfSharp.Pdf.PdfArray))
            If TypeOf item Is PdfSharp.Pdf.PdfString Then Return New PdfString(DirectCast(item, PdfSharp.Pdf.PdfString).Value)
            Return New PdfObject With {.Element = item}
        End Function
    End Class

    Public Class PdfDictionary
        Inherits PdfObject

        Public Sub New()
            Element = New PdfSharp.Pdf.PdfDictionary()
        End Sub

        Friend Sub New(ByVal dict As PdfSharp.Pdf.PdfDictionary)
            Element = dict
        End Sub

        Friend ReadOnly Property Dict As PdfSharp.Pdf.PdfDictionary
            Get
                Return DirectCast(Element, PdfSharp.Pdf.PdfDictionary)
            End Get
        End Property

        Public Function ContainsKey(ByVal key As PdfName) As Boolean
            Return Dict.Elements.ContainsKey(key.Name)
        End Function

        Public Function GetAsDictionary(ByVal key As PdfName) As PdfDictionary
            Return TryCast(Einpacken(Dict.Elements(key.Name)), PdfDictionary)
        End Function

        Public Function GetAsArray(ByVal key As PdfName) As PdfArray
            Return TryCast(Einpacken(Dict.Elements(key.Name)), PdfArray)
        End Function

        Public Function GetAsString(ByVal key As PdfName) As PdfString
            Return TryCast(Einpacken(Dict.Elements(key.Name)), PdfString)
        End Function

        Public Sub Put(ByVal key As PdfName, ByVal value As PdfObject)
            Dict.Elements(key.Name) = value.Element
        End Sub
    End Class

    Public Class PdfArray
        Inherits PdfObject

        Friend Sub New(ByVal arr As PdfSharp.Pdf.PdfArray)
            Element = arr
        End Sub

        Public Function Size() As Integer
            Return DirectCast(Element, PdfSharp.Pdf.PdfArray).Elements.Count
        End Function

        Public Function [Get](ByVal index As Integer) As PdfObject
            Return Einpacken(DirectCast(Element, PdfSharp.Pdf.PdfArray).Elements(index))
        End Function
    End Class

    Public Class PdfString
        Inherits PdfObject

        Public Sub New(ByVal value As String)
            Element = New PdfSharp.Pdf.PdfString(value)
        End Sub

        Public Overrides Function ToString() As String
            Return DirectCast(Element, PdfSharp.Pdf.PdfString).Value
        End Function
    End Class

    Public Class PdfName
        Inherits PdfObject

        Public Shared ReadOnly Names As New PdfName("/Names")
        Public Shared ReadOnly EmbeddedFiles As New PdfName("/EmbeddedFiles")
        Public Shared ReadOnly F As New PdfName("/F")
        Public Shared ReadOnly ModDate As New PdfName("/ModDate")
        Public Shared ReadOnly ApplicationXml As New PdfName("/application/xml")
        Public Shared ReadOnly Data As New PdfName("/Data")

        Friend ReadOnly Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
            Element = New PdfSharp.Pdf.PdfName(name)
        End Sub
    End Class

End Namespace

Namespace iText.Kernel.Pdf.Filespec

    Public Class PdfFileSpec
        Friend Eintrag As PdfSharp.Pdf.PdfDictionary

        ''' <summary>
        ''' Builds the embedded file stream (/Type /EmbeddedFile, /Subtype = mimeType, /Params with
        ''' the given entries and /Size) and its file specification (/F and /UF = fileDisplay,
        ''' /Desc, /EF, /AFRelationship) as indirect objects of the document.
        ''' </summary>
        Public Shared Function CreateEmbeddedFileSpec(ByVal doc As iText.Kernel.Pdf.PdfDocument, ByVal fileStore As Byte(), ByVal description As String,
                                                      ByVal fileDisplay As String, ByVal mimeType As iText.Kernel.Pdf.PdfName,
                                                      ByVal fileParameter As iText.Kernel.Pdf.PdfDictionary,
                                                      ByVal afRelationshipValue As iText.Kernel.Pdf.PdfName) As PdfFileSpec
            Dim d = doc.Dokument
            Dim params As New PdfSharp.Pdf.PdfDictionary(d)
            If fileParameter IsNot Nothing Then
                For Each kv In fileParameter.Dict.Elements
                    params.Elements(kv.Key) = kv.Value
                Next
            End If
            params.Elements.SetInteger("/Size", fileStore.Length)

            Dim ef As New PdfSharp.Pdf.PdfDictionary(d)
            ef.Elements.SetName("/Type", "/EmbeddedFile")
            ef.Elements("/Subtype") = mimeType.Element
            ef.Elements("/Params") = params
            ef.CreateStream(fileStore)
            d.Internals.AddObject(ef)

            Dim efs As New PdfSharp.Pdf.PdfDictionary(d)
            efs.Elements.SetReference("/F", ef)
            efs.Elements.SetReference("/UF", ef)

            Dim fs As New PdfSharp.Pdf.PdfDictionary(d)
            fs.Elements.SetName("/Type", "/Filespec")
            fs.Elements.SetString("/F", fileDisplay)
            fs.Elements.SetString("/UF", fileDisplay)
            fs.Elements.SetString("/Desc", description)
            fs.Elements("/EF") = efs
            fs.Elements("/AFRelationship") = afRelationshipValue.Element
            d.Internals.AddObject(fs)
            Return New PdfFileSpec With {.Eintrag = fs}
        End Function
    End Class

End Namespace
