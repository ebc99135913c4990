''' <summary>
''' Janela que mostra o mapa no ecrã.
''' </summary>
Public Class FrmVisu
    Inherits Form

    Public Cristal As New CrystalDecisions.Windows.Forms.CrystalReportViewer With {.Name = "Cristal", .Dock = DockStyle.Fill}

    Public Sub New()
        Size = New Size(800, 600)
        Controls.Add(Cristal)
    End Sub

End Class
