''' <summary>
''' Holds one row of the ER_VERR table and persists it through the shared connection gCnn.
''' Insert_ER_VERR, Update_ER_VERR, Delete_ER_VERR and Read_ER_VERR ignore the instance's own fields
''' and work only on the record passed in or on the key given. Insert and Update first run
''' Replace_Az on that record, then bind its values through AddParam and execute via OleCommand.
''' Every method traps errors with On Error and shows them in a MsgBox, returning False or Nothing
''' instead of throwing. The underscore-prefixed properties carry extra values that none of these
''' SQL methods read or write.
''' </summary>
Public Class ER_VERR
Private mERWid As Long
Private mERWwvnr As Long
Private mERWposnr As Long
Private mERWprojektnr As Long
Private mERWwvnr2 As Long
Private mERWmangelid As Long
Private mERWbezeichnung As String
Private mERWnetto As Decimal
Private mERWustproz As Decimal
Private mERWbrutto As Decimal
Private mERWzahlbetrag As Decimal
Private mERWart As String
Private mERWabgerechnet As String
Private mERWaeda As Date
Private mERWaeuser As String
Private mERWerda As Date
Private mERWeruser As String
''' <summary>
''' These m_ fields back the underscore properties; no INSERT, UPDATE or SELECT here touches them,
''' so they survive only in memory.
''' </summary>
Private m_WVsube As String
Private m_ERgfnummer2 As Long
Private m_ERgfnrpos2 As Long
Private m_ERsube As String
Private m_ERerechnungsnr As String
Private m_ERdatum As Date
Private m_GEWnummer As String
Private m_GEWbezeichnung As String
Private m_ERnetto4 As Decimal
Private m_ERbrutto4 As Decimal
Private m_ERustproz As Decimal
Private m_ERzahlbetrag As Decimal

Public Function Delete_ER_VERR(ByVal mER_VERR As ER_VERR) As Boolean
  On Error GoTo Err_CALTEZO
  Dim cmd As OleDb.OleDbCommand
  Dim strDelete As String

  ' The key is concatenated into the SQL. Because ERWid is a Long, the text is always a plain
  ' number, for example "DELETE FROM ER_VERR WHERE ERWid = 42".
  strDelete = "DELETE FROM ER_VERR" & _
              " WHERE ERWid = " & mER_VERR.ERWid

  cmd = New OleDb.OleDbCommand(strDelete, gCnn)
  ' Success depends only on OleCommand's result; any exception jumps to Err_CALTEZO, which also
  ' returns False.
  If Not OleCommand(cmd, "ER_VERR") Then Return False

  Return True
Err_CALTEZO:
  MsgBox(Err.Number & " " & Err.Description _
     , MsgBoxStyle.Critical, "Fehler in Delete_ER_VERR")
  Return False
End Function

Public Function Update_ER_VERR(ByVal mER_VERR As ER_VERR) As Boolean
  Dim cmd As OleDb.OleDbCommand
  Dim strUpdate As String
  Dim aktER_VERR As New ER_VERR
  On Error GoTo Err_CALTEZO
  ' ER_VERR is a class, so Replace_Az changes the caller's object in place; its return value is
  ' not needed.
  Replace_Az(mER_VERR)

  ' OleDb binds "?" placeholders by position, not by name. The AddParam calls below must therefore
  ' keep exactly this order: 17 SET values, then the WHERE key. ERWid is set to itself, so this
  ' method cannot change a row's key.
  strUpdate = "UPDATE ER_VERR" _
              & " set ERWid = ?" _
              & ", ERWwvnr = ?" _
              & ", ERWposnr = ?" _
              & ", ERWprojektnr = ?" _
              & ", ERWwvnr2 = ?" _
              & ", ERWmangelid = ?" _
              & ", ERWbezeichnung = ?" _
              & ", ERWnetto = ?" _
              & ", ERWustproz = ?" _
              & ", ERWbrutto = ?" _
              & ", ERWzahlbetrag = ?" _
              & ", ERWart = ?" _
              & ", ERWabgerechnet = ?" _
              & ", ERWaeda = ?" _
              & ", ERWaeuser = ?" _
              & ", ERWerda = ?" _
              & ", ERWeruser = ?" _
              & "  WHERE ERWid = ?"

  cmd = New OleDb.OleDbCommand(strUpdate, gCnn)
  AddParam(cmd, "@ERWid", mER_VERR.ERWid)
  AddParam(cmd, "@ERWwvnr", mER_VERR.ERWwvnr)
  AddParam(cmd, "@ERWposnr", mER_VERR.ERWposnr)
  AddParam(cmd, "@ERWprojektnr", mER_VERR.ERWprojektnr)
  AddParam(cmd, "@ERWwvnr2", mER_VERR.ERWwvnr2)
  AddParam(cmd, "@ERWmangelid", mER_VERR.ERWmangelid)
  AddParam(cmd, "@ERWbezeichnung", mER_VERR.ERWbezeichnung)
  AddParam(cmd, "@ERWnetto", mER_VERR.ERWnetto)
  AddParam(cmd, "@ERWustproz", mER_VERR.ERWustproz)
  AddParam(cmd, "@ERWbrutto", mER_VERR.ERWbrutto)
  AddParam(cmd, "@ERWzahlbetrag", mER_VERR.ERWzahlbetrag)
  AddParam(cmd, "@ERWart", mER_VERR.ERWart)
  AddParam(cmd, "@ERWabgerechnet", mER_VERR.ERWabgerechnet)
  AddParam(cmd, "@ERWaeda", mER_VERR.ERWaeda)
  AddParam(cmd, "@ERWaeuser", mER_VERR.ERWaeuser)
  ' ERWerda and ERWeruser are written from the record as it stands. A record built from scratch,
  ' rather than loaded by Read_ER_VERR, overwrites the stored creation stamp with its own values.
  AddParam(cmd, "@ERWerda", mER_VERR.ERWerda)
  AddParam(cmd, "@ERWeruser", mER_VERR.ERWeruser)
  ' The 18th value fills the WHERE placeholder. It is the same ERWid, so the row to change is
  ' chosen by the record's current key.
  AddParam(cmd, "@WhereERWid", mER_VERR.ERWid)
  If Not OleCommand(cmd, "ER_VERR") Then Return False
  Return True
Err_CALTEZO:
  MsgBox(Err.Number & " " & Err.Description _
       , MsgBoxStyle.Critical, "Fehler in Update ER_VERR")
  Return False
End Function

Public Function Insert_ER_VERR(ByVal mER_VERR As ER_VERR) As Boolean
  On Error GoTo Err_CALTEZO
  Replace_Az(mER_VERR)
  Dim cmd As OleDb.OleDbCommand
  Dim strInsert As String

  ' The column order here differs from the property order. The AddParam calls below follow this
  ' list, because binding is positional.
  strInsert = "INSERT INTO ER_VERR (ERWwvnr, ERWposnr, ERWid, ERWprojektnr" _
              & ", ERWbezeichnung, ERWart, ERWabgerechnet, ERWwvnr2, ERWmangelid, ERWnetto, ERWustproz, ERWbrutto, ERWzahlbetrag, ERWaeda, ERWaeuser, ERWerda, ERWeruser) VALUES (" _
              & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

  cmd = New OleDb.OleDbCommand(strInsert, gCnn)
  AddParam(cmd, "@ERWwvnr", mER_VERR.ERWwvnr)
  AddParam(cmd, "@ERWposnr", mER_VERR.ERWposnr)
  AddParam(cmd, "@ERWid", mER_VERR.ERWid)
  AddParam(cmd, "@ERWprojektnr", mER_VERR.ERWprojektnr)
  AddParam(cmd, "@ERWbezeichnung", mER_VERR.ERWbezeichnung)
  AddParam(cmd, "@ERWart", mER_VERR.ERWart)
  AddParam(cmd, "@ERWabgerechnet", mER_VERR.ERWabgerechnet)
  AddParam(cmd, "@ERWwvnr2", mER_VERR.ERWwvnr2)
  AddParam(cmd, "@ERWmangelid", mER_VERR.ERWmangelid)
  AddParam(cmd, "@ERWnetto", mER_VERR.ERWnetto)
  AddParam(cmd, "@ERWustproz", mER_VERR.ERWustproz)
  AddParam(cmd, "@ERWbrutto", mER_VERR.ERWbrutto)
  AddParam(cmd, "@ERWzahlbetrag", mER_VERR.ERWzahlbetrag)
  AddParam(cmd, "@ERWaeda", mER_VERR.ERWaeda)
  AddParam(cmd, "@ERWaeuser", mER_VERR.ERWaeuser)
  ' The creation stamp always comes from the clock and gWinUser, ignoring ERWerda and ERWeruser on
  ' the record. ERWaeda and ERWaeuser are still taken from the record.
  AddParam(cmd, "@ERWerda", Now())
  AddParam(cmd, "@ERWeruser", gWinUser)
  If Not OleCommand(cmd, "ER_VERR") Then Return False
  Return True
Err_CALTEZO:
  ' DupKeyError decides from the error text alone whether a duplicate-key message is shown instead
  ' of the raw error.
  If DupKeyError(Err.Description) Then
    MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", _
           MsgBoxStyle.Critical, "Fehler in Insert ER_VERR")
  Else
    MsgBox("Fehler: " & Err.Number & " - " & Err.Description _
       , MsgBoxStyle.Critical, "Fehler in Insert ER_VERR")
  End If
  Return False
End Function

Public Function Read_ER_VERR(ByVal nERWid As Long) As ER_VERR
  Dim cmd As OleDb.OleDbCommand
  Dim reader As OleDb.OleDbDataReader = Nothing
  Dim strSelect As String
  Dim aktER_VERR As New ER_VERR
  On Error GoTo Err_CALTEZO

  ' As in Delete, the Long key is concatenated into the statement as a number.
  strSelect = "SELECT * FROM ER_VERR WHERE ERWid = " & nERWid

  cmd = New OleDb.OleDbCommand(strSelect, gCnn)

  ' Read is called before HasRows is checked. If several rows matched, only the first one is
  ' copied.
  reader = cmd.ExecuteReader()
  ' Call Read before accessing data.
  reader.Read()
  If reader.HasRows Then
    ' Each column passes through CheckDBNull with the type of its target property before
    ' assignment.
    aktER_VERR.ERWid = CheckDBNull(reader.Item("ERWid"), enumObjectType.TypeLong)
    aktER_VERR.ERWwvnr = CheckDBNull(reader.Item("ERWwvnr"), enumObjectType.TypeLong)
    aktER_VERR.ERWposnr = CheckDBNull(reader.Item("ERWposnr"), enumObjectType.TypeLong)
    aktER_VERR.ERWprojektnr = CheckDBNull(reader.Item("ERWprojektnr"), enumObjectType.TypeLong)
    aktER_VERR.ERWwvnr2 = CheckDBNull(reader.Item("ERWwvnr2"), enumObjectType.TypeLong)
    aktER_VERR.ERWmangelid = CheckDBNull(reader.Item("ERWmangelid"), enumObjectType.TypeLong)
    aktER_VERR.ERWbezeichnung = CheckDBNull(reader.Item("ERWbezeichnung"), enumObjectType.TypeString)
    aktER_VERR.ERWnetto = CheckDBNull(reader.Item("ERWnetto"), enumObjectType.TypeCurrency)
    aktER_VERR.ERWustproz = CheckDBNull(reader.Item("ERWustproz"), enumObjectType.TypeCurrency)
    aktER_VERR.ERWbrutto = CheckDBNull(reader.Item("ERWbrutto"), enumObjectType.TypeCurrency)
    aktER_VERR.ERWzahlbetrag = CheckDBNull(reader.Item("ERWzahlbetrag"), enumObjectType.TypeCurrency)
    aktER_VERR.ERWart = CheckDBNull(reader.Item("ERWart"), enumObjectType.TypeString)
    aktER_VERR.ERWabgerechnet = CheckDBNull(reader.Item("ERWabgerechnet"), enumObjectType.TypeString)
    aktER_VERR.ERWaeda = CheckDBNull(reader.Item("ERWaeda"), enumObjectType.TypeDate)
    aktER_VERR.ERWaeuser = CheckDBNull(reader.Item("ERWaeuser"), enumObjectType.TypeString)
    aktER_VERR.ERWerda = CheckDBNull(reader.Item("ERWerda"), enumObjectType.TypeDate)
    aktER_VERR.ERWeruser = CheckDBNull(reader.Item("ERWeruser"), enumObjectType.TypeString)
  Else
    ' When no row matches, the caller gets Nothing and must check for it before using the result.
    aktER_VERR = Nothing
  End If
  reader.Close()
  Return aktER_VERR
Err_CALTEZO:
  ' Closing the reader here keeps an open reader from blocking later commands on gCnn. Because
  ' this path also returns Nothing, callers cannot tell a failure from a missing row.
  If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
  MsgBox(Err.Number & " " & Err.Description _
       , MsgBoxStyle.Critical, "Fehler in Read_ER_VERR")
  Return Nothing
End Function

''' <summary>
''' The parameter has no declared type, so the property access is late-bound. Double quotes become
''' single quotes, for example Rohr "DN50" becomes Rohr 'DN50'. Only ERWbezeichnung is changed.
''' </summary>
Private Function Replace_Az(ByVal mER_VERR) As ER_VERR
  mER_VERR.ERWbezeichnung = Replace(mER_VERR.ERWbezeichnung, """", "'")
  Return mER_VERR
End Function

''' <summary>
''' A Nothing value becomes an empty string, so an unset String property is stored as "" rather than
''' NULL. Long, Decimal and Date values are never Nothing; an unset Date is sent as Date.MinValue.
''' AddWithValue infers the OleDb type from the runtime type of the value.
''' </summary>
Private Sub AddParam(ByVal cmd As OleDb.OleDbCommand, ByVal name As String, ByVal value As Object)
  If value Is Nothing Then value = String.Empty
  cmd.Parameters.AddWithValue(name, value)
