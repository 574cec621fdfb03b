' Builds an Outlook mail for a project from the given recipients, subject, HTML body and
' attachments, optionally starting from a saved MSG file, and opens it for the user. SendEmail
' prepares the item, forwarding the MSG through a Redemption session and merging the new text into
' its HTML with HtmlMerge. It then writes tracking data into BillingInformation and Mileage, saves
' depending on a global flag, and displays the mail. Errors while preparing are appended to the
' body instead of stopping. Kopieverteiler_schreiben inserts an extra copy-distribution entry
' pointing at an address's ADfadnr.
Imports System
Imports Microsoft.Office
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports CDO = Microsoft.Office.Interop.Outlook
Imports GCON
Imports VB = Microsoft.VisualBasic
Imports CALTEZO
Imports Redemption
Imports System.Windows.Forms

Partial Public Class Connect

    Implements IDTExtensibility2

    Private Sub SendEmail(ByVal nProjektnr As Long, ByVal nKategorie As String, ByVal nTO As String, _
                                         ByVal nCC As String, ByVal nBCC As String, ByVal nSubject As String, ByVal nBody As String, _
                                         ByVal nAttachment As ArrayList, ByVal nMangelId As Long, _
                                         ByVal nMSGfile As String, ByVal nVertraulich As String, _
                                         ByVal AWWG As String, ByVal nKOP As String, ByVal nCreateGF As Boolean, ByVal nKlasse As String)
        Try
            Dim i As Long
            Dim mailitem As Object
            Dim m As Object
            Dim session As Object
            Dim b As Integer
            b = Outlook.OlBodyFormat.olFormatHTML

            Try
                Try
                    ' The Redemption session reuses Outlook's own MAPI session, so
                    ' GetMessageFromMsgFile below opens the file in the same profile; a failure
                    ' here only adds error text to the body.
                    session = VB.CreateObject("Redemption.RDOsession")
                    session.MAPIOBJECT = applicationObject.Session.MAPIOBJECT
                Catch ex As Exception
                    nBody = nBody & "<br>Fehler bei Erstellen der MAPI-Umgebung:<br>" & ex.ToString & "<br>"
                End Try

                If nMSGfile <> "" Then

                    Try
                        mailitem = applicationObject.CreateItemFromTemplate(nMSGfile)
                    Catch ex As Exception
                        nBody = nBody & "<br>Fehler bei Erstellen Mail aus Template:<br>" & ex.ToString & "<br>"
                    End Try


                    ' If the template call failed, mailitem is Nothing and this throws, so control
                    ' goes to the outer Catch, which creates a blank mail.
                    If mailitem.MessageClass.StartsWith("IPM.Note") Then

                        If mailitem.BodyFormat <> Outlook.OlBodyFormat.olFormatHTML Then
                            b = Outlook.OlBodyFormat.olFormatPlain
                        End If

                        m = session.GetMessageFromMsgFile(nMSGfile)
                        ' The mail becomes a forward of the stored message, so the original is
                        ' quoted below the new text.
                        mailitem = m.forward
                        Dim textbody As String = mailitem.HTMLBody

                        Dim orglength As Integer = CInt(mailitem.HTMLBody.length)
                        Dim mailTextLength As Integer = nBody.Length

                        mailitem.HTMLbody = HtmlMerge(nBody, CStr(mailitem.HTMLbody))
                        ' If merging made the HTML shorter than the forward's original, the
                        ' unmerged HTML is restored so no quoted content is lost.
                        If (mailitem.HTMLBody.length) < orglength Then
                            mailitem.HTMLbody = textbody
                        End If

                        If AWWG <> "" Then
                            nSubject = AWWG & " " & nSubject
                        End If
                        ' Clearing nBody stops the With block from overwriting the merged HTML.
                        nBody = ""
                    Else
                        nAttachment.Add(nMSGfile)
                        nMSGfile = ""


                    End If

                End If

                If nMSGfile = "" Then
                    mailitem = applicationObject.CreateItem(Outlook.OlItemType.olMailItem)
                End If
            Catch ex As Exception
                ' The error text goes into the body so the user sees it in the displayed mail; an
                ' item already created, such as the forward, is kept.
                nBody = nBody & "<br>FEHLER bei der Aufbereitung eines eMails:<br><br>" & ex.ToString
                nMSGfile = ""
                If mailitem Is Nothing Then
                    mailitem = applicationObject.CreateItem(Outlook.OlItemType.olMailItem)
                End If
            End Try

            With mailitem

                ' Pipe-separated tracking fields for the project, category, defect id,
                ' confidentiality, KOP and class; when nCreateGF is False they are replaced by the
                ' fixed marker.
                .BillingInformation = GCON.syKonstanten.gFirma & "|" & CStr(nProjektnr) & "|" & nKategorie & "|" & CStr(nMangelId) & "|" & nVertraulich & "|" & nKOP & "|" & nKlasse
                If nCreateGF = False Then
                    .Billinginformation = "*Pelvetor*"
                End If

                .Mileage = "0"
                If nCreateGF = True Then
                    ' With nCreateGF True, Mileage gets a new record id of kind "GF"; otherwise it
                    ' stays "0".
                    .Mileage = CALTEZO.A_BO.GetNewRecordID("GF")
                End If
                .To = nTO
                .CC = nCC
                .BCC = nBCC
                If nBody <> "" Then
                    .HTMLBody = nBody
                End If

                .Subject = nSubject

                ' Runs 1 to Count but reads index i - 1, because the ArrayList is zero-based; an
                ' empty list adds nothing.
                For i = 1 To nAttachment.Count
                    .Attachments.Add(nAttachment.Item(i - 1))
                Next
            End With
            If GCON.syKonstanten.gSaveMail = True Then
                mailitem.Save()
            End If
            ' The mail is only shown, not sent; the user completes and sends it.
            mailitem.Display()

            'Clean up
            mailitem = Nothing
            Try
                ' m stays Nothing when no Note MSG was forwarded, so errors from releasing it are
                ' absorbed here.
                Marshal.ReleaseComObject(m)
            Catch ex As Exception

            End Try
            Try
                Marshal.ReleaseComObject(session)
            Catch ex As Exception

            End Try

            m = Nothing
            session = Nothing
            GC.Collect()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "eMail erstellen")
        End Try
    End Sub
    Private Function HtmlMerge(ByVal x As String, ByVal y As String) As String
        ' Fügt zwei HTMLBODY zusammen

        If x = Nothing Or Len(x) = 0 Then
            HtmlMerge = y
        ElseIf y = Nothing Or Len(y) = 0 Then
            HtmlMerge = x
        Else
            Dim i As Long
            Dim BStart As Long
            Dim BEnd As Long
            Dim Body As String
            ' Example: x = "<html><body>Hi</body></html>" gives i = 7 and BStart = 12, so Body is
            ' "Hi"; with the same layout for y ("Old"), the result is
            ' "<html><body>HiOld</body></html>".
            i = InStr(x.ToUpper, "<BODY")
            If i <= 0 Then
                ' Whenever a body tag cannot be found in either input, the strings are simply
                ' concatenated.
                HtmlMerge = x & y
                Exit Function
            End If

            BStart = InStr(CInt(i), x, ">", CompareMethod.Text)

            If BStart <= 0 Then
                HtmlMerge = x & y
                Exit Function
            End If

            Body = Mid$(x, BStart + 1)


            i = InStr(Body.ToUpper, "</BODY>")
            If i <= 0 Then
                HtmlMerge = x & y
                Exit Function
            End If
            Body = Mid$(Body, 1, i - 1)


            i = InStr(y.ToUpper, "<BODY")
            If i <= 0 Then
                HtmlMerge = x & y
                Exit Function
            End If

            BEnd = InStr(CInt(i), y, ">", CompareMethod.Text)

            If BEnd <= 0 Then
                HtmlMerge = x & y
                Exit Function
            End If

            ' Keeps y up to and including its body tag's ">", inserts x's body content, then
            ' appends the rest of y.
            HtmlMerge = Mid(y, 1, BEnd) & Body & Mid(y, BEnd + 1)
        End If
    End Function

    Private Sub Kopieverteiler_schreiben(ByVal rGFV As GFALL_VTL)
        Trace.WriteLine("gKopieVtlFirma=" & GCON.syKonstanten.gKopieVtlFirma)

        Try

            Dim rADRESSE As New ADRESSE
            rADRESSE = ADRESSE.Read_ADRESSE(rGFV.GFVadnr, False)

            If rADRESSE Is Nothing Then Exit Sub

            ' Runs when the global flag is set, or when the address has a parent number (ADfadnr >
            ' 0) and its _ADadtype is not "F".
            If GCON.syKonstanten.gKopieVtlFirma = True Or (rADRESSE.ADfadnr > 0 And Not rADRESSE._ADadtype = "F") Then
                Trace.WriteLine("rGFV.GFVadnr=" & rGFV.GFVadnr)
                ' VB's And binds tighter than Or, so this is true for non-"F", non-"P" addresses
                ' with a nonzero ADfadnr, or for the second bracketed case.
                If Not rADRESSE.ADadtype = "F" And Not rADRESSE.ADzuskennz = "P" And Not rADRESSE.ADfadnr = 0 Or (rADRESSE.ADfadnr > 0 And Not rADRESSE._ADadtype = "F") Then
                    ' The entry is redirected to the parent number, marked as a copy and inserted
                    ' without the usual check.
                    rGFV.GFVadnr = rADRESSE.ADfadnr
                    rGFV.GFVsort = ADRESSE.GetF_ADsube(rGFV.GFVadnr, True)
                    rGFV.GFVkopie = True
                    rGFV.Insert_GFALL_VTL_nocheck(rGFV)
                End If


            End If

        Catch ex As Exception


        End Try


    End Sub


End Class
