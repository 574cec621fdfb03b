Imports GCON

''' <summary>
''' Holds one project's controlling figures as a row for the report tables, and copies the
''' controlling view into its statistics table. The properties only store and return values; nothing
''' is checked or computed on assignment.
''' </summary>
Public Class ZREPORT18
  ''' <summary>
  ''' Long project number. Insert_ZREPORT18aw uses it to choose the rows it deletes before
  ''' inserting. Both inserts place it in the statement text between gAZ marks, not through StrFld
  ''' and not as a parameter.
  ''' </summary>
  Private mPJprojektnr As Long
  ''' <summary>
  ''' The String fields start as Nothing on a new instance. Each insert binds every one of them
  ''' except Grundkosten as a parameter, with Nothing replaced by an empty string. Grundkosten goes
  ''' into the statement text instead.
  ''' </summary>
  Private mPJname As String
  Private mPJkurzzeichen As String
  Private mPJort As String
  Private mPJbauherr As String


  ''' <summary>
  ''' The Double fields start at 0 on a new instance, so a figure that is never set is written as
  ''' whatever StrFld returns for 0. Each one appears in both inserts through StrFld between gAZ
  ''' marks, under a column of the same name.
  ''' </summary>
  Private mWFvk As Double
  Private mWFpr As Double
  Private mWFges As Double
  Private mWFstk As Double

  Private mGWstk As Double
  Private mGWges As Double
  Private mGWvk As Double
  Private mGWpr As Double

  ''' <summary>
  ''' The AP and NW groups have only vk, pr and ges. Only the WF and GW groups also have stk and
  ''' stkvk fields.
  ''' </summary>
  Private mAPvk As Double
  Private mAPpr As Double
  Private mAPges As Double

  Private mNWvk As Double
  Private mNWpr As Double
  Private mNWges As Double

  Private mRohVJ As Double
  Private mRohLJ As Double

  Private mErlA As Double
  Private mErlP As Double
  Private mErlI As Double
  Private mKosA As Double
  Private mKosP As Double
  Private mKosI As Double
  Private mRohA As Double
  Private mRohP As Double
  Private mRohI As Double
  ''' <summary>
  ''' Bound by the last of the string marks that come before the first numeric value, GSTflaeche.
  ''' </summary>
  Private mUegabe As String
  Private mVKstand As Double
  Private mWFstkvk As Double
  Private mGWstkvk As Double

  Private mSORT As String

  Private mPJbereich As String
  Private mPJstatus As String

  Private mPJwährung As String
  Private mPJfinanzierung As String
  Private mRohLJrest As Double
  Private mRohNJ1 As Double
  ''' <summary>
  ''' Backing field of the RohNJ2 property, written to the RohNJ2 column.
  ''' </summary>
  Private mRoNJ2 As Double
  Private mRohNJ3 As Double
  Private mRohNJ4 As Double
  ''' <summary>
  ''' A Long year value. Unlike the Double figures, both inserts write it into the statement text
  ''' without StrFld, so the digits of the Long stand directly between gAZ marks.
  ''' </summary>
  Private mJAHR As Long
  Private mErlPvk As Double
  Private mVKstandAnl As Double
  ''' <summary>
  ''' Declared as String although it sits among the cost figures. Both inserts pass it through
  ''' StrFld into the statement text, while every other String field is bound as a parameter.
  ''' </summary>
  Private mGrundkosten As String
  Private mErrichtungskosten As Double
  Private mPJbasvst As String
  Private mPJvksperre As String
  Private mPJanteil As Double
  Private mEigenkapital As Double
  Private mObligo As Double
  Private mStand As String
  Private mStand2 As String
  ''' <summary>
  ''' Long counts that go through StrFld like the Doubles. PJprojektnr and JAHR are also Long, but
  ''' they are concatenated without StrFld.
  ''' </summary>
  Private mWFnbil As Long
  Private mGWnbil As Long
  Private mAPnbil As Long
  Private mWFnbilm As Double
  Private mGWnbilm As Double
  Private mDB1 As Double
  ''' <summary>
  ''' IstE and IstK are the last numeric values in both VALUES lists, placed just before the Stand
  ''' marks.
  ''' </summary>
  Private mIstE As Double
  Private mIstK As Double


  Private mErlPx As Double
  Private mErlIx As Double

  Private mRohPx As Double
  Private mRohIx As Double

  ''' <summary>
  ''' Decimal rather than Double. Both inserts still pass it through StrFld like the other figures.
  ''' </summary>
  Private mRohNJx As Decimal
  Private mPRust As Double
  Private mUstProz As Double
  Private mRohNbil As Double
  Private mGSTflaeche As Double

  ''' <summary>
  ''' Writes one row to the table chosen by mDB. Returns True only when OleCommand reports success.
  ''' On any error it shows a message box and returns False, so callers never receive an exception
  ''' from this method.
  ''' </summary>
  Public Function Insert_ZREPORT18(ByVal mZREPORT18 As ZREPORT18, ByVal mDB As String) As Boolean
    ' Declared before On Error so that the handler can show the statement. If an error arises
    ' while the text is being built, the assignment in progress never completes. The message then
    ' shows the text as it stood before that step, for example only "INSERT INTO ZREPORT18 ".
    Dim mSQLcmd As String
    ' From here on, any runtime error jumps to Err_Handler instead of leaving the method. This
    ' covers building the text, creating the command, binding the parameters and calling
    ' OleCommand.
    On Error GoTo Err_Handler
    ' Only "1" and "2" name a target table. With any other value the statement starts at the
    ' column list, so execution ends in the error handler.
    If mDB = "1" Then mSQLcmd = "INSERT INTO ZREPORT18 "
    If mDB = "2" Then mSQLcmd = "INSERT INTO ZREPORT18a "
    ' The column list and the VALUES entries pair up by position. Adding, removing or moving a
    ' column needs the same change in both places. For a "?" entry it also needs a change in the
    ' parameter list below. Numbers go into the text through StrFld rather than being bound, and
    ' PJprojektnr and JAHR are concatenated directly.
    mSQLcmd = mSQLcmd & "(ReportUser, PJbereich, PJprojektnr, PJname, PJkurzzeichen, PJort, PJbauherr, PJstatus, " & _
             "PJwährung, PJfinanzierung, PJvksperre, PJbasvst, Uegabe, GSTflaeche, WFstk, WFges, GWstk, GWges, " & _
             "APges, NWges, WFvk, GWvk, APvk, NWvk, WFpr, GWpr, APpr, NWpr, Grundkosten, Errichtungskosten, " & _
             "PRust, UstProz, RohNbil, ErlA, ErlP, ErlI, KosA, KosP, KosI, RohA, RohP, RohI, RohVJ, RohLJ, " & _
             "RohLJrest, RohNJ1, RohNJ2, RohNJ3, RohNJ4, RohNJx, JAHR, SORT, ErlPvk, VKstand, VKstandAnl, WFstkvk, GWstkvk, " & _
             "PJanteil, Eigenkapital, Obligo, WFnbil, GWnbil, APnbil, WFnbilm, GWnbilm, DB1, IstE, IstK, Stand, Stand2) " & _
             " VALUES(  " & _
             "?, " & _
             "?, " & _
             gAZ & mZREPORT18.PJprojektnr & gAZ & ", " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             gAZ & StrFld(mZREPORT18.GSTflaeche) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFstk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWstk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.NWges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.NWvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.NWpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Grundkosten) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Errichtungskosten) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.PRust) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.UstProz) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlA) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlP) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlI) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.KosA) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.KosP) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.KosI) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohA) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohP) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohI) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohVJ) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohLJ) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohLJrest) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ1) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ2) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ3) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ4) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJx) & gAZ & ", " & _
             gAZ & mZREPORT18.JAHR & gAZ & ", " & _
             "?, " & _
             gAZ & StrFld(mZREPORT18.ErlPvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.VKstand) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.VKstandAnl) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFstkvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWstkvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.PJanteil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Eigenkapital) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Obligo) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFnbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWnbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APnbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFnbilm) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWnbilm) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.DB1) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.IstE) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.IstK) & gAZ & ", " & _
             "?, " & _
             "?)"

    ' OleDb binds "?" marks by position and ignores parameter names. These calls must therefore
    ' follow the order of the marks in VALUES: 15 marks and 15 parameters. The names are labels
    ' only, which is why "@PJwaehrung" can differ from the column PJwährung.
    Dim mCommand As New OleDb.OleDbCommand(mSQLcmd, gCnn)
    ' If(x, "") turns a missing string into an empty string, so these text columns never receive
    ' NULL from this method.
    mCommand.Parameters.AddWithValue("@ReportUser", If(gWinUser, ""))
    ' Each parameter fills the next "?" in VALUES. PJprojektnr sits as literal text between the
    ' marks for PJbereich and PJname, so it takes no parameter.
    mCommand.Parameters.AddWithValue("@PJbereich", If(mZREPORT18.PJbereich, ""))
    mCommand.Parameters.AddWithValue("@PJname", If(mZREPORT18.PJname, ""))
    mCommand.Parameters.AddWithValue("@PJkurzzeichen", If(mZREPORT18.PJkurzzeichen, ""))
    mCommand.Parameters.AddWithValue("@PJort", If(mZREPORT18.PJort, ""))
    mCommand.Parameters.AddWithValue("@PJbauherr", If(mZREPORT18.PJbauherr, ""))
    mCommand.Parameters.AddWithValue("@PJstatus", If(mZREPORT18.PJstatus, ""))
    mCommand.Parameters.AddWithValue("@PJwaehrung", If(mZREPORT18.PJwährung, ""))
    mCommand.Parameters.AddWithValue("@PJfinanzierung", If(mZREPORT18.PJfinanzierung, ""))
    mCommand.Parameters.AddWithValue("@PJvksperre", If(mZREPORT18.PJvksperre, ""))
    mCommand.Parameters.AddWithValue("@PJbasvst", If(mZREPORT18.PJbasvst, ""))
    mCommand.Parameters.AddWithValue("@Uegabe", If(mZREPORT18.Uegabe, ""))
    ' This binds the one mark that stands among the numeric values, after JAHR. Moving this call
    ' elsewhere in the list would shift Stand and Stand2 by one position.
    mCommand.Parameters.AddWithValue("@SORT", If(mZREPORT18.SORT, ""))
    mCommand.Parameters.AddWithValue("@Stand", If(mZREPORT18.Stand, ""))
    mCommand.Parameters.AddWithValue("@Stand2", If(mZREPORT18.Stand2, ""))

    ' OleCommand receives "ZREPORT18" as its second argument whichever table mDB selected. Its
    ' Boolean result becomes this method's result directly.
    If OleCommand(mCommand, "ZREPORT18") Then
      Insert_ZREPORT18 = True
    Else
      Insert_ZREPORT18 = False
    End If
    ' Without this exit, the success path would fall through into Err_Handler, show an error box
    ' and return False.
    Exit Function
