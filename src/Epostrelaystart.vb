' Relays queued e-mail rows from an ODBC table through SMTP and shows the queue in a grid. Once
' monitoring is started, a timer fires every 30 seconds and calls getpost. getpost takes each
' unhandled row in regdatum order and marks it 'Try'. It then sends the mail, archives a copy and
' marks the row 'Klart', unless sending threw; afterwards it deletes every 'Klart' row and
' refreshes the grid. The current row lives in class fields (epostfrom, eposttill, fromsystem,
' ordnr and others), which skickaepost, sparatillarkiv, infogairelay and infogabu2 read instead of
' taking parameters, so these fields must be loaded before those calls. For an fromsystem value
' starting "MB-", skickaepost builds a per-customer CSV price list, using hamptakund, then
' skapaprisfil, then getkundpris in that order, and attaches it.
Option Explicit On

Imports System.Threading
Imports System.Data
Imports System.Net
Imports System.Net.Mail
Imports System.data.odbc
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class Epostrelaystart
    ''' <summary>
    ''' Current product row, written by skapaprisfil for each product; getkundpris reads putpris1..7
    ''' and pproduktgrupp from here rather than from parameters, so they must be set before it is
    ''' called.
    ''' </summary>
    Private pprodnr As String
    Private pprodnamn As String
    Private pprisfaktor As Double
    Private pantal As Double
    Private penhet As String
    Private pantiforpack As String
    Private pejrabatt As Double
    Private pnyhet As Double
    Private perbjudande As Double
    Private pproduktgrupp As String
    Private putpris1 As Double
    Private putpris2 As Double
    Private putpris3 As Double
    Private putpris4 As Double
    Private putpris5 As Double
    Private putpris6 As Double
    Private putpris7 As Double
    ''' <summary>
    ''' Customer fields filled by hamptakund; when a lookup finds no row they keep the previous
    ''' customer's values.
    ''' </summary>
    Private kkundnr As String
    Private kkundnamn As String
    ''' <summary>
    ''' Selects which utpris column getkundpris uses as the base price; 1 to 7 pick utpris1 to
    ''' utpris7, and any other value (0 when the column is null) leaves the utpris2/utpris1 default.
    ''' </summary>
    Private kgrundnom As Integer
    ''' <summary>
    ''' Key (group followed by customer number) of the last price file written, so that consecutive
    ''' mails for the same key reuse the file instead of rebuilding it.
    ''' </summary>
    Private senastprisfil As String = ""
    ''' <summary>
    ''' Recipient plus subject of the previous row and how many rows in a row repeated it; reset to
    ''' 0 when the pair changes.
    ''' </summary>
    Private jamfor As String
    Private jamforantal As Integer
    ''' <summary>
    ''' Set to "GickEj" by skickaepost when sending throws; getpost clears it per row and skips
    ''' markeraklart when it is set.
    ''' </summary>
    Private skickadestatus As String = ""
    Private sokvag As String
    Private odbcsourcer As String
    Private databasnamn As String
    Private odbclosen As String

    ''' <summary>
    ''' Shared by CreateDataSet; because every call fills the same ds, fornya clears the table first
    ''' so rows are not appended twice.
    ''' </summary>
    Private objConn As New OdbcConnection()
    Private objCmd As New OdbcCommand()
    Private dtAdapter As New OdbcDataAdapter()             ' Get All Table Rows
    Private ds As New DataSet()
    Private SMTPservernamn As String
    Private SMTPUser As String
    Private SMTPPassW As String
    ''' <summary>
    ''' Last 15 characters of fromsystem, appended by skickaepost to the subject for one sender.
    ''' </summary>
    Private ordnr As String
    ''' <summary>
    ''' Last value handed out by gettimestamp, used to keep successive timestamps strictly
    ''' increasing.
    ''' </summary>
    Private timedummy As String
    Private mytimestamp As String
    Private fromsystem As String
    Private regdatum As String
    Private epostfrom As String
    Private eposttill As String
    Private epostsubject As String
    Private myTStamp As String
    Private epostbody As String
    ''' <summary>
    ''' Rows processed since the form loaded, shown in Antalepost; getpost and hand_Click both add
    ''' to it.
    ''' </summary>
    Private nr As Integer

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    Private Sub MenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub
    ''' <summary>
    ''' Command ID of the system-menu Close item and EnableMenuItem flags; since MF_BYCOMMAND is 0,
    ''' passing MF_GRAYED alone means "by command, greyed".
    ''' </summary>
    Private Const SC_CLOSE As Integer = &HF060
    Private Const MF_BYCOMMAND As Integer = &H0
    Private Const MF_GRAYED As Integer = &H1
    Private Const MF_ENABLED As Integer = &H0

    ''' <summary>
    ''' With revert False this returns the window menu handle so its items can be changed.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
       SetLastError:=True)> _
