' Stand-in for the host program TORTERIO: its sign-in and its report dialog, with only the members
' that the plug-in calls.
Namespace BLL.DRARALIO
    ''' <summary>Who is signed in to the host: Nothing while nobody is.</summary>
    Public Class DRARALIOSecurityProvider
        Public Shared Property CurrentUser As DRARALIOUser

        Public Shared Function GetInheritedSecPolicy(name As String) As DRARALIOSecurityPolicy
            Return New DRARALIOSecurityPolicy()
        End Function
    End Class

    Public Class DRARALIOUser
        Public Property ID As Integer
        Public Property Name As String
    End Class

    Public Class DRARALIOSecurityPolicy
    End Class

    ''' <summary>Report dialog: lists the Word and Excel templates of a report category and lets the
    ''' plug-in build the one that the user runs.</summary>
    Public Class FReports
        Inherits Form

        Public Enum FilterScope
            Alle
        End Enum
        Public Enum ReportWindowStyle
            MDI
        End Enum
        Public Enum EnumReportAusgabe
            Standard
        End Enum

        Public Event UpdateReportDataSetEvent As EventHandler(Of UpdateReportDataSetEventArgs)
        Public Event ArrangeClicked As EventHandler
        Public Event MinimizeClicked As EventHandler
        Public Event RestoreClicked As EventHandler
        Public Property Filter As FilterScope
        Public ReadOnly Property ID As Guid = Guid.NewGuid()
        Private ReadOnly m_Folder As String
        Private WithEvents lstReports As New ListBox With {.Dock = DockStyle.Fill}
        Private WithEvents cmdRun As New Button With {.Text = "Ausführen"}
        Private WithEvents cmdArrange As New Button With {.Text = "Anordnen"}
        Private WithEvents cmdMinimize As New Button With {.Text = "Minimieren"}
        Private WithEvents cmdRestore As New Button With {.Text = "Wiederherstellen", .AutoSize = True}

        Public Sub New(reportsPath As String, category As String, objects As String(), connection As NpgsqlConnection,
                       userID As String, userName As String, style As ReportWindowStyle, output As EnumReportAusgabe)
            Text = "Berichte " & category & " - " & userName
            m_Folder = IO.Path.Combine(reportsPath, category)
            For Each file As String In IO.Directory.GetFiles(m_Folder)
                If file.EndsWith(".docx") OrElse file.EndsWith(".xlsx") Then lstReports.Items.Add(IO.Path.GetFileName(file))
            Next
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
            buttons.Controls.AddRange({cmdRun, cmdArrange, cmdMinimize, cmdRestore})
            Controls.AddRange({lstReports, buttons})
        End Sub

        Private Sub cmdRun_Click(sender As Object, e As EventArgs) Handles cmdRun.Click, lstReports.DoubleClick
            If lstReports.SelectedItem Is Nothing Then Return
            Dim path As String = IO.Path.Combine(m_Folder, lstReports.SelectedItem.ToString())
            RaiseEvent UpdateReportDataSetEvent(Me, New UpdateReportDataSetEventArgs With {
                .ReportName = IO.Path.GetFileNameWithoutExtension(path), .ReportPath = path,
                .ReportType = If(path.EndsWith(".xlsx"), UpdateReportDataSetEventArgs.ReportTypes.XLSXTemplateGenerate, UpdateReportDataSetEventArgs.ReportTypes.DOCXTemplateGenerate)})
        End Sub

        Private Sub cmdArrange_Click(sender As Object, e As EventArgs) Handles cmdArrange.Click
            RaiseEvent ArrangeClicked(Me, e)
        End Sub

        Private Sub cmdMinimize_Click(sender As Object, e As EventArgs) Handles cmdMinimize.Click
            RaiseEvent MinimizeClicked(Me, e)
        End Sub

        Private Sub cmdRestore_Click(sender As Object, e As EventArgs) Handles cmdRestore.Click
            RaiseEvent RestoreClicked(Me, e)
        End Sub

        Public Class UpdateReportDataSetEventArgs
            Inherits EventArgs

            Public Enum ReportTypes
                DOCXTemplateGenerate
                XLSXTemplateGenerate
            End Enum
            Public Property ReportName As String
            Public Property ReportPath As String
            Public Property ReportType As ReportTypes
            ''' <summary>The report's data; the plug-in hands back a copy in UpdatedData.</summary>
            Public Property Data As DataSet
            Public Property UpdatedData As DataSet
        End Class
    End Class
End Namespace
