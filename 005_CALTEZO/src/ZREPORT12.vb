' Holds one row of the ZREPORT12 report table, made of project fields, sort and group keys and a
' contact block with company, contact person, phone, fax, mobile and email values, and writes such
' rows through the shared OleDb connection gCnn. Delete_ZREPORT12 empties the whole table, and
' Insert_ZREPORT12 copies one filled instance into a new row by binding its 32 values by position.
' Before binding, Insert calls Replace_Az, which rewrites double quotes in nine text fields of the
' passed instance itself. Both methods show failures in a message box and return False instead of
' raising.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT12
    ''' <summary>
    ''' Backing fields for the public properties. Nothing here sets them, so string fields stay
    ''' Nothing until assigned, and Insert_ZREPORT12 turns such Nothing values into empty strings
    ''' when it binds them.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mPJname As String
    Private mPJkurzzeichen As String
    Private mProjekt As String
    Private mPJstrasse As String
    Private mPJort As String
    Private mCTPsort As Integer
    Private mSort As String
    Private mGruppe As String
    Private mCTPindex As String
    Private mPJAbemerkungen As String
    Private mArbeiten As String
    Private mArbeiten2 As String
    Private mFirma As String
    Private mFirma2 As String
    Private mStrasseOrt As String
    Private mAnsprechpartner As String
    Private mAnsprechpartner2z As String
    Private mAnsprechpartnerin As String
    Private mTelF As String
    Private mTelP As String
    Private mTel As String
    Private mFaxF As String
    Private mFaxP As String
    Private mFax As String
    Private mMobilF As String
    Private mMobilP As String
    Private mMobil As String
    Private mEmail As String
    Private mKontakt As String
    Private mFunktion As String
    Private mUIDnr As String

    ''' <summary>
    ''' Removes every row of ZREPORT12. The statement has no WHERE clause and the method takes no
    ''' argument, so no single record can be chosen. Returns True only when OleCommand reports
    ''' success.
    ''' </summary>
    Public Function Delete_ZREPORT12() As Boolean
        'Funktion : Entfernen des Satzes
        'Aufruf   : .Delete_.
        'Übergabe : Schlüssel
        'Rückgabe : Erfolg
        'Datum    : 25.10.2006

        On Error GoTo errDelete_ZREPORT12

        Dim oleCmd As OleDb.OleDbCommand
        Dim SQLStr As String

        SQLStr = "DELETE FROM ZREPORT12"
        oleCmd = New OleDb.OleDbCommand(SQLStr, gCnn)
        ' A False result from OleCommand is passed straight on without a message here. Only a
        ' raised error reaches the handler below.
        If Not OleCommand(oleCmd, "ZREPORT12") Then Return False

        Return True

' Reached only through On Error, because both normal paths return before it. It shows the error
' number and text and signals the failure as False.
errDelete_ZREPORT12:
        MsgBox(Err.Number & " " & Err.Description, vbOKOnly + vbCritical, "Fehler in Delete_ZREPORT12")
        Return False
    End Function

    ''' <summary>
    ''' Builds a parameterised INSERT from the passed instance, not from the fields of the instance
    ''' it is called on, so a caller may pass Me or any other filled ZREPORT12. Returns True when
    ''' OleCommand succeeds and False on any reported or raised failure.
    ''' </summary>
    Public Function Insert_ZREPORT12(mZREPORT12 As ZREPORT12) As Boolean
        'Funktion : Aufnehmen des Satzes
        'Aufruf   : .Insert_.
        'Übergabe : Schlüssel
        'Rückgabe : Erfolg
        'Datum    : 17.06.2004

        On Error GoTo errInsert_ZREPORT12

        Dim oleCmd As OleDb.OleDbCommand
        Dim SQLStr As String

        ' Runs first because it changes the passed object in place, so the values read into the
        ' parameter array below are already the quote-replaced ones.
        Replace_Az(mZREPORT12)

        ' 32 columns are matched by 32 placeholders in four rows of eight. OleDb binds "?" markers
        ' by position only, so this column order must stay identical to the value array below,
        ' including UIDnr sitting between Ansprechpartnerin and TelF.
        SQLStr = "INSERT INTO ZREPORT12 (" &
                 "PJprojektnr, " &
                 "PJname, " &
                 "PJkurzzeichen, " &
                 "Projekt, " &
                 "PJstrasse, " &
                 "PJort, " &
                 "CTPsort, " &
                 "Sort, " &
                 "Gruppe, " &
                 "CTPindex, " &
                 "PJAbemerkungen, " &
                 "Arbeiten, " &
                 "Arbeiten2, " &
                 "Firma, " &
                 "Firma2, " &
                 "StrasseOrt, " &
                 "Ansprechpartner, " &
                 "Ansprechpartner2z, " &
                 "Ansprechpartnerin, " &
                 "UIDnr, " &
                 "TelF, " &
                 "TelP, " &
                 "Tel, " &
                 "FaxF, " &
                 "FaxP, " &
                 "Fax, " &
                 "MobilF, " &
                 "MobilP, " &
                 "Mobil, " &
                 "Email, " &
                 "Kontakt, " &
                 "Funktion" &
                 ") VALUES (" &
                 "?, ?, ?, ?, ?, ?, ?, ?, " &
                 "?, ?, ?, ?, ?, ?, ?, ?, " &
                 "?, ?, ?, ?, ?, ?, ?, ?, " &
                 "?, ?, ?, ?, ?, ?, ?, ?)"

        oleCmd = New OleDb.OleDbCommand(SQLStr, gCnn)
        ' Every value is bound as a string. The two numeric fields go through CStr, so project
        ' number 4711 is sent as "4711" and the database converts it to the column type.
        For Each sValue As String In New String() {
                 CStr(mZREPORT12.PJprojektnr),
                 mZREPORT12.PJname,
                 mZREPORT12.PJkurzzeichen,
                 mZREPORT12.Projekt,
                 mZREPORT12.PJstrasse,
                 mZREPORT12.PJort,
                 CStr(mZREPORT12.CTPsort),
                 mZREPORT12.Sort,
                 mZREPORT12.Gruppe,
                 mZREPORT12.CTPindex,
                 mZREPORT12.PJAbemerkungen,
                 mZREPORT12.Arbeiten,
                 mZREPORT12.Arbeiten2,
                 mZREPORT12.Firma,
                 mZREPORT12.Firma2,
                 mZREPORT12.StrasseOrt,
                 mZREPORT12.Ansprechpartner,
                 mZREPORT12.Ansprechpartner2z,
                 mZREPORT12.Ansprechpartnerin,
                 mZREPORT12.UIDnr,
                 mZREPORT12.TelF,
                 mZREPORT12.TelP,
                 mZREPORT12.Tel,
                 mZREPORT12.FaxF,
                 mZREPORT12.FaxP,
                 mZREPORT12.Fax,
                 mZREPORT12.MobilF,
                 mZREPORT12.MobilP,
                 mZREPORT12.Mobil,
                 mZREPORT12.Email,
                 mZREPORT12.Kontakt,
                 mZREPORT12.Funktion}
            ' Concatenating with "" turns a Nothing field into an empty string, so unset text
            ' properties are stored as "" rather than NULL. The "?" name is only a marker: the
            ' order of the AddWithValue calls decides which column gets each value.
            oleCmd.Parameters.AddWithValue("?", sValue & "")
        Next
        If Not OleCommand(oleCmd, "ZREPORT12") Then Return False
        Return True