End Sub

''' <summary>
''' The ERW properties map one-to-one onto the table columns used by Insert, Update and Read; they
''' hold no logic of their own.
''' </summary>
Public Property ERWid() As Long
  Get
    Return mERWid
  End Get
  Set(ByVal Val As Long)
    Me.mERWid = Val
  End Set
End Property
Public Property ERWwvnr() As Long
  Get
    Return mERWwvnr
  End Get
  Set(ByVal Val As Long)
    Me.mERWwvnr = Val
  End Set
End Property
Public Property ERWposnr() As Long
  Get
    Return mERWposnr
  End Get
  Set(ByVal Val As Long)
    Me.mERWposnr = Val
  End Set
End Property
Public Property ERWprojektnr() As Long
  Get
    Return mERWprojektnr
  End Get
  Set(ByVal Val As Long)
    Me.mERWprojektnr = Val
  End Set
End Property
Public Property ERWbezeichnung() As String
  Get
    Return mERWbezeichnung
  End Get
  Set(ByVal Val As String)
    Me.mERWbezeichnung = Val
  End Set
End Property
Public Property ERWart() As String
  Get
    Return mERWart
  End Get
  Set(ByVal Val As String)
    Me.mERWart = Val
  End Set
End Property
Public Property ERWabgerechnet() As String
  Get
    Return mERWabgerechnet
  End Get
  Set(ByVal Val As String)
    Me.mERWabgerechnet = Val
  End Set
