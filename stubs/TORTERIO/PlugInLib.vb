' Stand-in for the host program TORTERIO: the plug-in base class, its attributes, the plug-in manager
' and the header control, with only the members that the plug-in calls.
Namespace PlugInLib
    ''' <summary>Base of a plug-in that the host puts on one of its forms.</summary>
    Public MustInherit Class AbstractPlugInUC
        Inherits UserControl

        Public Property PlugInManager As PlugInManager

        ''' <summary>The form that holds the plug-in.</summary>
        Public ReadOnly Property ContainerForm As Form
            Get
                Return FindForm()
            End Get
        End Property

        ''' <summary>The main menu of the form that holds the plug-in.</summary>
        Public ReadOnly Property ContainerFormMenu As MenuStrip
            Get
                Return ContainerForm.MainMenuStrip
            End Get
        End Property

        Public Overridable Sub SelectedGraphElementsChanged(Elements As TORTERIOCollections.TORTERIOHashArrayList)
        End Sub

        Public Overridable Sub XMLDocChanged(CurrXMLDoc As XMLStructure.XMLDocument.XMLDoc)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute
        Inherits Attribute
        Public Sub New(name As String, visible As Boolean, menu As String, inToolbar As Boolean, toolbar As String, isDefault As Boolean)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class SecurityInfoAttribute
        Inherits Attribute
        Public Sub New(name As String)
        End Sub
    End Class

    Public Class PlugInManager
        ''' <summary>Folder that holds a subfolder of report templates for each report category.</summary>
        Public Property ReportsPath As String

        Public Sub ShowHelp(control As Control, topic As String)
            Help.ShowHelp(control, topic)
        End Sub
    End Class
End Namespace

Namespace Controls
    ''' <summary>Header of a plug-in: its title, a report button and a help button.</summary>
    Public Class ucHeader
        Inherits UserControl

        Public Event ReportClicked As EventHandler
        Public Event HelpClicked As EventHandler
        Private ReadOnly lblTitle As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleLeft, .Font = New Drawing.Font("Arial", 14)}
        Private WithEvents cmdReport As New Button With {.Text = "Berichte", .Dock = DockStyle.Right, .Width = 90}
        Private WithEvents cmdHelp As New Button With {.Text = "Hilfe", .Dock = DockStyle.Right, .Width = 90}

        Public Sub New()
            Controls.AddRange({lblTitle, cmdReport, cmdHelp})
        End Sub

        Public Property Title As String
            Get
                Return lblTitle.Text
            End Get
            Set(value As String)
                lblTitle.Text = value
            End Set
        End Property

        Public Property ShowReports As Boolean
            Get
                Return cmdReport.Visible
            End Get
            Set(value As Boolean)
                cmdReport.Visible = value
            End Set
        End Property

        Public Property ShowHelp As Boolean
            Get
                Return cmdHelp.Visible
            End Get
            Set(value As Boolean)
                cmdHelp.Visible = value
            End Set
        End Property

        Private Sub cmdReport_Click(sender As Object, e As EventArgs) Handles cmdReport.Click
            RaiseEvent ReportClicked(Me, e)
        End Sub

        Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
            RaiseEvent HelpClicked(Me, e)
        End Sub
    End Class
End Namespace