errInsert_ZREPORT12:
        ' DupKeyError examines the error description. If it recognises a duplicate key, the user
        ' sees a key-exists message; any other error shows its number and description. Both
        ' branches return False, so a caller cannot tell the cases apart from the result.
        If DupKeyError(Err.Description) Then
            'Musste ein doppelter Key sein.
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbOKOnly + vbCritical, "Fehler in Insert ZREPORT12")
            Return False
        Else
            MsgBox("Fehler: " & CType(Err.Number, String) & " - " & Err.Description, vbOKOnly + vbCritical, "Fehler in Insert ZREPORT12")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces each double quote with a single quote in the nine contact and work text fields, so
    ''' Firma Bau "Nord" becomes Bau 'Nord'. Because ZREPORT12 is a class, the assignments change
    ''' the caller's object, and the change remains after Insert_ZREPORT12 returns. PJname,
    ''' PJAbemerkungen, Email and the phone fields are left as they are.
    ''' </summary>
    Private Function Replace_Az(mZREPORT12 As ZREPORT12) As ZREPORT12
        mZREPORT12.Kontakt = Replace(mZREPORT12.Kontakt, """", "'")
        mZREPORT12.Arbeiten = Replace(mZREPORT12.Arbeiten, """", "'")
        mZREPORT12.Arbeiten2 = Replace(mZREPORT12.Arbeiten2, """", "'")
        mZREPORT12.Firma = Replace(mZREPORT12.Firma, """", "'")
        mZREPORT12.Firma2 = Replace(mZREPORT12.Firma2, """", "'")
        mZREPORT12.StrasseOrt = Replace(mZREPORT12.StrasseOrt, """", "'")
        mZREPORT12.Ansprechpartner = Replace(mZREPORT12.Ansprechpartner, """", "'")
        mZREPORT12.Ansprechpartner2z = Replace(mZREPORT12.Ansprechpartner2z, """", "'")
        mZREPORT12.Ansprechpartnerin = Replace(mZREPORT12.Ansprechpartnerin, """", "'")

        Return mZREPORT12
    End Function

    Public Property PJprojektnr As Long
        Get
            Return mPJprojektnr
        End Get
        Set
            mPJprojektnr = Value
        End Set
    End Property

    Public Property PJname As String
        Get
            Return mPJname
        End Get
        Set
            mPJname = Value
        End Set
    End Property

    Public Property PJkurzzeichen As String
        Get
            Return mPJkurzzeichen
        End Get
        Set
            mPJkurzzeichen = Value
        End Set
    End Property

    Public Property Projekt As String
        Get
            Return mProjekt
        End Get
        Set
            mProjekt = Value
        End Set
    End Property

    Public Property PJstrasse As String
        Get
            Return mPJstrasse
        End Get
        Set
            mPJstrasse = Value
        End Set
    End Property

    Public Property PJort As String
        Get
            Return mPJort
        End Get
        Set
            mPJort = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the Long value into the Integer field mCTPsort, so a value outside the
    ''' Integer range fails with an overflow on assignment.
    ''' </summary>
    Public Property CTPsort As Long
        Get
            Return mCTPsort
        End Get
        Set
            mCTPsort = Value
        End Set
    End Property

    Public Property Sort As String
        Get
            Return mSort
        End Get
        Set
            mSort = Value
        End Set
    End Property

    Public Property Gruppe As String
        Get
            Return mGruppe
        End Get
        Set
            mGruppe = Value
        End Set
    End Property

    Public Property CTPindex As String
        Get
            Return mCTPindex
        End Get
        Set
            mCTPindex = Value
        End Set
    End Property

    Public Property PJAbemerkungen As String
        Get
            Return mPJAbemerkungen
        End Get
        Set
            mPJAbemerkungen = Value
        End Set
    End Property

    Public Property Arbeiten As String
        Get
            Return mArbeiten
        End Get
        Set
            mArbeiten = Value
        End Set
    End Property

    Public Property Arbeiten2 As String
        Get
            Return mArbeiten2
        End Get
        Set
            mArbeiten2 = Value
        End Set
    End Property

    Public Property Firma As String
        Get
            Return mFirma
        End Get
        Set
            mFirma = Value
        End Set
    End Property

    Public Property Firma2 As String
        Get
            Return mFirma2
        End Get
        Set
            mFirma2 = Value
        End Set
    End Property

    Public Property StrasseOrt As String
        Get
            Return mStrasseOrt
        End Get
        Set
            mStrasseOrt = Value
        End Set
    End Property

    Public Property Ansprechpartner As String
        Get
            Return mAnsprechpartner
        End Get
        Set
            mAnsprechpartner = Value
        End Set
    End Property

    Public Property Ansprechpartnerin As String
        Get
            Return mAnsprechpartnerin
        End Get
        Set
            mAnsprechpartnerin = Value
        End Set
    End Property

    Public Property Ansprechpartner2z As String
        Get
            Return mAnsprechpartner2z
        End Get
        Set
            mAnsprechpartner2z = Value
        End Set
    End Property

    Public Property TelF As String
        Get
            Return mTelF
        End Get
        Set
            mTelF = Value
        End Set

    End Property
    Public Property TelP As String
        Get
            Return mTelP
        End Get
        Set
            mTelP = Value
        End Set
    End Property

    Public Property Tel As String
        Get
            Return mTel
        End Get
        Set
            mTel = Value
        End Set
    End Property

    Public Property FaxP As String
        Get
            Return mFaxP
        End Get
        Set
            mFaxP = Value
        End Set
    End Property

    Public Property FaxF As String
        Get
            Return mFaxF
        End Get
        Set
            mFaxF = Value
        End Set
    End Property
    Public Property Fax As String
        Get
            Return mFax
        End Get
        Set
            mFax = Value
        End Set
    End Property

    Public Property MobilP As String
        Get
            Return mMobilP
        End Get
        Set
            mMobilP = Value
        End Set
    End Property

    Public Property MobilF As String
        Get
            Return mMobilF
        End Get
        Set
            mMobilF = Value
        End Set
    End Property

    Public Property Mobil As String
        Get
            Return mMobil
        End Get
        Set
            mMobil = Value
        End Set
    End Property

    Public Property Email As String
        Get
            Return mEmail
        End Get
        Set
            mEmail = Value
        End Set
    End Property

    Public Property Kontakt As String
        Get
            Return mKontakt
        End Get
        Set
            mKontakt = Value
        End Set
    End Property
    Public Property Funktion As String
        Get
            Return mFunktion
        End Get
        Set
            mFunktion = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared last here, but bound as the twentieth value in Insert_ZREPORT12, right after
    ''' Ansprechpartnerin.
    ''' </summary>
    Public Property UIDnr As String
        Get
            Return mUIDnr
        End Get
        Set
            mUIDnr = Value
        End Set
    End Property
End Class
