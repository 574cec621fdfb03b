' Stand-in for System.Data.OleDb: the OLE DB provider for SQL Server and Access is not to be had here, so these
' classes hand the work on to PostgreSQL 15 through Npgsql. The catalog of a connection string (or the base name of an
' .mdb file) names a database on the server that the settings PGHOST, PGPORT, PGUSER and PGPASSWORD point at (default:
' this machine, user and password "pelvetor"; 005_CALTEZO/db/setup.sh creates them). The SQL is rewritten into
' PostgreSQL's dialect by SqlDialekt; each result set is read fully, so several readers can be open on one connection.
Imports Npgsql

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Only four members, numbered from 0, unlike System.Data.OleDb.OleDbType, which has many more
    ''' members valued by the OLE DB type codes. A number stored or compared as an OleDbType
    ''' therefore means something else here.
    ''' </summary>
    Public Enum OleDbType
        [Date]
        DBTimeStamp
        VarWChar
        LongVarWChar
    End Enum

    Public Class OleDbConnection
        Inherits DbConnection

        Private Shared ReadOnly mVorbereitet As New HashSet(Of String)
        Private mConnectionString As String = ""
        Friend Pg As NpgsqlConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal nConnectionString As String)
            mConnectionString = nConnectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = If(value, "")
            End Set
        End Property

        ''' <summary>The catalog, or the base name of the Access file, lower-cased.</summary>
        Public Overrides ReadOnly Property Database As String
            Get
                Dim lTeile = mConnectionString.Split(";"c).Select(Function(t) t.Split({"="c}, 2)).Where(Function(t) t.Length = 2).
                    ToDictionary(Function(t) t(0).Trim().ToLowerInvariant(), Function(t) t(1).Trim(), StringComparer.Ordinal)
                Dim lName As String = ""
                If Not lTeile.TryGetValue("initial catalog", lName) AndAlso Not lTeile.TryGetValue("database", lName) Then
                    lTeile.TryGetValue("data source", lName)
                    lName = IO.Path.GetFileNameWithoutExtension(If(lName, "").Replace("\"c, "/"c))
                End If
                Return lName.ToLowerInvariant()
            End Get
        End Property

        ''' <summary>
        ''' Returns the PGHOST setting, or localhost, rather than the Data Source of the connection
        ''' string as System.Data.OleDb does.
        ''' </summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Einstellung("PGHOST", "localhost")
            End Get
        End Property

        ''' <summary>
        ''' Before Open, Pg is Nothing and this throws NullReferenceException, whereas the real
        ''' OleDbConnection throws InvalidOperationException on a closed connection.
        ''' </summary>
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Pg.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Pg Is Nothing, ConnectionState.Closed, Pg.State)
            End Get
        End Property

        Private Shared Function Einstellung(ByVal nName As String, ByVal nStandard As String) As String
            Dim lWert = Environment.GetEnvironmentVariable(nName)
            Return If(String.IsNullOrEmpty(lWert), nStandard, lWert)
        End Function

        Friend Shared Function PgVerbindung(ByVal nDatenbank As String) As String
            Return New NpgsqlConnectionStringBuilder With {.Host = Einstellung("PGHOST", "localhost"), .Port = CInt(Einstellung("PGPORT", "5432")),
                .Username = Einstellung("PGUSER", "pelvetor"), .Password = Einstellung("PGPASSWORD", "pelvetor"), .Database = nDatenbank}.ConnectionString
        End Function

        Public Overrides Sub Open()
            Pg = New NpgsqlConnection(PgVerbindung(Database))
            Try
                Pg.Open()
                ' Dates the code writes as text follow the culture's order (dd.MM.yyyy under de-AT).
                Dim lMuster = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToLowerInvariant().TrimStart("%"c)
                Ausfuehren("SET DateStyle = 'ISO, " & If(lMuster.StartsWith("d"), "DMY", If(lMuster.StartsWith("y"), "YMD", "MDY")) & "'")
                SyncLock mVorbereitet
                    If mVorbereitet.Add(Database) Then
                        Try
                            Ausfuehren(SqlDialekt.Funktionen)
                        Catch ex As PostgresException
                            mVorbereitet.Remove(Database) ' another program was defining them at the same moment
                        End Try
                    End If
                End SyncLock
            Catch ex As NpgsqlException
                Throw OleDbException.Aus(ex)
            End Try
        End Sub

        Friend Sub Ausfuehren(ByVal nSQL As String)
            Using lCmd As New NpgsqlCommand(nSQL, Pg)
                lCmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>Makes a foreign database readable as schema "db" (db.dbo.table in the code), once per connection.</summary>
        Friend Sub FremdeDatenbank(ByVal nDb As String)
            Using lCmd As New NpgsqlCommand("SELECT count(*) FROM pg_namespace WHERE nspname = @n", Pg)
                lCmd.Parameters.AddWithValue("n", nDb)
                If CLng(lCmd.ExecuteScalar()) > 0 Then Exit Sub
            End Using
            Dim lB As New NpgsqlConnectionStringBuilder(PgVerbindung(nDb))
            Ausfuehren(String.Format("CREATE EXTENSION IF NOT EXISTS postgres_fdw; CREATE SERVER ""{0}"" FOREIGN DATA WRAPPER postgres_fdw OPTIONS (host '{1}', port '{2}', dbname '{0}'); " &
                "CREATE USER MAPPING FOR CURRENT_USER SERVER ""{0}"" OPTIONS (user '{3}', password '{4}'); CREATE SCHEMA ""{0}""; IMPORT FOREIGN SCHEMA public FROM SERVER ""{0}"" INTO ""{0}""",
                nDb, lB.Host, lB.Port, lB.Username, lB.Password))
        End Sub

        Public Overrides Sub Close()
            If Pg IsNot Nothing Then Pg.Close()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Pg IsNot Nothing Then Pg.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Always throws NotSupportedException here, whereas the real OleDbConnection switches the
        ''' open connection to the named database.
        ''' </summary>
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me, Pg.BeginTransaction())
        End Function

        ''' <summary>
        ''' The isolation level is ignored and Npgsql's default is used, whereas the real class
        ''' starts the transaction at the level asked for.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return BeginTransaction()
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function
    End Class

    Public Class OleDbTransaction
        Inherits DbTransaction

        Private ReadOnly mConnection As OleDbConnection
        Friend ReadOnly Pg As NpgsqlTransaction

        Friend Sub New(ByVal nConnection As OleDbConnection, ByVal nPg As NpgsqlTransaction)
            mConnection = nConnection
            Pg = nPg
        End Sub

        Public Overrides Sub Commit()
            Pg.Commit()
        End Sub

        Public Overrides Sub Rollback()
            Pg.Rollback()
        End Sub

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return Pg.IsolationLevel
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return mConnection
            End Get
        End Property
    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        Private ReadOnly mParameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal nSQL As String)
            CommandText = nSQL
        End Sub

        Public Sub New(ByVal nSQL As String, ByVal nConnection As OleDbConnection)
            CommandText = nSQL
            Connection = nConnection
        End Sub

        Public Sub New(ByVal nSQL As String, ByVal nConnection As OleDbConnection, ByVal nTransaction As OleDbTransaction)
            Me.New(nSQL, nConnection)
            Transaction = nTransaction
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Public Shadows Property Connection As OleDbConnection
        Public Shadows Property Transaction As OleDbTransaction

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Connection
            End Get
            Set(ByVal value As DbConnection)
                Connection = CType(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Transaction
            End Get
            Set(ByVal value As DbTransaction)
                Transaction = CType(value, OleDbTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        ''' <summary>
        ''' Cancel and Prepare do nothing in this stub. In System.Data.OleDb, Cancel tries to stop a
        ''' running command and Prepare builds a prepared statement at the data source.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ''' <summary>Runs the rewritten SQL; Nothing when the statement is a no-op in PostgreSQL (SET QUOTED_IDENTIFIER).</summary>
        Private Function Ausfuehren(Of T)(ByVal nArbeit As Func(Of NpgsqlCommand, T)) As T
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("Die Verbindung ist nicht geöffnet.")
            End If
            Dim lFremd As New List(Of String)
            Dim lSQL = SqlDialekt.Umschreiben(CommandText, Connection.Database, lFremd)
            Try
                For Each lDb In lFremd
                    Connection.FremdeDatenbank(lDb)
                Next
                If lSQL.Trim() = "" Then Return Nothing
                Using lCmd As New NpgsqlCommand(lSQL, Connection.Pg)
                    lCmd.CommandTimeout = CommandTimeout
                    If Transaction IsNot Nothing Then lCmd.Transaction = Transaction.Pg
                    For i As Integer = 0 To mParameters.Count - 1
                        lCmd.Parameters.Add(mParameters(i).AlsPg("p" & (i + 1)))
                    Next
                    Return nArbeit(lCmd)
                End Using
            Catch ex As NpgsqlException
                Throw OleDbException.Aus(ex)
            End Try
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Ausfuehren(Function(c) c.ExecuteNonQuery())
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        ''' <summary>
        ''' The behavior argument is ignored, so flags such as CloseConnection or SingleRow have no
        ''' effect, unlike in the real OleDbCommand.
        ''' </summary>
        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return If(Ausfuehren(Function(c)
                                     Using r = c.ExecuteReader()
                                         Return New OleDbDataReader(r)
                                     End Using
                                 End Function), New OleDbDataReader(Nothing))
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Dim r = ExecuteReader()
            Return If(r.Read(), r.GetValue(0), Nothing)
        End Function
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(ByVal nName As String, ByVal nWert As Object)
            ParameterName = nName
            Value = nWert
        End Sub

        Public Property OleDbType As OleDbType = OleDbType.VarWChar
        Public Overrides Property DbType As DbType = DbType.String
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        ''' <summary>
        ''' Empty here, whereas the real OleDbParameter.ResetDbType returns DbType and OleDbType to
        ''' the types inferred from Value.
        ''' </summary>
        Public Overrides Sub ResetDbType()
        End Sub

        ''' <summary>
        ''' Every value goes as untyped text (invariant culture), so PostgreSQL converts it to the column's type as
        ''' SQL Server does with a string for a number or date column (a time alone as on 1900-01-01, see
        ''' SqlDialekt.Datumstext). Booleans become -1/0 as in the bit columns
        ''' (smallint); an empty Date (0001-01-01) of type Date becomes 1899-12-30 as OLE Automation dates do.
        ''' </summary>
        Friend Function AlsPg(ByVal nName As String) As NpgsqlParameter
            Dim lWert As Object = Value
            If TypeOf lWert Is Boolean Then lWert = If(CBool(lWert), -1, 0)
            If TypeOf lWert Is DateTime Then
                Dim lDatum = CDate(lWert)
                If lDatum = DateTime.MinValue AndAlso OleDbType = OleDbType.Date Then lDatum = #12/30/1899#
                lWert = lDatum.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", Globalization.CultureInfo.InvariantCulture).TrimEnd("."c)
            End If
            If lWert Is Nothing OrElse lWert Is DBNull.Value Then
                lWert = DBNull.Value
            Else
                lWert = SqlDialekt.Datumstext(Convert.ToString(lWert, Globalization.CultureInfo.InvariantCulture))
            End If
            Return New NpgsqlParameter(nName, NpgsqlTypes.NpgsqlDbType.Unknown) With {.Value = lWert}
        End Function
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly mListe As New List(Of OleDbParameter)

        Public Overloads Function Add(ByVal nName As String, ByVal nTyp As OleDbType) As OleDbParameter
            Dim lPar As New OleDbParameter With {.ParameterName = nName, .OleDbType = nTyp}
            mListe.Add(lPar)
            Return lPar
        End Function

        Public Function AddWithValue(ByVal nName As String, ByVal nWert As Object) As OleDbParameter
            Dim lPar As New OleDbParameter(nName, nWert)
            mListe.Add(lPar)
            Return lPar
        End Function

        Default Public Shadows ReadOnly Property Item(ByVal nIndex As Integer) As OleDbParameter
            Get
                Return mListe(nIndex)
            End Get
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return mListe.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return mListe
            End Get
        End Property

        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            mListe.Add(CType(value, OleDbParameter))
            Return mListe.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            mListe.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return mListe.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(mListe, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mListe.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return mListe(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            ' For an unknown name, IndexOf gives -1 and the list throws
            ' ArgumentOutOfRangeException, whereas the real collection throws
            ' IndexOutOfRangeException.
            Return mListe(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return mListe.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return mListe.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            mListe.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            mListe.Remove(TryCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            mListe.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            mListe.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            mListe(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            mListe(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub
    End Class

    ''' <summary>A result set read fully into memory; column names are found regardless of case.</summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly mNamen As New List(Of String)
        Private ReadOnly mTypen As New List(Of Type)
        Private ReadOnly mZeilen As New List(Of Object())
        Private ReadOnly mAnzahl As Integer = -1
        Private mZeile As Integer = -1
        Private mGeschlossen As Boolean

        Friend Sub New(ByVal r As NpgsqlDataReader)
            If r Is Nothing Then Exit Sub
            Do
                If r.FieldCount > 0 AndAlso mNamen.Count = 0 Then
                    For i As Integer = 0 To r.FieldCount - 1
                        mNamen.Add(r.GetName(i))
                        mTypen.Add(r.GetFieldType(i))
                    Next
                    While r.Read()
                        Dim lWerte(r.FieldCount - 1) As Object
                        r.GetValues(lWerte)
                        mZeilen.Add(lWerte)
                    End While
                End If
            Loop While r.NextResult()
            mAnzahl = r.RecordsAffected
        End Sub

        ''' <summary>
        ''' mGeschlossen is not checked, so Read still works after Close, whereas the real reader
        ''' throws InvalidOperationException once it is closed.
        ''' </summary>
        Public Overrides Function Read() As Boolean
            If mZeile < mZeilen.Count Then mZeile += 1
            Return mZeile < mZeilen.Count
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return mZeilen(mZeile)(ordinal)
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Dim i = mNamen.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return mNamen(ordinal)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return mTypen(ordinal)
        End Function

        ''' <summary>
        ''' Returns the .NET type name, such as Int32, whereas the real reader returns the
        ''' provider's type name, such as DBTYPE_I4.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return mTypen(ordinal).Name
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim n = Math.Min(values.Length, FieldCount)
            Array.Copy(mZeilen(mZeile), values, n)
            Return n
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return GetValue(ordinal) Is DBNull.Value
        End Function

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mNamen.Count
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mZeilen.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mGeschlossen
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mAnzahl
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides Sub Close()
            mGeschlossen = True
        End Sub

        ''' <summary>
        ''' Always False, since the constructor keeps only the first result set that has columns.
        ''' The real reader moves on to the next result set of a batch.
        ''' </summary>
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        ''' <summary>
        ''' GetBytes and GetChars always throw NotSupportedException, unlike the real reader, which
        ''' copies part of a binary or text column into the buffer.
        ''' </summary>
        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As DateTime
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return CType(GetValue(ordinal), Guid)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function
    End Class

    ''' <summary>
    ''' A database error. A duplicate key (23505) carries the text of the Access/Jet provider, which the code checks
    ''' (DupKeyError, ZAHLPLAN_POS), followed by PostgreSQL's own message.
    ''' </summary>
    Public Class OleDbException
        Inherits DbException

        Public Sub New(ByVal nText As String, ByVal nInnen As Exception)
            MyBase.New(nText, nInnen)
        End Sub

        Friend Shared Function Aus(ByVal ex As NpgsqlException) As OleDbException
            Dim lPg = TryCast(ex, PostgresException)
            If lPg IsNot Nothing AndAlso lPg.SqlState = "23505" Then
                Return New OleDbException("Die von Ihnen vorgenommenen Änderungen an der Tabelle konnten nicht vorgenommen werden, da der Index, " &
                    "Primärschlüssel oder die Beziehung doppelte Werte enthalten würde. (" & lPg.MessageText & ")", ex)
            End If
            Return New OleDbException(If(lPg Is Nothing, ex.Message, lPg.MessageText), ex)
        End Function
    End Class

End Namespace
