Namespace My.Resources

    ''' <summary>
    ''' The project's resources: the logo of the setup window, embedded from ASCOM.png. The original
    ''' art is missing, and ASCOM.png is a blank 48 x 56 placeholder.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property ASCOM() As Bitmap
            Get
                Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("ASCOM.png"))
            End Get
        End Property

    End Module

End Namespace