Private Shared Function GetSystemMenu( _
   ByVal hwnd As Integer, _
   ByVal revert As Integer) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
       SetLastError:=True)> _
    Private Shared Function EnableMenuItem( _
   ByVal menu As Integer, _
   ByVal ideEnableItem As Integer, _
   ByVal enable As Integer) As Integer
    End Function
    ''' <summary>
    ''' Greys out Close in the window's system menu, which also disables the title-bar close button.
    ''' EnableMenuItem returns the previous state, MF_ENABLED or MF_GRAYED, and -1 when the item is
    ''' missing.
    ''' </summary>
    Public Shared Sub Disable(ByVal form As Form)
        Dim result As Integer

        result = EnableMenuItem(GetSystemMenu _
           (form.Handle.ToInt32, False), SC_CLOSE, MF_GRAYED)
        ' Any return value other than the three listed falls through without action.
        Select Case result
            Case MF_ENABLED, MF_GRAYED
                ' success
            Case -1
                Throw New Exception _
                   ("The Close menu item does not exist.")
        End Select
    End Sub

    ''' <summary>
    ''' Sets the connection and SMTP fields, centres the form, disables Close and binds the grid;
    ''' monitoring only starts from Button1.
    ''' </summary>
    Private Sub Epostrelaystart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        databasnamn = "Emailrelay"
        odbcsourcer = "VadminODBC"
        ' Most connection strings in the class are built from these three fields; skapaprisfil,
        ' getkundpris and hamptakund use Database=MB instead.
        odbclosen = "<db-password>"

        SMTPservernamn = My.Settings.SMTPservernamn
        SMTPUser = "relay.sender@mail.example"
        SMTPPassW = "<smtp-password>"
        Dim workingArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        sokvag = System.AppDomain.CurrentDomain.BaseDirectory
        ' Centres on the primary working area, e.g. height 1040 and form height 400 give Top = 520
        ' - 200 = 320; the Double result is converted to Integer on assignment.
        Me.Top = ((workingArea.Height) / 2) - (Me.Height / 2)
        Me.Left = ((workingArea.Width) / 2) - (Me.Width / 2)

        Disable(Me)

        ' Must follow the field setup above, since CreateDataSet builds its connection string from
        ' them.
        DataGridView1.DataSource = CreateDataSet().Tables(0).DefaultView


        With DataGridView1.ColumnHeadersDefaultCellStyle
            .BackColor = Color.Gray
            .ForeColor = Color.White
            .Font = New Font(DataGridView1.Font, FontStyle.Bold)
        End With


        ' Assumes the query returns at least two columns; column 0 is shrunk to its minimum width.
        DataGridView1.Columns(0).Width = DataGridView1.Columns(0).MinimumWidth
        DataGridView1.Columns(1).Width = 150

        startade.Text = "Antal epost sedan " & Today & "  " & Now().ToLongTimeString
        Antalepost.Text = 0


    End Sub
    ''' <summary>
    ''' Fills the shared ds with the whole inkommandeepost table in regdatum order and returns it;
    ''' Fill opens and closes the connection itself. Tables(0) is that result.
    ''' </summary>
    Public Function CreateDataSet() As DataSet

        Dim strConnString As String

        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        Dim strSQL As String = "SELECT * FROM inkommandeepost  order by regdatum"

        objConn.ConnectionString = strConnString
        With objCmd
            .Connection = objConn
            .CommandText = strSQL
            .CommandType = CommandType.Text
        End With
        dtAdapter.SelectCommand = objCmd

        dtAdapter.Fill(ds)
        Return ds

    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The button caption is the on/off state: "Starta bevakningen" means stopped, so a click
        ' starts the 30-second timer and resets the counter label.
        If Button1.Text = "Starta bevakningen" Then
            Button1.Text = "Timer started"
            startade.Text = "Antal epost sedan " & Today & "  " & Now().ToLongTimeString
            Antalepost.Text = 0
            Timer1.Interval = 30000
            Timer1.Start()
        Else
            Button1.Text = "Starta bevakningen"
            Timer1.Stop()

        End If

    End Sub
    ''' <summary>
    ''' Sends one mail and returns "OK" even when sending fails; failure is reported only through
    ''' skickadestatus. The parameters shadow the fields of the same names, so the subject change
    ''' below does not reach the archived copy written by sparatillarkiv.
    ''' </summary>
    Public Function skickaepost(ByVal epostfran As String, ByVal eposttill As String, ByVal epostsubject As String, ByVal epostbody As String)
        skickaepost = "OK"
        Dim grupp As String = ""
        Dim knr As String = ""
        Dim menytext As String = ""
        Dim SmtpMail As New SmtpClient
        Dim ToDo As New MailMessage
        Try
            SmtpMail.Credentials = New System.Net.NetworkCredential(SMTPUser, SMTPPassW)
            SmtpMail.EnableSsl = True
            SmtpMail.Host = SMTPservernamn

            ' For this sender a display name is added and the order number is appended to the
            ' subject, except for the password-question subject.
            If (epostfran = "info@shop.example") Then
                ToDo.From = New MailAddress(epostfran, "Exempel Webbshop")
                If epostsubject <> "Lösenords fråga" Then
                    epostsubject = epostsubject & ordnr

                End If
            Else

                ToDo.From = New MailAddress(epostfran)
            End If

            ' Parses fromsystem as "MB-", one more character, then "<group> <customer>": for "MB-
            ' AB 123" (length 10), Right(6) gives "AB 123", the space is at 3, so grupp = "AB" and
            ' knr = Right(6 - 3) = "123". With no space, Left gets length -1, throws and the mail
            ' counts as failed.
            If Microsoft.VisualBasic.Left(fromsystem, 3) = "MB-" Then
                menytext = Microsoft.VisualBasic.Right(fromsystem, Len(fromsystem) - 4)
                grupp = Microsoft.VisualBasic.Left(menytext, InStr(menytext, " ") - 1)
                knr = Microsoft.VisualBasic.Right(menytext, Len(menytext) - (Len(grupp) + 1))
                ' Loads kgrundnom for this customer, which getkundpris needs while skapaprisfil
                ' runs.
                Dim svar As String = hamptakund(knr)
                If senastprisfil <> grupp & knr Then
                    svar = skapaprisfil(grupp, knr)
                End If
                senastprisfil = grupp & knr
                ' Same path that skapaprisfil writes, so the attachment is the freshly built or
                ' reused file.
                Dim path As String = "C:/Prisfiler/" & grupp & knr & ".csv"
                ToDo.Attachments.Add(New System.Net.Mail.Attachment(path))
            End If
            ' Both addresses need an "@"; otherwise nothing is sent, yet no failure status is set.
            If InStr(eposttill, "@") > 0 And InStr(epostfran, "@") > 0 Then
                ToDo.To.Add(eposttill)

                ToDo.Subject = epostsubject

                ToDo.Body = epostbody
                ToDo.IsBodyHtml = True
                SmtpMail.Send(ToDo)
            End If
        Catch ex As Exception
            ' Any exception, such as a missing attachment file or an SMTP error, lands here;
            ' getpost then leaves the row in the 'Try' state.
            skickadestatus = "GickEj"
        Finally
            ' This closes the attached price file, which skapaprisfil may rewrite for a later mail.
            ' Under Mono, MailMessage.Dispose leaves the attachments open.
            ToDo.Attachments.Dispose()
            ToDo.Dispose()
            SmtpMail.Dispose()
        End Try

        Return skickaepost

    End Function
    ''' <summary>
    ''' Processes all rows whose Klart is null, one by one: mark 'Try', send and archive, pause 3
    ''' seconds, then mark 'Klart' if sending did not throw. Afterwards it deletes all 'Klart' rows
    ''' and refreshes the grid.
    ''' </summary>
    Public Sub getpost()
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String
        Dim tabort(200) As String

        ' Every failing statement is skipped and execution continues; if opening or querying
        ' fails, drEpost stays Nothing and the check below leaves the method.
        On Error Resume Next
        Dim x As Integer = 0

        epostfrom = ""
        eposttill = ""
        epostsubject = ""
        epostbody = ""


        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        ' Rows already set to 'Try' or 'Klart' are excluded, so a row whose send failed stays
        ' 'Try' and is not picked up here again.
        SQL = "SELECT *  FROM inkommandeepost "
        SQL = SQL & " Where Klart IS NULL "

        SQL = SQL & "  order by regdatum  "

        Dim objCmd As System.data.Odbc.OdbcCommand
        Dim drEpost As System.Data.Odbc.OdbcDataReader
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        ' Closing the reader also closes this connection.
        drEpost = objCmd.ExecuteReader(CommandBehavior.CloseConnection)
        If drEpost Is Nothing Then Exit Sub
        Dim nyefront As String
        nyefront = ""
        While drEpost.Read()
            ordnr = ""
            skickadestatus = ""
            mytimestamp = nullhantering(drEpost("mytimestamp"), "S")
            If Len(nyefront) < 2 Then
                nyefront = regdatum
            End If

            fromsystem = nullhantering(drEpost("fromsystem"), "S")
            ' Shorter fromsystem values are taken whole.
            ordnr = Microsoft.VisualBasic.Right(fromsystem, 15)
            myTStamp = nullhantering(drEpost("mytimestamp"), "S")
            regdatum = nullhantering(drEpost("regdatum"), "S")
            epostfrom = nullhantering(drEpost("epostfrom"), "S")
            eposttill = nullhantering(drEpost("eposttill"), "S")
            epostsubject = nullhantering(drEpost("epostsubject"), "S")
            epostbody = nullhantering(drEpost("epostbody"), "S")
            epostbody = replacedubblastrings(epostbody)

            ' Marking before sending keeps the row out of the next query even if this run stops
            ' partway.
            markeratry(mytimestamp)


            If jamfor = eposttill & epostsubject Then
                ' Repeats to this one recipient are not counted.
                If eposttill <> "relay.admin@mail.example" Then
                    jamforantal = jamforantal + 1

                End If
            Else
                jamfor = eposttill & epostsubject
                jamforantal = 0
            End If
            ' "@" must be at position 3 or later: "ab@x" passes and "a@x" does not. Skipped rows
            ' are neither sent nor archived, but since skickadestatus stays empty they are still
            ' marked 'Klart' and deleted.
            If InStr(epostfrom, "@") > 2 And InStr(eposttill, "@") > 2 Then
                skickaepost(epostfrom, eposttill, epostsubject, epostbody)
                sparatillarkiv()
            End If
            VantaL.Text = "Skickar " & eposttill & "  " & fromsystem & "  " & x
            VantaL.Refresh()

            tabort(x) = mytimestamp

            x = x + 1
            ' Three seconds per row, so ten queued rows take at least 30 seconds of this tick.
            Thread.Sleep(3000)
            VantaL.Text = "Väntar"
            VantaL.Refresh()

            If Not (skickadestatus = "GickEj") Then
                markeraklart(mytimestamp)
            End If
            nr = nr + 1
            Antalepost.Text = nr


        End While

        ' The delete also removes rows marked 'Klart' by hand_Click; the pauses separate the
        ' reader's connection from the delete and the grid refresh.
        objConn.Close()
        Thread.Sleep(1500)
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        SQL = "DELETE FROM inkommandeepost "
        SQL = SQL & " Where Klart = 'Klart' "

        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)

        objCmd.ExecuteNonQuery()
        objConn.Close()
        Thread.Sleep(1500)
        fornya()

    End Sub
    ''' <summary>
    ''' Turns a database value into a usable one: with typ "S" an Empty or DBNull gives "" and a
    ''' string is returned as is. With any other typ those give 0 and a string is converted with
    ''' CDbl, with "" and " " counting as "0". Non-string values are returned unchanged whatever typ
    ''' is. If CDbl fails, the error is skipped and Nothing is returned, which becomes 0 in a Double
    ''' field.
    ''' </summary>
    Public Function nullhantering(ByVal varde As Object, ByVal typ As String)
        On Error Resume Next
        Select Case VarType(varde)
            Case vbEmpty
                If typ = "S" Then
                    nullhantering = ""
                Else
                    nullhantering = 0
                End If
                Exit Function
            Case vbNull
                If typ = "S" Then
                    nullhantering = ""
                Else
                    nullhantering = 0
                End If
                Exit Function
            Case vbString
                If typ = "S" Then
                    nullhantering = varde
                Else
                    If Len(varde) = 0 Then
                        varde = "0"
                    End If
                    If varde = " " Then
                        varde = "0"
                    End If
                    nullhantering = CDbl(varde)
                End If
                Exit Function
            Case Else
                nullhantering = varde
                Exit Function

        End Select

    End Function
    ''' <summary>
    ''' Returns the current tick count as a string, spinning until it compares greater than the last
    ''' one returned, so two calls within one tick still get different values. The string comparison
    ''' orders correctly while both values have the same number of digits; on the first call
    ''' timedummy is Nothing, which compares as empty.
    ''' </summary>
    Public Function gettimestamp()
        'den ska inte ge fleras like timestamp
        gettimestamp = CStr(System.DateTime.Now.Ticks)
        While gettimestamp <= timedummy
            gettimestamp = CStr(System.DateTime.Now.Ticks)
            If gettimestamp > timedummy Then
                Exit While
            End If
        End While

        timedummy = gettimestamp

    End Function

    ''' <summary>
    ''' Copies the current row fields into epostarkiv with a new timestamp and the current time as
    ''' Regdatum. ODBC placeholders are positional, so the AddWithValue order must match the column
    ''' list; the body is converted back from ' to § before storing.
    ''' </summary>
    Public Sub sparatillarkiv()
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String

        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        Dim falt As String = ""
        Dim varden As String = ""

        SQL = "INSERT INTO epostarkiv "
        falt = falt & "Mytimestamp,"
        varden = varden & "?,"

        falt = falt & "fromsystem,"
        varden = varden & "?,"

        falt = falt & "Regdatum,"
        varden = varden & "?,"

        falt = falt & "epostfrom,"
        varden = varden & "?,"

        falt = falt & "eposttill,"
        varden = varden & "?,"

        falt = falt & "epostsubject,"
        varden = varden & "?,"

        falt = falt & "epostbody"

        varden = varden & "?"
        SQL = SQL & "(" & falt & ") VALUES (" & varden & ");"
        Dim objCmd As System.data.Odbc.OdbcCommand
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        objCmd.Parameters.AddWithValue("@Mytimestamp", gettimestamp())
        objCmd.Parameters.AddWithValue("@fromsystem", If(fromsystem, ""))
        objCmd.Parameters.AddWithValue("@Regdatum", CStr(Now()))
        objCmd.Parameters.AddWithValue("@epostfrom", If(epostfrom, ""))
        objCmd.Parameters.AddWithValue("@eposttill", If(eposttill, ""))
        objCmd.Parameters.AddWithValue("@epostsubject", If(epostsubject, ""))
        objCmd.Parameters.AddWithValue("@epostbody", If(tabortdubblastrings(epostbody), ""))

        objCmd.ExecuteNonQuery()
        objConn.Close()


    End Sub
    ''' <summary>
    ''' Deletes the queue row whose mytimestamp equals myTStamp, which getpost sets for each row
    ''' read.
    ''' </summary>
    Public Sub raderainkommande()
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String
        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        SQL = "DELETE FROM inkommandeepost "
        SQL = SQL & " Where mytimestamp = ? "

        Dim objCmd As System.data.Odbc.OdbcCommand
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        objCmd.Parameters.AddWithValue("@mytimestamp", If(myTStamp, ""))

        objCmd.ExecuteNonQuery()

        objConn.Close()


    End Sub

    Private Sub TillEpostarkivetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TillEpostarkivetToolStripMenuItem.Click
        Epostarkivf.Show()
        Epostarkivf.BringToFront()
    End Sub
    ''' <summary>
    ''' DataSource is the DataView set in Load, reached late-bound; clearing its table first keeps
    ''' the following Fill into the shared ds from duplicating rows.
    ''' </summary>
    Public Sub fornya()
        DataGridView1.DataSource.Table.Rows.Clear()
        DataGridView1.DataSource = CreateDataSet().Tables(0).DefaultView
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblDateTime.Text = Now().ToLongTimeString
        getpost()

    End Sub

    ''' <summary>
    ''' Close is greyed out by Disable, so this button only minimizes the form.
    ''' </summary>
    Private Sub AvslutaK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvslutaK.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Replaces each § with an apostrophe in place via the Mid statement until none is left, e.g.
    ''' "It§s" becomes "It's"; a Nothing input is returned as Nothing.
    ''' </summary>
    Public Function replacedubblastrings(ByVal strText As String)
        Do While InStr(strText, "§") > 0
            Mid(strText, InStr(strText, "§"), 1) = "'"
        Loop
        Return strText
    End Function
    ''' <summary>
    ''' Reverse of replacedubblastrings: every apostrophe becomes §, e.g. "It's" becomes "It§s".
    ''' </summary>
    Public Function tabortdubblastrings(ByVal strText As String)
        Do While InStr(strText, "'") > 0
            Mid(strText, InStr(strText, "'"), 1) = "§"
        Loop
        Return strText
    End Function

    ''' <summary>
    ''' Manual run over every queue row, whatever its Klart value. It skips the 'Try' marking, the
    ''' pauses and the address check, marks each row 'Klart' even if sending failed, and stops in
    ''' the debugger after each row when one is attached. Errors are not suppressed here.
    ''' </summary>
    Private Sub hand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hand.Click
        epostfrom = ""
        eposttill = ""
        epostsubject = ""
        epostbody = ""

        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String

        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        SQL = "SELECT *  FROM inkommandeepost  order by regdatum"




        Dim objCmd As System.data.Odbc.OdbcCommand
        Dim drEpost As System.Data.Odbc.OdbcDataReader
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        drEpost = objCmd.ExecuteReader(CommandBehavior.CloseConnection)
        Dim myprevtimestamp As String
        myprevtimestamp = ""
        While drEpost.Read()
            mytimestamp = nullhantering(drEpost("mytimestamp"), "S")
            If Len(myprevtimestamp) < 2 Then
                myprevtimestamp = regdatum
            End If


            fromsystem = nullhantering(drEpost("fromsystem"), "S")

            regdatum = nullhantering(drEpost("regdatum"), "S")
            epostfrom = nullhantering(drEpost("epostfrom"), "S")
            eposttill = nullhantering(drEpost("eposttill"), "S")
            epostsubject = nullhantering(drEpost("epostsubject"), "S")
            epostbody = nullhantering(drEpost("epostbody"), "S")
            epostbody = replacedubblastrings(epostbody)
            skickaepost(epostfrom, eposttill, epostsubject, epostbody)
            sparatillarkiv()

            If Debugger.IsAttached Then Debugger.Break()

            markeraklart(mytimestamp)
            nr = nr + 1
            Antalepost.Text = nr
        End While
        objConn.Close()
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        SQL = "DELETE FROM inkommandeepost "
        SQL = SQL & " Where klart = 'Klart' "
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        objCmd.ExecuteNonQuery()

        objConn.Close()

        fornya()
    End Sub

    Private Sub TorvafenEpostToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TorvafenEpostToolStripMenuItem.Click
        TorvafenEpost.Show()
        TorvafenEpost.BringToFront()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        skickaepost("relay.sender@mail.example", "relay.admin@mail.example", "Test subject", "Test body")
    End Sub
    ''' <summary>
    ''' Puts the current row fields back into the queue table with a new timestamp and a null Klart,
    ''' so the next getpost picks them up. The insert only runs when the last five characters of
    ''' fromsystem compare, as strings, between the two literals; otherwise the command is built and
    ''' discarded.
    ''' </summary>
    Public Sub infogairelay()
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String
        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        Dim falt As String = ""
        Dim varden As String = ""

        SQL = "INSERT INTO inkommandeepost "
        falt = falt & "Mytimestamp,"
        varden = varden & "?,"

        falt = falt & "fromsystem,"
        varden = varden & "?,"

        falt = falt & "Regdatum,"
        varden = varden & "?,"

        falt = falt & "epostfrom,"
        varden = varden & "?,"

        falt = falt & "eposttill,"
        varden = varden & "?,"

        falt = falt & "epostsubject,"
        varden = varden & "?,"

        falt = falt & "epostbody"

        varden = varden & "?"
        SQL = SQL & "(" & falt & ") VALUES (" & varden & ");"

        Dim objCmd As System.data.Odbc.OdbcCommand
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        objCmd.Parameters.AddWithValue("@Mytimestamp", gettimestamp())
        objCmd.Parameters.AddWithValue("@fromsystem", If(fromsystem, ""))
        objCmd.Parameters.AddWithValue("@Regdatum", CStr(Now()))
        objCmd.Parameters.AddWithValue("@epostfrom", If(epostfrom, ""))
        objCmd.Parameters.AddWithValue("@eposttill", If(eposttill, ""))
        objCmd.Parameters.AddWithValue("@epostsubject", If(epostsubject, ""))
        objCmd.Parameters.AddWithValue("@epostbody", If(tabortdubblastrings(epostbody), ""))
        If Microsoft.VisualBasic.Right(fromsystem, 5) >= "57375" And Microsoft.VisualBasic.Right(fromsystem, 5) <= "57376" Then
            objCmd.ExecuteNonQuery()
        End If
        objConn.Close()

    End Sub
    ''' <summary>
    ''' Reads every row of inkommandeeposttillf in regdatum order, archives it and re-queues it
    ''' through infogairelay; the source rows stay in place.
    ''' </summary>
    Public Sub getfromtillf()
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String


        Dim strConnString As String
        Dim epostdatumnytt As String = ""
        epostfrom = ""
        eposttill = ""
        epostsubject = ""
        epostbody = ""

        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        SQL = "SELECT *  FROM inkommandeeposttillf  order by regdatum"


        Dim objCmd As System.Data.Odbc.OdbcCommand
        Dim drEpost As System.Data.Odbc.OdbcDataReader
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        drEpost = objCmd.ExecuteReader(CommandBehavior.CloseConnection)

        Dim myprevtimestamp As String
        myprevtimestamp = ""
        If Debugger.IsAttached Then Debugger.Break()
        While drEpost.Read()

            mytimestamp = nullhantering(drEpost("mytimestamp"), "S")


            myprevtimestamp = mytimestamp

            fromsystem = nullhantering(drEpost("fromsystem"), "S")

            regdatum = nullhantering(drEpost("regdatum"), "S")
            epostfrom = nullhantering(drEpost("epostfrom"), "S")
            eposttill = nullhantering(drEpost("eposttill"), "S")
            epostsubject = nullhantering(drEpost("epostsubject"), "S")
            epostbody = nullhantering(drEpost("epostbody"), "S")
            epostbody = replacedubblastrings(epostbody)
            sparatillarkiv()
            nr = nr + 1
            Antalepost.Text = nr

            infogairelay()

        End While
        objConn.Close()
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        objConn.Close()

        fornya()
    End Sub

    Private Sub ÖverföraFrånTillfToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÖverföraFrånTillfToolStripMenuItem.Click
        getfromtillf()
    End Sub
    ''' <summary>
    ''' Same insert as infogairelay, into inkommandeepostbu2, with no condition on fromsystem.
    ''' </summary>
    Public Sub infogabu2()
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String
        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        Dim falt As String = ""
        Dim varden As String = ""

        SQL = "INSERT INTO inkommandeepostbu2 "
        falt = falt & "Mytimestamp,"
        varden = varden & "?,"

        falt = falt & "fromsystem,"
        varden = varden & "?,"

        falt = falt & "Regdatum,"
        varden = varden & "?,"

        falt = falt & "epostfrom,"
        varden = varden & "?,"

        falt = falt & "eposttill,"
        varden = varden & "?,"

        falt = falt & "epostsubject,"
        varden = varden & "?,"

        falt = falt & "epostbody"

        varden = varden & "?"
        SQL = SQL & "(" & falt & ") VALUES (" & varden & ");"
            Dim objCmd As System.Data.Odbc.OdbcCommand
            objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
            objCmd.Parameters.AddWithValue("@Mytimestamp", gettimestamp())
            objCmd.Parameters.AddWithValue("@fromsystem", If(fromsystem, ""))
            objCmd.Parameters.AddWithValue("@Regdatum", CStr(Now()))
            objCmd.Parameters.AddWithValue("@epostfrom", If(epostfrom, ""))
            objCmd.Parameters.AddWithValue("@eposttill", If(eposttill, ""))
            objCmd.Parameters.AddWithValue("@epostsubject", If(epostsubject, ""))
            objCmd.Parameters.AddWithValue("@epostbody", If(tabortdubblastrings(epostbody), ""))
            objCmd.ExecuteNonQuery()

        objConn.Close()

    End Sub
    Private Sub Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim grupp As String = ""
        Dim knr As String = ""
        Dim menytext As String = ""
        fromsystem = "MB TA 485550"
        ' Uses a three-character prefix: "MB TA 485550" gives menytext "TA 485550", grupp "TA" and
        ' knr "485550".
        menytext = Microsoft.VisualBasic.Right(fromsystem, Len(fromsystem) - 3)
        grupp = Microsoft.VisualBasic.Left(menytext, InStr(menytext, " ") - 1)
        knr = Microsoft.VisualBasic.Right(menytext, Len(menytext) - (Len(grupp) + 1))
        Dim svar As String = skapaprisfil(grupp, knr)
        If Debugger.IsAttached Then Debugger.Break()

    End Sub
    ''' <summary>
    ''' Writes C:/Prisfiler/&lt;pgr&gt;&lt;knr&gt;.csv with a header line and then one line per
    ''' product of the group ("ALLT" means every group), appending each line by reopening the file;
    ''' it returns "JA" in every case. hamptakund must have run first so getkundpris uses the right
    ''' kgrundnom. When no products match, the existing file is left untouched.
    ''' </summary>
    Public Function skapaprisfil(ByVal pgr As String, ByVal knr As String)
        skapaprisfil = "JA"

        Dim strNy As String
        Dim strPris As String
        Dim grundpris As Double
        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=MB;Uid=v2000;Pwd=<db-password>"
        Dim objDB As System.Data.Odbc.OdbcConnection
        Dim dr As System.Data.Odbc.OdbcDataReader
        objDB = New System.Data.Odbc.OdbcConnection(strConnString)
        objDB.Open()


        Dim SQL As String
        SQL = "SELECT * FROM Produktreg"
        SQL = SQL & " WHERE ClientID = '" & "MB" & "' "
        ' "ALLT" leaves out the group filter and its parameter, so placeholder and parameter
        ' counts stay equal.
        If pgr = "ALLT" Then

        Else
            SQL = SQL & " And produktgrupp = ? "

        End If

        SQL = SQL & " Order by produktgrupp, prodnummer "

        Dim cmd As System.Data.Odbc.OdbcCommand
        cmd = New System.Data.Odbc.OdbcCommand(SQL, objDB)
        If pgr <> "ALLT" Then
            cmd.Parameters.AddWithValue("@produktgrupp", If(pgr, ""))
        End If
        dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        If dr.HasRows = False Then
            Dim msg, style, title, response, mystring
            msg = "Posten finns inte"  ' Definierar meddelandet.
            style = MsgBoxStyle.OkOnly  ' Definierar alternativknappar.    
            title = "Upplysning"  ' Definierar meddelanderutans titel.
        Else
            strNy = "Produktnr;Produktnamn;Prisfaktor;Enhet;CirkaPris;ButiksPris;Ertpris"
            My.Computer.FileSystem.WriteAllText("C:/Prisfiler/" & pgr & knr & ".csv", strNy & vbCrLf, False)
            Do While dr.Read()
                pprodnr = nullhantering(dr("Prodnummer"), "S")
                pprodnamn = nullhantering(dr("Prodnamn"), "S")
                pprisfaktor = nullhantering(dr("prisfaktor"), "T")
                ' A missing or zero price factor is written as 1.
                If pprisfaktor = 0 Then
                    pprisfaktor = 1
                End If
                pantal = nullhantering(dr("antal"), "T")

                penhet = nullhantering(dr("enhet"), "S")
                pantiforpack = nullhantering(dr("antiforpack"), "S")
                pejrabatt = nullhantering(dr("ejrabatt"), "T")
                pnyhet = nullhantering(dr("nyhet"), "T")
                perbjudande = nullhantering(dr("erbjudande"), "T")
                pproduktgrupp = nullhantering(dr("produktgrupp"), "S")
                putpris1 = nullhantering(dr("utpris1"), "T")

                putpris2 = nullhantering(dr("utpris2"), "T")
                putpris3 = nullhantering(dr("utpris3"), "T")
                putpris4 = nullhantering(dr("utpris4"), "T")
                putpris5 = nullhantering(dr("utpris5"), "T")
                putpris6 = nullhantering(dr("utpris6"), "T")
                putpris7 = nullhantering(dr("utpris7"), "T")
                ' The customer number serves as the first discount template number and the second
                ' template is empty; putpris1..7 and pproduktgrupp were filled above for this
                ' product.
                grundpris = getkundpris(knr, "", pprodnr)
                ' Columns are number, name, factor, unit, utpris1 and utpris2 rounded to whole
                ' units, and the customer price to one decimal, e.g. 99.5 gives 100 and 12.345
                ' gives 12.3; numbers are formatted with the current culture.
                strPris = pprodnr & ";" & pprodnamn & ";" & pprisfaktor & ";" & penhet & ";" & avrund(putpris1) & ";" & avrund(putpris2) & ";" & avrund10(grundpris)
                My.Computer.FileSystem.WriteAllText("C:/Prisfiler/" & pgr & knr & ".csv", strPris & vbCrLf, True)
            Loop

        End If
        objDB.Close()

    End Function
    ''' <summary>
    ''' Collects discount rows for mall1 and then mall2 into rab from index 1 and picks the
    ''' kgrundnom base price. It then walks every row, keeping the lowest candidate price and
    ''' returning it. A row whose group equals pproduktgrupp prices from price list rab(i,3) minus
    ''' rab(i,4) percent. Otherwise a row whose product number equals artnr does the same when the
    ''' list number is non-zero, and a positive fixed price rab(i,5) overrides it.
    ''' </summary>
    Public Function getkundpris(ByVal mall1 As String, ByVal mall2 As String, ByVal artnr As String)
        ' Failing steps such as a non-numeric list number used as an index are skipped, leaving
        ' grundpris at its previous value.
        On Error Resume Next
        Dim i, j, antalrader As Integer
        Dim grundprisperson As Double
        Dim grundpris As Double

        Dim strConnString As String
        strConnString = "DSN=VadminODBC; Database=MB;Uid=v2000;Pwd=<db-password>"

        Dim objDB As System.Data.Odbc.OdbcConnection
        Dim dr As System.Data.Odbc.OdbcDataReader

        Dim rab(100, 10)

        Dim pristabell(10) As Double
        For i = 1 To 90
            For j = 1 To 8
                rab(i, j) = ""
            Next j

        Next i

        objDB = New System.Data.Odbc.OdbcConnection(strConnString)
        objDB.Open()
        Dim SQL As String
        SQL = "SELECT * FROM rabattmall "
        SQL = SQL & "Where rabattmallnr = ?"
        SQL = SQL & " And clientid = 'MB' "

        Dim cmd As System.Data.Odbc.OdbcCommand
        cmd = New System.Data.Odbc.OdbcCommand(SQL, objDB)
        cmd.Parameters.AddWithValue("@rabattmallnr", If(mall1, ""))
        dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        If dr Is Nothing Then Exit Function
        i = 1
        While dr.Read()
            rab(i, 1) = nullhantering(dr("produktgrupp"), "S")
            rab(i, 2) = nullhantering(dr("produktnummer"), "S")
            rab(i, 3) = nullhantering(dr("prislista"), "S")
            rab(i, 4) = nullhantering(dr("rabatt"), "S")
            rab(i, 5) = nullhantering(dr("fastpris"), "S")
            rab(i, 6) = nullhantering(dr("fron"), "S")
            rab(i, 7) = nullhantering(dr("tom"), "S")
            i = i + 1
        End While
        SQL = "SELECT * FROM rabattmall "
        SQL = SQL & "Where rabattmallnr = ?"
        SQL = SQL & " And clientid = 'MB' "
        cmd = New System.Data.Odbc.OdbcCommand(SQL, objDB)
        cmd.Parameters.AddWithValue("@rabattmallnr", If(mall2, ""))
        dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

        While dr.Read()
            rab(i, 1) = nullhantering(dr("produktgrupp"), "S")
            rab(i, 2) = nullhantering(dr("produktnummer"), "S")
            rab(i, 3) = nullhantering(dr("prislista"), "S")
            rab(i, 4) = nullhantering(dr("rabatt"), "S")
            rab(i, 5) = nullhantering(dr("fastpris"), "S")
            rab(i, 6) = nullhantering(dr("fron"), "S")
            rab(i, 7) = nullhantering(dr("tom"), "S")
            i = i + 1
        End While

        objDB.Close()

        pprodnr = artnr
        pristabell(1) = putpris1
        pristabell(2) = putpris2
        pristabell(3) = putpris3
        pristabell(4) = putpris4
        pristabell(5) = putpris5
        pristabell(6) = putpris6
        pristabell(7) = putpris7

        ' Default when kgrundnom is not 1 to 7: utpris2 is the ceiling but utpris1 is the first
        ' candidate, e.g. utpris1 80 and utpris2 100 with no discount rows return 80.
        grundprisperson = putpris2
        grundpris = putpris1
        If kgrundnom = 1 Then
            grundprisperson = putpris1
            grundpris = putpris1
        End If
        If kgrundnom = 2 Then
            grundprisperson = putpris2
            grundpris = putpris2
        End If
        If kgrundnom = 3 Then
            grundprisperson = putpris3
            grundpris = putpris3
        End If
        If kgrundnom = 4 Then
            grundprisperson = putpris4
            grundpris = putpris4
        End If
        If kgrundnom = 5 Then
            grundprisperson = putpris5
            grundpris = putpris5
        End If
        If kgrundnom = 6 Then
            grundprisperson = putpris6
            grundpris = putpris6
        End If
        If kgrundnom = 7 Then
            grundprisperson = putpris7
            grundpris = putpris7
        End If


        getkundpris = putpris1
        ' i is one past the last row read, so the loop also visits that row, which holds empty
        ' strings.
        antalrader = i
        For i = 1 To antalrader
            If rab(i, 1) = pproduktgrupp Then
                grundpris = pristabell(rab(i, 3))
                If nullhantering(rab(i, 4), "T") > 0 Then
                    ' Percent discount, e.g. list price utpris3 200 with rabatt "10" gives 200 -
                    ' 20 = 180.
                    grundpris = grundpris - (grundpris * (rab(i, 4) / 100))

                End If
            Else
                If rab(i, 2) = artnr Then
                    If nullhantering(rab(i, 3), "T") <> 0 Then
                        grundpris = pristabell(rab(i, 3))
                        If nullhantering(rab(i, 4), "T") > 0 Then
                            grundpris = grundpris - (grundpris * (rab(i, 4) / 100))

                        End If
                    End If
                    If rab(i, 5) > 0 Then
                        grundpris = rab(i, 5)
                    End If
                End If
            End If
            ' grundpris carries over between iterations, so a later non-matching row compares the
            ' last matched price again; only lower prices are kept.
            If grundpris < grundprisperson Then
                grundprisperson = grundpris
            End If

        Next i
        getkundpris = grundprisperson

    End Function
    ''' <summary>
    ''' Looks up the customer in kundreg and copies number, name and Grundnominering from the first
    ''' row; it returns "JA" when found and "No" otherwise, leaving the earlier customer's fields in
    ''' place.
    ''' </summary>
    Public Function hamptakund(ByVal knr As String)
        hamptakund = "No"

        Dim objDB As System.Data.Odbc.OdbcConnection
        Dim dr As System.Data.Odbc.OdbcDataReader

        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=MB;Uid=v2000;Pwd=<db-password>"
        objDB = New System.Data.Odbc.OdbcConnection(strConnString)
        objDB.Open()


        Dim SQL As String
        SQL = "SELECT   * FROM kundreg"
        SQL = SQL & " WHERE ClientID = 'MB'"
        SQL = SQL & "  And kundnummer = ? ORDER BY kundnummer asc "

        Dim cmd As System.Data.Odbc.OdbcCommand
        cmd = New System.Data.Odbc.OdbcCommand(SQL, objDB)
        cmd.Parameters.AddWithValue("@kundnummer", If(knr, ""))
        dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

        If dr.HasRows = False Then
            Dim msg, style, title, response, mystring
            msg = "Kunden finns inte"  ' Definierar meddelandet.
            style = MsgBoxStyle.OkOnly  ' Definierar alternativknappar.    
            title = "Upplysning"  ' Definierar meddelanderutans tite

        Else

            dr.Read()

            kkundnr = nullhantering(dr("Kundnummer"), "S")
            kkundnamn = nullhantering(dr("Kundnamn"), "S")
            kgrundnom = nullhantering(dr("Grundnominering"), "T")

            hamptakund = "JA"

        End If
        objDB.Close()

    End Function
    ''' <summary>
    ''' Int floors, so adding 0.5 rounds halves up: 2.5 gives 3, 2.49 gives 2 and -2.5 gives -2.
    ''' </summary>
    Public Function avrund(ByVal PRIS)
        On Error Resume Next
        PRIS = Int(PRIS + 0.5)
        avrund = PRIS
    End Function

    ''' <summary>
    ''' Rounds to one decimal with 0.499 instead of 0.5, so an exact half goes down: 12.35 gives
    ''' 12.3 while 12.351 gives 12.4.
    ''' </summary>
    Public Function avrund10(ByVal PRIS)
        On Error Resume Next
        PRIS = (Int((PRIS * 10) + 0.499)) / 10
        avrund10 = PRIS
    End Function
    ''' <summary>
    ''' Marks the queue row 'Klart' so the cleanup delete removes it; returns "Yes" regardless of
    ''' how many rows were updated.
    ''' </summary>
    Public Function markeraklart(ByVal timestamp As String)
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String
        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        Dim falt As String = ""
        Dim varden As String = ""

        SQL = "Update inkommandeepost "
        SQL = SQL & " Set klart = 'Klart' "
        SQL = SQL & " WHERE (mytimestamp = ? )"
        Dim objCmd As System.Data.Odbc.OdbcCommand
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        objCmd.Parameters.AddWithValue("@mytimestamp", If(timestamp, ""))
        objCmd.ExecuteNonQuery()
        objConn.Close()

        Return "Yes"


    End Function
    ''' <summary>
    ''' Sets the row to 'Try', which removes it from getpost's Klart IS NULL query until it is set
    ''' otherwise.
    ''' </summary>
    Public Function markeratry(ByVal timestamp As String)
        Dim objConn As System.data.Odbc.OdbcConnection
        Dim SQL As String
        Dim strConnString As String
        strConnString = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        objConn = New System.Data.Odbc.OdbcConnection(strConnString)
        objConn.Open()
        Dim falt As String = ""
        Dim varden As String = ""

        SQL = "Update inkommandeepost "
        SQL = SQL & " Set klart = 'Try' "
        SQL = SQL & " WHERE (mytimestamp = ? )"
        Dim objCmd As System.Data.Odbc.OdbcCommand
        objCmd = New System.Data.Odbc.OdbcCommand(SQL, objConn)
        objCmd.Parameters.AddWithValue("@mytimestamp", If(timestamp, ""))
        objCmd.ExecuteNonQuery()
        objConn.Close()

        Return "Yes"


    End Function


End Class
