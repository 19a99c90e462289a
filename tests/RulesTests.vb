Imports System.IO
Imports Xunit

''' <summary>
''' The rules that relaying and the price files rest on.
''' </summary>
Public Class RulesTests

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub TickDropsShortAddressesAndKeepsAFailedSendAsTry()
        ' The first row, whose from address is the shortest here, is neither sent nor archived,
        ' and it leaves the queue.
        Queue("inkommandeepost", "1", "Webb", "2026-12-15 09:00", "a@mail.example", "kund@mail.example", "Kort", "x")
        ' Without a space after "MB-", the send fails. The row is archived once and stays queued
        ' with Klart set to "Try".
        Queue("inkommandeepost", "2", "MB-UTANMELLANSLAG", "2026-12-15 09:01", "mb@mail.example", "kund@mail.example", "Fel", "y")
        Using start As New Epostrelaystart()
            start.Show()
            Raise(start.Timer1, "OnTick", EventArgs.Empty)
            Assert.Empty(Mails())
            Assert.Equal({"Fel"}, Rows("Emailrelay", "SELECT epostsubject FROM epostarkiv").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
            Dim kept As DataRow = Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Cast(Of DataRow).Single()
            Assert.Equal({"2", "Try"}, {kept("Mytimestamp"), kept("Klart")})
            ' A second tick neither archives the kept row again nor removes it.
            Raise(start.Timer1, "OnTick", EventArgs.Empty)
            Assert.Equal(1, Rows("Emailrelay", "SELECT * FROM epostarkiv").Rows.Count)
            Assert.Equal(1, Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Count)
            ' With the database unreachable (the program's account locked), the tick ends at once.
            Using root As New System.Data.Odbc.OdbcConnection("DSN=VadminODBC;Uid=root")
                root.Open()
                Dim account As New System.Data.Odbc.OdbcCommand("ALTER USER v2000@localhost ACCOUNT LOCK", root)
                account.ExecuteNonQuery()
                ' Finally unlocks the account even if the tick throws, since every later test
                ' connects as v2000.
                Try
                    Raise(start.Timer1, "OnTick", EventArgs.Empty)
                Finally
                    account.CommandText = "ALTER USER v2000@localhost ACCOUNT UNLOCK"
                    account.ExecuteNonQuery()
                End Try
            End Using
            ' With the account locked, the tick changed nothing and the row is still queued.
            Assert.Equal(1, Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CustomerPriceIsTheLowestOfItsListDiscountsAndFixedPrice()
        ' Worked numbers for the expected file: P1 is 80 less 10% on list 3, giving 72. P2 keeps
        ' the list-1 price of 120, under 190 less 10%. P3 takes its fixed price of 45. P4 is 40
        ' less 50%, giving 20.
        Customer("K1", 1)
        Product("P1", "Gruppens", 1, "TA", 100, 90, 80)
        Product("P2", "Grundlistans", 1, "TA", 120, 150, 190)
        Product("P3", "Fastpris", 1, "TA", 60, 50, 55)
        Product("P4", "Produktens", 1, "TB", 40, 30, 20)
        Discount("K1", "TA", Nothing, 3, 10, Nothing)
        Discount("K1", Nothing, "P3", 1, 10, 45)
        Discount("K1", Nothing, "P4", 1, 50, Nothing)
        Using start As New Epostrelaystart()
            start.Show()
            ' The customer is fetched before the file is built, and the file name joins the first
            ' argument with the customer number.
            start.hamptakund("K1")
            start.skapaprisfil("ALLT", "K1")
        End Using
        Assert.Equal({"P1;Gruppens;1;st;100;90;72", "P2;Grundlistans;1;st;120;150;120", "P3;Fastpris;1;st;60;50;45", "P4;Produktens;1;st;40;30;20"},
                     File.ReadAllLines("C:/Prisfiler/ALLTK1.csv").Skip(1))
    End Sub

    <Fact>
    Public Sub PricesRoundHalvesUpToUnitsAndDownToTenths()
        Dim start As New Epostrelaystart()
        ' avrund rounds 12.5 up to 13 and 12.49 down to 12. avrund10 gives 2.2 for 2.25 and 2.3
        ' for 2.26.
        Assert.Equal({13.0, 12.0, 2.2, 2.3}, {start.avrund(12.5), start.avrund(12.49), start.avrund10(2.25), start.avrund10(2.26)})
    End Sub
End Class
