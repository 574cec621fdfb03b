Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Follows the same load-then-lookup pattern as CLOUDListe for GEWHST rows, adding the matching
''' trade description.
''' </summary>
Public Class GEWHSTListe

    Private lstGEWHST As SortedList

    Sub New()

        lstGEWHST = New SortedList

    End Sub

    Sub Load_GEWHST_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim lngZLR As Long
        Dim mGEWHST As GEWHST

        lstGEWHST.Clear()

        On Error GoTo L0

        ' The join matches on project, baulos and the second group and trade number columns
        ' (GWHgewgruppe2, GWHgewerknr2), not on GWHgewgruppe or GWHgewerknr. Rows without a
        ' matching GEWERKE row get a DBNull description.
        Dim strSQL As String = "SELECT " & gSQLlimit & " GEWHST.*, GEWERKE.GEWbezeichnung " &
            " FROM GEWHST LEFT JOIN GEWERKE on   " &
            " GEWHST.GWHprojektnr = GEWERKE.GEWprojektnr and   " &
            " GEWHST.GWHbaulos = GEWERKE.GEWbaulos and   " &
            " GEWHST.GWHgewgruppe2 = GEWERKE.GEWgewgruppe  and   " &
            " GEWHST.GWHgewerknr2 = GEWERKE.GEWgewerknr " & gSQLwhere
        Dim mCmd As New OleDb.OleDbCommand(strSQL, gCnn)
        Dim mDR As OleDb.OleDbDataReader = mCmd.ExecuteReader()

        While mDR.Read()

            ' Keys run 1..n in read order, so the SortedList keeps the query's ordering.
            lngZLR = lngZLR + 1

            mGEWHST = New GEWHST

            mGEWHST.GWHid = CheckDBNull(mDR.Item("GWHid"), enumObjectType.TypeLong)
            mGEWHST.GWHprojektnr = CheckDBNull(mDR.Item("GWHprojektnr"), enumObjectType.TypeLong)
            mGEWHST.GWHbaulos = CheckDBNull(mDR.Item("GWHbaulos"), enumObjectType.TypeString)
            mGEWHST.GWHgewgruppe = CheckDBNull(mDR.Item("GWHgewgruppe"), enumObjectType.TypeString)
            mGEWHST.GWHgewerknr = CheckDBNull(mDR.Item("GWHgewerknr"), enumObjectType.TypeString)
            mGEWHST.GWHbezeichnung = CheckDBNull(mDR.Item("GWHbezeichnung"), enumObjectType.TypeString)
            mGEWHST.GWHbetrag = CheckDBNull(mDR.Item("GWHbetrag"), enumObjectType.TypeDecimal)
            mGEWHST.GWHgewgruppe2 = CheckDBNull(mDR.Item("GWHgewgruppe2"), enumObjectType.TypeString)
            mGEWHST.GWHgewerknr2 = CheckDBNull(mDR.Item("GWHgewerknr2"), enumObjectType.TypeString)
            mGEWHST.GWHaeda = CheckDBNull(mDR.Item("GWHaeda"), enumObjectType.TypeDate)
            mGEWHST.GWHaeuser = CheckDBNull(mDR.Item("GWHaeuser"), enumObjectType.TypeString)

            ' Gewerk 
            mGEWHST._GEWbezeichnung = CheckDBNull(mDR.Item("GEWbezeichnung"), enumObjectType.TypeString)

            lstGEWHST.Add(lngZLR, mGEWHST)

        End While

        mDR.Close()

        Exit Sub

L0:
        ' Closes the reader first; the list keeps whatever rows were added before the error.
        If Not mDR Is Nothing Then mDR.Close()
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_GEWHST")

    End Sub

    ''' <summary>
    ''' Despite the parameter name, the argument is matched against the 1-based load position, not a
    ''' project number, and a missing key gives Nothing.
    ''' </summary>
    Function Get_GEWHST(ByVal mGWHprojektnr As Long) As GEWHST

        Try
            Get_GEWHST = CType(lstGEWHST(mGWHprojektnr), GEWHST)
        Catch
            Get_GEWHST = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The setter ignores its value; only the list size is reported.
    ''' </summary>
    Public Property Count_GEWHST() As Long
        Get
            Return lstGEWHST.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
