' Náhrada za knihovnu DAO (COM, mimo Windows není), jen to, co volá Moje_pripojeni.JmenaTabulek.
' Seznam tabulek čte přes SQLite (Mono.Data.Sqlite) ze stejného souboru, s jakým pracuje náhrada OleDb.
Imports Mono.Data.Sqlite

Namespace Global.DAO

    'databazový stroj, otevírá soubory databazí
    Public Class DBEngine
        Public Function OpenDatabase(ByVal Name As String) As Database
            Return New Database(Name)
        End Function
    End Class

    'otevřená databaze se seznamem svých tabulek
    Public Class Database
        Private vSpojeni As SqliteConnection
        Public ReadOnly Property TableDefs As New List(Of TableDef)

        Friend Sub New(ByVal Name As String)
            vSpojeni = New SqliteConnection(Global.System.Data.OleDb.OleDbConnection.RetezecSQLite(Name))
            vSpojeni.Open()
            'vlastní tabulky SQLite (sqlite_*) nejsou tabulky uživatele
            Using prikaz As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\'", vSpojeni),
                  ctenar As SqliteDataReader = prikaz.ExecuteReader()
                While ctenar.Read()
                    TableDefs.Add(New TableDef With {.Name = ctenar.GetString(0)})
                End While
            End Using
        End Sub

        Public Sub Close()
            vSpojeni.Close()
        End Sub
    End Class

    'popis jedné tabulky
    Public Class TableDef
        Public Property Name As String
    End Class
End Namespace