' Reached only by the jump from On Error. Err still holds the number and description of the error
' that caused the jump.
Err_Handler:
    ' DupKeyError decides from the error description text. Both branches return False; only the
    ' message differs. The general message shows the statement with its "?" marks, not the bound
    ' values.
    If DupKeyError(Err.Description) Then
      ' Both messages use MsgBoxStyle.Critical and block until the user closes them. A caller
      ' inserting many rows in a loop therefore pauses at every failing row.
      MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT18")
      Insert_ZREPORT18 = False
    Else
      MsgBox("Fehler: " & Err.Number & " - " & Err.Description & vbCrLf & vbCrLf & mSQLcmd, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT18")
      Insert_ZREPORT18 = False
    End If
  End Function


  ''' <summary>
  ''' Replaces the archived row of one project. Every ZREPORT18aw row with this PJprojektnr is
  ''' deleted, then one row is inserted, so repeated calls keep a single row per project number.
  ''' Unlike Insert_ZREPORT18, this method writes ErlPx, ErlIx, RohPx, RohIx and
  ''' DatumAktualisierung, and does not write RohNbil.
  ''' </summary>
  Public Function Insert_ZREPORT18aw(ByVal mZREPORT18 As ZREPORT18) As Boolean
    Dim mSQLcmd As String
    Dim mCommand As OleDb.OleDbCommand
    ' The handler covers both statements. If the DELETE fails, control jumps to Err_Handler before
    ' the INSERT is built, so the project's existing rows stay as they were.
    On Error GoTo Err_Handler
    ' Nothing here undoes this delete if the insert below fails. A failed insert leaves the
    ' project with no row in ZREPORT18aw. PJprojektnr is a Long, so the condition text contains
    ' only its digits.
    mSQLcmd = "DELETE FROM ZREPORT18aw WHERE PJprojektnr = " & mZREPORT18.PJprojektnr
    mCommand = New OleDb.OleDbCommand(mSQLcmd, gCnn)
    ' The count of deleted rows is ignored. Deleting zero rows, as for a project that has no
    ' archived row yet, raises no error, and the insert still runs.
    mCommand.ExecuteNonQuery()

    ' This column list has its own order, differing from Insert_ZREPORT18, and must stay paired
    ' with the VALUES entries below it. DatumAktualisierung receives Now() as a bound date
    ' parameter, so no text format is involved.
    mSQLcmd = "INSERT INTO ZREPORT18aw (ReportUser, PJbereich, PJprojektnr, PJname, PJkurzzeichen, PJort, PJbauherr, PJstatus, " & _
             "PJwährung, PJfinanzierung, PJvksperre, PJbasvst, Uegabe, GSTflaeche, WFstk, WFges, GWstk, GWges, " & _
             "APges, NWges, WFvk, GWvk, APvk, NWvk, WFpr, GWpr, APpr, NWpr, Grundkosten, Errichtungskosten, " & _
             "PRust, UstProz, ErlA, ErlP, ErlI, ErlPx, ErlIx, KosA, KosP, KosI, RohA, RohP, RohI, RohPx, RohIx, RohVJ, RohLJ, " & _
             "RohLJrest, RohNJ1, RohNJ2, RohNJ3, RohNJ4, RohNJx, JAHR, SORT, ErlPvk, VKstand, VKstandAnl, WFstkvk, GWstkvk, " & _
             "PJanteil, Eigenkapital, Obligo, WFnbil, GWnbil, APnbil, WFnbilm, GWnbilm, DB1, IstE, IstK, Stand, Stand2, DatumAktualisierung) " & _
             " VALUES(  " & _
             "?, " & _
             "?, " & _
             gAZ & mZREPORT18.PJprojektnr & gAZ & ", " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             "?, " & _
             gAZ & StrFld(mZREPORT18.GSTflaeche) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFstk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWstk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.NWges) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.NWvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.NWpr) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Grundkosten) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Errichtungskosten) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.PRust) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.UstProz) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlA) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlP) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlI) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlPx) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.ErlIx) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.KosA) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.KosP) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.KosI) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohA) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohP) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohI) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohPx) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohIx) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohVJ) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohLJ) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohLJrest) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ1) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ2) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ3) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJ4) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.RohNJx) & gAZ & ", " & _
             gAZ & mZREPORT18.JAHR & gAZ & ", " & _
             "?, " & _
             gAZ & StrFld(mZREPORT18.ErlPvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.VKstand) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.VKstandAnl) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFstkvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWstkvk) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.PJanteil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Eigenkapital) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.Obligo) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFnbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWnbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.APnbil) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.WFnbilm) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.GWnbilm) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.DB1) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.IstE) & gAZ & ", " & _
             gAZ & StrFld(mZREPORT18.IstK) & gAZ & ", " & _
             "?, " & _
             "?, " & _
             "?)"

    ' The same positional rule applies: 16 "?" marks bound by these 16 calls in this order.
    mCommand = New OleDb.OleDbCommand(mSQLcmd, gCnn)
    ' The marks are bound in this order: ReportUser, PJbereich, the ten strings from PJname to
    ' Uegabe, SORT, then Stand, Stand2 and DatumAktualisierung. That gives 2 + 10 + 1 + 3 = 16.
    mCommand.Parameters.AddWithValue("@ReportUser", If(gWinUser, ""))
    mCommand.Parameters.AddWithValue("@PJbereich", If(mZREPORT18.PJbereich, ""))
    mCommand.Parameters.AddWithValue("@PJname", If(mZREPORT18.PJname, ""))
    mCommand.Parameters.AddWithValue("@PJkurzzeichen", If(mZREPORT18.PJkurzzeichen, ""))
    mCommand.Parameters.AddWithValue("@PJort", If(mZREPORT18.PJort, ""))
    mCommand.Parameters.AddWithValue("@PJbauherr", If(mZREPORT18.PJbauherr, ""))
    mCommand.Parameters.AddWithValue("@PJstatus", If(mZREPORT18.PJstatus, ""))
    mCommand.Parameters.AddWithValue("@PJwaehrung", If(mZREPORT18.PJwährung, ""))
    mCommand.Parameters.AddWithValue("@PJfinanzierung", If(mZREPORT18.PJfinanzierung, ""))
    mCommand.Parameters.AddWithValue("@PJvksperre", If(mZREPORT18.PJvksperre, ""))
    mCommand.Parameters.AddWithValue("@PJbasvst", If(mZREPORT18.PJbasvst, ""))
    mCommand.Parameters.AddWithValue("@Uegabe", If(mZREPORT18.Uegabe, ""))
    mCommand.Parameters.AddWithValue("@SORT", If(mZREPORT18.SORT, ""))
    mCommand.Parameters.AddWithValue("@Stand", If(mZREPORT18.Stand, ""))
    mCommand.Parameters.AddWithValue("@Stand2", If(mZREPORT18.Stand2, ""))
    ' Add with an explicit OleDbType.Date fixes the parameter type, where AddWithValue above
    ' infers it from the value. Now() takes the local clock's date and time at this point, after
    ' the DELETE has already run.
    mCommand.Parameters.Add("@DatumAktualisierung", OleDb.OleDbType.Date).Value = Now()
    ' The statement runs directly rather than through OleCommand. The method reports True whenever
    ' no error is raised, whatever the number of affected rows.
    mCommand.ExecuteNonQuery()
    ' Assigned only once ExecuteNonQuery has returned, because an error there jumps past this
    ' line.
    Insert_ZREPORT18aw = True
    Exit Function