End Property
Public Property ERWwvnr2() As Long
  Get
    Return mERWwvnr2
  End Get
  Set(ByVal Val As Long)
    Me.mERWwvnr2 = Val
  End Set
End Property
Public Property ERWmangelid() As Long
  Get
    Return mERWmangelid
  End Get
  Set(ByVal Val As Long)
    Me.mERWmangelid = Val
  End Set
End Property
Public Property ERWnetto() As Decimal
  Get
    Return mERWnetto
  End Get
  Set(ByVal Val As Decimal)
    Me.mERWnetto = Val
  End Set
End Property
Public Property ERWustproz() As Decimal
  Get
    Return mERWustproz
  End Get
  Set(ByVal Val As Decimal)
    Me.mERWustproz = Val
  End Set
End Property
Public Property ERWbrutto() As Decimal
  Get
    Return mERWbrutto
  End Get
  Set(ByVal Val As Decimal)
    Me.mERWbrutto = Val
  End Set
End Property
Public Property ERWzahlbetrag() As Decimal
  Get
    Return mERWzahlbetrag
  End Get
  Set(ByVal Val As Decimal)
    Me.mERWzahlbetrag = Val
  End Set
End Property
''' <summary>
''' ERWaeda and ERWaeuser come from the record in both Insert and Update; nothing here sets them
''' automatically.
''' </summary>
Public Property ERWaeda() As Date
  Get
    Return mERWaeda
  End Get
  Set(ByVal Val As Date)
    Me.mERWaeda = Val
  End Set
