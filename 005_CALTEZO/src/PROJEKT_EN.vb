' Maps one row of the PROJEKT_EN table to an object and reads, inserts, updates and deletes it
' through the shared connection gCnn. Update first re-reads the stored row and gives its PEaeda
' and the caller's PEaeda to CheckAEDA, stopping when that returns False, so callers should edit
' an object obtained from Read_PROJEKT_EN. Insert and Update both normalize PEloek and run
' Replace_Az before building SQL; numbers and dates are concatenated between gAZ delimiters, while
' the four text columns go in as positional OleDb parameters. Every method reports errors in a
' message box and returns False or Nothing instead of throwing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PROJEKT_EN
		''' <summary>
		''' Backing fields for the properties; Insert and Update take PEaeda from Now() and PEaeuser
		''' from gWinUser rather than from these fields.
		''' </summary>
		Private mPEid as Long
		Private mPEprojektnr As Long
		Private mPEdatum as Date
		Private mPEbetrag as Decimal
		Private mPEbemerkung As String
		Private mPEloek As String
		Private mPEaeda as Date
		Private mPEaeuser As String
		Private mPEerda as Date
		Private mPEeruser As String

	''' <summary>
	''' The argument is late-bound, so PEid is resolved at run time; an object without it jumps to
	''' error_handler and yields False.
	''' </summary>
	Public Function Delete_PROJEKT_EN(mPROJEKT_EN As Object) As Boolean

		On Error GoTo error_handler
		Dim cmd As OleDb.OleDbCommand
		Dim c As String

		c = "DELETE FROM PROJEKT_EN WHERE PEid = " & mPROJEKT_EN.PEid
		cmd = New OleDb.OleDbCommand(c, gCnn)
		' The result is whatever OleCommand reports, so a delete that matches no row is not
		' distinguished here.
		If Not OleCommand(cmd, "PROJEKT_EN") Then Return False
		Return True
error_handler:
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_PROJEKT_EN")
		Return False

	End Function

	Public Function Update_PROJEKT_EN(mPROJEKT_EN As Object) As Boolean
		Dim currPROJEKT_EN As PROJEKT_EN = New PROJEKT_EN()
		Dim cmd As OleDb.OleDbCommand
		Dim c As String

		On Error GoTo error_handler
		' Read_PROJEKT_EN returns Nothing when no row matches, so the PEaeda access on the next
		' line raises and the update ends in error_handler with False.
		currPROJEKT_EN = currPROJEKT_EN.Read_PROJEKT_EN(mPROJEKT_EN.PEid)
		If Not CheckAEDA(currPROJEKT_EN.PEaeda, mPROJEKT_EN.PEaeda) Then Return False

        ' Anything other than "*" becomes a single space, e.g. "" or "x" both become " ", so the
        ' column only ever holds "*" or " ".
        If mPROJEKT_EN.PEloek <> "*" Then mPROJEKT_EN.PEloek = " "
        ' Replace_Az changes the passed object in place; its return value is not needed.
        Replace_Az(mPROJEKT_EN)

        ' PEaeda is stamped with Now() and PEaeuser with gWinUser, while PEerda and PEeruser are
        ' written back from the object so the creation data stays unchanged.
        c =  "UPDATE PROJEKT_EN set PEid = " & gAZ & mPROJEKT_EN.PEid & gAZ &  ", " & _
        	"PEprojektnr = " & gAZ & mPROJEKT_EN.PEprojektnr & gAZ &  ", " & _
        	"PEdatum = " & gAZ & mPROJEKT_EN.PEdatum & gAZ &  ", " & _
        	"PEbetrag = " & gAZ & StrFld(mPROJEKT_EN.PEbetrag ) & gAZ &  ", " & _
        	"PEbemerkung = ?, " & _
        	"PEloek = ?, " & _
        	"PEaeda = " & gAZ & Now() & gAZ &  ", " & _
        	"PEaeuser = ?, " & _
        	"PEerda = " & gAZ & mPROJEKT_EN.PEerda & gAZ &  ", " & _
        	"PEeruser = ? " & _
            " WHERE PEid = " & mPROJEKT_EN.PEid

        cmd = New OleDb.OleDbCommand(c, gCnn)
        ' OleDb binds "?" markers by position, so these four Add calls must stay in the same order
        ' as the markers; the "" & prefix turns Nothing into an empty string.
        cmd.Parameters.AddWithValue("@PEbemerkung", "" & mPROJEKT_EN.PEbemerkung)
        cmd.Parameters.AddWithValue("@PEloek", "" & mPROJEKT_EN.PEloek)
        cmd.Parameters.AddWithValue("@PEaeuser", "" & gWinUser)
        cmd.Parameters.AddWithValue("@PEeruser", "" & mPROJEKT_EN.PEeruser)
		If Not OleCommand(cmd, "PROJEKT_EN") Then Return False
		Return True
