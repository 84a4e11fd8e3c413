' Stand-in for the host program TORTERIO: the shortest host. It opens a project with the invoice data
' source, signs a user in and shows the plug-in on a form with a main menu.
Imports TORTERIO.BLL.DRARALIO
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

Module Program
    Sub Main()
        XMLProject.ActiveProject = New XMLProject()
        XMLProject.ActiveProject.DataSources.Add(GarlaRen.My.MySettings.Default.DataSource, New TORTERIODataSource())
        DRARALIOSecurityProvider.CurrentUser = New DRARALIOUser With {.ID = 1, .Name = Environment.UserName}
        Dim form As New Form With {.Text = "TORTERIO", .Size = New Drawing.Size(930, 600), .MainMenuStrip = New MenuStrip()}
        Dim manager As New PlugInManager With {.ReportsPath = IO.Path.Combine(Application.StartupPath, "Reports")}
        form.Controls.Add(New GarlaRen.RVMain With {.Dock = DockStyle.Fill, .PlugInManager = manager})
        form.Controls.Add(form.MainMenuStrip)
        Application.Run(form)
    End Sub
End Module
