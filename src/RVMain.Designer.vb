Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RVMain
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC


    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.host = New System.Windows.Forms.Integration.ElementHost()
        Me.panHost = New System.Windows.Forms.Panel()
        Me.panHost.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(911, 60)
        Me.panTop.TabIndex = 2
        '
        'host
        '
        Me.host.Dock = System.Windows.Forms.DockStyle.Fill
        Me.host.Location = New System.Drawing.Point(0, 0)
        Me.host.Name = "host"
        Me.host.Size = New System.Drawing.Size(908, 452)
        Me.host.TabIndex = 3
        Me.host.Text = "ElementHost1"
        Me.host.Child = Nothing
        '
        'panHost
        '
        Me.panHost.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panHost.Controls.Add(Me.host)
        Me.panHost.Location = New System.Drawing.Point(0, 66)
        Me.panHost.Name = "panHost"
        Me.panHost.Size = New System.Drawing.Size(908, 452)
        Me.panHost.TabIndex = 4
        '
        'RVMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.panHost)
        Me.Controls.Add(Me.panTop)
        Me.Name = "RVMain"
        Me.Size = New System.Drawing.Size(911, 521)
        Me.panHost.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents colDelete As DataGridViewImageColumn
    Friend WithEvents panTop As Panel
    Friend WithEvents host As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents panHost As System.Windows.Forms.Panel
End Class
