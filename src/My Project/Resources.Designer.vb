Namespace My.Resources
    ''' <summary>Ressourcen der Anwendung, eingebettet aus diesem Ordner.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>Symbol der Anwendung (PlugInIcon.png, ein leerer Platzhalter).</summary>
        Friend ReadOnly Property PlugInIcon() As Bitmap
            Get
                Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("PlugInIcon.png"))
            End Get
        End Property
    End Module
End Namespace
