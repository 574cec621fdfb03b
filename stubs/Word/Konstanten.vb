' Stand-in for the Word interop assembly's constants (Microsoft.Office.Interop.Word, not served):
' the two enum values A_BO.Doc2PdfSave passes to the late-bound Word objects, with Word's values.
Namespace Microsoft.Office.Interop.Word

    Public Enum WdViewType
        wdPrintView = 3
    End Enum

    Public Enum WdExportFormat
        wdExportFormatPDF = 17
    End Enum

End Namespace
