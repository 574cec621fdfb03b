' Holds one row of the ZREPORT13 report table, made of project fields, unit identifiers, area and
' room figures, prices, fees and buyer, and writes such rows through the shared OleDb connection
' gCnn. Delete_ZREPORT13 removes all rows of the project named by the passed object, and
' Insert_ZREPORT13 adds one row by binding 25 values by position. The Decimal figures pass through
' StrFld before binding, so every parameter reaches the database as a string. Failures are shown
' in a message box and reported as False.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT13
    ''' <summary>
    ''' Backing fields for the properties. String fields stay Nothing until assigned and Decimal
    ''' fields start at 0. Insert_ZREPORT13 reads them only through the properties of the instance
    ''' it is given.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mPJname As String
    Private mPJkurzzeichen As String
    Private mPJwbf As Decimal
    Private mBaulos As String
    Private mHaupteinheit As String
    Private mTopW As String
    Private mTopTG As String
    Private mGeschoss As String
    Private mWFL As Decimal
    Private mWFLverkauft As Decimal
    Private mZimmer As Decimal
    Private mGarten As Decimal
    Private mBalkon As Decimal
    Private mTerrasse As Decimal
    Private mKeller As Decimal
    Private mSonstiges As Decimal
    Private mPreisEN As Decimal
    Private mPreisAN As Decimal
    Private mWBF As Decimal
    Private mENAN As String
    Private mPreisM2 As Decimal
    Private mVgebuehr As Decimal
    Private mKaeufer As String
    Private mEURverkauft As Decimal


    ''' <summary>
    ''' The parameter has no type, so it is an Object and PJprojektnr is resolved by late binding at
    ''' run time. An argument without that member raises an error that lands in errDelete_ZREPORT13.
    ''' The WHERE clause matches the project number alone, so every row of that project is removed,
    ''' not just one record.
    ''' </summary>
    Public Function Delete_ZREPORT13(mZREPORT13) As Boolean
        'Funktion : Entfernen des Satzes
        'Aufruf   : .Delete_.
        'Übergabe : Schlüssel
        'Rückgabe : Erfolg
        'Datum    : 25.10.2006

        On Error GoTo errDelete_ZREPORT13

        Dim oleCmd As OleDb.OleDbCommand
        Dim SQLStr As String

        ' The number is joined into the SQL text as a literal, so project 4711 gives DELETE FROM
        ' ZREPORT13 WHERE PJprojektnr = 4711, and no parameter is bound.
        SQLStr = "DELETE FROM ZREPORT13 WHERE " & "PJprojektnr" & " = " & mZREPORT13.PJprojektnr
        oleCmd = New OleDb.OleDbCommand(SQLStr, gCnn)
        ' A False from OleCommand is returned without a message of its own. Only raised errors
        ' reach the handler.
        If Not OleCommand(oleCmd, "ZREPORT13") Then Return False

        Return True

errDelete_ZREPORT13:
        MsgBox(Err.Number & " " & Err.Description, vbOKOnly + vbCritical, "Fehler in Delete_ZREPORT13")
        Return False
    End Function

    ''' <summary>
    ''' Unlike ZREPORT12, this method does no quote replacement before binding, so text values are
    ''' stored as given.
    ''' </summary>
    Public Function Insert_ZREPORT13(mZREPORT13 As ZREPORT13) As Boolean
        'Funktion : Aufnehmen des Satzes
        'Aufruf   : .Insert_.
        'Übergabe : Schlüssel
        'Rückgabe : Erfolg
        'Datum    : 17.06.2004

        On Error GoTo errInsert_ZREPORT13

        Dim oleCmd As OleDb.OleDbCommand
        Dim SQLStr As String

        ' 25 columns stand against 25 placeholders, three rows of eight plus one. OleDb matches
        ' "?" by position, so the column list and the value array must keep the same order, ending
        ' with EURverkauft and then Kaeufer.
        SQLStr = "INSERT INTO ZREPORT13 (" &
            "PJprojektnr, " &
            "PJname, " &
            "PJkurzzeichen, " &
            "PJwbf, " &
            "Baulos, " &
            "Haupteinheit, " &
            "TopW, " &
            "TopTG, " &
            "Geschoss, " &
            "WFL, " &
            "WFLverkauft, " &
            "Zimmer, " &
            "Garten, " &
            "Balkon, " &
            "Terrasse, " &
            "Keller, " &
            "Sonstiges, " &
            "PreisEN, " &
            "PreisAN, " &
            "WBF, " &
            "ENAN, " &
            "PreisM2, " &
            "Vgebuehr, " &
            "EURverkauft, " &
            "Kaeufer" &
            ") VALUES (" &
            "?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, " &
            "?)"

        oleCmd = New OleDb.OleDbCommand(SQLStr, gCnn)
        ' The Long project number goes through CStr and the Decimal values through StrFld, so the
        ' array holds only strings and the database converts each one to its column type.
        For Each sValue As String In New String() {
            CStr(mZREPORT13.PJprojektnr),
            mZREPORT13.PJname,
            mZREPORT13.PJkurzzeichen,
            StrFld(mZREPORT13.PJwbf),
            mZREPORT13.Baulos,
            mZREPORT13.Haupteinheit,
            mZREPORT13.TopW,
            mZREPORT13.TopTG,
            mZREPORT13.Geschoss,
            StrFld(mZREPORT13.WFL),
            StrFld(mZREPORT13.WFLverkauft),
            StrFld(mZREPORT13.Zimmer),
            StrFld(mZREPORT13.Garten),
            StrFld(mZREPORT13.Balkon),
            StrFld(mZREPORT13.Terrasse),
            StrFld(mZREPORT13.Keller),
            StrFld(mZREPORT13.Sonstiges),
            StrFld(mZREPORT13.PreisEN),
            StrFld(mZREPORT13.PreisAN),
            StrFld(mZREPORT13.WBF),
            mZREPORT13.ENAN,
            StrFld(mZREPORT13.PreisM2),
            StrFld(mZREPORT13.Vgebuehr),
            StrFld(mZREPORT13.EURverkauft),
            mZREPORT13.Kaeufer}
            ' Appending "" turns a Nothing text field into an empty string, so ENAN, Kaeufer and
            ' the other text columns receive "" rather than NULL when unset.
            oleCmd.Parameters.AddWithValue("?", sValue & "")
        Next
        If Not OleCommand(oleCmd, "ZREPORT13") Then Return False
        Return True

