<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Epostrelaystart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Epostrelaystart))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TillEpostarkivetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TorvafenEpostToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÖverföraFrånTillfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.startade = New System.Windows.Forms.Label()
        Me.Antalepost = New System.Windows.Forms.Label()
        Me.AvslutaK = New System.Windows.Forms.Button()
        Me.hand = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.VantaL = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(358, 423)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(156, 43)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Starta bevakningen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(12, 37)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(697, 316)
        Me.DataGridView1.TabIndex = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TillEpostarkivetToolStripMenuItem, Me.TorvafenEpostToolStripMenuItem, Me.ÖverföraFrånTillfToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(718, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'TillEpostarkivetToolStripMenuItem
        '
        Me.TillEpostarkivetToolStripMenuItem.Name = "TillEpostarkivetToolStripMenuItem"
        Me.TillEpostarkivetToolStripMenuItem.Size = New System.Drawing.Size(102, 20)
        Me.TillEpostarkivetToolStripMenuItem.Text = "Till epostarkivet"
        '
        'TorvafenEpostToolStripMenuItem
        '
        Me.TorvafenEpostToolStripMenuItem.Name = "TorvafenEpostToolStripMenuItem"
        Me.TorvafenEpostToolStripMenuItem.Size = New System.Drawing.Size(94, 20)
        Me.TorvafenEpostToolStripMenuItem.Text = "TorvafenEpost"
        '
        'ÖverföraFrånTillfToolStripMenuItem
        '
        Me.ÖverföraFrånTillfToolStripMenuItem.Name = "ÖverföraFrånTillfToolStripMenuItem"
        Me.ÖverföraFrånTillfToolStripMenuItem.Size = New System.Drawing.Size(109, 20)
        Me.ÖverföraFrånTillfToolStripMenuItem.Text = "Överföra från tillf"
        '
        'Timer1
        '
        '
        'lblDateTime
        '
        Me.lblDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDateTime.Location = New System.Drawing.Point(358, 380)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(156, 21)
        Me.lblDateTime.TabIndex = 3
        Me.lblDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'startade
        '
        Me.startade.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.startade.Location = New System.Drawing.Point(53, 380)
        Me.startade.Name = "startade"
        Me.startade.Size = New System.Drawing.Size(272, 21)
        Me.startade.TabIndex = 4
        Me.startade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Antalepost
        '
        Me.Antalepost.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Antalepost.Location = New System.Drawing.Point(53, 423)
        Me.Antalepost.Name = "Antalepost"
        Me.Antalepost.Size = New System.Drawing.Size(272, 21)
        Me.Antalepost.TabIndex = 5
        Me.Antalepost.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AvslutaK
        '
        Me.AvslutaK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AvslutaK.ForeColor = System.Drawing.Color.Maroon
        Me.AvslutaK.Location = New System.Drawing.Point(581, 474)
        Me.AvslutaK.Name = "AvslutaK"
        Me.AvslutaK.Size = New System.Drawing.Size(95, 25)
        Me.AvslutaK.TabIndex = 253
        Me.AvslutaK.Text = "Minimize"
        Me.AvslutaK.UseVisualStyleBackColor = True
        '
        'hand
        '
        Me.hand.Location = New System.Drawing.Point(542, 395)
        Me.hand.Name = "hand"
        Me.hand.Size = New System.Drawing.Size(134, 23)
        Me.hand.TabIndex = 254
        Me.hand.Text = "Skicka för hand"
        Me.hand.UseVisualStyleBackColor = True
        Me.hand.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 500)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 255
        Me.Label1.Text = "Version 20161101a"
        '
        'VantaL
        '
        Me.VantaL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VantaL.Location = New System.Drawing.Point(145, 492)
        Me.VantaL.Name = "VantaL"
        Me.VantaL.Size = New System.Drawing.Size(430, 21)
        Me.VantaL.TabIndex = 256
        Me.VantaL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Epostrelaystart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(718, 542)
        Me.Controls.Add(Me.VantaL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.hand)
        Me.Controls.Add(Me.AvslutaK)
        Me.Controls.Add(Me.Antalepost)
        Me.Controls.Add(Me.startade)
        Me.Controls.Add(Me.lblDateTime)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Epostrelaystart"
        Me.Text = "EpostrelayStart"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents TillEpostarkivetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents startade As System.Windows.Forms.Label
    Friend WithEvents Antalepost As System.Windows.Forms.Label
    Friend WithEvents AvslutaK As System.Windows.Forms.Button
    Friend WithEvents hand As System.Windows.Forms.Button
    Friend WithEvents TorvafenEpostToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ÖverföraFrånTillfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VantaL As System.Windows.Forms.Label

End Class
