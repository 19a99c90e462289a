Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

' The forms share one database, one Maildir and the default form instances.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' access to the databases (through the program's DSN), to the mail that the SMTP
''' stand-in stores in EPOSTRELAY_MAILDIR, and to the events that have no PerformClick.
''' </summary>
Module TestSupport

    Public Function Rows(ByVal database As String, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Using conn As New OdbcConnection("DSN=VadminODBC;Database=" & database & ";Uid=v2000;Pwd=<db-password>")
            Dim cmd As New OdbcCommand(sql, conn)
            For Each value In values
                cmd.Parameters.AddWithValue("?", If(value, DBNull.Value))
            Next
            Dim table As New DataTable()
            conn.Open()
            table.Load(cmd.ExecuteReader())
            Return table
        End Using
    End Function

    Public Sub Queue(ByVal table As String, ByVal stamp As String, ByVal fromsystem As String, ByVal regdatum As String, ByVal epostfrom As String, ByVal eposttill As String, ByVal subject As String, ByVal body As String)
        Rows("Emailrelay", "INSERT INTO " & table & " (Mytimestamp, fromsystem, Regdatum, epostfrom, eposttill, epostsubject, epostbody) VALUES (?, ?, ?, ?, ?, ?, ?)", stamp, fromsystem, regdatum, epostfrom, eposttill, subject, body)
    End Sub

    Public Sub Customer(ByVal kundnummer As String, ByVal grundnominering As Integer)
        Rows("MB", "INSERT INTO kundreg VALUES ('MB', ?, 'Kund AB', ?)", kundnummer, grundnominering)
    End Sub

    Public Sub Product(ByVal prodnummer As String, ByVal prodnamn As String, ByVal prisfaktor As Double, ByVal produktgrupp As String, ByVal utpris1 As Double, ByVal utpris2 As Double, ByVal utpris3 As Double)
        Rows("MB", "INSERT INTO Produktreg (ClientID, Prodnummer, Prodnamn, prisfaktor, enhet, produktgrupp, utpris1, utpris2, utpris3) VALUES ('MB', ?, ?, ?, 'st', ?, ?, ?, ?)", prodnummer, prodnamn, prisfaktor, produktgrupp, utpris1, utpris2, utpris3)
    End Sub

    Public Sub Discount(ByVal rabattmallnr As String, ByVal produktgrupp As String, ByVal produktnummer As String, ByVal prislista As Integer, ByVal rabatt As Double, ByVal fastpris As Object)
        Rows("MB", "INSERT INTO rabattmall (ClientID, rabattmallnr, produktgrupp, produktnummer, prislista, rabatt, fastpris) VALUES ('MB', ?, ?, ?, ?, ?, ?)", rabattmallnr, produktgrupp, produktnummer, prislista, rabatt, fastpris)
    End Sub

    ''' <summary>Empties every table, the Maildir and the archive window's default instance.</summary>
    Public Sub Reset()
        For Each table In {"inkommandeepost", "inkommandeeposttillf", "inkommandeepostbu2", "epostarkiv"}
            Rows("Emailrelay", "DELETE FROM " & table)
        Next
        For Each table In {"kundreg", "Produktreg", "rabattmall"}
            Rows("MB", "DELETE FROM " & table)
        Next
        For Each file In Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("EPOSTRELAY_MAILDIR"), "new"))
            System.IO.File.Delete(file)
        Next
        My.Forms.Epostarkivf = Nothing
    End Sub

    Public Function Mails() As String()
        Return Directory.GetFiles(Path.Combine(Environment.GetEnvironmentVariable("EPOSTRELAY_MAILDIR"), "new")).Select(Function(file) System.IO.File.ReadAllText(file)).ToArray()
    End Function

    ''' <summary>A header of a stored mail, with its UTF-8 quoted-printable words (as Mono writes them) decoded.</summary>
    Public Function Header(ByVal mail As String, ByVal name As String) As String
        Dim value As String = Regex.Match(mail, "^" & name & ": (.*(\r?\n[ \t].*)*)", RegexOptions.Multiline).Groups(1).Value
        value = Regex.Replace(value, "\r?\n[ \t]", "")
        Return Regex.Replace(value, "=\?utf-8\?Q\?(.*?)\?=", Function(word) Text.Encoding.UTF8.GetString(Regex.Replace(word.Groups(1).Value, "=([0-9A-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16))).Select(Function(c) CByte(AscW(c))).ToArray()), RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Calls a control's protected On... method, as the control does when it is used.</summary>
    Public Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
    End Sub

    ''' <summary>Lets the window manager's answers arrive, for at most 5 s, until done is true.</summary>
    Public Sub Pump(ByVal done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(5)
        Do Until done() Or Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Presses a button of the question "Kontrollfråga" once it is shown.</summary>
    Public Sub Answer(ByVal button As String)
        Dim poll As New Timer With {.Interval = 100}
        AddHandler poll.Tick, Sub()
                                  For Each box As Form In Application.OpenForms
                                      If box.Text = "Kontrollfråga" Then
                                          poll.Stop()
                                          box.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                                          Exit For
                                      End If
                                  Next
                              End Sub
        poll.Start()
    End Sub
End Module
