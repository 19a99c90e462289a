''' <summary>
''' The window that the menu "TorvafenEpost" shows and brings to front.
''' </summary>
Public Class TorvafenEpost
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Text = "TorvafenEpost"
    End Sub
End Class
