Imports Xunit

''' <summary>
''' One test a job of Epostrelay, each through the forms as the program joins them.
''' </summary>
Public Class JobsTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this Reset runs before every test. It empties
    ''' the queue and archive tables, the MB tables and the Maildir, and drops the archive window's
    ''' default instance, so no test sees another's rows, mail or window.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub StartListsTheQueueByRegdatum()
        ' The rows are inserted in the opposite order to the one expected, so the grid can only
        ' pass by sorting, not by keeping insertion order.
        Queue("inkommandeepost", "2", "Webb", "2026-12-15 10:00", "shop@mail.example", "kund@mail.example", "Senare", "b")
        Queue("inkommandeepost", "1", "Webb", "2026-12-15 09:00", "shop@mail.example", "kund@mail.example", "Tidigare", "a")
        Using start As New Epostrelaystart()
            start.Show()
            Dim view As DataView = start.DataGridView1.DataSource
            Assert.Equal({"Tidigare", "Senare"}, view.Cast(Of DataRowView).Select(Function(r) r("epostsubject")))
            ' Today is turned into text with the current culture's date format, the same
            ' conversion the label needs for the prefix to match.
            Assert.StartsWith("Antal epost sedan " & Today, start.startade.Text)
            Assert.Equal("0", start.Antalepost.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StartaBevakningenStartsAndStopsTheTimer()
        Using start As New Epostrelaystart()
            start.Show()
            ' The first click starts polling every 30000 ms (30 s) and relabels the button; the
            ' second click below stops the timer and restores the label.
            start.Button1.PerformClick()
            Assert.Equal("Timer started", start.Button1.Text)
            Assert.True(start.Timer1.Enabled)
            Assert.Equal(30000, start.Timer1.Interval)
            start.Button1.PerformClick()
            Assert.Equal("Starta bevakningen", start.Button1.Text)
            Assert.False(start.Timer1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TickRelaysArchivesAndEmptiesTheQueue()
        ' Only the order mail's subject is expected to change: "Order " plus the number after
        ' "WEBB " gives "Order 000000000012345". The password mail keeps its subject although its
        ' sender also carries a number.
        Queue("inkommandeepost", "1", "Webb", "2026-12-15 09:00", "shop@mail.example", "kund@mail.example", "Kvitto", "It§s paid")
        Queue("inkommandeepost", "2", "WEBB 000000000012345", "2026-12-15 09:01", "info@shop.example", "kund@mail.example", "Order ", "Din order")
        Queue("inkommandeepost", "3", "WEBB 000000000012346", "2026-12-15 09:02", "info@shop.example", "kund@mail.example", "Lösenords fråga", "Ditt lösenord")
        Using start As New Epostrelaystart()
            start.Show()
            ' A Timer has no PerformClick, so OnTick is invoked directly. One whole relay pass
            ' then runs synchronously before the asserts.
            Raise(start.Timer1, "OnTick", EventArgs.Empty)
            Dim subjects = Mails().Select(Function(m) Header(m, "Subject")).ToArray()
            ' Maildir file order is not fixed, so the subjects are sorted before comparing.
            Assert.Equal({"Kvitto", "Lösenords fråga", "Order 000000000012345"}, subjects.OrderBy(Function(s) s))
            Assert.All(Mails().Where(Function(m) Header(m, "From").Contains("info@shop.example")), Sub(m) Assert.Contains("Exempel Webbshop", Header(m, "From")))
            ' The sent body is expected to read "It's paid", while the check below shows that the
            ' archive keeps the queued text "It§s paid" unchanged.
            Assert.Contains(Mails(), Function(m) Header(m, "Subject") = "Kvitto" And m.Contains("It's paid"))
            ' After one tick, every queued row is in epostarkiv, the queue table is empty and the
            ' grid has been reloaded with no rows.
            Assert.Equal(3, Rows("Emailrelay", "SELECT * FROM epostarkiv").Rows.Count)
            Assert.Equal(1, Rows("Emailrelay", "SELECT * FROM epostarkiv WHERE epostbody = ?", "It§s paid").Rows.Count)
            Assert.Equal(0, Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Count)
            Assert.Equal(0, CType(start.DataGridView1.DataSource, DataView).Table.Rows.Count)
            Assert.Equal("3", start.Antalepost.Text)
            Assert.Equal("Väntar", start.VantaL.Text)
            Assert.NotEqual("", start.lblDateTime.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MbMailGetsTheCustomersPriceFile()
        ' Worked example for the expected row: prisfaktor 0 is written as 1. 100.4 rounds to 100,
        ' and 90.5 rounds half up to 91. Customer 485550's 10% off list 3 (80) gives 72. Customer
        ' 485551 has no discount row.
        Customer("485550", 3)
        Customer("485551", 3)
        Product("P1", "Torv", 0, "TA", 100.4, 90.5, 80)
        Discount("485550", "TA", Nothing, 3, 10, Nothing)
        ' The third mail rewrites the first one's price file, which a sent mail must not hold open.
        Queue("inkommandeepost", "1", "MB- TA 485550", "2026-12-15 09:00", "mb@mail.example", "kund@mail.example", "Prislista", "Se bifogad fil")
        Queue("inkommandeepost", "2", "MB- TA 485551", "2026-12-15 09:01", "mb@mail.example", "kund@mail.example", "Prislista", "Se bifogad fil")
        Queue("inkommandeepost", "3", "MB- TA 485550", "2026-12-15 09:02", "mb@mail.example", "kund@mail.example", "Prislista", "Se bifogad fil")
        Using start As New Epostrelaystart()
            start.Show()
            Raise(start.Timer1, "OnTick", EventArgs.Empty)
        End Using
        ' Three mails prove that rewriting TA485550.csv for the third mail did not fail on a file
        ' the first send still held.
        Assert.Equal(3, Mails().Length)
        Dim mail As String = Mails().First(Function(m) m.Contains("filename=TA485550.csv"))
        ' The attachment's base64 text is the part after its filename line and the blank line that
        ' ends its part headers.
        Dim attached As String = Text.RegularExpressions.Regex.Match(mail, "filename=TA485550\.csv\r?\n\r?\n([A-Za-z0-9+/=\r\n]+)").Groups(1).Value
        ' The BOM (U+FEFF) and the outer line breaks are trimmed, then the text is split on CRLF,
        ' so any other line ending would fail the compare.
        Dim lines As String() = Text.Encoding.UTF8.GetString(Convert.FromBase64String(attached)).Trim(ChrW(&HFEFF), vbCr, vbLf).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal({"Produktnr;Produktnamn;Prisfaktor;Enhet;CirkaPris;ButiksPris;Ertpris", "P1;Torv;1;st;100;91;72"}, lines)
        Assert.Equal(0, Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Count)
    End Sub

    <Fact>
    Public Sub VersionLabelSendsTheTestMail()
        Using start As New Epostrelaystart()
            start.Show()
            ' A Label has no PerformClick, so the click is raised through OnClick. Single then
            ' requires exactly one stored mail.
            Raise(start.Label1, "OnClick", EventArgs.Empty)
        End Using
        Dim mail As String = Mails().Single()
        Assert.Equal("relay.sender@mail.example", Header(mail, "From"))
        Assert.Equal("relay.admin@mail.example", Header(mail, "To"))
        Assert.Equal("Test subject", Header(mail, "Subject"))
    End Sub

    <Fact>
    Public Sub OverforaFranTillfArchivesAllAndQueuesAgain57375To57376()
        For Each fromsystem In {"MB- TA 57374", "MB- TA 57375", "MB- TA 57376"}
            ' Right(fromsystem, 1) gives each row a distinct two-character stamp: 14, 15 and 16.
            Queue("inkommandeeposttillf", "1" & Right(fromsystem, 1), fromsystem, "2026-12-15 09:00", "mb@mail.example", "kund@mail.example", "Prislista", "Se bifogad")
        Next
        Using start As New Epostrelaystart()
            start.Show()
            ' The menu item archives all three rows but puts back only the 57375 and 57376 rows
            ' into inkommandeepost.
            start.ÖverföraFrånTillfToolStripMenuItem.PerformClick()
            Assert.Equal(3, Rows("Emailrelay", "SELECT * FROM epostarkiv").Rows.Count)
            Dim queued = Rows("Emailrelay", "SELECT * FROM inkommandeepost ORDER BY fromsystem").Rows.Cast(Of DataRow)
            Assert.Equal({"MB- TA 57375", "MB- TA 57376"}, queued.Select(Function(r) r("fromsystem")))
            ' Requeued rows must get a stamp of three or more characters, so none keeps its
            ' original two-character stamp.
            Assert.DoesNotContain(queued, Function(r) r("Mytimestamp").ToString().Length < 3)
            Assert.Equal(2, CType(start.DataGridView1.DataSource, DataView).Table.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ArchiveWindowListsBetweenTheDates()
        ' CStr writes both dates in the current culture's format, the same text that the archive
        ' window's date boxes parse.
        Queue("epostarkiv", "1", "Webb", CStr(Now()), "shop@mail.example", "kund@mail.example", "I dag", "a")
        Queue("epostarkiv", "2", "Webb", CStr(#1/1/2025 10:00:00 AM#), "shop@mail.example", "kund@mail.example", "Förra året", "b")
        Using start As New Epostrelaystart()
            start.Show()
            start.TillEpostarkivetToolStripMenuItem.PerformClick()
            Dim archive As Epostarkivf = My.Forms.Epostarkivf
            Dim subjects = Function() CType(archive.DataGridView1.DataSource, DataView).Table.Rows.Cast(Of DataRow).Select(Function(r) r("epostsubject")).ToArray()
            Assert.True(archive.Visible)
            ' On opening, the window lists only today's row.
            Assert.Equal({"I dag"}, subjects())
            ' With From and Tom both on 1/1/2025, the 10:00 row is still listed, so the Tom date
            ' covers that whole day.
            archive.FromTB.Text = CStr(#1/1/2025#)
            archive.TomTB.Text = CStr(#1/1/2025#)
            archive.Uppdat.PerformClick()
            Assert.Equal({"Förra året"}, subjects())
            Assert.Equal("Antal poster " & archive.DataGridView1.RowCount, archive.AntPostL.Text)
            ' An empty From box sets no lower bound, so both rows appear up to today.
            archive.FromTB.Text = ""
            archive.TomTB.Text = CStr(Today)
            archive.Uppdat.PerformClick()
            Assert.Equal({"I dag", "Förra året"}, subjects())
            archive.AvslutaK.PerformClick()
            Assert.False(archive.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ClickedArchiveRowIsQueuedAgainOnOkOnly()
        Queue("epostarkiv", "1", "Webb", CStr(Now()), "shop@mail.example", "kund@mail.example", "Kvitto", "It§s paid")
        Using start As New Epostrelaystart()
            start.Show()
            start.TillEpostarkivetToolStripMenuItem.PerformClick()
            Dim archive As Epostarkivf = My.Forms.Epostarkivf
            archive.DataGridView1.CurrentCell = archive.DataGridView1.Rows(0).Cells(1)
            ' Answer starts a polling timer before the click, because the modal "Kontrollfråga"
            ' box blocks the raised event until a button is pressed. The timer ticks in the box's
            ' own message loop.
            Answer("Cancel")
            Raise(archive.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(1, 0))
            Assert.Equal(0, Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Count)
            Answer("OK")
            Raise(archive.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(1, 0))
            Dim queued As DataRow = Rows("Emailrelay", "SELECT * FROM inkommandeepost").Rows.Cast(Of DataRow).Single()
            ' The requeued row gets a new stamp, while the other five fields are copied unchanged,
            ' including the original body text.
            Assert.NotEqual("1", queued("Mytimestamp"))
            Assert.Equal({"Webb", "shop@mail.example", "kund@mail.example", "Kvitto", "It§s paid"}, {queued("fromsystem"), queued("epostfrom"), queued("eposttill"), queued("epostsubject"), queued("epostbody")})
            archive.AvslutaK.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub MenuTorvafenEpostOpensItsWindow()
        Using start As New Epostrelaystart()
            start.Show()
            start.TorvafenEpostToolStripMenuItem.PerformClick()
            Assert.True(My.Forms.TorvafenEpost.Visible)
            ' The default instance is closed so that the open window does not carry over into
            ' later tests that share My.Forms.
            My.Forms.TorvafenEpost.Close()
        End Using
    End Sub

    <Fact>
    Public Sub MinimizeMinimizesTheMainWindow()
        Using start As New Epostrelaystart()
            start.Show()
            ' On the main window, AvslutaK minimizes rather than closes.
            start.AvslutaK.PerformClick()
            ' WindowState changes only once the window manager's messages are pumped, so the loop
            ' waits up to 5 s.
            Pump(Function() start.WindowState = FormWindowState.Minimized)
            Assert.Equal(FormWindowState.Minimized, start.WindowState)
        End Using
    End Sub
End Class
