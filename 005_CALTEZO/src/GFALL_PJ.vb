Imports GCON.syFunktionen
Imports GCON.syKonstanten

''' <summary>
''' An instance carries one pair of key values, and its Delete, Update and Insert methods work on
''' the object passed in rather than on Me.
''' </summary>
Public Class GFALL_PJ
  Private mGFPgfnummer As Long
  Private mGFPprojektnr As Long
  Public Function Delete_GFALL_PJ(ByVal mGFALL_PJ As CALTEZO.GFALL_PJ) As Boolean
    Dim gCom As OleDb.OleDbCommand
    Dim gsql As String
    On Error GoTo Err_Delete_GFALL_PJ

    ' Both numbers are concatenated unquoted, so only the row matching both GFPgfnummer and
    ' GFPprojektnr is removed.
    gsql = "DELETE FROM GFALL_PJ WHERE GFPgfnummer = " & mGFALL_PJ.GFPgfnummer & " AND GFPprojektnr = " & mGFALL_PJ.GFPprojektnr
    gCom = New OleDb.OleDbCommand(gsql, GCON.syKonstanten.gCnn)
    ' The Boolean result of OleCommand is passed straight back to the caller.
    If OleCommand(gCom, "GFALL_PJ") = False Then
      Return False
    End If
    ' This return comes before the label, so the error handler runs only when a statement raises
    ' an error.
    Return True
Err_Delete_GFALL_PJ:
    MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GFALL_PJ")
    Return False
  End Function

  Public Function Update_GFALL_PJ(ByVal mGFALL_PJ As GFALL_PJ) As Boolean
    Dim gCom As OleDb.OleDbCommand
    Dim gsql As String
    Dim gOldGFALL_PJ As New GFALL_PJ

    On Error GoTo Err_Update_GFALL_PJ

    ' The SET values and the WHERE values come from the same object, so the matched row is written
    ' with the key pair it already has. In SET the values are wrapped in gAZ, while in WHERE they
    ' are bare numbers.
    gsql = "UPDATE GFALL_PJ set " & "GFPgfnummer = " & gAZ & mGFALL_PJ.GFPgfnummer & gAZ & "" & ", " & "GFPprojektnr = " & gAZ & mGFALL_PJ.GFPprojektnr & gAZ & "  " & "WHERE " & "GFPgfnummer = " & mGFALL_PJ.GFPgfnummer & " AND GFPprojektnr = " & mGFALL_PJ.GFPprojektnr
    gCom = New OleDb.OleDbCommand(gsql, GCON.syKonstanten.gCnn)
    If OleCommand(gCom, "GFALL_PJ") = False Then
      Return False
    End If
    Return True
Err_Update_GFALL_PJ:
    MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_PJ")
    Return False

  End Function

  Public Function Insert_GFALL_PJ(ByVal mGFALL_PJ As GFALL_PJ) As Boolean
    Dim gCom As OleDb.OleDbCommand
    Dim gsql As String

    On Error GoTo Err_Insert_GFALL_PJ

    ' Both values are wrapped in gAZ on each side before insertion.
    gsql = "INSERT INTO GFALL_PJ" & " (GFPgfnummer, GFPprojektnr) " & "VALUES (" & gAZ & mGFALL_PJ.GFPgfnummer & gAZ & ", " & gAZ & mGFALL_PJ.GFPprojektnr & gAZ & ")"
    gCom = New OleDb.OleDbCommand(gsql, GCON.syKonstanten.gCnn)
    If OleCommand(gCom, "GFALL_PJ") = False Then
      Return False
    End If
    Return True
Err_Insert_GFALL_PJ:
    ' DupKeyError decides from the error description text whether a duplicate-key message or the
    ' raw error number and text is shown. Either way the result is False.
    If DupKeyError(Err.Description) Then
      MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GFALL_PJ")
      Return False
    Else
      MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GFALL_PJ")
      Return False
    End If
  End Function

  Public Property GFPgfnummer() As Long
    Get
      Return mGFPgfnummer
    End Get
    Set(value As Long)
      mGFPgfnummer = value
    End Set
  End Property

  Public Property GFPprojektnr() As Long
    Get
      Return mGFPprojektnr
    End Get
    Set(value As Long)
      mGFPprojektnr = value
    End Set
  End Property
End Class
