<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Epostarkivf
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Epostarkivf))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.AvslutaK = New System.Windows.Forms.Button()
        Me.FromTB = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TomTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Uppdat = New System.Windows.Forms.Button()
        Me.AntPostL = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(54, 12)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(854, 347)
        Me.DataGridView1.TabIndex = 2
        '
        'AvslutaK
        '
        Me.AvslutaK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AvslutaK.ForeColor = System.Drawing.Color.Maroon
        Me.AvslutaK.Location = New System.Drawing.Point(813, 414)
        Me.AvslutaK.Name = "AvslutaK"
        Me.AvslutaK.Size = New System.Drawing.Size(95, 25)
        Me.AvslutaK.TabIndex = 253
        Me.AvslutaK.Text = "Avsluta"
        Me.AvslutaK.UseVisualStyleBackColor = True
        '
        'FromTB
        '
        Me.FromTB.Location = New System.Drawing.Point(155, 371)
        Me.FromTB.Name = "FromTB"
        Me.FromTB.Size = New System.Drawing.Size(97, 20)
        Me.FromTB.TabIndex = 257
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(71, 374)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(73, 13)
        Me.Label15.TabIndex = 256
        Me.Label15.Text = "Datum Fr.o.m."
        '
        'TomTB
        '
        Me.TomTB.Location = New System.Drawing.Point(152, 397)
        Me.TomTB.Name = "TomTB"
        Me.TomTB.Size = New System.Drawing.Size(100, 20)
        Me.TomTB.TabIndex = 259
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(71, 400)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 258
        Me.Label1.Text = "Datum T.o.m."
        '
        'Uppdat
        '
        Me.Uppdat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Uppdat.ForeColor = System.Drawing.Color.Maroon
        Me.Uppdat.Location = New System.Drawing.Point(304, 374)
        Me.Uppdat.Name = "Uppdat"
        Me.Uppdat.Size = New System.Drawing.Size(95, 25)
        Me.Uppdat.TabIndex = 260
        Me.Uppdat.Text = "Uppdatera"
        Me.Uppdat.UseVisualStyleBackColor = True
        '
        'AntPostL
        '
        Me.AntPostL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AntPostL.Location = New System.Drawing.Point(461, 374)
        Me.AntPostL.Name = "AntPostL"
        Me.AntPostL.Size = New System.Drawing.Size(159, 25)
        Me.AntPostL.TabIndex = 261
        Me.AntPostL.Text = "Datum Fr.o.m."
        Me.AntPostL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Epostarkivf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(961, 451)
        Me.Controls.Add(Me.AntPostL)
        Me.Controls.Add(Me.Uppdat)
        Me.Controls.Add(Me.TomTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FromTB)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.AvslutaK)
        Me.Controls.Add(Me.DataGridView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Epostarkivf"
        Me.Text = "Epostarkiv"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents AvslutaK As System.Windows.Forms.Button
    Friend WithEvents FromTB As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TomTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Uppdat As System.Windows.Forms.Button
    Friend WithEvents AntPostL As System.Windows.Forms.Label
End Class
