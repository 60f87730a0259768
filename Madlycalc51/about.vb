''' <summary>
''' О программе: names the program and its version.
''' </summary>
Public Class about
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "О программе"
        ClientSize = New Size(200, 60)
        Dim info As New Label()
        info.Dock = DockStyle.Fill
        info.TextAlign = ContentAlignment.MiddleCenter
        info.Text = My.Application.Info.Title & " " & My.Application.Info.Version.ToString()
        Controls.Add(info)
    End Sub
End Class
