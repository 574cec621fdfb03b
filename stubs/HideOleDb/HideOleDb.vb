' Build tool for stubs/OleDb: copies a System.Data reference assembly and makes every type in the
' namespace System.Data.OleDb non-public, so the compiler sees only the stand-in's OleDb types.
'   mono HideOleDb.exe <System.Data.dll> <copy.dll>
Imports Mono.Cecil

Module HideOleDb

    Function Main(ByVal args() As String) As Integer
        Dim lResolver As New DefaultAssemblyResolver()
        lResolver.AddSearchDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(args(0))))
        Using lAssembly = AssemblyDefinition.ReadAssembly(args(0), New ReaderParameters With {.AssemblyResolver = lResolver})
            For Each lTyp As TypeDefinition In lAssembly.MainModule.Types.Where(Function(t) t.Namespace = "System.Data.OleDb")
                Verbergen(lTyp)
            Next
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(args(1))))
            lAssembly.Write(args(1) & ".tmp")
        End Using
        IO.File.Copy(args(1) & ".tmp", args(1), True)
        IO.File.Delete(args(1) & ".tmp")
        Return 0
    End Function

    Private Sub Verbergen(ByVal nTyp As TypeDefinition)
        If nTyp.IsNested Then
            If nTyp.IsNestedPublic Then nTyp.IsNestedAssembly = True
        Else
            nTyp.IsPublic = False
        End If
        For Each lInnen As TypeDefinition In nTyp.NestedTypes
            Verbergen(lInnen)
        Next
    End Sub

End Module
