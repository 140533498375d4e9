' Stand-in for the host's client and computer screens: a title and the plug-in tabs for it.
Public Class ScreenForm
    Inherits Form

    Public ReadOnly Property TabControl As New TabControl With {.Name = "tabs", .Dock = DockStyle.Fill}

    Public Sub New(ByVal title As String, ByVal pages As IEnumerable(Of TabPage))
        Text = title
        Size = New Size(960, 640)
        Controls.Add(TabControl)
        Controls.Add(New Label With {.Name = "lbl_Title", .Text = title, .Dock = DockStyle.Top, .Height = 24})
        For Each page As TabPage In pages
            If page IsNot Nothing Then TabControl.TabPages.Add(page)
        Next
    End Sub
End Class
