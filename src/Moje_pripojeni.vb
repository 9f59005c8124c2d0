Imports System.Data.OleDb
''' <summary>
''' Wraps access to a Jet (Access) database file through OLE DB: it fills a DataSet from the query
''' held in the SQL property, runs inserts and other statements, empties or drops tables, and lists
''' table names through DAO. Every method takes the database path and builds its own connection
''' string, and opens and closes the connection within the call.
''' </summary>
Public Class Moje_pripojeni
    'vytvoření propojení s databazi
    Friend WithEvents OleDbCommand1 As System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' Reused by every call to spojení; its connection string is reassigned each time, so the
    ''' instance keeps no open connection between calls.
    ''' </summary>
    Friend WithEvents OleDbConnection1 As System.Data.OleDb.OleDbConnection
    Friend WithEvents OleDbInsertCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbUpdateCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbDeleteCommand1 As System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' Not created in InitializeComponent; spojení makes a new adapter on each call.
    ''' </summary>
    Friend WithEvents OleDbDataAdapter1 As System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Must be set through the SQL property before spojení is called; Len treats Nothing as length
    ''' 0, so an unset value fails the same check as an empty string.
    ''' </summary>
    Private vSQL As String 'příkaz pro vytvoření tabulky
    Public Sub New()
        InitializeComponent()
    End Sub
    ' založení databazových komponent a napojení datasetu na formulář
    Private Sub InitializeComponent()
        OleDbCommand1 = New System.Data.OleDb.OleDbCommand()
        OleDbConnection1 = New System.Data.OleDb.OleDbConnection()
        OleDbInsertCommand1 = New System.Data.OleDb.OleDbCommand()
        OleDbUpdateCommand1 = New System.Data.OleDb.OleDbCommand()
        OleDbDeleteCommand1 = New System.Data.OleDb.OleDbCommand()
    End Sub
    ''' <summary>
    ''' Loads the result of the stored query into the caller's DataSet: it validates the inputs,
    ''' opens the connection, binds the query as the adapter's SelectCommand and fills it.
    ''' </summary>
    Public Sub spojení(ByVal JmenoDatabaze As String, ByRef mDataSet As DataSet)
        ' The same Jet 4.0 connection string, with user Admin and the given path as Data Source,
        ' is repeated in five methods, so any change to it has to be made in each of them.
        Dim dbProvider As String = _
         "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" & ";User ID=" & "Admin" & ";Data Source=" & JmenoDatabaze & ";Mode=Share Deny None;Extended Properties="""";" & _
         "Jet OLEDB:System database="""";" & _
         "Jet OLEDB:Registry Path="""";" & _
         "Jet OLEDB:Database Password="""";" & _
         "Jet OLEDB:Engine Type=5;" & _
         "Jet OLEDB:Database Locking Mode=1;" & _
         "Jet OLEDB:Global Partial Bulk Ops=2;" & _
         "Jet OLEDB:Global Bulk Transactions=1;" & _
         "Jet OLEDB:New Database Password="""";" & _
         "Jet OLEDB:Create System Database=False;" & _
         "Jet OLEDB:Encrypt Database=False;" & _
         "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
         "Jet OLEDB:Compact Without Replica Repair=False;" & _
         "Jet OLEDB:SFP=False"

        'vytvoření datasetu přes dataadapter
        OleDbDataAdapter1 = New OleDbDataAdapter

        ' Replaced before the checks below, so the caller receives a new, empty DataSet even when
        ' the method exits early with a message.
        mDataSet = New DataSet



        If Len(JmenoDatabaze) < 1 Then
            MsgBox("Špatné jmeno databaze nebo databaze neexzistuje")
            Exit Sub
        End If
        If Len(vSQL) < 1 Then
            MsgBox("Není zadán SQL dotaz")
            Exit Sub
        End If
        ' vytvoření připojení k databazi
        OleDbConnection1.ConnectionString = dbProvider
        ' Open is outside the Try, so a failed open propagates to the caller and there is nothing
        ' to close.
        OleDbConnection1.Open()

        'úprava příkazu
        OleDbCommand1.CommandText = vSQL
        OleDbCommand1.Connection = OleDbConnection1

        OleDbDataAdapter1.SelectCommand = OleDbCommand1
        'naplnění dataadapteru daty z databaze
        Try
            ' Because the connection is already open, Fill leaves it open, and the Finally block
            ' closes it whether or not Fill throws. Without a table name, the filled table gets
            ' the adapter's default name.
            OleDbDataAdapter1.Fill(mDataSet)
        Finally
            ' zavření připojení a uvolnění zdrojů
            OleDbConnection1.Close()
        End Try

    End Sub
    'přiřazení SQL příkazu v propertiesu
    Public Property SQL() As String

        Get
            Return vSQL
        End Get

        Set(ByVal Value As String)
            vSQL = Value
        End Set
    End Property
    'vložení řádku s předanými hodnotami do tabulky
    Public Shared Sub VlozRadek(ByVal JmenoDatabaze As String, ByVal Tabulka1 As String, ByVal ParamArray Hodnota() As Object)
        ' Becomes the number of values taken, counting from the start of Hodnota up to the first
        ' Nothing.
        Dim pocet As Integer
        Dim dbProvider As String = _
         "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" & ";User ID=" & "Admin" & ";Data Source=" & JmenoDatabaze & ";Mode=Share Deny None;Extended Properties="""";" & _
         "Jet OLEDB:System database="""";" & _
         "Jet OLEDB:Registry Path="""";" & _
         "Jet OLEDB:Database Password="""";" & _
         "Jet OLEDB:Engine Type=5;" & _
         "Jet OLEDB:Database Locking Mode=1;" & _
         "Jet OLEDB:Global Partial Bulk Ops=2;" & _
         "Jet OLEDB:Global Bulk Transactions=1;" & _
         "Jet OLEDB:New Database Password="""";" & _
         "Jet OLEDB:Create System Database=False;" & _
         "Jet OLEDB:Encrypt Database=False;" & _
         "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
         "Jet OLEDB:Compact Without Replica Repair=False;" & _
         "Jet OLEDB:SFP=False"
        Dim OleDbConnection1 As OleDbConnection = New OleDbConnection(dbProvider)

        Dim parametry As New List(Of Object)
        Try
            ' Stops at the first Nothing or when indexing past the end throws, and that exception
            ' is swallowed. For example, ("a", 5, Nothing, "b") gives 2 and "b" is ignored; (1, 2)
            ' also gives 2, through the exception at index 2.
            While Not Hodnota(pocet) Is Nothing
                pocet += 1
            End While
        Catch ex As Exception
        End Try

        ' No column list is written, so the values must follow the table's column order. The table
        ' name goes into the text as it is, and only the values are parameters.
        Dim vsqlstring As String = "INSERT INTO " & Tabulka1 & " values ("

        For Y As Integer = 0 To pocet - 1
            ' Every branch adds one placeholder. Integer, Single and Double values, along with
            ' Decimal, Date and DBNull, are passed as their own objects. Anything else is
            ' converted to String first, so a Boolean True is sent as "True".
            If Hodnota(Y).GetType.ToString = "System.Int32" _
            Or Hodnota(Y).GetType.ToString = "System.Single" _
            Or Hodnota(Y).GetType.ToString = "System.Int16" _
            Or Hodnota(Y).GetType.ToString = "System.Int64" _
            Or Hodnota(Y).GetType.ToString = "System.Double" _
                    Then
                vsqlstring = vsqlstring & "?" & " ,"
                parametry.Add(Hodnota(Y))
            ElseIf TypeOf Hodnota(Y) Is Decimal Or TypeOf Hodnota(Y) Is Date Or TypeOf Hodnota(Y) Is DBNull Then
                'desetinné číslo, datum a DBNull jako hodnota, ne jako text podle národního nastavení
                vsqlstring = vsqlstring & "?" & " ,"
                parametry.Add(Hodnota(Y))
            Else
                vsqlstring = vsqlstring & "?" & " ,"
                parametry.Add(CType(Hodnota(Y), String))
            End If
        Next
        ' Removes the trailing comma. For two values, "INSERT INTO T values (? ,? ," becomes
        ' "INSERT INTO T values (? ,? " followed by " );".
        vsqlstring = vsqlstring.Substring(0, vsqlstring.Length - 1) & " );"
        Dim OleDbCommand4 As OleDbCommand = New OleDbCommand(vsqlstring, OleDbConnection1)
        For Each parametr As Object In parametry
            ' OLE DB parameters are matched by position, not by name, so the order of parametry
            ' must match the order of the placeholders.
            OleDbCommand4.Parameters.AddWithValue("?", parametr)
        Next
        ' The command's connection is OleDbConnection1, and the Finally block closes it after the
        ' statement runs or fails.
        OleDbCommand4.Connection.Open()
        Try
            OleDbCommand4.ExecuteNonQuery()
        Finally
            OleDbConnection1.Close()
        End Try
    End Sub
    'provedení zadaného SQL příkazu nad databazí
    Public Shared Sub VlozRadek(ByVal JmenoDatabaze As String, ByVal SQL As String)
        Dim dbProvider As String = _
         "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" & ";User ID=" & "Admin" & ";Data Source=" & JmenoDatabaze & ";Mode=Share Deny None;Extended Properties="""";" & _
         "Jet OLEDB:System database="""";" & _
         "Jet OLEDB:Registry Path="""";" & _
         "Jet OLEDB:Database Password="""";" & _
         "Jet OLEDB:Engine Type=5;" & _
         "Jet OLEDB:Database Locking Mode=1;" & _
         "Jet OLEDB:Global Partial Bulk Ops=2;" & _
         "Jet OLEDB:Global Bulk Transactions=1;" & _
         "Jet OLEDB:New Database Password="""";" & _
         "Jet OLEDB:Create System Database=False;" & _
         "Jet OLEDB:Encrypt Database=False;" & _
         "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
         "Jet OLEDB:Compact Without Replica Repair=False;" & _
         "Jet OLEDB:SFP=False"
        Dim OleDbConnection2 As OleDbConnection = New OleDbConnection(dbProvider)

        Dim OleDbCommand2 As OleDbCommand = New OleDbCommand(SQL, OleDbConnection2)
        OleDbCommand2.Connection.Open()
        Try
            OleDbCommand2.ExecuteNonQuery()
        Finally
            OleDbConnection2.Close()
        End Try
    End Sub
    Public Sub Update(ByVal JmenoDatabaze As String, ByVal SQL As String)
        ' Calls the shared overload that takes the SQL text, so the statement need not be an
        ' UPDATE.
        VlozRadek(JmenoDatabaze, SQL)
    End Sub
    'vymaže všechny záznamy z tabulky, ale nevymaže tabulku
    Public Sub Vymaz(ByVal JmenoDatabaze As String, ByVal Tabulka1 As String)


        Dim dbProvider As String = _
         "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" & ";User ID=" & "Admin" & ";Data Source=" & JmenoDatabaze & ";Mode=Share Deny None;Extended Properties="""";" & _
         "Jet OLEDB:System database="""";" & _
         "Jet OLEDB:Registry Path="""";" & _
         "Jet OLEDB:Database Password="""";" & _
         "Jet OLEDB:Engine Type=5;" & _
         "Jet OLEDB:Database Locking Mode=1;" & _
         "Jet OLEDB:Global Partial Bulk Ops=2;" & _
         "Jet OLEDB:Global Bulk Transactions=1;" & _
         "Jet OLEDB:New Database Password="""";" & _
         "Jet OLEDB:Create System Database=False;" & _
         "Jet OLEDB:Encrypt Database=False;" & _
         "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
         "Jet OLEDB:Compact Without Replica Repair=False;" & _
         "Jet OLEDB:SFP=False"
        Dim OleDbConnection2 As OleDbConnection = New OleDbConnection(dbProvider)
        ' The Access form DELETE T.* FROM T removes all rows and keeps the table definition. The
        ' name is inserted without brackets, so a name containing spaces must be bracketed by the
        ' caller.
        Dim vSQL As String = "DELETE " & Tabulka1 & ".* FROM " & Tabulka1 & " ;"
        Dim OleDbCommand2 As OleDbCommand = New OleDbCommand(vSQL, OleDbConnection2)
        OleDbCommand2.Connection.Open()
        Try
            OleDbCommand2.ExecuteNonQuery()
        Finally
            OleDbConnection2.Close()
        End Try
    End Sub
    'zrušení tabulky
    Public Sub OdstranTabulku(ByVal JmenoDatabaze As String, ByVal Tabulka1 As String)

        Dim dbProvider As String = _
         "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" & ";User ID=" & "Admin" & ";Data Source=" & JmenoDatabaze & ";Mode=Share Deny None;Extended Properties="""";" & _
         "Jet OLEDB:System database="""";" & _
         "Jet OLEDB:Registry Path="""";" & _
         "Jet OLEDB:Database Password="""";" & _
         "Jet OLEDB:Engine Type=5;" & _
         "Jet OLEDB:Database Locking Mode=1;" & _
         "Jet OLEDB:Global Partial Bulk Ops=2;" & _
         "Jet OLEDB:Global Bulk Transactions=1;" & _
         "Jet OLEDB:New Database Password="""";" & _
         "Jet OLEDB:Create System Database=False;" & _
         "Jet OLEDB:Encrypt Database=False;" & _
         "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
         "Jet OLEDB:Compact Without Replica Repair=False;" & _
         "Jet OLEDB:SFP=False"
        Dim OleDbConnection2 As OleDbConnection = New OleDbConnection(dbProvider)
        ' Removes both the table definition and its data.
        Dim vSQL As String = "Drop table " & Tabulka1 & ";"
        Dim OleDbCommand2 As OleDbCommand = New OleDbCommand(vSQL, OleDbConnection2)
        OleDbCommand2.Connection.Open()
        Try
            OleDbCommand2.ExecuteNonQuery()
        Finally
            OleDbConnection2.Close()
        End Try
    End Sub
    'vytvoří tabulku pouzívá se u creat table
    Public Sub VytvorTabulku(ByVal JmenoDatabaze As String, ByVal SQL As String)
        'SQL je sql příkaz
        VlozRadek(JmenoDatabaze, SQL)
    End Sub
    'vytvoření kolekce se jmenama všech tabulek v databazi
    Public Sub JmenaTabulek(ByVal JmenoDatabase As String, ByRef Tabulky As Collection)
        ' Uses DAO instead of the OLE DB classes above, opening the file directly through a new
        ' DBEngine.
        Dim i As Integer
        Dim dbsDatabaze As DAO.Database
        Dim dbEngine As DAO.DBEngine

        dbEngine = New DAO.DBEngine()
        dbsDatabaze = dbEngine.OpenDatabase(JmenoDatabase)

        ' Enumerate the tables in the database.
        For i = 0 To dbsDatabaze.TableDefs.Count - 1

            ' Skips only names starting with "MSys", which is a case-sensitive comparison, so all
            ' other table definitions are added. Tabulky must already exist and is appended to,
            ' not cleared, so calling this twice with the same collection lists each name twice.
            If dbsDatabaze.TableDefs(i).Name.StartsWith("MSys") = False Then
                Tabulky.Add(dbsDatabaze.TableDefs(i).Name)
            End If

        Next

        ' Closes the database and drops the DAO references once the table names have been copied
        ' into the collection.
        dbsDatabaze.Close()
        dbsDatabaze = Nothing
        dbEngine = Nothing
    End Sub
End Class
