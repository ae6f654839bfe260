Namespace My.Resources

    ''' <summary>
    ''' The project's own pictures, embedded from this folder. yareyare1 is the blank placeholder
    ''' that Form2 shows when an item has no picture of its own.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Friend ReadOnly Property yareyare1() As Bitmap
            Get
                Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("yareyare1.png"))
            End Get
        End Property

    End Module

End Namespace
