' Shows archived e-mail rows from the epostarkiv table for a date range, and lets the user queue a
' chosen message again. Load and the refresh button fill the grid through CreateDataSet, which
' reuses one shared connection, command, adapter and DataSet. A cell click takes the first column
' as the key in mytimest. getpost then copies that row into the form's e-mail fields, and after
' OK, sparatillinkommande inserts those fields into inkommandeepost with a fresh timestamp. The
' fields are shared state, so getpost must run before sparatillinkommande.
Imports System.Net.Mail
Imports System.Data.Odbc
Public Class Epostarkivf
    Dim sokvag As String
    Dim odbcsourcer As String
    Dim databasnamn As String
    Dim odbclosen As String
    Dim objConn As New OdbcConnection()
    Dim objCmd As New OdbcCommand()
    Dim dtAdapter As New OdbcDataAdapter()
    Dim ds As New DataSet()
    Dim SMTPservernamn As String
    Dim SMTPUser As String
    Dim SMTPPassW As String
    Dim timedummy As String
    Dim mytimestamp As String
    Dim fromsystem As String
    Dim mytimest As String
    Dim regdatum As String
    Dim epostfrom As String
    Dim eposttill As String
    Dim epostsubject As String
    Dim epostbody As String
    Private Sub Epostarkivf_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Every query method builds its connection string from these values, so Load must set them
        ' before any database call.
        databasnamn = "Emailrelay"
        odbcsourcer = "VadminODBC"
        odbclosen = "ODBC_PASSWORD"
        SMTPservernamn = "smtprelay1.telia.com"
        SMTPUser = "relay.user@example.com"
        SMTPPassW = "SMTP_PASSWORD"

        'Datumen uppdateras till dagens datum genom denna kodning
        Dim Theworkingarea As Rectangle
        Theworkingarea = Screen.PrimaryScreen.WorkingArea
        sokvag = AppDomain.CurrentDomain.BaseDirectory
        ' Centers the form in the primary screen's working area; for example, an area 1040 high
        ' and a form 400 high give Top = 520 - 200 = 320.
        Me.Top = (Theworkingarea.Height / 2) - (Me.Height / 2)
        Me.Left = (Theworkingarea.Width / 2) - (Me.Width / 2)

        ' Both boxes start at today's date, so the first load lists only the rows registered
        ' today.
        FromTB.Text = Today()
        TomTB.Text = Today()
        DataGridView1.DataSource = CreateDataSet.Tables(0).DefaultView
        With DataGridView1.ColumnHeadersDefaultCellStyle
            .BackColor = Color.Gray
            .ForeColor = Color.White
            .Font = New Font(DataGridView1.Font, FontStyle.Bold)
        End With
        ' Columns are addressed by position, so SELECT * must return at least six columns; column
        ' 3 keeps its default width.
        DataGridView1.Columns(0).Width = DataGridView1.Columns(0).MinimumWidth
        DataGridView1.Columns(1).Width = 150
        DataGridView1.Columns(2).Width = 120
        DataGridView1.Columns(4).Width = 150
        DataGridView1.Columns(5).Width = 150
        AntPostL.Text = "Antal poster " & DataGridView1.RowCount

    End Sub
    Function CreateDataSet() As DataSet
        Dim ConnStr As String = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        Dim SQLstr As String = "SELECT  * FROM epostarkiv "
        ' ODBC binds the ? markers by position, so the parameters below must be added in this
        ' order; their names are not used for matching.
        SQLstr = SQLstr & " Where regdatum >= ? "
        SQLstr = SQLstr & " And regdatum <= ? "
        SQLstr = SQLstr & " order by regdatum desc"
        objConn.ConnectionString = ConnStr
        With objCmd
            .Connection = objConn
            .CommandText = SQLstr
            .CommandType = CommandType.Text
            .Parameters.Clear()
            .Parameters.AddWithValue("@fromdatum", FromTB.Text)
            ' If regdatum compares as text, appending " 99:99:99" lets any time on the end date,
            ' such as "23:59:59", sort below the bound, so that whole day is included.
            .Parameters.AddWithValue("@tomdatum", TomTB.Text & " 99:99:99")
        End With
        dtAdapter.SelectCommand = objCmd
        ' Fill adds to the same shared DataSet on every call, which is why Uppdat_Click empties
        ' the table before calling this again.
        dtAdapter.Fill(ds)
        Return ds
    End Function

    Private Sub AvslutaK_Click(sender As Object, e As EventArgs) Handles AvslutaK.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Field and placeholder lists are built in step and must match the order of the parameters
    ''' added below. Null fields are sent as empty strings, and Regdatum is the current time in the
    ''' culture's string format.
    ''' </summary>
    Sub sparatillinkommande()
        Dim ConnStr As String
        Dim sqlconn As OdbcConnection
        ConnStr = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        sqlconn = New OdbcConnection(ConnStr)

        sqlconn.Open()

        Dim ffaltlista As String = ""
        Dim fvardelista As String = ""

        Dim sqlinsert As String
        Dim sqlcmd1 As OdbcCommand
        sqlinsert = "INSERT INTO inkommandeepost "

        ffaltlista = ffaltlista & "Mytimestamp,"
        fvardelista = fvardelista & "?,"

        ffaltlista = ffaltlista & "fromsystem,"
        fvardelista = fvardelista & "?,"
        ffaltlista = ffaltlista & "Regdatum,"
        fvardelista = fvardelista & "?,"
        ffaltlista = ffaltlista & "epostfrom,"
        fvardelista = fvardelista & "?,"
        ffaltlista = ffaltlista & "eposttill,"
        fvardelista = fvardelista & "?,"
        ffaltlista = ffaltlista & "epostsubject,"
        fvardelista = fvardelista & "?,"
        ffaltlista = ffaltlista & "epostbody"
        fvardelista = fvardelista & "?"

        sqlinsert = sqlinsert & "(" & ffaltlista & ") VALUES (" & fvardelista & ");"

        sqlcmd1 = New OdbcCommand(sqlinsert, sqlconn)
        sqlcmd1.Parameters.AddWithValue("@Mytimestamp", gettimestamp())
        sqlcmd1.Parameters.AddWithValue("@fromsystem", If(fromsystem, ""))
        sqlcmd1.Parameters.AddWithValue("@Regdatum", CStr(Now()))
        sqlcmd1.Parameters.AddWithValue("@epostfrom", If(epostfrom, ""))
        sqlcmd1.Parameters.AddWithValue("@eposttill", If(eposttill, ""))
        sqlcmd1.Parameters.AddWithValue("@epostsubject", If(epostsubject, ""))
        sqlcmd1.Parameters.AddWithValue("@epostbody", If(epostbody, ""))
        ' Finally closes the connection even when the insert throws; the exception still reaches
        ' the click handler.
        Try
            sqlcmd1.ExecuteNonQuery()
        Finally
            sqlconn.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Returns the tick count as a string that is strictly greater than the previous result kept in
    ''' timedummy, spinning until the clock advances. The comparison is textual, so it matches
    ''' numeric order only while tick strings have the same digit count; the first call compares
    ''' against Nothing, which acts as "".
    ''' </summary>
    Function gettimestamp()
        gettimestamp = CStr(DateTime.Now.Ticks)
        While gettimestamp <= timedummy
            gettimestamp = CStr(DateTime.Now.Ticks)
            If gettimestamp > timedummy Then
                Exit While
            End If
        End While
        timedummy = gettimestamp
        Return gettimestamp
    End Function
    ''' <summary>
    ''' The e-mail fields are cleared first so an unmatched key leaves them empty. mytimestamp,
    ''' fromsystem and regdatum are not cleared, so they keep an earlier row's values when nothing
    ''' matches. If several rows match, the last one read wins.
    ''' </summary>
    Sub getpost()
        epostfrom = ""
        eposttill = ""
        epostsubject = ""
        epostbody = ""

        Dim ConnStr As String
        Dim sqlconn As OdbcConnection
        Dim Sqlcmd1 As OdbcCommand
        Dim dr1 As OdbcDataReader

        Dim sqlhamtapost As String
        ConnStr = "DSN=" & odbcsourcer & "; Database=" & databasnamn & ";Uid=v2000;Pwd=" & odbclosen
        sqlconn = New OdbcConnection(ConnStr)

        sqlconn.Open()
        sqlhamtapost = "SELECT *  FROM epostarkiv  "
        sqlhamtapost = sqlhamtapost & " where mytimestamp = ? "
        Sqlcmd1 = New OdbcCommand(sqlhamtapost, sqlconn)
        Sqlcmd1.Parameters.AddWithValue("@mytimestamp", If(mytimest, ""))

        Try
            ' CloseConnection ties the connection to the reader; the Finally closes it explicitly
            ' either way.
            dr1 = Sqlcmd1.ExecuteReader(System.Data.CommandBehavior.CloseConnection)

            Do While dr1.Read()
                mytimestamp = nullhantering(dr1("mytimestamp"), "S")
                fromsystem = nullhantering(dr1("fromsystem"), "S")
                regdatum = nullhantering(dr1("regdatum"), "S")
                epostfrom = nullhantering(dr1("epostfrom"), "S")
                eposttill = nullhantering(dr1("eposttill"), "S")
                epostsubject = nullhantering(dr1("epostsubject"), "S")
                epostbody = nullhantering(dr1("epostbody"), "S")

            Loop

        Finally
            sqlconn.Close()
        End Try



    End Sub
    ''' <summary>
    ''' VarType reports Nothing as vbEmpty and DBNull as vbNull; both become "" for typ "S" and 0
    ''' otherwise. For other typ values, empty or single-space strings become 0 before CDbl.
    ''' Non-string values are returned unchanged. Under On Error Resume Next, a failed CDbl skips
    ''' the assignment, so the function returns Nothing.
    ''' </summary>
    Function nullhantering(varde As Object, typ As String)
        ' ------funktion för att ta nullhantering för texter
        On Error Resume Next
        Select Case VarType(varde)
            Case vbEmpty
                If typ = "S" Then
                    nullhantering = ""
                Else
                    nullhantering = 0
                End If
            Case vbNull
                If typ = "S" Then
                    nullhantering = ""
                Else
                    nullhantering = 0
                End If
            Case vbString
                If typ = "S" Then
                    nullhantering = varde
                Else
                    If Len(varde) = 0 Then varde = "0"
                    If varde = " " Then varde = "0"
                    nullhantering = CDbl(varde)
                End If
            Case Else
                nullhantering = varde
        End Select
    End Function

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        Dim celly As Integer
        ' Header clicks give row -1, which ends the handler before any lookup.
        celly = DataGridView1.CurrentCellAddress.Y
        If celly < 0 Then Exit Sub
        mytimest = DataGridView1.Item(0, celly).Value

        getpost()

        Dim message As String
        message = "Vill du verkligen skicka om eposten ?"
        Dim title As String
        title = "Kontrollfråga"
        Dim buttons As MessageBoxButtons
        buttons = MessageBoxButtons.OKCancel
        Dim result As DialogResult

        ' getpost has already filled the fields; Cancel only skips the insert.
        result = MessageBox.Show(message, title, buttons)
        If result = Windows.Forms.DialogResult.OK Then
            sparatillinkommande()
        End If

    End Sub

    Private Sub Uppdat_Click(sender As Object, e As EventArgs) Handles Uppdat.Click

        ' Empties the DataView's underlying table, which is the shared DataSet's table, so the
        ' next Fill does not append the new rows to the old ones.
        DataGridView1.DataSource.Table.Rows.Clear()
        DataGridView1.DataSource = CreateDataSet.Tables(0).DefaultView
        AntPostL.Text = "Antal poster " & DataGridView1.RowCount

    End Sub
End Class
