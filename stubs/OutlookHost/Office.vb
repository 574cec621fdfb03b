' Stand-in for Office's command bars (Microsoft.Office.Core, office.dll): the toolbar of an Outlook
' explorer window, with the members the add-in 001_SyreRix calls. A host shows the buttons of a bar and
' calls Execute, which raises Click as Office does when the button is pressed.
Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIconAndCaption = 3
    End Enum

    Public Class CommandBars
        Private mListe As New List(Of CommandBar) From {New CommandBar With {.Name = "Standard"}}

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                Return mListe.First(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public Property Name As String = ""
        Public ReadOnly Property Controls As New CommandBarControls

        ''' <summary>The first control whose type and tag fit; Visible True looks only at visible ones.</summary>
        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing,
                                    Optional ByVal Visible As Object = Nothing, Optional ByVal Recursive As Object = Nothing) As Object
            For Each c As CommandBarButton In Controls
                If (Tag Is Nothing OrElse c.Tag = CStr(Tag)) AndAlso (Visible Is Nothing OrElse Not CBool(Visible) OrElse c.Visible) Then Return c
            Next
            Return Nothing
        End Function
    End Class

    Public Class CommandBarControls
        Inherits List(Of CommandBarButton)

        Public Overloads Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing,
                                      Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As Object
            Dim lKnopf As New CommandBarButton(Me)
            MyBase.Add(lKnopf)
            Return lKnopf
        End Function
    End Class

    Public Class CommandBarButton
        Private mLeiste As CommandBarControls
        Public Property BeginGroup As Boolean
        Public Property Caption As String = ""
        Public Property DescriptionText As String = ""
        Public Property Enabled As Boolean = True
        Public Property OnAction As String = ""
        Public Property Style As MsoButtonStyle
        Public Property Tag As String = ""
        Public Property TooltipText As String = ""
        Public Property Picture As stdole.IPictureDisp
        Public Property Mask As stdole.IPictureDisp
        Public Property Visible As Boolean
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Friend Sub New(ByVal nLeiste As CommandBarControls)
            mLeiste = nLeiste
        End Sub

        Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
            mLeiste.Remove(Me)
        End Sub

        ''' <summary>Presses the button. Folder events caused by the click wait until it has returned.</summary>
        Public Sub Execute()
            Dim lAbbrechen As Boolean
            Microsoft.Office.Interop.Outlook.Application.Beschäftigt += 1
            Try
                RaiseEvent Click(Me, lAbbrechen)
            Catch ex As Exception
                Trace.WriteLine("Office: Fehler im Click-Handler - " & ex.ToString)
            Finally
                Microsoft.Office.Interop.Outlook.Application.Beschäftigt -= 1
            End Try
        End Sub
    End Class

    ''' <summary>The add-in as the host lists it (handed to OnConnection).</summary>
    Public Class COMAddIn
        Public Property Connected As Boolean = True
    End Class

End Namespace