error_handler:
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_EN")
		Return False
	End Function

	''' <summary>
	''' PEid comes from the caller, and both the creation and change stamps are set to Now() and
	''' gWinUser.
	''' </summary>
	Public Function Insert_PROJEKT_EN(mPROJEKT_EN As Object) As Boolean
		Dim cmd As OleDb.OleDbCommand
		Dim c As String

		On Error GoTo error_handler
        If mPROJEKT_EN.PEloek <> "*" Then mPROJEKT_EN.PEloek = " "
        Replace_Az(mPROJEKT_EN)

        c =  "INSERT INTO PROJEKT_EN (PEid, PEprojektnr, PEdatum, PEbetrag, PEbemerkung, PEloek, PEaeda, PEaeuser, PEerda, PEeruser) " & _
            "VALUES (" & gAZ & mPROJEKT_EN.PEid & gAZ & ", " & gAZ & mPROJEKT_EN.PEprojektnr & gAZ & ", " & gAZ & mPROJEKT_EN.PEdatum & gAZ & ", " & gAZ & StrFld(mPROJEKT_EN.PEbetrag ) & gAZ & ", ?, ?, " & gAZ & Now() & gAZ & ", ?, " & gAZ & Now() & gAZ & ", ?)"
        cmd = New OleDb.OleDbCommand(c, gCnn)
        cmd.Parameters.AddWithValue("@PEbemerkung", "" & mPROJEKT_EN.PEbemerkung)
        cmd.Parameters.AddWithValue("@PEloek", "" & mPROJEKT_EN.PEloek)
        cmd.Parameters.AddWithValue("@PEaeuser", "" & gWinUser)
        cmd.Parameters.AddWithValue("@PEeruser", "" & gWinUser)
		If Not OleCommand(cmd, "PROJEKT_EN") Then Return False
		Return True