errInsert_ZREPORT13:
        ' DupKeyError decides from the description whether the failure was a duplicate key. Either
        ' way the method returns False; only the message differs.
        If DupKeyError(Err.Description) Then
            'Musste ein doppelter Key sein.
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbOKOnly + vbCritical, "Fehler in Insert ZREPORT13")
            Return False
        Else
            MsgBox("Fehler: " & CType(Err.Number, String) & " - " & Err.Description, vbOKOnly + vbCritical, "Fehler in Insert ZREPORT13")
            Return False
        End If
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

    Public Property PJwbf As Decimal
        Get
            Return mPJwbf
        End Get
        Set
            mPJwbf = Value
        End Set
    End Property

    Public Property Baulos As String
        Get
            Return mBaulos
        End Get
        Set
            mBaulos = Value
        End Set
    End Property

    Public Property Haupteinheit As String
        Get
            Return mHaupteinheit
        End Get
        Set
            mHaupteinheit = Value
        End Set
    End Property

    Public Property TopW As String
        Get
            Return mTopW
        End Get
        Set
            mTopW = Value
        End Set
    End Property

    Public Property TopTG As String
        Get
            Return mTopTG
        End Get
        Set
            mTopTG = Value
        End Set
    End Property

    Public Property Geschoss As String
        Get
            Return mGeschoss
        End Get
        Set
            mGeschoss = Value
        End Set
    End Property

    Public Property WFL As Decimal
        Get
            Return mWFL
        End Get
        Set
            mWFL = Value
        End Set
    End Property

    Public Property WFLverkauft As Decimal
        Get
            Return mWFLverkauft
        End Get
        Set
            mWFLverkauft = Value
        End Set
    End Property

    Public Property Zimmer As Decimal
        Get
            Return mZimmer
        End Get
        Set
            mZimmer = Value
        End Set
    End Property

    Public Property Garten As Decimal
        Get
            Return mGarten
        End Get
        Set
            mGarten = Value
        End Set
    End Property

    Public Property Balkon As Decimal
        Get
            Return mBalkon
        End Get
        Set
            mBalkon = Value
        End Set
    End Property

    Public Property Terrasse As Decimal
        Get
            Return mTerrasse
        End Get
        Set
            mTerrasse = Value
        End Set
    End Property

    Public Property Keller As Decimal
        Get
            Return mKeller
        End Get
        Set
            mKeller = Value
        End Set
    End Property

    Public Property Sonstiges As Decimal
        Get
            Return mSonstiges
        End Get
        Set
            mSonstiges = Value
        End Set
    End Property

    Public Property PreisEN As Decimal
        Get
            Return mPreisEN
        End Get
        Set
            mPreisEN = Value
        End Set
    End Property

    Public Property PreisAN As Decimal
        Get
            Return mPreisAN
        End Get
        Set
            mPreisAN = Value
        End Set
    End Property

    Public Property WBF As Decimal
        Get
            Return mWBF
        End Get
        Set
            mWBF = Value
        End Set
    End Property

    Public Property ENAN As String
        Get
            Return mENAN
        End Get
        Set
            mENAN = Value
        End Set
    End Property

    Public Property PreisM2 As Decimal
        Get
            Return mPreisM2
        End Get
        Set
            mPreisM2 = Value
        End Set
    End Property

    Public Property Vgebuehr As Decimal
        Get
            Return mVgebuehr
        End Get
        Set
            mVgebuehr = Value
        End Set
    End Property

    ''' <summary>
    ''' Bound as the 24th value through StrFld. Because a Decimal cannot be Nothing, even an unset
    ''' value of 0 is passed through StrFld and bound.
    ''' </summary>
    Public Property EURverkauft As Decimal
        Get
            Return mEURverkauft
        End Get
        Set
            mEURverkauft = Value
        End Set
    End Property

    Public Property Kaeufer As String
        Get
            Return mKaeufer
        End Get
        Set
            mKaeufer = Value
        End Set
    End Property
End Class
