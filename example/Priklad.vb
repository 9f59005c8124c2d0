'ukázka práce s databazí přes Moje_pripojeni; argument je cesta k souboru databaze
Module Priklad
    Sub Main(ByVal Argumenty() As String)
        ' Argumenty(0) must name an existing database file: with no argument this line throws, and
        ' a missing file raises an error instead of creating a new database.
        Dim JmenoDatabaze As String = Argumenty(0)
        Dim Pripojeni As New Moje_pripojeni()

        ' The tables are created before any inserts. Osoby is never dropped, so a second run on
        ' the same file fails here because the table already exists.
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Osoby (Jmeno TEXT(50), Vek INTEGER)")
        Pripojeni.VytvorTabulku(JmenoDatabaze, "CREATE TABLE Docasna (Poznamka TEXT(50))")
        Console.WriteLine("VytvorTabulku: Osoby, Docasna")
        ' The shared overload takes a table name and values, which are bound to the table's
        ' columns in declaration order.
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Osoby", "Jana", 30)
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Osoby", "Petr", 45)
        Moje_pripojeni.VlozRadek(JmenoDatabaze, "Docasna", "jen na chvíli")
        Console.WriteLine("VlozRadek: Jana 30, Petr 45 do Osoby; jeden řádek do Docasna")
        ' Jana's age goes from 30 to 31, which the listing below shows.
        Pripojeni.Update(JmenoDatabaze, "UPDATE Osoby SET Vek = Vek + 1 WHERE Jmeno = 'Jana'")
        Console.WriteLine("Update: Janě přibyl rok")

        Pripojeni.SQL = "SELECT Jmeno, Vek FROM Osoby ORDER BY Jmeno"
        ' Dotaz runs whatever query is currently in the SQL property, so SQL must be set first.
        ' ORDER BY Jmeno lists Jana 31 before Petr 45.
        For Each Radek As DataRow In Dotaz(Pripojeni, JmenoDatabaze).Rows
            Console.WriteLine("spojení: " & Radek("Jmeno") & " " & Radek("Vek"))
        Next
        VypisTabulky(Pripojeni, JmenoDatabaze)

        ' Vymaz removes the rows but keeps the table. The count query below therefore still
        ' succeeds and prints 0, until OdstranTabulku drops the table.
        Pripojeni.Vymaz(JmenoDatabaze, "Docasna")
        Pripojeni.SQL = "SELECT * FROM Docasna"
        Console.WriteLine("Vymaz: v Docasna zůstalo řádků " & Dotaz(Pripojeni, JmenoDatabaze).Rows.Count)
        Pripojeni.OdstranTabulku(JmenoDatabaze, "Docasna")
        Console.WriteLine("OdstranTabulku: Docasna")
        ' After the drop, this second listing shows only Osoby.
        VypisTabulky(Pripojeni, JmenoDatabaze)
    End Sub

    'výsledek dotazu z property SQL
    Private Function Dotaz(ByVal Pripojeni As Moje_pripojeni, ByVal JmenoDatabaze As String) As DataTable
        Dim mDataSet As DataSet = Nothing
        ' mDataSet starts as Nothing and is only usable because spojení hands back a filled
        ' DataSet through this argument, with the query result in the table named Table.
        Pripojeni.spojení(JmenoDatabaze, mDataSet)
        Return mDataSet.Tables("Table")
    End Function

    Private Sub VypisTabulky(ByVal Pripojeni As Moje_pripojeni, ByVal JmenoDatabaze As String)
        Dim Tabulky As New Collection
        Pripojeni.JmenaTabulek(JmenoDatabaze, Tabulky)
        For Each Tabulka As String In Tabulky
            Console.WriteLine("JmenaTabulek: " & Tabulka)
        Next
    End Sub
End Module
