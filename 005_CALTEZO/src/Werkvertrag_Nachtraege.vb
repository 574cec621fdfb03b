' Loads one work contract's addenda, optionally saves each with a new VAT rate and recomputed
' gross, and sums net and gross into the public totals.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class Werkvertrag_Nachträge

   ''' <summary>
   ''' Running totals; they start at zero and grow only in the constructor.
   ''' </summary>
   Public nt_netto As Double
   Public nt_brutto As Double

   Sub New(ByVal nVERTRAGSNR As Long, Optional ByVal nUpdate As Boolean = False, Optional ByVal nUstProz As Double = 0, Optional ByVal nSWonly As Boolean = False)
      Dim nNachtrag As New WVERTRAG_NACHTRAG
      Dim nNachtragListe As New WVERTRAG_NACHTRAGListe

      ' The list load reads its filter from these shared globals, so both are set first; nSWonly
      ' keeps only rows of type 'SW'.
      gSQLlimit = ""
      If nSWonly = False Then
         gSQLwhere = "WHERE WVNwvnr = " & nVERTRAGSNR
      Else
         gSQLwhere = "WHERE WVNwvnr = " & nVERTRAGSNR & " AND WVNnachtragsart = 'SW'"
      End If
      nNachtragListe.Load_WVERTRAG_NACHTRAG_Liste(gSQLlimit, gSQLwhere, False)

      Dim X As Long
      For X = 1 To nNachtragListe.Count_WVERTRAG_NACHTRAG
         nNachtrag = nNachtragListe.Get_WVERTRAG_NACHTRAG(X)

         If nUpdate = True Then
            With nNachtrag
               .WVNustproz = nUstProz
               ' Gross is net plus the given percent, e.g. 100 at 8.1 gives 108.1, before Runden.
               .WVNbrutto = Runden(MathRound(.WVNnetto + ((.WVNnetto * .WVNustproz) / 100), 2))
               .Update_WVERTRAG_NACHTRAG(nNachtrag)
            End With
         End If

         nt_netto += CDbl(nNachtrag.WVNnetto)
         nt_brutto += CDbl(nNachtrag.WVNbrutto)
      Next

   End Sub

   Private Function Runden(ByVal nWert As Double) As Double
      If gPJwcd = "CHF" Then
         ' Scaling by 20, rounding to whole and dividing back snaps to multiples of 0.05.
         Return MathRound(nWert * 20, 0) / 20
      Else
         Return nWert
      End If
   End Function

End Class
