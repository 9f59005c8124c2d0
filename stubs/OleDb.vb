' Náhrada za poskytovatele Microsoft.Jet.OLEDB.4.0 (System.Data.OleDb), který mimo Windows není.
' Jen to, co volá Moje_pripojeni; skutečnou práci dělá SQLite (Mono.Data.Sqlite):
' Data Source z připojovacího řetězce je soubor databaze, existující prázdný soubor je prázdná databaze
' a chybějící soubor je chyba jako u Jet.
Imports Mono.Data.Sqlite
Imports System.Data.Common
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    'připojení k souboru databaze
    Public Class OleDbConnection
        Private vSpojeni As SqliteConnection
        Public Property ConnectionString As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            Dim retezec As New DbConnectionStringBuilder()
            retezec.ConnectionString = ConnectionString
            vSpojeni = New SqliteConnection(RetezecSQLite(retezec("Data Source")))
            vSpojeni.Open()
        End Sub

        Public Sub Close()
            vSpojeni.Close()
        End Sub

        'otevřené spojení SQLite pro příkazy
        Friend ReadOnly Property Spojeni As SqliteConnection
            Get
                Return vSpojeni
            End Get
        End Property

        'připojovací řetězec SQLite k existujícímu souboru (užívá ho i náhrada DAO)
        Friend Shared Function RetezecSQLite(ByVal JmenoDatabaze As String) As String
            Dim retezec As New SqliteConnectionStringBuilder()
            retezec.DataSource = JmenoDatabaze
            retezec.FailIfMissing = True
            Return retezec.ToString()
        End Function
    End Class

    'parametry příkazu; dosazují se za ? v pořadí, v jakém byly přidány
    Public Class OleDbParameterCollection
        Friend ReadOnly Hodnoty As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Hodnoty.Add(value)
        End Sub
    End Class

    'příkaz SQL nad připojením
    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using prikaz As SqliteCommand = PrikazSQLite()
                Return prikaz.ExecuteNonQuery()
            End Using
        End Function

        'příkaz pro SQLite: Jet maže "DELETE T.* FROM T", SQLite "DELETE FROM T"; jiné SQL zůstává
        Friend Function PrikazSQLite() As SqliteCommand
            Dim vSQL As String = Regex.Replace(CommandText, "^\s*DELETE\s+\S+\.\*\s+FROM\s", "DELETE FROM ", RegexOptions.IgnoreCase)
            Dim prikaz As New SqliteCommand(vSQL, Connection.Spojeni)
            For Each hodnota As Object In Parameters.Hodnoty
                prikaz.Parameters.Add(New SqliteParameter() With {.Value = hodnota})
            Next
            Return prikaz
        End Function
    End Class

    'naplnění datasetu výsledkem dotazu (jedna tabulka jménem Table)
    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using prikaz As SqliteCommand = SelectCommand.PrikazSQLite(), adapter As New SqliteDataAdapter(prikaz)
                Return adapter.Fill(dataSet)
            End Using
        End Function
    End Class
End Namespace
