'testy úloh Moje_pripojeni, každý nad vlastním dočasným (na začátku prázdným) souborem databaze
Public Class Moje_pripojeni_testy
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an existing empty file, which serves as an empty database. Each test
    ''' instance gets its own file, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly JmenoDatabaze As String = Path.GetTempFileName()
    Private ReadOnly Pripojeni As New Moje_pripojeni()

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(JmenoDatabaze)
    End Sub

    'tabulka Table z datasetu, který spojení naplní dotazem z property SQL
    Private Function Dotaz(ByVal SQL As String) As DataTable
        Dim mDataSet As DataSet = Nothing
        Pripojeni.SQL = SQL
        Pripojeni.spojení(JmenoDatabaze, mDataSet)
        ' Exactly one table is expected, so a query must produce only the Table result and nothing
        ' else.
        Assert.Equal(1, mDataSet.Tables.Count)
        Return mDataSet.Tables("Table")
    End Function

    <Fact>
    Public Sub Spojeni_naplni_DataSet_sloupci_a_radky_dotazu()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Osoby (Jmeno TEXT(50), Vek INTEGER)")
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "INSERT INTO Osoby VALUES ('Jana', 30)")
        Dim Tabulka As DataTable = Dotaz("SELECT Vek, Jmeno FROM Osoby")
        ' Columns come out in the order of the SELECT list (Vek, Jmeno), not in the order of the
        ' table definition.
        Assert.Equal({"Vek", "Jmeno"}, Tabulka.Columns.Cast(Of DataColumn).Select(Function(s) s.ColumnName))
        ' The INTEGER column comes back as Long, so the expected value is 30L rather than 30.
        Assert.Equal({30L, "Jana"}, Tabulka.Rows.Cast(Of DataRow).Single().ItemArray)
    End Sub

    <Fact>
    Public Sub VlozRadek_s_hodnotami_vlozi_radek()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Osoby (Jmeno TEXT(50), Vek INTEGER)")
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Osoby", "Petr", 45)
        ' The values "Petr" and 45 land in Jmeno and Vek in column order; Vek reads back as 45L.
        Assert.Equal({"Petr", 45L}, Dotaz("SELECT Jmeno, Vek FROM Osoby").Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub VlozRadek_s_SQL_a_Update_provedou_prikaz()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Osoby (Jmeno TEXT(50), Vek INTEGER)")
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "INSERT INTO Osoby VALUES ('Jana', 30)")
        Pripojeni.Update(JmenoDatabaze, "UPDATE Osoby SET Vek = Vek + 1")
        ' The UPDATE applies to the single row: 30 + 1 gives 31L.
        Assert.Equal(31L, Dotaz("SELECT Vek FROM Osoby").Rows(0)("Vek"))
    End Sub

    <Fact>
    Public Sub Vymaz_vyprazdni_tabulku_a_necha_ji()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Osoby (Jmeno TEXT(50))")
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Osoby", "Jana")
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Osoby", "Petr")
        Pripojeni.Vymaz(JmenoDatabaze, "Osoby")
        ' The table still exists after Vymaz; a dropped table would make this SELECT throw instead
        ' of returning 0 rows.
        Assert.Equal(0, Dotaz("SELECT * FROM Osoby").Rows.Count)
    End Sub

    <Fact>
    Public Sub JmenaTabulek_vypise_vytvorene_tabulky_bez_odstranenych()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Osoby (Jmeno TEXT(50))")
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Docasna (Poznamka TEXT(50))")
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Mesta (Nazev TEXT(50))")
        Pripojeni.OdstranTabulku(JmenoDatabaze, "Docasna")
        Dim Tabulky As New Collection
        Pripojeni.JmenaTabulek(JmenoDatabaze, Tabulky)
        ' The names come back in creation order, and Docasna is absent after OdstranTabulku.
        Assert.Equal({"Osoby", "Mesta"}, Tabulky.Cast(Of String))
    End Sub

    'VlozRadek váže čísla jako čísla a ostatní hodnoty jako text
    <Fact>
    Public Sub VlozRadek_cisla_vaze_jako_cisla_ostatni_jako_text()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Hodnoty (A, B, C)")
        ' 5 is stored as integer and 2.5 as real, while True is bound as text and reads back as
        ' "True".
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Hodnoty", 5, 2.5, True)
        Assert.Equal({"integer", "real", "text", "True"},
                     Dotaz("SELECT typeof(A), typeof(B), typeof(C), C FROM Hodnoty").Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub VlozRadek_hodnoty_konci_prvnim_Nothing()
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Jedna (A INTEGER)")
        ' The value list stops at the first Nothing: 7 is inserted, 9 is ignored, and one row with
        ' A = 7 results.
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Jedna", 7, Nothing, 9)
        Assert.Equal({7L}, Dotaz("SELECT A FROM Jedna").Rows.Cast(Of DataRow).Select(Function(r) r("A")))
    End Sub

    'chybějící soubor je chyba jako u Jet, žádná nová databaze nevznikne
    <Fact>
    Public Sub Chybejici_databaze_je_chyba()
        Dim Chybejici As String = JmenoDatabaze & ".chybi"
        ' The file path does not exist, so both the SQL overload of VlozRadek and JmenaTabulek
        ' must throw.
        Assert.ThrowsAny(Of Exception)(Sub() Moje_pripojeni.VlozRadek(Chybejici, "CREATE TABLE Osoby (Jmeno TEXT(50))"))
        Assert.ThrowsAny(Of Exception)(Sub() Pripojeni.JmenaTabulek(Chybejici, New Collection))
        ' A failed open must leave no file behind.
        Assert.False(File.Exists(Chybejici))
    End Sub
End Class
