' Declares private storage for a project's data and deletes a project from the PROJEKT table. No
' code here reads or writes the fields in the Properties region; they are only declared.
' Delete_PROJEKT takes a project object and builds a DELETE statement from its project number. It
' runs the statement through OleCommand on the connection gCnn and reports the outcome as a
' Boolean. Any runtime error on that path is shown in a message box and returned as False.
Imports System.Data.OleDb
Imports GCON

Partial Public Class PROJEKT

#Region "Properties"
    ''' <summary>
    ''' Held as Long. The delete statement appends the project number without quotes, so the key
    ''' column is compared as a number there.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mPJname As String
    Private mPJbereich As String
    Private mPJprojektstatus As String
    Private mPJprojektart As String
    Private mPJkurzzeichen As String
    Private mPJort As String
    Private mPJplz As String
    Private mPJstrasse As String
    Private mPJlage As String
    Private mPJkggemeinde As String
    Private mPJgstnummer As String
    Private mPJeinlagezahl As String
    Private mPJadfinbank As Long
    Private mPJadtreuhaender As Long
    Private mPJadversicherung As Long
    Private mPJadbauleiter As Long
    Private mPJadenergie As Long
    Private mPJadgas As Long
    Private mPJadhausverwaltung As Long
    Private mPJadbauherr As Long
    Private mPJeinheiten As Long
    Private mPJeinheitenM2 As Decimal
    Private mPJgewerbe As Long
    Private mPJgewerbeM2 As Decimal
    Private mPJtiefgarage As Long
    Private mPJabstellplaetze As Long
    Private mPJparkplaetze As Long
    Private mPJbaunutzungsziffer As Decimal
    Private mPJbaumassezahl As Decimal
    Private mPJwbf As Decimal
    Private mPJwbfmax As Decimal
    Private mPJwbffix As Decimal
    Private mPJsteuertyp As String
    Private mPJustproz As Decimal
    Private mPJsollzins As Decimal
    Private mPJhabenzins As Decimal
    Private mPJkvkreg As Decimal
    ''' <summary>
    ''' Date fields that are never assigned keep the Visual Basic default of 1 January 0001, Decimal
    ''' fields default to 0, and String fields to Nothing.
    ''' </summary>
    Private mPJbeginndat As Date
    Private mPJbaubeginn As Date
    Private mPJbauzeit As Long
    Private mPJfertigdat As Date
    Private mPJfertigplan As Date
    Private mPJendedat As Date
    Private mPJgrundflaeche As Decimal
    Private mPJgrundflaechenetto As Decimal
    Private mPJbrugeschfl As Decimal
    Private mPJbrugeschflUG As Decimal
    Private mPJkubatur As Decimal
    Private mPJnutzwerte As Long
    Private mPJgrundbuchsanteile As Long
    Private mPJnetflwohnen As Decimal
    Private mPJnetflbuero As Decimal
    Private mPJnetflgeschaeft As Decimal
    Private mPJnetflgesamt As Decimal
    Private mPJfllagerkeller As Decimal
    Private mPJfltiefgarage As Decimal
    Private mPJflallgemeinbereiche As Decimal
    Private mPJbebauteflaeche As Decimal
    Private mPJbefestflaeche As Decimal
    Private mPJwandfaktor As Decimal
    Private mPJbemerkung As String
    Private mPJvvdokument1 As String
    Private mPJvvdokument2 As String
    Private mPJwvdokument As String
    Private mPJwvdokument2 As String
    Private mPJzfdokument As String
    ''' <summary>
    ''' Nine document strings, suffixed 0 through 8, stored as separate fields rather than as an
    ''' array.
    ''' </summary>
    Private mPJdokRE0 As String
    Private mPJdokRE1 As String
    Private mPJdokRE2 As String
    Private mPJdokRE3 As String
    Private mPJdokRE4 As String
    Private mPJdokRE5 As String
    Private mPJdokRE6 As String
    Private mPJdokRE7 As String
    Private mPJdokRE8 As String
    Private mPJletztrenr As Long
    ''' <summary>
    ''' Three parallel sets of six bank fields follow: unsuffixed, MV and TH. Each set holds
    ''' account, IBAN, BLZ, bank, BIC and Wortlaut, so a change to one set usually has to be
    ''' mirrored in the other two.
    ''' </summary>
    Private mPJbankkonto As String
    Private mPJbankiban As String
    Private mPJbankblz As String
    Private mPJbank As String
    Private mPJbankbic As String
    Private mPJbankWortlaut As String
    Private mPJbankkontoMV As String
    Private mPJbankibanMV As String
    Private mPJbankMV As String
    Private mPJbankblzMV As String
    Private mPJbankbicMV As String
    Private mPJbankWortlautMV As String
    Private mPJbankkontoTH As String
    Private mPJbankibanTH As String
    Private mPJbankTH As String
    Private mPJbankblzTH As String
    Private mPJbankbicTH As String
    Private mPJbankWortlautTH As String
    Private mPJfotodir As String
    Private mPJprojektnrDok As Long
    Private mPJprojektnrMng As Long
    Private mPJgrundkosten As Decimal
    Private mPJweb As Boolean
    Private mPJmandant As String
    Private mPJlaufzeitHb As Date
    Private mPJlaufzeitHbMon As Long
    Private mPJwcd As String
    Private mPJland As String
    Private mPJland2 As String
    Private mPJland3 As String
    Private mPJvorkalk As Long
    Private mPJstamm As Long
    Private mPJrohbau As Date
    Private mPJfenster As Date
    Private mPJinstall As Date
    Private mPJdach As Date
    Private mPJfliesen As Date
    Private mPJuserfibu As String
    Private mPJuserfibu2 As String
    Private mPJuserZF As String
    Private mPJuserZF2 As String
    Private mPJsachb As String
    Private mPJuserMNG As String
    Private mPJmailref As String
    Private mPJvbkEN As String
    Private mPJvbkAN As String
    Private mPJvbkSF As String
    Private mPJrekreis As String
    Private mPJvksperre As String
    Private mPJprsperre As String
    Private mPJlagen As String
    Private mPJlogo As String
    Private mPJloek As String
    Private mPJaeda As Date
    Private mPJaeuser As String
    Private mPJerda As Date
    Private mPJeruser As String
    ''' <summary>
    ''' These amounts are Double, while most other amounts in the class are Decimal. Arithmetic that
    ''' mixes the two needs an explicit conversion.
    ''' </summary>
    Private mPJkostenREvvk As Double
    Private mPJkostenre As Double
    Private mPJerloesRE As Double
    Private mPJmwstproz As Double
    ''' <summary>
    ''' Five dates (uegabe to uegabe5) pair up by suffix with the five Decimal values declared right
    ''' after them.
    ''' </summary>
    Private mPJuegabe As Date
    Private mPJuegabe2 As Date
    Private mPJuegabe3 As Date
    Private mPJuegabe4 As Date
    Private mPJuegabe5 As Date
    Private mPJuegabeP As Decimal
    Private mPJuegabeP2 As Decimal
    Private mPJuegabeP3 As Decimal
    Private mPJuegabeP4 As Decimal
    Private mPJuegabeP5 As Decimal
    Private mPJrohliste As String
    Private mPJdb1vj As Double
    Private mPJgarantie As Date
    Private mPJfinanzierung As String
    Private mPJanteil As Double
    Private mPJekap As Double
    Private mPJekapD As Date
    Private mPJoblg As Double
    Private mPJoblgD As Date
    Private mPJuserPF1 As String
    Private mPJuserPF2 As String
    Private mPJdirCloud As String
    Private mPJdirCQR As String
    Private mPJmailQR As String
    Private mPJvertrag As Date
    Private mPJbasvst As String
    Private mPJvbkbmd As String
    Private m_AD1sube As String
    Private m_AD2sube As String
    Private m_AD3sube As String
    Private m_AD4sube As String
    Private m_AD5sube As String
    Private m_AD6sube As String
    Private m_EHges As Long
    Private m_EHverk As Long
    Private m_APges As Long
    Private m_APverk As Long
    Private m_PJnabzvst As Decimal
    Private mPJzahlplan As String
    Private mPJhwbwert As Decimal
    Private mPJhwbklasse As String
    Private mPJbezug As Date
    Private mPJliquid As Date
    Private mPJfingst As Long
    Private mPJfinbau As Long
    Private mPJfinbauvk As Decimal
    Private mPQbaubeginn As Date
    Private mPQrohbau As Date
    Private mPQdach As Date
    Private mPQinstall As Date
    Private mPQfenster As Date
    Private mPQfliesen As Date
    Private mPQbezug As Date
    Private mPQfertigdate As Date
    Private mPJeigen As Long
    Private mPJzins As Double
    Private mPJlq As Long
    Private mPJlqbbf As Long
    Private mPJlqman As Long
    Private mPJpwaexport As String
    Private mPJpwaemail As String
    Private mPJpwaurl As String
    Private mPJbaubeginnVS As Boolean
    Private mPJrohbauVS As Boolean
    Private mPJdachVS As Boolean
    Private mPJinstallVS As Boolean
    Private mPJfensterVS As Boolean
    Private mPJfliesenVS As Boolean
    Private mPJbezugVS As Boolean
    Private mPJfertigdatVS As Boolean
    Private mPJteamlk As String
    Private mPJteamlp As String
    Private mPJteamvk As String
    Private mPJteambl As String
    Private mPJfoto As Long
    Private mPJaedatBAS As Date
    Private mPJaeuserBAS As String
    Private mPJdateinr As Date
    Private mPJdatverk As Date
    Private mPQbaubeginnP As Decimal
    Private mPQrohbauP As Decimal
    Private mPQdachP As Decimal
    Private mPQinstallP As Decimal
    Private mPQfensterP As Decimal
    Private mPQfliesenP As Decimal
    Private mPQbezugP As Decimal
    Private mPQfertigdatP As Decimal
