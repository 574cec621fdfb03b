' Builds one row of the ZREPORT8B report table for a project and purchase contract and writes it
' through the shared connection gCnn. Insert_ZREPORT8B first reads the Nebenkosten sum from the
' contract positions, then builds the Gesamt total from it, and only then runs the INSERT. The
' values travel on the same ZREPORT8B instance that is passed in, which the method also changes.
' Any runtime error jumps to one handler that shows a message and returns False.
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class ZREPORT8B

    Private mPJprojektnr As Long
    Private mKVKvertragsnr As Long
    Private mKVPposnr As Long
    Private mKVPtext As String
    Private mKVPbrutto As Decimal
    Private mKaufpreis As Decimal
    Private mNebenkosten As Decimal
    Private mGesamt As Decimal
    Private mBezahlt As Decimal
    Private mZinsen As Decimal

    ''' <summary>
    ''' Returns True only if OleCommand reports success for the INSERT, and False on any error. The
    ''' Nebenkosten, Gesamt and KVPtext of the passed object are overwritten as side effects.
    ''' </summary>
    Function Insert_ZREPORT8B(ByVal mZREPORT8B As ZREPORT8B) As Boolean

        On Error GoTo L0

        ' The return value is ignored: the object is a reference type, so its KVPtext is changed
        ' in place.
        Replace_Az(mZREPORT8B)

        Dim sCmd As OleDbCommand
        Dim sDr As OleDbDataReader
        Dim strSQL As String

        ' Limited to contract type '1'. It sums gross amounts of 'V' positions with negative
        ' position numbers.
        strSQL = "SELECT Sum(KVPbrutto) as NeKo" & _
                " FROM KVERTRAG" & _
                " LEFT JOIN KVERTRAG_POS" & _
                " on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr" & _
                " WHERE KVKprojektnr  = " & mZREPORT8B.PJprojektnr & _
                " AND KVKvertragsnr = " & mZREPORT8B.KVKvertragsnr & _
                " AND KVKvertragsart = '1'" & _
                " AND KVPpositionsart = 'V'" & _
                " AND KVPposnr < 0"

        sCmd = New OleDbCommand(strSQL, gCnn)
        sDr = sCmd.ExecuteReader

        ' A SUM without GROUP BY yields one row even when nothing matches, so in practice this
        ' branch runs and replaces any Nebenkosten the caller set, with the NULL result passed
        ' through CheckDBNull.
        If sDr.HasRows Then
            sDr.Read()
            mZREPORT8B.Nebenkosten = CheckDBNull(sDr.Item("NeKo"), enumObjectType.TypeDecimalValue)
        End If
        sDr.Close()

        ' Sums every non-'V' position of the same contract, including those with negative numbers.
        strSQL = "SELECT Sum(KVPbrutto) as MeMiKo" & _
            " FROM KVERTRAG" & _
            " LEFT JOIN KVERTRAG_POS" & _
            " on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr" & _
            " WHERE KVKprojektnr  = " & mZREPORT8B.PJprojektnr & _
            " AND KVKvertragsnr = " & mZREPORT8B.KVKvertragsnr & _
            " AND KVKvertragsart = '1'" & _
            " AND KVPpositionsart <> 'V'"


        sCmd = New OleDbCommand(strSQL, gCnn)
        sDr = sCmd.ExecuteReader

        ' This must follow the Nebenkosten query, because Gesamt is built from the value just
        ' stored there.
        If sDr.HasRows Then
            sDr.Read()
            ' Gesamt is Kaufpreis + Nebenkosten + the other positions, for example 100000 + 5000 +
            ' 2000 = 107000.
            mZREPORT8B.Gesamt = mZREPORT8B.Kaufpreis + mZREPORT8B.Nebenkosten + CheckDBNull(sDr.Item("MeMiKo"), enumObjectType.TypeDecimalValue)
        Else
            ' Reached only if the reader returns no row at all, so the other positions count as
            ' nothing.
            mZREPORT8B.Gesamt = mZREPORT8B.Kaufpreis + mZREPORT8B.Nebenkosten
        End If

        sDr.Close()

        ' All values except KVPtext are concatenated into the SQL text. KVPtext goes through the
        ' single positional "?" parameter.
        strSQL = "INSERT INTO ZREPORT8B (" & _
                    "PJprojektnr" & _
                    ", KVKvertragsnr" & _
                    ", KVPposnr" & _
                    ", KVPtext" & _
                    ", KVPbrutto" & _
                    ", Kaufpreis" & _
                    ", Nebenkosten" & _
                    ", Gesamt" & _
                    ", Bezahlt" & _
                    ", Zinsen" & _
                  ") VALUES (" & _
                    gAZ & mZREPORT8B.PJprojektnr & gAZ & _
                    ", " & gAZ & mZREPORT8B.KVKvertragsnr & gAZ & _
                    ", " & gAZ & mZREPORT8B.KVPposnr & gAZ & _
                    ", ?" & _
                    ", " & gAZ & StrFld(mZREPORT8B.KVPbrutto) & gAZ & _
                    ", " & gAZ & StrFld(mZREPORT8B.Kaufpreis) & gAZ & _
                    ", " & gAZ & StrFld(mZREPORT8B.Nebenkosten) & gAZ & _
                    ", " & gAZ & StrFld(mZREPORT8B.Gesamt) & gAZ & _
                    ", " & gAZ & StrFld(mZREPORT8B.Bezahlt) & gAZ & _
                    ", " & gAZ & StrFld(mZREPORT8B.Zinsen) & gAZ & _
                  ")"

        sCmd = New OleDbCommand(strSQL, gCnn)
        ' OleDb binds parameters by position, so this must stay the only Add for the one "?". A
        ' Nothing text is stored as an empty string.
        sCmd.Parameters.Add("@KVPtext", OleDbType.VarWChar).Value = If(mZREPORT8B.KVPtext, String.Empty)

        If Not OleCommand(sCmd, "ZREPORT8B") Then
            Return False
        Else
            Return True
        End If

