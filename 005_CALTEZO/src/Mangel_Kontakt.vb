''' <summary>
''' Collects e-mail addresses and formatted addresses for a MAENGEL record from its address numbers,
''' choosing the main recipient by whether MNGadnr has an e-mail.
''' </summary>
Public Class Mangel_Kontakt
    Public EmailTo As String
    Public EmailCc As String
    Public EmailWV As String
    Public EmailErledigt As String
    Public aAD As Adresse_aufbereitet
    Public aADu As Adresse_aufbereitet
    Public Sub New(ByVal rMNG As MAENGEL)
        EmailTo = ADRESSE.GetF_ADemail(rMNG.MNGadnr)
        ' With no e-mail on MNGadnr, MNGadnrEH becomes recipient and address; otherwise MNGadnrEH
        ' is only copied.
        If EmailTo = "" Then
            EmailTo = ADRESSE.GetF_ADemail(rMNG.MNGadnrEH)
            aAD = New Adresse_aufbereitet(rMNG.MNGadnrEH, "P", False, True)
        Else
            aAD = New Adresse_aufbereitet(rMNG.MNGadnr, "P", False, True)
            EmailCc = ADRESSE.GetF_ADemail(rMNG.MNGadnrEH)
        End If
        EmailWV = ADRESSE.GetF_ADemail(rMNG.MNGadnrWV)
        EmailErledigt = ADRESSE.GetF_ADemail(rMNG.MNGadnrERL)
        aADu = New Adresse_aufbereitet(rMNG.MNGadnrWV, "P", False, True)
    End Sub
End Class