#End Region


    ''' <summary>
    ''' The parameter has no type, so it is Object and PJprojektnr is looked up at run time. If the
    ''' object is Nothing or has no such member, an error is raised and the handler returns False.
    ''' </summary>
    Public Function Delete_PROJEKT(ByVal mPROJEKT) As Boolean

        Dim mCmd As OleDbCommand
        Dim mAuswahl As String
        ' The handler covers every later step, including building the SQL text and the command, so
        ' no exception reaches the caller.
        On Error GoTo mError

        ' Löscht ganze Reihe (Zeile) 
        mAuswahl = "DELETE FROM PROJEKT WHERE PJprojektnr = " & mPROJEKT.PJprojektnr
        mCmd = New OleDbCommand(mAuswahl, gCnn)
        ' The function passes on whatever OleCommand returns. False exits with False, and anything
        ' else falls to the Else branch and gives True.
        If Not OleCommand(mCmd, "PROJEKT") Then
            Delete_PROJEKT = False
            Exit Function
        Else
            Delete_PROJEKT = True
        End If

        ' Without this exit, a successful delete would fall through into mError, show an empty
        ' error box and overwrite the result with False.
        Exit Function

mError:
        ' The message box blocks until the user dismisses it. The caller receives only False, not
        ' the error number or description.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_PROJEKT")
        Delete_PROJEKT = False
    End Function

End Class