Err_Handler:
    If DupKeyError(Err.Description) Then
      MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT18aw")
      Insert_ZREPORT18aw = False
    Else
      ' mSQLcmd holds whichever statement was last fully assigned. A failure in the DELETE, or
      ' while the INSERT text is being built, therefore shows the DELETE text here.
      MsgBox("Fehler: " & Err.Number & " - " & Err.Description & vbCrLf & vbCrLf & mSQLcmd, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT18aw")
      Insert_ZREPORT18aw = False
    End If
  End Function

  ''' <summary>
  ''' Returns "" on success, otherwise the text of the first exception. Unlike the insert methods,
  ''' it neither throws on a database error nor shows a message box, so the caller must check the
  ''' returned string.
  ''' </summary>
  Public Function Copy_Projektcontrolling_View() As String
    'This function will copy the Projektcontrolling view_> Table Projektcontrolling_stat.
    Dim mSQLcmd As String
    ' One variable is reused for both statements. Each statement gets a new OleDbCommand on gCnn,
    ' so the timeout must be set on each command.
    Dim mCommand As OleDb.OleDbCommand
    ' The two Try blocks are separate, and the first Catch returns at once, so the INSERT runs
    ' only after the TRUNCATE has succeeded.
    Try
      ' Emptying the table first makes the snapshot hold only the view's current rows. If the
      ' insert below fails, the table stays empty until a later run succeeds.
      mSQLcmd = "TRUNCATE TABLE Pelvetor_Auswertung.dbo.Projektcontrolling_stat "
      ' The three-part name database.schema.table lets the statement reach the table whatever
      ' database gCnn currently uses, as long as it is on the same server.
      mCommand = New OleDb.OleDbCommand(mSQLcmd, gCnn)
      ' The 120-second limit applies to each statement separately, replacing the 30-second default
      ' of OleDbCommand.
      mCommand.CommandTimeout = 120
      mCommand.ExecuteNonQuery()
    Catch ex As Exception
      ' ex.ToString includes the exception type, message and stack trace, not only the message, so
      ' the text returned on failure is never empty.
      Return ex.ToString
    End Try
    Try
      ' SELECT * fills the table by column position. The table must keep the same number and order
      ' of columns as Projektcontrolling, or the copy fails or fills the wrong columns.
      mSQLcmd = "INSERT into Pelvetor_Auswertung.dbo.Projektcontrolling_stat SELECT * from Pelvetor_Auswertung.dbo.Projektcontrolling "
      ' The copy is one statement that both reads and writes. The rows move inside the database
      ' server and never pass through this program.
      mCommand = New OleDb.OleDbCommand(mSQLcmd, gCnn)
      ' Set again because this is a new command object, which starts with the default timeout.
      mCommand.CommandTimeout = 120
      mCommand.ExecuteNonQuery()
    Catch ex As Exception
      Return ex.ToString
    End Try
    ' Reached only when both statements ran without an exception.
    Return ""
  End Function


  ''' <summary>
  ''' Insert_ZREPORT18aw deletes by this value. The default 0 is used as it is, with no check.
  ''' </summary>
  Public Property PJprojektnr() As Long
    Get
      Return mPJprojektnr
    End Get
    Set(ByVal value As Long)
      mPJprojektnr = value
    End Set
  End Property

  Public Property PJname() As String
    Get
      Return mPJname
    End Get
    Set(ByVal value As String)
      mPJname = value
    End Set
  End Property

  Public Property PJkurzzeichen() As String
    Get
      Return mPJkurzzeichen
    End Get
    Set(ByVal value As String)
      mPJkurzzeichen = value
    End Set
  End Property

  Public Property PJort() As String
    Get
      Return mPJort
    End Get
    Set(ByVal value As String)
      mPJort = value
    End Set
  End Property

  Public Property PJbauherr() As String
    Get
      Return mPJbauherr
    End Get
    Set(ByVal value As String)
      mPJbauherr = value
    End Set
  End Property

  Public Property WFvk() As Double
    Get
      Return mWFvk
    End Get
    Set(ByVal value As Double)
      mWFvk = value
    End Set
  End Property

  Public Property WFpr() As Double
    Get
      Return mWFpr
    End Get
    Set(ByVal value As Double)
      mWFpr = value
    End Set
  End Property

  Public Property WFges() As Double
    Get
      Return mWFges
    End Get
    Set(ByVal value As Double)
      mWFges = value
    End Set
  End Property

  Public Property WFstk() As Double
    Get
      Return mWFstk
    End Get
    Set(ByVal value As Double)
      mWFstk = value
    End Set
  End Property

  Public Property GWstk() As Double
    Get
      Return mGWstk
    End Get
    Set(ByVal value As Double)
      mGWstk = value
    End Set
  End Property

  Public Property GWges() As Double
    Get
      Return mGWges
    End Get
    Set(ByVal value As Double)
      mGWges = value
    End Set
  End Property

  Public Property GWvk() As Double
    Get
      Return mGWvk
    End Get
    Set(ByVal value As Double)
      mGWvk = value
    End Set
  End Property

  Public Property GWpr() As Double
    Get
      Return mGWpr
    End Get
    Set(ByVal value As Double)
      mGWpr = value
    End Set
  End Property

  Public Property APvk() As Double
    Get
      Return mAPvk
    End Get
    Set(ByVal value As Double)
      mAPvk = value
    End Set
  End Property

  Public Property APpr() As Double
    Get
      Return mAPpr
    End Get
    Set(ByVal value As Double)
      mAPpr = value
    End Set
  End Property

  Public Property APges() As Double
    Get
      Return mAPges
    End Get
    Set(ByVal value As Double)
      mAPges = value
    End Set
  End Property

  Public Property NWvk() As Double
    Get
      Return mNWvk
    End Get
    Set(ByVal value As Double)
      mNWvk = value
    End Set
  End Property

  Public Property NWpr() As Double
    Get
      Return mNWpr
    End Get
    Set(ByVal value As Double)
      mNWpr = value
    End Set
  End Property

  Public Property NWges() As Double
    Get
      Return mNWges
    End Get
    Set(ByVal value As Double)
      mNWges = value
    End Set
  End Property

  Public Property RohVJ() As Double
    Get
      Return mRohVJ
    End Get
    Set(ByVal value As Double)
      mRohVJ = value
    End Set
  End Property

  Public Property RohLJ() As Double
    Get
      Return mRohLJ
    End Get
    Set(ByVal value As Double)
      mRohLJ = value
    End Set
  End Property

  Public Property ErlA() As Double
    Get
      Return mErlA
    End Get
    Set(ByVal value As Double)
      mErlA = value
    End Set
  End Property

  Public Property ErlP() As Double
    Get
      Return mErlP
    End Get
    Set(ByVal value As Double)
      mErlP = value
    End Set
  End Property

  Public Property ErlI() As Double
    Get
      Return mErlI
    End Get
    Set(ByVal value As Double)
      mErlI = value
    End Set
  End Property

  Public Property KosA() As Double
    Get
      Return mKosA
    End Get
    Set(ByVal value As Double)
      mKosA = value
    End Set
  End Property

  Public Property KosP() As Double
    Get
      Return mKosP
    End Get
    Set(ByVal value As Double)
      mKosP = value
    End Set
  End Property

  Public Property KosI() As Double
    Get
      Return mKosI
    End Get
    Set(ByVal value As Double)
      mKosI = value
    End Set
  End Property

  Public Property RohA() As Double
    Get
      Return mRohA
    End Get
    Set(ByVal value As Double)
      mRohA = value
    End Set
  End Property

  Public Property RohP() As Double
    Get
      Return mRohP
    End Get
    Set(ByVal value As Double)
      mRohP = value
    End Set
  End Property

  Public Property RohI() As Double
    Get
      Return mRohI
    End Get
    Set(ByVal value As Double)
      mRohI = value
    End Set
  End Property

  Public Property Uegabe() As String
    Get
      Return mUegabe
    End Get
    Set(ByVal value As String)
      mUegabe = value
    End Set
  End Property

  Public Property VKstand() As Double
    Get
      Return mVKstand
    End Get
    Set(ByVal value As Double)
      mVKstand = value
    End Set
  End Property

  Public Property WFstkvk() As Double
    Get
      Return mWFstkvk
    End Get
    Set(ByVal value As Double)
      mWFstkvk = value
    End Set
  End Property

  Public Property GWstkvk() As Double
    Get
      Return mGWstkvk
    End Get
    Set(ByVal value As Double)
      mGWstkvk = value
    End Set
  End Property

  Public Property SORT() As String
    Get
      Return mSORT
    End Get
    Set(ByVal value As String)
      mSORT = value
    End Set
  End Property


  Public Property PJbereich() As String
    Get
      Return mPJbereich
    End Get
    Set(ByVal value As String)
      mPJbereich = value
    End Set
  End Property

  Public Property PJstatus() As String
    Get
      Return mPJstatus
    End Get
    Set(ByVal value As String)
      mPJstatus = value
    End Set
  End Property

  Public Property PJwährung() As String
    Get
      Return mPJwährung
    End Get
    Set(ByVal value As String)
      mPJwährung = value
    End Set
  End Property

  Public Property PJfinanzierung() As String
    Get
      Return mPJfinanzierung
    End Get
    Set(ByVal value As String)
      mPJfinanzierung = value
    End Set
  End Property

  Public Property RohLJrest() As Double
    Get
      Return mRohLJrest
    End Get
    Set(ByVal value As Double)
      mRohLJrest = value
    End Set
  End Property

  Public Property RohNJ1() As Double
    Get
      Return mRohNJ1
    End Get
    Set(ByVal value As Double)
      mRohNJ1 = value
    End Set
  End Property

  ''' <summary>
  ''' This property reads and writes mRoNJ2; there is no field named mRohNJ2.
  ''' </summary>
  Public Property RohNJ2() As Double
    Get
      Return mRoNJ2
    End Get
    Set(ByVal value As Double)
      mRoNJ2 = value
    End Set
  End Property

  Public Property RohNJ3() As Double
    Get
      Return mRohNJ3
    End Get
    Set(ByVal value As Double)
      mRohNJ3 = value
    End Set
  End Property

  Public Property RohNJ4() As Double
    Get
      Return mRohNJ4
    End Get
    Set(ByVal value As Double)
      mRohNJ4 = value
    End Set
  End Property

  ''' <summary>
  ''' A Long, unlike the Double figures, and written by both inserts without StrFld.
  ''' </summary>
  Public Property JAHR() As Long
    Get
      Return mJAHR
    End Get
    Set(ByVal value As Long)
      mJAHR = value
    End Set
  End Property

  Public Property ErlPvk() As Double
    Get
      Return mErlPvk
    End Get
    Set(ByVal value As Double)
      mErlPvk = value
    End Set
  End Property

  Public Property VKstandAnl() As Double
    Get
      Return mVKstandAnl
    End Get
    Set(ByVal value As Double)
      mVKstandAnl = value
    End Set
  End Property

  ''' <summary>
  ''' The only String property whose value goes into the statement text through StrFld and is not
  ''' bound as a parameter.
  ''' </summary>
  Public Property Grundkosten() As String
    Get
      Return mGrundkosten
    End Get
    Set(ByVal value As String)
      mGrundkosten = value
    End Set
  End Property

  Public Property Errichtungskosten() As Double
    Get
      Return mErrichtungskosten
    End Get
    Set(ByVal value As Double)
      mErrichtungskosten = value
    End Set
  End Property

  Public Property PJbasvst() As String
    Get
      Return mPJbasvst
    End Get
    Set(ByVal value As String)
      mPJbasvst = value
    End Set
  End Property

  Public Property PJvksperre() As String
    Get
      Return mPJvksperre
    End Get
    Set(ByVal value As String)
      mPJvksperre = value
    End Set
  End Property

  Public Property PJanteil() As Double
    Get
      Return mPJanteil
    End Get
    Set(ByVal value As Double)
      mPJanteil = value
    End Set
  End Property

  Public Property Eigenkapital() As Double
    Get
      Return mEigenkapital
    End Get
    Set(ByVal value As Double)
      mEigenkapital = value
    End Set
  End Property

  Public Property Obligo() As Double
    Get
      Return mObligo
    End Get
    Set(ByVal value As Double)
      mObligo = value
    End Set
  End Property

  ''' <summary>
  ''' Stand and Stand2 bind the last marks of Insert_ZREPORT18. In Insert_ZREPORT18aw only
  ''' DatumAktualisierung follows them.
  ''' </summary>
  Public Property Stand() As String
    Get
      Return mStand
    End Get
    Set(ByVal value As String)
      mStand = value
    End Set
  End Property

  Public Property Stand2() As String
    Get
      Return mStand2
    End Get
    Set(ByVal value As String)
      mStand2 = value
    End Set
  End Property

  ''' <summary>
  ''' WFnbil, GWnbil and APnbil are Long, while WFnbilm and GWnbilm next to them are Double. All
  ''' five go through StrFld.
  ''' </summary>
  Public Property WFnbil() As Long
    Get
      Return mWFnbil
    End Get
    Set(ByVal value As Long)
      mWFnbil = value
    End Set
  End Property

  Public Property GWnbil() As Long
    Get
      Return mGWnbil
    End Get
    Set(ByVal value As Long)
      mGWnbil = value
    End Set
  End Property

  Public Property APnbil() As Long
    Get
      Return mAPnbil
    End Get
    Set(ByVal value As Long)
      mAPnbil = value
    End Set
  End Property

  Public Property WFnbilm() As Double
    Get
      Return mWFnbilm
    End Get
    Set(ByVal value As Double)
      mWFnbilm = value
    End Set
  End Property

  Public Property GWnbilm() As Double
    Get
      Return mGWnbilm
    End Get
    Set(ByVal value As Double)
      mGWnbilm = value
    End Set
  End Property

  Public Property DB1() As Double
    Get
      Return mDB1
    End Get
    Set(ByVal value As Double)
      mDB1 = value
    End Set
  End Property

  Public Property IstE() As Double
    Get
      Return mIstE
    End Get
    Set(ByVal value As Double)
      mIstE = value
    End Set
  End Property

  Public Property IstK() As Double
    Get
      Return mIstK
    End Get
    Set(ByVal value As Double)
      mIstK = value
    End Set
  End Property

  ''' <summary>
  ''' Read only by Insert_ZREPORT18aw, which writes it between ErlI and ErlIx.
  ''' </summary>
  Public Property ErlPx() As Double
    Get
      Return mErlPx
    End Get
    Set(ByVal value As Double)
      mErlPx = value
    End Set
  End Property

  Public Property ErlIx() As Double
    Get
      Return mErlIx
    End Get
    Set(ByVal value As Double)
      mErlIx = value
    End Set
  End Property

  ''' <summary>
  ''' Read only by Insert_ZREPORT18aw, which writes it between RohI and RohIx.
  ''' </summary>
  Public Property RohPx() As Double
    Get
      Return mRohPx
    End Get
    Set(ByVal value As Double)
      mRohPx = value
    End Set
  End Property

  Public Property RohIx() As Double
    Get
      Return mRohIx
    End Get
    Set(ByVal value As Double)
      mRohIx = value
    End Set
  End Property

  ''' <summary>
  ''' RohNJx is Decimal, while every other gross profit figure in this class is Double.
  ''' </summary>
  Public Property RohNJx() As Decimal
    Get
      Return mRohNJx
    End Get
    Set(ByVal value As Decimal)
      mRohNJx = value
    End Set
  End Property

  ''' <summary>
  ''' Both inserts write PRust and UstProz together, right after Errichtungskosten.
  ''' </summary>
  Public Property PRust() As Double
    Get
      Return mPRust
    End Get
    Set(ByVal value As Double)
      mPRust = value
    End Set
  End Property

  Public Property UstProz() As Double
    Get
      Return mUstProz
    End Get
    Set(ByVal value As Double)
      mUstProz = value
    End Set
  End Property

  ''' <summary>
  ''' Read only by Insert_ZREPORT18, which writes it between UstProz and ErlA.
  ''' </summary>
  Public Property RohNbil() As Double
    Get
      Return mRohNbil
    End Get
    Set(ByVal value As Double)
      mRohNbil = value
    End Set
  End Property

  ''' <summary>
  ''' The first numeric value in both VALUES lists, directly after the string marks that end with
  ''' Uegabe.
  ''' </summary>
  Public Property GSTflaeche() As Double
    Get
      Return mGSTflaeche
    End Get
    Set(ByVal value As Double)
      mGSTflaeche = value
    End Set
  End Property
End Class
