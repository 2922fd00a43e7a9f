Namespace My.Resources

    ''' <summary>
    ''' The program's images, embedded from My Project\Resources by their file names.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Friend ReadOnly Property ChromiumIcon() As System.Drawing.Icon
            Get
                Return New System.Drawing.Icon(GetType(Resources).Assembly.GetManifestResourceStream("ChromiumIcon.ico"))
            End Get
        End Property

        Friend ReadOnly Property ChromiumLogo() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("ChromiumLogo.png"))
            End Get
        End Property

    End Module

End Namespace