End Property
Public Property ERWaeuser() As String
  Get
    Return mERWaeuser
  End Get
  Set(ByVal Val As String)
    Me.mERWaeuser = Val
  End Set
End Property
Public Property ERWerda() As Date
  Get
    Return mERWerda
  End Get
  Set(ByVal Val As Date)
    Me.mERWerda = Val
  End Set
End Property
Public Property ERWeruser() As String
  Get
    Return mERWeruser
  End Get
  Set(ByVal Val As String)
    Me.mERWeruser = Val
  End Set
End Property
''' <summary>
''' The underscore properties are plain holders. Read_ER_VERR leaves them at their defaults
''' (Nothing, 0 or Date.MinValue), and no save method writes them.
''' </summary>
Public Property _WVsube() As String
  Get
    Return m_WVsube
  End Get
  Set(ByVal Val As String)
    Me.m_WVsube = Val
  End Set
End Property
Public Property _ERgfnummer2() As Long
  Get
    Return m_ERgfnummer2
  End Get
  Set(ByVal Val As Long)
    Me.m_ERgfnummer2 = Val
  End Set
End Property
Public Property _ERgfnrpos2() As Long
  Get
    Return m_ERgfnrpos2
  End Get
  Set(ByVal Val As Long)
    Me.m_ERgfnrpos2 = Val
  End Set