L0:
        ' DupKeyError decides from the error text whether the message names a duplicate key.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT8B")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT8B")
        End If
        ' A reader left open by an error on this connection is closed here before returning.
        If sDr IsNot Nothing AndAlso Not sDr.IsClosed Then sDr.Close()
        Return False

    End Function

    ''' <summary>
    ''' The parameter is untyped, so property access here is late-bound on whatever object is
    ''' passed.
    ''' </summary>
    Private Function Replace_Az(ByVal mZREPORT8B) As ZREPORT8B

        ' Replaces every double-quote character in the text with a single quote.
        mZREPORT8B.KVPtext = Replace(mZREPORT8B.KVPtext, Chr(34), Chr(39))

        Return CType(mZREPORT8B, ZREPORT8B)

    End Function

    Public Property PJprojektnr() As Long
        Get
            Return mPJprojektnr
        End Get

        Set(ByVal value As Long)
            mPJprojektnr = value
        End Set
    End Property

    Public Property KVKvertragsnr() As Long
        Get
            Return mKVKvertragsnr
        End Get
        Set(ByVal value As Long)
            mKVKvertragsnr = value
        End Set
    End Property

    Public Property KVPposnr() As Long
        Get
            Return mKVPposnr
        End Get
        Set(ByVal value As Long)
            mKVPposnr = value
        End Set
    End Property

    Public Property KVPtext() As String
        Get
            Return mKVPtext
        End Get
        Set(ByVal value As String)
            mKVPtext = value
        End Set
    End Property

    Public Property KVPbrutto() As Decimal
        Get
            Return mKVPbrutto
        End Get
        Set(ByVal value As Decimal)
            mKVPbrutto = value
        End Set
    End Property

    Public Property Kaufpreis() As Decimal
        Get
            Return mKaufpreis
        End Get
        Set(ByVal value As Decimal)
            mKaufpreis = value
        End Set
    End Property

    Public Property Nebenkosten() As Decimal
        Get
            Return mNebenkosten
        End Get
        Set(ByVal value As Decimal)
            mNebenkosten = value
        End Set
    End Property

    Public Property Gesamt() As Decimal
        Get
            Return mGesamt
        End Get
        Set(ByVal value As Decimal)
            mGesamt = value
        End Set
    End Property

    Public Property Bezahlt() As Decimal
        Get
            Return mBezahlt
        End Get
        Set(ByVal value As Decimal)
            mBezahlt = value
        End Set
    End Property

    Public Property Zinsen() As Decimal
        Get
            Return mZinsen
        End Get
        Set(ByVal value As Decimal)
            mZinsen = value
        End Set
    End Property

End Class
