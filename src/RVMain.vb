' Hosts an invoice list and opens report windows inside a plug-in container. The constructor
' records the logged-in user's ID and security policy. The Load handler then does four things in
' order: it fetches the configured data source, builds the header, stores the plug-in manager in a
' shared field, and places a RechnungList built from both into the host. Report windows opened
' from the header are tracked by their Guid, so arrange, minimize and restore can act on all of
' them together. Host notifications about the selected graph elements and XMLDoc changes are
' passed on through shared events.
Imports TORTERIO.PlugInLib
Imports TORTERIO.Forms
Imports TORTERIO.Controls
Imports TORTERIO.Controls.Windows
Imports TORTERIO.Grid
Imports TORTERIO.BLL
Imports TORTERIO.BLL.DRARALIO
Imports TORTERIO.Const
Imports TORTERIO.Enums
Imports TORTERIO.Interfaces
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.XMLStructure
Imports TORTERIO.LogHandler
Imports TORTERIO.BLL.DRARALIO.DRARALIOSecurityProvider
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.BLL.DRARALIO.FReports
Imports System.Collections.Generic
Imports Rechnungsverwaltung.Core

<TORTERIO.PlugInLib.PlugInInfo("Rechnungsverwaltung", True, "", False, "", False)> _
<TORTERIO.PlugInLib.SecurityInfo("Rechnungsverwaltung")> _
Partial Public Class RVMain
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC
    'Declarations
    ''' <summary>
    ''' TORTERIODataSource.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_datasource As XMLStructure.TORTERIODataSource
    ''' <summary>
    ''' DRARALIOSecurityPolicy.
    ''' </summary>
    ''' <remarks>Kapselt die Explizit eingetragenen Rechte für den Angemeldeten Benutzer.</remarks>
    Private m_SecPolicy As DRARALIOSecurityPolicy
    ''' <summary>
    ''' BenutzerID.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UID As Integer = -1
    ''' <summary>
    ''' Hilfsvariable für das "abfangen" von Events.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_EnableEvents As Boolean = True
    ''' <summary>
    ''' Dictionary aus allen offenen Reportfenstern.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ReportWindows As New Dictionary(Of Guid, FReports)
    ''' <summary>
    ''' Built only in LoadWPFMainControl, after m_datasource and PManager have been assigned,
    ''' because its constructor takes both of them.
    ''' </summary>
    Private m_RechnungsListe As RechnungList
    ''' <summary>
    ''' Shared, so every instance sees the manager from whichever instance loaded last; Main_Load
    ''' sets it before the RechnungList that receives it is created.
    ''' </summary>
    Friend Shared PManager As TORTERIO.PlugInLib.PlugInManager
    ''' <summary>
    ''' <para>[de]</para>
    ''' <para>Verweis auf den übergeordneten DockContent.</para>
    ''' <para>[en]</para>
    ''' <para>Reference to the parent DockContent.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private m_DockContentHandler As WeifenLuo.WinFormsUI.Docking.DockContent
    ''' <summary>
    ''' <para>[de]</para>
    ''' <para>Ausgewählte Graphen Elemente haben sich geändert.</para>
    ''' <para>[en]</para>
    ''' <para>Selected Graph Elements has been changed.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Friend Shared Event Internal_SelectedGraphElementsChanged As Action(Of TORTERIOHashArrayList)

    ''' <summary>
    ''' <para>[de]</para>
    ''' <para>Verweis auf ein XMLDoc hat sich geändert.</para>
    ''' <para>[en]</para>
    ''' <para>Reference to a XMLDoc has been changed.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Friend Shared Event Internal_XMLDocChanged As Action(Of XMLDocument.XMLDoc)
    ''' <summary>
    ''' If no user is logged in, m_UID keeps -1, and the report button later passes the string "-1".
    ''' The security policy is fetched whether or not a user is present.
    ''' </summary>
    Public Sub New()
        'Initialisiert Komponenten
        Me.InitializeComponent()
        'Hole dir nun die Aktuellen Berechtigungen des in der Core 
        'Angemeldeten Benutzers:
        If Not DRARALIOSecurityProvider.CurrentUser Is Nothing Then
            m_UID = DRARALIOSecurityProvider.CurrentUser.ID
        End If
        '
        m_SecPolicy = DRARALIOSecurityProvider.GetInheritedSecPolicy("Rechnungsverwaltung")
    End Sub

    ''' <summary>
    ''' Metode zum Initialisieren der Anwendung.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeControlState()
        ' Layout is suspended while the colour, menu visibility and icon change, so the control is
        ' laid out once at the end.
        Me.SuspendLayout()

        Me.BackColor = Color.White
        'Das Hauptmenu ist für diese Anwendung nicht relevant, da
        '1. Das Format nicht dem Anforderunsprofil entspriht.
        '2. Bereits über eigene Menus verfügt.
        '
        Me.ContainerFormMenu.Visible = False

        'Dieser Bereich garantiert das Standard Icon der Anwendung
        Me.ContainerForm.Icon = System.Drawing.Icon.FromHandle(My.Resources.PlugInIcon.GetHicon())

        ' True makes the layout that was deferred since SuspendLayout run immediately.
        Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' The order matters: the data source must exist before the document categories and the list
    ''' are set up, and PManager must be set before LoadWPFMainControl. An exception at any step
    ''' skips all later steps, including the cursor reset, and is shown to the user instead.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Hole QuellMandanten?
            m_datasource = TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource)
            DBLayer.AddDocCategories(m_datasource)

            'Registriere Provider
            RegisterProvider()

            ' The header is added to panTop before the layout settings in InitializeControlState
            ' are applied.
            LoadHeader()

            InitializeControlState()

            PManager = PlugInManager

            LoadWPFMainControl()

            ' Reached only when every earlier step succeeded.
            Me.host.Cursor = Cursors.Arrow
        Catch ex As Exception
            LogHandler.ShowError(GetType(RVMain), "Fehler beim Laden!" & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new header is created on every call and fills panTop. Its report and help clicks go to
    ''' this class's handlers, although the help button itself is hidden.
    ''' </summary>
    Private Sub LoadHeader()
        Dim mUCHeader As New ucHeader()

        Me.panTop.Controls.Add(mUCHeader)

        With mUCHeader
            .Title = "Rechnungsverwaltung"
            .ShowReports = True
            .ShowHelp = False

            AddHandler .ReportClicked, AddressOf Me.cmdReport_Click
            AddHandler .HelpClicked, AddressOf Me.cmdHelp_Click

            .Dock = DockStyle.Fill

        End With

    End Sub

    ''' <summary>
    ''' The list is given the same data source and plug-in manager that Main_Load prepared, and
    ''' becomes the host's only child.
    ''' </summary>
    Private Sub LoadWPFMainControl()
        m_RechnungsListe = New RechnungList(m_datasource, PManager)
        Me.host.Child = m_RechnungsListe
    End Sub

    Private Sub RegisterProvider()

    End Sub


    ''' <summary>
    ''' <para>[de]</para>
    ''' <para>Ausgewählte Graphen Elemente haben sich geändert.</para>
    ''' <para>[en]</para>
    ''' <para>Selected Graph Elements has been changed.</para>
    ''' </summary>
    ''' <param name="Elements">[de] Elements oder Nothing. / [en] Elements or Nothing.</param>
    ''' <remarks></remarks>
    Public Overrides Sub SelectedGraphElementsChanged(Elements As TORTERIOHashArrayList)
        ' Forwards the host's notification to the shared event, so subscribers receive it without
        ' needing a reference to this instance.
        RaiseEvent Internal_SelectedGraphElementsChanged(Elements)
    End Sub


    ''' <summary>
    ''' <para>[de]</para>
    ''' <para>Verweis auf ein XMLDoc hat sich geändert.</para>
    ''' <para>[en]</para>
    ''' <para>Reference to a XMLDoc has been changed.</para>
    ''' </summary>
    ''' <param name="CurrXMLDoc">[de] Neuer XMLDoc. / [en] New reference to a XMLDoc.</param>
    ''' <remarks></remarks>
    Public Overrides Sub XMLDocChanged(CurrXMLDoc As XMLDocument.XMLDoc)
        ' Forwards the new XMLDoc the same way through a shared event.
        RaiseEvent Internal_XMLDocChanged(CurrXMLDoc)
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs)
        ' Opens a fixed topic inside the compiled help file through the plug-in manager.
        PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/Mietflaeche.chm::/Mietflaeche.htm#Ueberschrift")
    End Sub

    ''' <summary>
    ''' Each click opens a new, independent report window for the "RV" report group, bound to this
    ''' data source's connection and the current user.
    ''' </summary>
    Private Sub cmdReport_Click(sender As Object, e As EventArgs)

        Try 
            'Objekte-StringArray bauen: 
            Dim arrObjekte As String() = {"000000-000-000"}
            ' For example, a user with ID 42 is passed as "42", or "-1" when no user was found in
            ' the constructor.
            Dim userID As String = CStr(m_UID)

            'Job Erstellen
            Dim reportpath As String = PlugInManager.ReportsPath
            Dim reportWindow As New FReports(reportpath,
                                              "RV",
                                              arrObjekte,
                                              m_datasource.Connection,
                                              userID,
                                              DRARALIOSecurityProvider.CurrentUser.Name,
                                              ReportWindowStyle.MDI,
                                              EnumReportAusgabe.Standard) With {.Filter = FReports.FilterScope.Alle}

            ' The handlers are attached before Show, so the window's data callback and its
            ' arrange, minimize and restore buttons work from its first display.
            AddHandler reportWindow.UpdateReportDataSetEvent, AddressOf UpdateReportDataSet
            ' The window is registered under its own ID, so ReportFormClosing can later find it
            ' again and the group actions include it.
            m_ReportWindows.Add(reportWindow.ID, reportWindow)
            AddHandler reportWindow.FormClosing, AddressOf ReportFormClosing
            AddHandler reportWindow.ArrangeClicked, AddressOf ArrangeReportWindows
            AddHandler reportWindow.MinimizeClicked, AddressOf MinimizeWindows
            AddHandler reportWindow.RestoreClicked, AddressOf RestoreWindows
            reportWindow.StartPosition = FormStartPosition.CenterScreen
            reportWindow.Show()

        Catch ex As Exception
            LogHandler.ShowError(GetType(Rechnungsverwaltung.Core.FReport), "Fehler beim Report!" & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Gives the report a copy of the incoming data, leaving the original unchanged. For the DOCX
    ''' and XLSX template types it also builds an invoice data set from the IDs that RechnungList's
    ''' view model supplies, writes a file, and offers to open it.
    ''' </summary>
    Private Sub UpdateReportDataSet(sender As Object, e As UpdateReportDataSetEventArgs)
        If e.Data IsNot Nothing Then
            e.UpdatedData = e.Data.Copy()
        End If

        ' Special ReportTypes:
        ' Docx mit Template generieren.
        If e.ReportType = UpdateReportDataSetEventArgs.ReportTypes.DOCXTemplateGenerate Then
            ' The data set is disposed when the block ends. A Word file is produced only when the
            ' data set contains a table named "Rechnungen"; otherwise nothing is generated and no
            ' message appears.
            Using universe As DataSet = FMRechnung.GetInvoiceUniverse(Me.m_datasource, RechnungList.m_viewModel.GetReportIds())
                If Not universe Is Nothing AndAlso universe.Tables.Count > 0 AndAlso universe.Tables.Contains("Rechnungen") Then
                    ' The file goes to the user's Personal folder, named as the report name plus a
                    ' 14-digit yyyyMMddHHmmss stamp, so reports generated in different seconds get
                    ' distinct files.
                    Dim outputPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), e.ReportName & "_" & Now.ToString("yyyyMMddHHmmss") & ".docx")

                    TORTERIO.BLL.Report.Word.NewWordFromTemplate(Me.m_datasource, e.ReportPath, outputPath, universe.Tables("Rechnungen"))

                    ' The question is asked only if the file was actually written; Process.Start
                    ' then opens it with the application registered for .docx.
                    If IO.File.Exists(outputPath) AndAlso MsgBox("Möchten Sie den Bericht öffnen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Bericht...") = MsgBoxResult.Yes Then
                        Process.Start(outputPath)
                    End If
                End If
            End Using
        ElseIf e.ReportType = UpdateReportDataSetEventArgs.ReportTypes.XLSXTemplateGenerate Then
            ' Unlike the DOCX branch, this one needs only a non-null data set; no particular table
            ' is required.
            Using universe As DataSet = FMRechnung.GetInvoiceUniverse(Me.m_datasource, RechnungList.m_viewModel.GetReportIds())
                If universe IsNot Nothing Then
                    ' --- Datenbankspezifische Spaltentitel ersetzen.
                    Dim configuration As New TORTERIO.BLL.Report.ExcelReportConfig(e.ReportName, e.ReportPath)
                    ' Display names are looked up by the data set's name with the unknown document
                    ' category, and are keyed by column name.
                    Dim displayNames As Generic.Dictionary(Of String, String) = TORTERIO.BLL.Report.Word.GetColumnDisplayNames(Me.m_datasource, eDocCategories.unknown, universe.DataSetName)

                    TORTERIO.BLL.UniversHelper.RemoveTabColumnsFromTable(universe, Nothing, Nothing)

                    ' Only the captions of columns whose names appear in the dictionary change;
                    ' the column names stay the same. For example, an entry mapping "RNr" to
                    ' "Rechnungsnummer" relabels only the "RNr" column.
                    If displayNames IsNot Nothing AndAlso displayNames.Count > 0 Then
                        For Each table As DataTable In universe.Tables
                            For Each column As DataColumn In table.Columns
                                If displayNames.ContainsKey(column.ColumnName) Then
                                    column.Caption = displayNames(column.ColumnName)
                                End If
                            Next
                            table.AcceptChanges()
                        Next
                    End If

                    universe.AcceptChanges()

                    ' The output location comes from the configuration, which is why the existence
                    ' check below reads configuration.OutPutPath.
                    TORTERIO.BLL.Report.Excel.WriteExcel(Me.m_datasource, universe, configuration, True)

                    If IO.File.Exists(configuration.OutPutPath) AndAlso MsgBox("Möchten Sie den Bericht öffnen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Bericht...") = MsgBoxResult.Yes Then
                        Process.Start(configuration.OutPutPath)
                    End If
                End If
            End Using
        End If

        ' Marks the copy as unchanged before the report uses it.
        If e.UpdatedData IsNot Nothing Then
            e.UpdatedData.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Removes a closing window from the tracked set unless its Tag is "IGNORE", in which case it
    ''' stays listed for the group actions. Any exception during removal is swallowed, so closing is
    ''' never interrupted.
    ''' </summary>
    Private Sub ReportFormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            Dim win As FReports = DirectCast(sender, FReports)
            Dim winID As Guid = win.ID
            If m_ReportWindows.ContainsKey(winID) AndAlso win.Tag <> "IGNORE" Then
                Call m_ReportWindows.Remove(winID)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Tiles all tracked windows side by side across the sender's screen, each at full working-area
    ''' height. For example, a width of 1920 with 3 windows gives a width of 640 at x = 0, 640 and
    ''' 1280; with 7 windows, 1920/7 rounds to 274.
    ''' </summary>
    Private Sub ArrangeReportWindows(sender As Object, e As System.EventArgs)
        Dim scr As Screen = Screen.FromHandle(DirectCast(sender, FReports).Handle)
        Dim w As Integer
        Dim rc As System.Drawing.Rectangle = scr.WorkingArea
        w = CInt(rc.Width / m_ReportWindows.Count)
        Dim x As Integer = 0
        For Each f As Form In m_ReportWindows.Values
            f.WindowState = FormWindowState.Normal
            f.Location = New Point(w * x, 0)
            f.Size = New Size(w, scr.WorkingArea.Height)
            x += 1
        Next
    End Sub
    ''' <summary>
    ''' Minimizes every tracked window, not just the one whose button was clicked.
    ''' </summary>
    Private Sub MinimizeWindows(sender As Object, e As System.EventArgs)
        For Each f As Form In m_ReportWindows.Values
            f.WindowState = FormWindowState.Minimized
        Next
    End Sub
    ''' <summary>
    ''' Returns every tracked window to the normal state, whichever window raised the event.
    ''' </summary>
    Private Sub RestoreWindows(sender As Object, e As System.EventArgs)
        For Each f As Form In m_ReportWindows.Values
            f.WindowState = FormWindowState.Normal
        Next
    End Sub
End Class