End Property
Public Property _ERsube() As String
  Get
    Return m_ERsube
  End Get
  Set(ByVal Val As String)
    Me.m_ERsube = Val
  End Set
End Property
Public Property _ERerechnungsnr() As String
  Get
    Return m_ERerechnungsnr
  End Get
  Set(ByVal Val As String)
    Me.m_ERerechnungsnr = Val
  End Set
End Property
Public Property _ERdatum() As Date
  Get
    Return m_ERdatum
  End Get
  Set(ByVal Val As Date)
    Me.m_ERdatum = Val
  End Set
End Property
Public Property _GEWnummer() As String
  Get
    Return m_GEWnummer
  End Get
  Set(ByVal Val As String)
    Me.m_GEWnummer = Val
  End Set
End Property
Public Property _GEWbezeichnung() As String
  Get
    Return m_GEWbezeichnung
  End Get
  Set(ByVal Val As String)
    Me.m_GEWbezeichnung = Val
  End Set
End Property
''' <summary>
''' Like the other underscore values, _ERnetto4, _ERbrutto4, _ERustproz and _ERzahlbetrag are
''' separate from ERWnetto, ERWbrutto, ERWustproz and ERWzahlbetrag. Setting them changes nothing in
''' the table.
''' </summary>
Public Property _ERnetto4() As Decimal
  Get
    Return m_ERnetto4
  End Get
  Set(ByVal Val As Decimal)
    Me.m_ERnetto4 = Val
  End Set
End Property
Public Property _ERbrutto4() As Decimal
  Get
    Return m_ERbrutto4
  End Get
  Set(ByVal Val As Decimal)
    Me.m_ERbrutto4 = Val
  End Set
End Property
Public Property _ERustproz() As Decimal
  Get
    Return m_ERustproz
  End Get
  Set(ByVal Val As Decimal)
    Me.m_ERustproz = Val
  End Set
End Property
Public Property _ERzahlbetrag() As Decimal
  Get
    Return m_ERzahlbetrag
  End Get
  Set(ByVal Val As Decimal)
    Me.m_ERzahlbetrag = Val
  End Set
End Property
End Class
