Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class KAMPListe

    ''' <summary>
    ''' Holds the rows of the last Load_KAMP_Liste call, keyed by their 1-based read position as a
    ''' Long, not by KPkid, so keys run from 1 to Count_KAMP in the order the query returned the
    ''' rows.
    ''' </summary>
    Private lstKAMP As SortedList


    Sub New()
        lstKAMP = New SortedList
    End Sub

    ''' <summary>
    ''' In lstKAMP wird die KAMPPLan-Liste eingelesen
    ''' </summary>
    ''' <param name="gSQLlimit"></param>
    ''' <param name="gSQLwhere"></param>
    Public Sub Load_KAMP_Liste(ByVal gSQLlimit As String,
                              ByVal gSQLwhere As String)


        Dim mCommand As OleDb.OleDbCommand
        Dim mReader As OleDb.OleDbDataReader = Nothing
        Dim i As Long

        ' The list is cleared before the query runs, so a failed load keeps only the rows read
        ' before the error and never those of an earlier load.
        lstKAMP.Clear()

        Try
            ' gSQLlimit goes between SELECT and *, and gSQLwhere must carry its own WHERE or ORDER
            ' BY keyword. For example, "TOP 5" and "WHERE KPaktiv = True" give "SELECT TOP 5 *
            ' FROM KAMP WHERE KPaktiv = True".
            Dim mSQL As String = "SELECT " & gSQLlimit & " * FROM KAMP " & gSQLwhere

            mCommand = New OleDb.OleDbCommand(mSQL, gCnn)
            mReader = mCommand.ExecuteReader()
            Do While mReader.Read
                Dim mKAMP As KAMP

                ' i starts at 0 and is raised before it is used, so the first row gets key 1.
                i = i + 1
                mKAMP = New KAMP()

                mKAMP.KPkid = CheckDBNull(mReader("KPkid"), enumObjectType.TypeLongInteger)

                mKAMP.KPbezeichnung = CheckDBNull(mReader("KPbezeichnung"), enumObjectType.TypeString)
                mKAMP.KPbemerkungen = CheckDBNull(mReader("KPbemerkungen"), enumObjectType.TypeString)

                mKAMP.KPprojektnr = CheckDBNull(mReader("KPprojektnr"), enumObjectType.TypeLongInteger)

                mKAMP.KPgattung = CheckDBNull(mReader("KPgattung"), enumObjectType.TypeString)
                mKAMP.KPmedium = CheckDBNull(mReader("KPmedium"), enumObjectType.TypeString)
                mKAMP.KPrubrik = CheckDBNull(mReader("KPrubrik"), enumObjectType.TypeString)
                mKAMP.KPformat = CheckDBNull(mReader("KPformat"), enumObjectType.TypeString)

                mKAMP.KPtel = CheckDBNull(mReader("KPtel"), enumObjectType.TypeString)
                mKAMP.KPmail = CheckDBNull(mReader("KPmail"), enumObjectType.TypeString)
                mKAMP.KPkennwort = CheckDBNull(mReader("KPkennwort"), enumObjectType.TypeString)

                mKAMP.KPdatvon = CheckDBNull(mReader("KPdatvon"), enumObjectType.TypeDate)
                mKAMP.KPdatbis = CheckDBNull(mReader("KPdatbis"), enumObjectType.TypeDate)

                mKAMP.KPaktiv = CheckDBNull(mReader("KPaktiv"), enumObjectType.TypeBoolean)

                mKAMP.KPinout = CheckDBNull(mReader("KPinout"), enumObjectType.TypeString)
                mKAMP.KPaeda = CheckDBNull(mReader("KPaeda"), enumObjectType.TypeDate)
                mKAMP.KPaeuser = CheckDBNull(mReader("KPaeuser"), enumObjectType.TypeString)
                mKAMP.KPerda = CheckDBNull(mReader("KPerda"), enumObjectType.TypeDate)
                mKAMP.KPeruser = CheckDBNull(mReader("KPeruser"), enumObjectType.TypeString)
                ' These three columns are read as a group. If reading any of them throws, such as
                ' when the table lacks one, all three become empty strings, including any already
                ' read.
                Try
                    mKAMP.KPappid = CheckDBNull(mReader("KPappid"), enumObjectType.TypeString)
                    mKAMP.KPtenant = CheckDBNull(mReader("KPtenant"), enumObjectType.TypeString)
                    mKAMP.KPclient = CheckDBNull(mReader("KPclient"), enumObjectType.TypeString)
                Catch ex As Exception
                    mKAMP.KPappid = ""
                    mKAMP.KPtenant = ""
                    mKAMP.KPclient = ""
                End Try
                lstKAMP.Add(i, mKAMP)
            Loop
            mReader.Close()
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers only see a shorter list.
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Fehler in Load_KAMP")
        Finally
            ' Closes the reader when an exception skipped the Close inside the Try.
            If mReader IsNot Nothing AndAlso Not mReader.IsClosed Then
                mReader.Close()
            End If
        End Try



    End Sub

    ''' <summary>
    ''' Rückgabe eines KAMP-Objektes
    ''' </summary>
    ''' <param name="mKPid">Position des KAMP-Objektes in der Liste</param>
    ''' <returns>KAMP Objekt</returns>
    Public Function Get_KAMP(ByVal mKPid As Long) As KAMP
        Try
            ' Expects a position from 1 to Count_KAMP. A key not in the list yields Nothing.
            Get_KAMP = CType(lstKAMP.Item(mKPid), KAMP)
        Catch ex As Exception
            Get_KAMP = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Rückgabe der Anzahl der KAMP-Objekte in der ObjektListe
    ''' </summary>
    Public Property Count_KAMP() As Long

        Get
            ' Reflects the current list size. The setter below ignores any value assigned to it,
            ' so the count only changes through Load_KAMP_Liste.
            Count_KAMP = lstKAMP.Count
        End Get
        Set(ByVal value As Long)
            'wird nicht verwendet
        End Set

    End Property

End Class