error_handler:
		' DupKeyError inspects the error text; either branch returns False, only the message
		' differs.
		If DupKeyError(Err.Description) Then
			MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_EN")
			Return False
		Else
			MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_EN")
			Return False
		End If 
	End Function

	''' <summary>
	''' Returns a filled object for a matching PEid, Nothing when no row matches, and Nothing after
	''' showing a message on any error.
	''' </summary>
	Public Function Read_PROJEKT_EN(nPEid As Long) As PROJEKT_EN

		Dim c As String
		Dim cmd As OleDb.OleDbCommand
		Dim reader As OleDb.OleDbDataReader
		Dim currPROJEKT_EN As PROJEKT_EN = New PROJEKT_EN()

		On Error GoTo error_handler
		c = "SELECT * FROM PROJEKT_EN WHERE PEid = " & nPEid
		cmd = New OleDb.OleDbCommand(c, gCnn)
		reader = cmd.ExecuteReader()
		' Read's result is not used; HasRows decides whether the row is copied.
		reader.Read()
		If reader.HasRows Then
			' CheckDBNull receives each column with its target type, so the object is filled from
			' database nulls as well.
			currPROJEKT_EN.PEid = CheckDBNull( reader("PEid"), enumObjectType.LongType )
			currPROJEKT_EN.PEprojektnr = CheckDBNull( reader("PEprojektnr"), enumObjectType.LongType )
			currPROJEKT_EN.PEdatum = CheckDBNull( reader("PEdatum"), enumObjectType.DateType )
			currPROJEKT_EN.PEbetrag = CheckDBNull( reader("PEbetrag"), enumObjectType.DecimalType )
			currPROJEKT_EN.PEbemerkung = CheckDBNull( reader("PEbemerkung"), enumObjectType.StrType )
			currPROJEKT_EN.PEloek = CheckDBNull( reader("PEloek"), enumObjectType.StrType )
			currPROJEKT_EN.PEaeda = CheckDBNull( reader("PEaeda"), enumObjectType.DateType )
			currPROJEKT_EN.PEaeuser = CheckDBNull( reader("PEaeuser"), enumObjectType.StrType )
			currPROJEKT_EN.PEerda = CheckDBNull( reader("PEerda"), enumObjectType.DateType )
			currPROJEKT_EN.PEeruser = CheckDBNull( reader("PEeruser"), enumObjectType.StrType )
		Else
			currPROJEKT_EN = Nothing
		End If
		' The reader must be closed before returning; the error path closes it only if it is still
		' open.
		reader.Close()
		Return currPROJEKT_EN
error_handler:
		If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_PROJEKT_EN")
		Return Nothing
	End Function
	
	''' <summary>
	''' Replaces every double quote with a single quote in the four text fields, e.g. ab"c becomes
	''' ab'c, by setting them on the passed object.
	''' </summary>
	Private Function Replace_Az(mPROJEKT_EN As Object) As PROJEKT_EN 
		mPROJEKT_EN.PEbemerkung = Replace( mPROJEKT_EN.PEbemerkung, """", "'")
		mPROJEKT_EN.PEloek = Replace( mPROJEKT_EN.PEloek, """", "'")
		mPROJEKT_EN.PEaeuser = Replace( mPROJEKT_EN.PEaeuser, """", "'")
		mPROJEKT_EN.PEeruser = Replace( mPROJEKT_EN.PEeruser, """", "'")
		Replace_Az = mPROJEKT_EN
	End Function

	Public Property PEid As Long
		Get
			PEid = mPEid
		End Get
		Set(ByVal value As Long)
			mPEid = value
		End Set
	End Property

	Public Property PEprojektnr As Long
		Get
			PEprojektnr = mPEprojektnr
		End Get
		Set(ByVal value As Long)
			mPEprojektnr = value
		End Set
	End Property

	Public Property PEdatum as Date
		Get
			PEdatum = mPEdatum
		End Get
		Set(ByVal value as Date)
			mPEdatum = value
		End Set
	End Property

	Public Property PEbetrag as Decimal
		Get
			PEbetrag= mPEbetrag
		End Get
		Set(ByVal value as Decimal)
			mPEbetrag= value
		End Set
	End Property

	Public Property PEbemerkung As String
		Get
			PEbemerkung= mPEbemerkung
		End Get
		Set(ByVal value As String)
			mPEbemerkung= value
		End Set
	End Property

	Public Property PEloek As String
		Get
			PEloek= mPEloek
		End Get
		Set(ByVal value As String)
			mPEloek= value
		End Set
	End Property

	Public Property PEaeda as Date
		Get
			PEaeda = mPEaeda
		End Get
		Set(ByVal value as Date)
			mPEaeda = value
		End Set
	End Property

	Public Property PEaeuser As String
		Get
			PEaeuser= mPEaeuser
		End Get
		Set(ByVal value As String)
			mPEaeuser= value
		End Set
	End Property

	Public Property PEerda as Date
		Get
			PEerda = mPEerda
		End Get
		Set(ByVal value as Date)
			mPEerda = value
		End Set
	End Property

	Public Property PEeruser As String
		Get
			PEeruser= mPEeruser
		End Get
		Set(ByVal value As String)
			mPEeruser= value
		End Set
	End Property

End Class
