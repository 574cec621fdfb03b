' Maps a requested area name to one of the string fields held in the shared gUSR object, and
' answers permission questions from those fields. GetSecurity returns the raw field value. It
' accepts both a field's own name and a table-style name such as "KVERTRAG_POS", which shares the
' field of its parent area. ChkBERsystem and ChkUSRber reduce a field to True only when it equals
' 2. Results come from whatever gUSR holds at call time, so it must be filled before any of these
' is called. Errors are shown in a critical message box whose result is stored in
' GCON.syKonstanten.rC, after which the function returns its default.
Partial Public Class A_BO

    ''' <summary>
    ''' Returns the mapped field's string unchanged, except for USRbererbuch. Several keys share one
    ''' field: "DOK_KV", "KVERTRAG" and "KVERTRAG_TOP" all yield gUSR.USRberkvertrag. Changing how
    ''' one field is stored therefore affects every key routed to it.
    ''' </summary>
    Public Shared Function GetSecurity(ByVal nUSRbenutzer As String, ByVal nBereich As String) As String
        Try
            Select Case nBereich
                ' The lowercase alias "systemverwaltung" reads the same field as the
                ' "USRbersystem" key below.
                Case "systemverwaltung"

                    GetSecurity = gUSR.USRbersystem
                Case "USRberadresse"
                    GetSecurity = gUSR.USRberadresse
                Case "USRbercrm"

                    GetSecurity = gUSR.USRbercrm
                Case "USRbersystem"

                    GetSecurity = gUSR.USRbersystem
                Case "USRberbenutzer"
                    GetSecurity = gUSR.USRberbenutzer
                Case "USRberbasis"
                    GetSecurity = gUSR.USRberbasis
                Case "USRberelba"

                    GetSecurity = gUSR.USRberelba
                Case "USRberprojekt"
                    GetSecurity = gUSR.USRberprojekt
                Case "USRberkvertrag"
                    GetSecurity = gUSR.USRberkvertrag

                Case "USRberar"
                    GetSecurity = gUSR.USRberar

                Case "USRbermietverwaltung"
                    GetSecurity = gUSR.USRbermietverwaltung

                Case "USRberwvertrag"
                    GetSecurity = gUSR.USRberwvertrag
                Case "USRberer"
                    GetSecurity = gUSR.USRberer
                Case "USRberERctl"
                    GetSecurity = gUSR.USRberERctl
                Case "USRberERfrei"
                    GetSecurity = gUSR.USRberERfrei
                Case "USRbermaengel"
                    GetSecurity = gUSR.USRbermaengel
                Case "USRbersperreVK"
                    GetSecurity = gUSR.USRbersperreVK
                Case "USRbersperrePR"
                    GetSecurity = gUSR.USRbersperrePR
                Case "USRberdb1"
                    GetSecurity = gUSR.USRberdb1
                Case "USRberreport"
                    GetSecurity = gUSR.USRberreport
                ' Unlike the other keys, this gives "2" whenever USRbererbuch holds any text, so
                ' "1" and "0" both become "2". When the field is empty or Nothing, Len is 0 and no
                ' assignment happens, so the caller receives Nothing rather than "0".
                Case "USRbererbuch"
                    If Len(gUSR.USRbererbuch) > 0 Then GetSecurity = "2"
                Case "USRberportal"
                    GetSecurity = gUSR.USRberportal

                ' From here the keys are upper-case table names (plus "Haftbriefe"), each routed
                ' to the field of the area it belongs to.
                Case "ADRESSE"
                    GetSecurity = gUSR.USRberadresse
                Case "AR"
                    GetSecurity = gUSR.USRberar
                Case "AR_POS"
                    GetSecurity = gUSR.USRberar
                Case "BANK"
                    GetSecurity = gUSR.USRberbasis
                Case "BAULOS"

                    GetSecurity = gUSR.USRberprojekt
                Case "BENUTZER"
                    GetSecurity = gUSR.USRberbenutzer
                Case "CODE"
                    GetSecurity = gUSR.USRbersystem

                Case "CODE_POS"
                    GetSecurity = gUSR.USRberbasis
                Case "DOK_AR"
                    GetSecurity = gUSR.USRberar

                Case "DOK_AD"
                    GetSecurity = gUSR.USRberadresse
                Case "DOK_GF"
                    GetSecurity = gUSR.USRbercrm

                Case "DOK_GEW"
                    GetSecurity = gUSR.USRberprojekt
                Case "DOK_KV"
                    GetSecurity = gUSR.USRberkvertrag
                Case "DOK_MV"

                    GetSecurity = gUSR.USRbermietverwaltung
                Case "DOK_MNG"

                    GetSecurity = gUSR.USRbermaengel

                Case "DOK_PJ"
                    GetSecurity = gUSR.USRberprojekt
                Case "DOK_TOP"
                    GetSecurity = gUSR.USRberprojekt

                Case "DOK_WV"
                    GetSecurity = gUSR.USRberwvertrag
                Case "DOKVL"
                    GetSecurity = gUSR.USRberprojekt

                Case "EINBEHALTE"
                    GetSecurity = gUSR.USRberbasis
                Case "EINBEHALTE_POS"
                    GetSecurity = gUSR.USRberbasis

                Case "ER"
                    GetSecurity = gUSR.USRberer

                Case "ER_EINBEHALTE"
                    GetSecurity = gUSR.USRberer

                Case "FEHLER"
                    GetSecurity = gUSR.USRbersystem

                Case "FIRMA"
                    GetSecurity = gUSR.USRbersystem
                Case "FLDREF"
                    GetSecurity = gUSR.USRberbasis
                Case "GEWERK_VERZEICHNIS"
                    GetSecurity = gUSR.USRberbasis

                Case "GEWERK_VORLAGE"
                    GetSecurity = gUSR.USRberbasis

                Case "GEWERK_VORLAGE_POS"
                    GetSecurity = gUSR.USRberbasis
                Case "GEWERKE"
                    GetSecurity = gUSR.USRberprojekt

                Case "GFALL"
                    GetSecurity = gUSR.USRbercrm

                Case "GFALL_VORLAGE"
                    GetSecurity = gUSR.USRberbasis
                Case "GFALL_VORLAGE_AKT"
                    GetSecurity = gUSR.USRberbasis
                Case "GFALL_VTL"
                    GetSecurity = gUSR.USRbercrm
                Case "GRUPPE"
                    GetSecurity = gUSR.USRberbasis

                Case "GRUPPE_MBR"
                    GetSecurity = gUSR.USRberadresse


                Case "Haftbriefe"
                    GetSecurity = gUSR.USRberprojekt


                Case "KVERTRAG"
                    GetSecurity = gUSR.USRberkvertrag
                Case "KVERTRAG_BG"
                    GetSecurity = gUSR.USRberkvertrag
                Case "KVERTRAG_POS"
                    GetSecurity = gUSR.USRberkvertrag
                Case "KVERTRAG_TOP"
                    GetSecurity = gUSR.USRberkvertrag
                Case "MAENGEL"

                    GetSecurity = gUSR.USRbermaengel
                Case "MVERTRAG"

                    GetSecurity = gUSR.USRbermietverwaltung

                Case "ORT"
                    GetSecurity = gUSR.USRberbasis
                Case "PROJEKT"

                    GetSecurity = gUSR.USRberprojekt
                Case "PROJEKT_AD"

                    GetSecurity = gUSR.USRberprojekt
                Case "PROJEKT_USR"

                    GetSecurity = gUSR.USRbersystem
                Case "PROJEKTPLAN"

                    GetSecurity = gUSR.USRberprojekt

                Case "PROJEKTPLAN_VORLAGE"

                    GetSecurity = gUSR.USRberbasis
                Case "PROJEKTPLAN_VORLAGE_POS"

                    GetSecurity = gUSR.USRberbasis
                Case "TOP"
                    GetSecurity = gUSR.USRberprojekt
                Case "TOP_STATUS"
                    GetSecurity = gUSR.USRbercrm
                Case "WCODE"
                    GetSecurity = gUSR.USRberbasis
                Case "WIEDERVORLAGE"
                    GetSecurity = gUSR.USRbercrm
                Case "WVERTRAG"
                    GetSecurity = gUSR.USRberwvertrag

                Case "WVERTRAG_BG"
                    GetSecurity = gUSR.USRberwvertrag
                Case "WVERTRAG_EA"
                    GetSecurity = gUSR.USRberwvertrag
                Case "WVERTRAG_NACHTRAG"
                    GetSecurity = gUSR.USRberwvertrag
                Case "ZAHLPLAN"

                    GetSecurity = gUSR.USRberbasis
                Case "ZAHLPLAN_POS"
                    GetSecurity = gUSR.USRberbasis
                Case "ZAHLUNG"
                    GetSecurity = gUSR.USRberar

                ' Any key not listed above, including Nothing or an empty string, yields "0".
                Case Else
                    GetSecurity = "0"
            End Select
        Catch ex As Exception
            ' On an exception the error number and text are shown, the message box result is
            ' stored in GCON.syKonstanten.rC, and the function returns Nothing because no value
            ' was assigned.
            GCON.syKonstanten.rC = MsgBox(Err.Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in GetSecurity")
        End Try
    End Function

    ''' <summary>
    ''' True only when USRbersystem converts to the number 2. Because CDbl parses the text, any
    ''' string that parses to 2 passes here, not only the exact text "2" that ChkUSRber requires.
    ''' </summary>
    Public Shared Function ChkBERsystem(ByVal nUSRbenutzer As String) As Boolean
        ' Preset to False, so that both a value other than 2 and a caught conversion error end in
        ' False.
        ChkBERsystem = False

        Try
            If CDbl(gUSR.USRbersystem) = 2 Then
                Return True
            End If

        Catch ex As Exception
            ' Text that cannot be converted to a number raises an exception in CDbl. It is
            ' reported here, and the preset False is returned.
            GCON.syKonstanten.rC = MsgBox(Err.Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in ChkBERsystem")
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetSecurity, this accepts only six field names and compares text, so the answer is
    ''' True only for exactly "2".
    ''' </summary>
    Public Shared Function ChkUSRber(ByVal nUSRbenutzer As String, ByVal nBereich As String) As Boolean
        Dim myUSRber As String

        Try
            ' There is no Case Else. For any other name myUSRber stays Nothing, which Visual Basic
            ' compares as an empty string, so the test below gives False. For example, "USRbercrm"
            ' returns False even when that field is "2".
            Select Case nBereich
                Case "USRberbenutzer"
                    myUSRber = gUSR.USRberbenutzer
                Case "USRberar"
                    myUSRber = gUSR.USRberar
                Case "USRberer"
                    myUSRber = gUSR.USRberer
                Case "USRberelba"
                    myUSRber = gUSR.USRberelba
                Case "USRberERctl"
                    myUSRber = gUSR.USRberERctl
                Case "USRberERfrei"
                    myUSRber = gUSR.USRberERfrei
            End Select

            If myUSRber = "2" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' After reporting the error, the function returns its default value, False.
            GCON.syKonstanten.rC = MsgBox(Err.Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in ChkUSRber")
        End Try
    End Function

End Class
